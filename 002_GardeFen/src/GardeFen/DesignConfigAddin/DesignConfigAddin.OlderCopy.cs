/*
 * Implements a Solid Edge add-in that lets users and outside automation clients drive a design
 * configurator on assembly documents. On connection it subscribes to application and add-in
 * events, then registers one command and ribbon button for the assembly environment, and it shows
 * an edge bar page only when the add-in is available. The event handlers and the public API
 * methods find the active document's edge bar page through GetEdgeBarPage, using the controller
 * saved when the page was created. StartExecuteRules validates the document's models, fills in
 * default inputs, compiles, and starts a runner. The progress, state and log methods then read the
 * shared RunnerState that this run produced.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using Microsoft.Win32;
using System.Reflection;
using System.Windows.Forms;
using System.Linq;
using GardeFen.BaseAddin;
using GardeFen.BaseAddIn;
using GardeFen.DesignConfigAddin.Web;
using GardeFen.DesignConfigAddin.Models;
using SolidEdge.Framework;
using SolidEdge.Framework.Interop;
using SolidEdge.Constant.Interop;
using SolidEdgeSDK = GardeFen.BaseAddin.SolidEdgeSDK;
using Newtonsoft.Json;
using System.Collections;
using GardeFen.DesignConfigAddin.Interfaces;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Managers;
using GardeFen.Managers;
using System.Runtime.InteropServices;

namespace GardeFen.DesignConfigAddin
{
    [AddInCulture("en-EN")]
    [Guid("86406E62-96AA-4C8C-8AA7-22D75AF1246D")]
    [ProgId("GardeFen.Configurator.DesignConfigAddin")]
    [ComVisible(true)]
    public class DesignConfigAddin : BaseAddin.SolidEdgeAddIn, ISEApplicationEvents, ISEAddInEventsEx2, IDesignConfigApi
    {
        #region Private Fields
        /// <summary>
        /// Caches the availability check: null means not yet checked, and once set,
        /// IsAddinAvailable never recomputes it.
        /// </summary>
        private bool? _isAddinAvailable = default(bool?);
        /// <summary>
        /// Holds the state of the most recent rule run, which the status, progress, log and stop
        /// API methods read.
        /// </summary>
        private RunnerState _RunnerState = new RunnerState();
        /// <summary>
        /// Keeps the event sinks advised in OnConnection so that OnDisconnection can unadvise all
        /// of them.
        /// </summary>
        private BaseAddin.ConnectionPointController _connectionPointController;
        /// <summary>
        /// Saved when the first assembly edge bar page is created and used by later page lookups;
        /// until then it is null, and GetEdgeBarPage returns null for it.
        /// </summary>
        private EdgeBarController _edgeBarController;
        #endregion

        #region Constructor and Destructor
        // The constructor is executed each time an instance is created.
        public DesignConfigAddin()
        {
            // Any exception during setup is swallowed, so the instance is still created even if
            // logging or registry setup fails.
            try
            {
                SolidEdgeAddIn.DebugPrefix = "SEDC";
                // A non-numeric value in this variable is ignored and leaves the default debug
                // level in place.
                string dbgLevel = System.Environment.GetEnvironmentVariable("RD_DESIGNCONFIG_DBG");
                if (string.IsNullOrEmpty(dbgLevel) == false)
                {
                    int i;
                    if (int.TryParse(dbgLevel, out i)) SolidEdgeAddIn.DebugLevel = i;
                }

                // The UI and registry setup and the startup log run only in the default
                // application domain, so instances created in other domains skip them.
                if (AppDomain.CurrentDomain.IsDefaultAppDomain())
                {
                    System.Windows.Forms.Application.EnableVisualStyles();
                    AppSettings.WriteInstallPathToRegistry();

                    SolidEdgeAddIn.LogDebug("*** Initializing DesignConfigAddin.");
                }
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Runs on the garbage collector's finalizer, not at a set time, and releases whatever
        /// runner state is still held.
        /// </summary>
        ~DesignConfigAddin()
        {
            DisposeRunnerState();

            if (AppDomain.CurrentDomain.IsDefaultAppDomain())
            {
                SolidEdgeAddIn.LogDebug("*** Quit DesignConfigAddin.");
            }
        }
        #endregion

        #region SolidEdgeAddIn implementations
        /// <summary>
        /// Exposes this instance as the add-in's Object, so clients that read that property reach
        /// the IDesignConfigApi methods. It then advises this object as sink for both event
        /// interfaces.
        /// </summary>
        public override void OnConnection(SolidEdge.Framework.Interop.Application application,
                                          SolidEdge.Framework.Interop.SeConnectMode ConnectMode,
                                          SolidEdge.Framework.Interop.AddIn AddInInstance)
        {
            base.AddInEx.GuiVersion = 1;
            try
            {
                // A failure here is only logged, so the event sinks below are still advised.
                AddInInstance.Object = this;
            }
            catch (Exception e1)
            {
                SystemUtil.Debug("AddIn Instance Object", e1);
            }


            _connectionPointController = new BaseAddin.ConnectionPointController(this);
            _connectionPointController.AdviseSink<ISEApplicationEvents>(this.Application);
            _connectionPointController.AdviseSink<ISEAddInEventsEx2>(this.AddIn);
        }
        /// <summary>
        /// Returns false when the host version is unknown or its major number is below 222, and
        /// otherwise returns the basic-license check. Because false is cached before the check
        /// runs, an exception during the license call leaves it false for the rest of the session.
        /// </summary>
        private bool IsAddinAvailable()
        {
            try
            {
                if (_isAddinAvailable.HasValue == false)
                {
                    _isAddinAvailable = false; // by default NO.
                    Version v = this.SolidEdgeVersion;
                    if (v != null)
                    {
                        if (v.Major >= 222)
                            _isAddinAvailable = GardeFen.Managers.AILicenseManager.IsBasicLicenseAvailable();
                    }
                }
            }
            catch (Exception exc)
            {
                SystemUtil.Debug("IsAddinAvailable", exc);
            }
            return _isAddinAvailable.Value;
        }
        /// <summary>
        /// Works only for the assembly environment and returns at once for any other. It registers
        /// a single command and adds its button only the first time the environment connects.
        /// Errors appear in a message box instead of being logged.
        /// </summary>
        public override void OnConnectToEnvironment(SolidEdge.Framework.Interop.Environment environment, bool firstTime)
        {
            try
            {
                Guid guidEnvironment = new Guid(environment.CATID);

                if (!guidEnvironment.Equals(SolidEdgeSDK.EnvironmentCategories.Assembly)) return;

                Array menuItems = Array.CreateInstance(typeof(string), 1);
                Array commandIDs = Array.CreateInstance(typeof(int), 1);

                // The label is four newline-separated fields: the command id, the label, the
                // description and the label again, matching the single entry in commandIDs.
                string menuLabel = $"{Const.COMMAND_DESIGN_CONFIG}\n{CommonStrings.AddinLabel}\n{CommonStrings.AddinDescription}\n{CommonStrings.AddinLabel}";

                menuItems.SetValue(menuLabel, 0);
                commandIDs.SetValue(Const.COMMAND_DESIGN_CONFIG, 0);

                string addinPath = this.GetType().Assembly.Location;
                string addinName = CommonStrings.AddinLabel;

                var addinInfo = this.AddInEx2;
                addinInfo.SetAddInInfoEx(
                    addinPath,
                    environment.CATID,
                    addinName,
                    1,
                    1,
                    -1, // No placeholder
                    -1, // No placementOrder
                    menuItems.Length,
                    ref menuItems,
                    ref commandIDs);

                // Adding the button only when firstTime is true keeps reconnections from adding a
                // second button.
                if (firstTime)
                {
                    string menuItemText = addinName;
                    var button = addinInfo.AddCommandBarButton(
                        environment.CATID,
                        menuItemText,
                        Const.COMMAND_DESIGN_CONFIG);
                    button.Style = SeButtonStyle.seButtonIconAndCaptionBelow;
                }
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.ToString());
            }
        }
        public override void OnDisconnection(SolidEdge.Framework.Interop.SeDisconnectMode DisconnectMode)
        {
            _connectionPointController.UnadviseAllSinks();
        }
        /// <summary>
        /// Only assembly documents get a page, and the controller is remembered here for later
        /// lookups. A page is added only if none exists yet for this document, so repeated calls do
        /// not stack pages.
        /// </summary>
        public override void OnCreateEdgeBarPage(EdgeBarController controller, SolidEdgeDocument document)
        {
            try
            {
                DocumentTypeConstants documentType = document.Type;

                switch (documentType)
                {
                    case DocumentTypeConstants.igAssemblyDocument:
                        _edgeBarController = controller;
                        EdgeBarPage edgeBarPage = GetEdgeBarPage(controller, document);
                        if (edgeBarPage == null)
                        {
                            controller.Add<MyEdgeBarControl>(
                                new EdgeBarPageConfiguration()
                                {
                                    Caption = "Design Configurator",
                                    Index = 1,
                                    NativeImageId = 1,
                                    Title = "Design Configurator",
                                    Tootip = "Design Configurator"
                                }, document);
                        };
                        break;
                    case DocumentTypeConstants.igPartDocument:
                        break;
                    case DocumentTypeConstants.igDraftDocument:
                        break;
                    case DocumentTypeConstants.igSheetMetalDocument:
                        break;
                    default:
                        break;
                }
            }
            catch (Exception exc)
            {
                SystemUtil.Debug("OnCreateEdgeBarPage", exc);
            }
        }
        /// <summary>
        /// The result defaults to true, but every path through the try block overwrites it: true
        /// only in the assembly environment while the add-in is available.
        /// </summary>
        public override void IsPageDisplayable(EdgeBarController controller, SolidEdgeDocument document, Guid environmentCategory, out bool vbIsPageDisplayable)
        {
            vbIsPageDisplayable = true;
            try
            {
                if (environmentCategory.Equals(BaseAddin.SolidEdgeSDK.EnvironmentCategories.Assembly))
                {
                    vbIsPageDisplayable = IsAddinAvailable();
                }
                else
                {
                    vbIsPageDisplayable = false;
                }
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Only flags the control, and the control does its own cleanup when it sees the flag.
        /// Pages whose control is of another type are left untouched.
        /// </summary>
        public override void OnRemovingEdgeBarPage(EdgeBarController controller, EdgeBarPage page, SolidEdgeDocument document)
        {
            try
            {
                // Set a flag on ui to trigger exit cleanup.
                if (page != null && page.Control != null)
                {
                    MyEdgeBarControl c = page.Control as MyEdgeBarControl;
                    if (c != null)
                    {
                        c.EdgeBarPageUnloading = true;
                    }
                }
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// In every environment this returns or does nothing, so no ribbon content is built.
        /// </summary>
        public override void OnCreateRibbon(RibbonController controller, Guid environmentCategory, bool firstTime)
        {
            if (environmentCategory.Equals(BaseAddin.SolidEdgeSDK.EnvironmentCategories.Assembly))
            {
                return;
            }
            else if (environmentCategory.Equals(BaseAddin.SolidEdgeSDK.EnvironmentCategories.Draft))
            {
            }
            else if (environmentCategory.Equals(BaseAddin.SolidEdgeSDK.EnvironmentCategories.Part))
            {
                return;
            }
            else if (environmentCategory.Equals(BaseAddin.SolidEdgeSDK.EnvironmentCategories.DMPart))
            {
                return;
            }
            else if (environmentCategory.Equals(BaseAddin.SolidEdgeSDK.EnvironmentCategories.SheetMetal))
            {
                return;
            }
            else if (environmentCategory.Equals(BaseAddin.SolidEdgeSDK.EnvironmentCategories.DMSheetMetal))
            {
            }
        }
        public void AfterActiveDocumentChange(object theDocument)
        {
        }
        /// <summary>
        /// Returns the last page whose document equals doc, or null when either argument, the page
        /// list, or any match is missing. Exceptions are logged and yield null.
        /// </summary>
        private EdgeBarPage GetEdgeBarPage(EdgeBarController controller, SolidEdgeDocument doc)
        {
            EdgeBarPage result = null;
            try
            {
                if (doc == null || controller == null) return null;
                if (controller.EdgeBarPages == null) return null;
                if (controller.EdgeBarPages.Count() == 0) return null;

                // get active page belonging to the specified document, it will be the last one.
                result = controller.EdgeBarPages.Where(x => x.Document.Equals(doc)).LastOrDefault();

                if (result == null)
                {
                    // Last ditch effort...
                    string docName = doc.FullName;
                    // The fallback compares by full path, and a page whose document throws on
                    // FullName is treated as not matching instead of ending the search.
                    result = controller.EdgeBarPages.Where(x =>
                    {
                        try
                        {
                            if (x.Document.FullName == docName) return true;
                        }catch { }
                        return false;
                    }).LastOrDefault();
                }
            }
            catch (Exception exc)
            {
                SystemUtil.Debug("GetEdgeBarPage", exc);
            }
            return result;
        }
        /// <summary>
        /// Returns null when there is no application or when the active document is not a
        /// SolidEdgeDocument.
        /// </summary>
        private SolidEdgeDocument GetActiveDocument()
        {
            SolidEdgeDocument asmDoc = null;
            if (Application?.ActiveDocument is SolidEdge.Framework.Interop.SolidEdgeDocument)
            {
                asmDoc = Application?.ActiveDocument as SolidEdgeDocument;
            }
            return asmDoc;
        }
        public void AfterCommandRun(int theCommandID)
        {
        }
        public void AfterDocumentOpen(object theDocument)
        {
        }
        public void AfterDocumentPrint(object theDocument, int hDC, ref double ModelToDC, ref int Rect)
        {
        }
        public void AfterDocumentSave(object theDocument)
        {
        }
        public void AfterEnvironmentActivate(object theEnvironment)
        {
        }
        public void AfterNewDocumentOpen(object theDocument)
        {
        }
        public void AfterNewWindow(object theWindow)
        {
        }
        public void AfterWindowActivate(object theWindow)
        {
        }
        public void BeforeCommandRun(int theCommandID)
        {
        }
        public void BeforeDocumentPrint(object theDocument, int hDC, ref double ModelToDC, ref int Rect)
        {
        }
        public void BeforeDocumentClose(object theDocument)
        {
        }
        /// <summary>
        /// Forwards the save to the document's configurator page only when the application is
        /// visible and such a page exists, so saves with no UI pass through untouched. A page
        /// control of another type makes the cast throw, and that exception is logged.
        /// </summary>
        public void BeforeDocumentSave(object theDocument)
        {
            try
            {
                if (this.Application == null) return;
                if (this.Application.Visible == false) return;

                SolidEdgeDocument document = theDocument as SolidEdgeDocument;
                if (document == null) return;

                EdgeBarPage edgeBarPage = GetEdgeBarPage(_edgeBarController, document);
                if (edgeBarPage == null) return;

                MyEdgeBarControl edgeBarControl = (MyEdgeBarControl)edgeBarPage.Control;
                if (edgeBarControl == null) return;

                edgeBarControl.OnBeforeDocumentSaveEvent(document);
            }
            catch (Exception exc)
            {
                SystemUtil.Debug("BeforeDocumentSave", exc);
            }
        }
        public void BeforeEnvironmentDeactivate(object theEnvironment)
        {
        }
        /// <summary>
        /// Releases the license when the host quits.
        /// </summary>
        public void BeforeQuit()
        {
            LogDebug("DesignConfigAddin: Event BeforeQuit.");
            AILicenseManager.DisposeGardeFenLicense();
        }
        public void BeforeWindowDeactivate(object theWindow)
        {
        }
        /// <summary>
        /// Reacts only to the configurator command with an active document, and brings that
        /// document's existing page to the front. No page is created here.
        /// </summary>
        public void OnCommand(int CommandID, ShortCutMenuContextConstants Context, DocumentTypeConstants ActiveDocumentType, object pActiveDocument, object pActiveWindow, object pActiveSelectSet)
        {
            try
            {
                if (CommandID == Const.COMMAND_DESIGN_CONFIG && (pActiveDocument != null))
                {
                    SolidEdgeDocument document = pActiveDocument as SolidEdgeDocument;
                    EdgeBarPage page = GetEdgeBarPage(_edgeBarController, document);
                    if(page != null)
                    {
                        IntPtr handle = page.Handle;
                        _edgeBarController.SetActivePage(document, handle);
                    }
                }
            }
            catch (Exception exc)
            {
                SystemUtil.Debug("OnCommand", exc);
            }
        }
        public void OnCommandHelp(int hFrameWnd, int HelpCommandID, int CommandID)
        {
            SystemUtil.Debug("OnCommandHelp");
        }
        /// <summary>
        /// Starts from zero flags, so the command shows as disabled unless IsAddinAvailable returns
        /// true.
        /// </summary>
        public void OnCommandUpdateUI(int CommandID, ShortCutMenuContextConstants Context, DocumentTypeConstants ActiveDocumentType, object pActiveDocument, object pActiveWindow, object pActiveSelectSet, ref int CommandFlags, out string MenuItemText, ref int BitmapID)
        {
            MenuItemText = null;
            try
            {
                if (CommandID == Const.COMMAND_DESIGN_CONFIG)
                {
                    SECommandActivation state = 0;
                    if (IsAddinAvailable())
                    {
                        state |= SECommandActivation.seCmdActive_Enabled;
                    }
                    CommandFlags = (int)state;
                }
            }
            catch (Exception exc)
            {
                SystemUtil.Debug("OnCommandUpdateUI", exc);
            }
        }
        /// <summary>
        /// HelpURL is always left null. For the configurator command, help is shown by the active
        /// document's page control, if one exists.
        /// </summary>
        public void OnCommandOnLineHelp(int HelpCommandID, int CommandID, out string HelpURL)
        {
            HelpURL = null;
            try
            {
                if (CommandID == Const.COMMAND_DESIGN_CONFIG)
                {
                    SolidEdgeDocument document = GetActiveDocument();
                    if (document == null) return;

                    EdgeBarPage edgeBarPage = GetEdgeBarPage(_edgeBarController, document);
                    if (edgeBarPage != null)
                    {
                        MyEdgeBarControl edgeBarControl = (MyEdgeBarControl)edgeBarPage.Control;
                        edgeBarControl.OnHelp();
                    }
                }
            }
            catch (Exception exc)
            {
                SystemUtil.Debug(nameof(OnCommandOnLineHelp), exc);
            }
        }
        /// <summary>
        /// Only writes the message to the console.
        /// </summary>
        public void WindowProc(int hWnd, int nMsg, int wParam, int lParam)
        {
            Console.WriteLine(string.Format("WindowProc: MSG={0} WP={1} LP={2}", nMsg, wParam, lParam));
        }
        public void AfterFeatureLibraryDocumentCreated(string Name)
        {
        }
        public void AfterFeatureLibraryDocumentDeleted(string Name)
        {
        }
        public void AfterFeatureLibraryDocumentRenamed(string NewName, string OldName)
        {
        }
        public void OnCreateInPlacePartUI(out string Filename, out string AppendToTitle, out string Template)
        {
            Filename = null;
            AppendToTitle = null;
            Template = null;
        }
        public void OnFileNewUI(out string Filename, out string AppendToTitle)
        {
            Filename = null;
            AppendToTitle = null;
        }
        public void OnFileOpenUI(out string Filename, out string AppendToTitle)
        {
            Filename = null;
            AppendToTitle = null;
        }
        /// <summary>
        /// Leaves file name and title unset and fills in a 100 by 100 size at high quality.
        /// </summary>
        public void OnFileSaveAsImageUI(out string Filename, out string AppendToTitle, ref int Width, ref int Height, ref SeImageQualityType ImageQuality)
        {
            Filename = null;
            AppendToTitle = null;
            Width = 100;
            Height = 100;
            ImageQuality = SeImageQualityType.seImageQualityHigh;
        }
        public void OnFileSaveAsUI(out string Filename, out string AppendToTitle)
        {
            Filename = null;
            AppendToTitle = null;
        }
        public void OnPlacePartUI(out string Filename, out string AppendToTitle)
        {
            Filename = null;
            AppendToTitle = null;
        }
        public void OnNewFileUI(DocumentTypeConstants DocumentType, out string Filename, out string AppendToTitle)
        {
            Filename = null;
            AppendToTitle = null;
        }
        public void PDM_OnFileOpenUI(out string bstrFilename)
        {
            bstrFilename = null;
        }
        public void SEEC_BeforeCPDDisplay(object pCPDInitializer, eCPDMode eCPDMode)
        {
        }
        public void SEEC_IsPreCPDEventSupported(out bool pvbPreCPDEventSupported)
        {
            pvbPreCPDEventSupported = false;
        }

        /// <summary>
        /// Returns empty arrays for every context, so no shortcut menu entries are added.
        /// </summary>
        public void BuildMenu(string EnvCatID, ShortCutMenuContextConstants Context, object pGraphicDispatch, out Array MenuStrings, out Array CommandIDs)
        {
            MenuStrings = Array.CreateInstance(typeof(string), 0);
            CommandIDs = Array.CreateInstance(typeof(int), 0);
            switch (Context)
            {
                case ShortCutMenuContextConstants.seShortCutForFeaturePathFinder:
                    break;
                case ShortCutMenuContextConstants.seShortCutForFeaturePathFinderDocument:
                    break;
                case ShortCutMenuContextConstants.seShortCutForGraphicLocate:
                    break;
                case ShortCutMenuContextConstants.seShortCutForView:
                    break;
                default:
                    break;
            }
        }

        #endregion SolidEdgeAddIn implementations

        #region Helper Methods related to COM Registration
        /// <summary>
        /// Registers the add-in as enabled for the application and assembly environments, with a
        /// title and summary for two cultures. Registration errors appear in a message box.
        /// </summary>
        [ComRegisterFunction()]
        private static void OnRegister(Type t)
        {
            try
            {
                RegistrationSettings settings = new RegistrationSettings(t);
                settings.Enabled = true;
                settings.Environments.Add(BaseAddin.SolidEdgeSDK.EnvironmentCategories.Application);
                settings.Environments.Add(BaseAddin.SolidEdgeSDK.EnvironmentCategories.Assembly);
                CultureInfo english = System.Globalization.CultureInfo.GetCultureInfo(1033);
                settings.Titles.Add(english, "Design Configurator Addin");
                settings.Summaries.Add(english, "Design Configurator Addin for SolidEdge");

                // The culture with LCID 1040 gets its own title and summary strings alongside the
                // English ones.
                CultureInfo japanese = System.Globalization.CultureInfo.GetCultureInfo(1040);
                settings.Titles.Add(japanese, "Design Configurator AddIn");
                settings.Summaries.Add(japanese, "Design Configurator Addin per SolidEdge");

                SolidEdgeAddIn.Register(settings);
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.StackTrace, exc.Message);
            }
        }
        /// <summary>
        /// Removes the registration created by OnRegister.
        /// </summary>
        [ComUnregisterFunction()]
        private static void OnUnregister(Type t)
        {
            SolidEdgeAddIn.Unregister(t);
        }
        #endregion Helper Methods related to COM Registration

        #region Private Helper Methods
        /// <summary>
        /// When the active document has a page, its control is re-initialised from the page.
        /// Otherwise a new, unshown control is built from the document, so API calls work even when
        /// the edge bar page was never opened.
        /// </summary>
        private MyEdgeBarControl GetEdgeBarControlFromActiveDocument()
        {
            MyEdgeBarControl result = null;

            SolidEdgeDocument document = GetActiveDocument();
            EdgeBarPage edgeBarPage = GetEdgeBarPage(_edgeBarController, document);
            if (edgeBarPage != null)
            {
                result = (MyEdgeBarControl)edgeBarPage.Control;
                result.InitByPage();
            }
            else
            {
                // Not loaded, Init from document.
                result = new MyEdgeBarControl();
                result.InitByDoc(document);
            }
            return result;
        }
        /// <summary>
        /// Disposes and clears the runner state. It is safe to call twice, because the second call
        /// sees null.
        /// </summary>
        private void DisposeRunnerState()
        {
            if(_RunnerState != null)
            {
                _RunnerState.Dispose();
                _RunnerState = null;
            }
        }

        #endregion

        #region IDesignConfigApi Members

        public string GetActiveDataModelJson()
        {
            MyEdgeBarControl ctrl = GetEdgeBarControlFromActiveDocument();
            if (ctrl == null) throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");
            return ctrl.GetDataModelAsJson();
        }
        public string GetActiveInputsJson()
        {
            MyEdgeBarControl ctrl = GetEdgeBarControlFromActiveDocument();
            if (ctrl == null) throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");
            return ctrl.GetDataInputsAsJson();
        }
        /// <summary>
        /// Returns the control's one-based tier level.
        /// </summary>
        public int GetActiveLicense()
        {
            MyEdgeBarControl ctrl = GetEdgeBarControlFromActiveDocument();
            if(ctrl == null) throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");
            return ctrl.TierLevel1Based;
        }
        public string GetDesignConfigVersion()
        {
            Assembly pluginAssembly = Assembly.GetExecutingAssembly();
            Version pluginVersion = pluginAssembly.GetName().Version;
            return pluginVersion.ToString();
        }
        public string[] GetInputFields(bool RequiredOnly)
        {
            MyEdgeBarControl ctrl = GetEdgeBarControlFromActiveDocument();
            if (ctrl == null) throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");
            return ctrl.GetInputFields(RequiredOnly);
        }
        public string GetActiveBomJson(string Options)
        {
            MyEdgeBarControl ctrl = GetEdgeBarControlFromActiveDocument();
            if (ctrl == null) throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");
            return ctrl.GetBomAsJson(Options);
        }
        public string GetActiveFile()
        {
            MyEdgeBarControl ctrl = GetEdgeBarControlFromActiveDocument();
            if (ctrl == null) throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");
            // Returns the full path of the assembly the control is bound to.
            return ctrl.AsmDoc.FullName;
        }
        /// <summary>
        /// Starts a rule run on the active document and returns false with LastError set when a
        /// check fails. The order matters: files are resolved before the missing or failing checks,
        /// the data model is compiled before defaults are computed, and inputs are validated before
        /// the runner starts. Inputs is changed in place by the default backfill, so the caller
        /// sees the added values.
        /// </summary>
        public bool StartExecuteRules(Hashtable Inputs, string Options)
        {
            MyEdgeBarControl edgeBarControl = GetEdgeBarControlFromActiveDocument();
            if (edgeBarControl == null) throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");
            // Waits up to 5000 ms for the page to stop rendering before reading its data.
            edgeBarControl.WaitForWebPageIdle(5000);
            // Each call starts a fresh state, so the status methods report only this run.
            _RunnerState = new RunnerState();
            _RunnerState.File = edgeBarControl.AsmDoc.Name;

            if (edgeBarControl.HasDesignConfigData == false)
            {
                _RunnerState.LastError = "This assembly has no DesignConfig active data.";
                return false;
            }

            // Breakpoints are cleared before the run so that the run is not stopped at one.
            DataModelExt.RemoveAllBreakpoints(edgeBarControl.Data); // pre-clean breakpoint structures

            // Try to resolve unresolved or moved files:
            edgeBarControl.Data.Models.Values.ToList().ForEach(mdl => DataModelExt.CheckAndResolveFile(mdl, edgeBarControl.AsmPath));

            // if model file not found, we cannot execute.
            bool isMissingOrSick = edgeBarControl.Data.Models.Values.ToList().Any(mdl => mdl.IsFileMissing || mdl.IsSick);
            if(isMissingOrSick){
                _RunnerState.LastError = "This assembly has one or more failing or missing models, please inspect with SEDC Addin.";
                return false;
            }

            // Try to resolve unresolved or moved files:
            edgeBarControl.Data.DraftModels.ToList().ForEach(mdl => DataModelExt.CheckAndResolveFile(mdl, edgeBarControl.AsmPath));

            // if draft model file not found, we cannot execute.
            isMissingOrSick = edgeBarControl.Data.DraftModels.ToList().Any(mdl => mdl.IsFileMissing || mdl.IsSick);
            if (isMissingOrSick)
            {
                _RunnerState.LastError = "This assembly has one or more failing or missing drafts, please inspect with SEDC Addin.";
                return false;
            }

            // Progress reported through this proxy updates the runner state, and GetProgressInfo
            // reads it from there.
            WebBrowserProxyDummy.ProgressDelegate progressDelegate = _RunnerState.UpdateProgress;
            WebBrowserProxyDummy proxy = new WebBrowserProxyDummy(progressDelegate);

            var compiler = edgeBarControl.Compiler;

            var result = CompilerResult.Ok();
            result = compiler.CompileDataModelForInput();
            if (result.Failed)
            {
                _RunnerState.LastError = result.ToString();
                return false;
            }
            // Need to backfill missing input values with default values as computed by express
            // So get these values first:
            Dictionary<string, string> iniVals;
            // Defaults come from the compiled model, so this step needs the compile call above to
            // succeed first.
            result = compiler.ComputeInitialValuesAsString( out iniVals);
            if (result.Failed)
            {
                _RunnerState.LastError = result.ToString();
                return false;
            }
            // Now backfill
            iniVals.Where(kvp => string.IsNullOrEmpty(kvp.Value) == false).ToList().ForEach(kvp => {
                        string key = kvp.Key;
                        string cinValue = kvp.Value;
                        if(Inputs.ContainsKey(key))
                        {
                            string userInVal = Convert.ToString(Inputs[key]);
                            if(string.IsNullOrEmpty(userInVal) && string.IsNullOrEmpty(cinValue) == false)
                            {
                                Inputs[key] = cinValue;
                            }
                        }
                        else
                        {
                            Inputs.Add(key, cinValue);
                        }
            });

            // A true validateChanged means validation changed the inputs, and the run is refused.
            result = edgeBarControl.Compiler.SetInputValuesAndValidate(Inputs, out bool validateChanged);
            if (result.Failed)
            {
                _RunnerState.LastError = result.ToString();
                return false;
            }
            if (validateChanged)
            {
                _RunnerState.LastError = "Validation failed, cannot execute rules";
                return false;
            }

            _RunnerState.ActiveLog = new LogManager();

            ExpressRunner runner = new ExpressRunner(edgeBarControl, _RunnerState.ActiveLog, proxy);
            _RunnerState.Runner = runner;


            // Join waits at most 500 ms, so a longer run may still be going when this method
            // returns true. Callers poll IsExecuteRulesRunning and GetProgressInfo to follow it.
            runner.GoConfigure(false, true);
            runner.RunnerThread.Join(500); // wait until isRUnning was set.

            if (runner.IsAbortOrFail)
            {
                if (runner.LastException != null)
                {
                    // A runner exception is rethrown to the caller instead of being stored in
                    // LastError.
                    throw runner.LastException;
                }
                return false;
            }
            else
            {
                // build last committed values with the session's input values, they get passed to the view on 'SolidEdge' save time.
                edgeBarControl.Compiler.LastCommittedValues = new Dictionary<string, string>();
                // Keeps only inputs whose text is non-empty and not "0". For example, {A:"3",
                // B:"0", C:null} commits only A="3".
                foreach (string key in Inputs.Keys)
                {
                    var vobj = Inputs[key];
                    if (vobj == null) continue;
                    var vstr = vobj.ToString();
                    if (string.IsNullOrEmpty(vstr)) continue;
                    if (vstr == "0") continue;
                    edgeBarControl.Compiler.LastCommittedValues.Add(key, vstr);
                }
                return true;
            }
        }

        /// <summary>
        /// Performs the same steps as StartExecuteRules but on a control and state supplied by the
        /// caller, leaving this instance's runner state alone. Unlike the instance method, it does
        /// not set the state's File.
        /// </summary>
        public static bool StartExecuteRulesEx(MyEdgeBarControl edgeBarControl, RunnerState runnerState, Hashtable Inputs, string Options)
        {
            edgeBarControl.WaitForWebPageIdle(5000);

            if (edgeBarControl.HasDesignConfigData == false)
            {
                runnerState.LastError = "This assembly has no DesignConfig active data.";
                return false;
            }

            DataModelExt.RemoveAllBreakpoints(edgeBarControl.Data); // pre-clean breakpoint structures

            // Try to resolve unresolved or moved files:
            edgeBarControl.Data.Models.Values.ToList().ForEach(mdl => DataModelExt.CheckAndResolveFile(mdl, edgeBarControl.AsmPath));

            // if model file not found, we cannot execute.
            bool isMissingOrSick = edgeBarControl.Data.Models.Values.ToList().Any(mdl => mdl.IsFileMissing || mdl.IsSick);
            if (isMissingOrSick)
            {
                runnerState.LastError = "This assembly has one or more failing or missing models, please inspect with SEDC Addin.";
                return false;
            }

            // Try to resolve unresolved or moved files:
            edgeBarControl.Data.DraftModels.ToList().ForEach(mdl => DataModelExt.CheckAndResolveFile(mdl, edgeBarControl.AsmPath));

            // if draft model file not found, we cannot execute.
            isMissingOrSick = edgeBarControl.Data.DraftModels.ToList().Any(mdl => mdl.IsFileMissing || mdl.IsSick);
            if (isMissingOrSick)
            {
                runnerState.LastError = "This assembly has one or more failing or missing drafts, please inspect with SEDC Addin.";
                return false;
            }

            WebBrowserProxyDummy.ProgressDelegate progressDelegate = runnerState.UpdateProgress;
            WebBrowserProxyDummy proxy = new WebBrowserProxyDummy(progressDelegate);

            var compiler = edgeBarControl.Compiler;

            var result = CompilerResult.Ok();
            result = compiler.CompileDataModelForInput();
            if (result.Failed)
            {
                runnerState.LastError = result.ToString();
                return false;
            }
            // Need to backfill missing input values with default values as computed by express
            // So get these values first:
            Dictionary<string, string> iniVals;
            result = compiler.ComputeInitialValuesAsString(out iniVals);
            if (result.Failed)
            {
                runnerState.LastError = result.ToString();
                return false;
            }
            // Now backfill
            iniVals.Where(kvp => string.IsNullOrEmpty(kvp.Value) == false).ToList().ForEach(kvp => {
                string key = kvp.Key;
                string cinValue = kvp.Value;
                if (Inputs.ContainsKey(key))
                {
                    string userInVal = Convert.ToString(Inputs[key]);
                    if (string.IsNullOrEmpty(userInVal) && string.IsNullOrEmpty(cinValue) == false)
                    {
                        Inputs[key] = cinValue;
                    }
                }
                else
                {
                    Inputs.Add(key, cinValue);
                }
            });

            result = edgeBarControl.Compiler.SetInputValuesAndValidate(Inputs, out bool validateChanged);
            if (result.Failed)
            {
                runnerState.LastError = result.ToString();
                return false;
            }
            if (validateChanged)
            {
                runnerState.LastError = "Validation failed, cannot execute rules";
                return false;
            }

            runnerState.ActiveLog = new LogManager();

            ExpressRunner runner = new ExpressRunner(edgeBarControl, runnerState.ActiveLog, proxy);
            runnerState.Runner = runner;


            runner.GoConfigure(false, true);
            runner.RunnerThread.Join(500); // wait until isRUnning was set.

            if (runner.IsAbortOrFail)
            {
                if (runner.LastException != null)
                {
                    throw runner.LastException;
                }
                return false;
            }
            else
            {
                // build last committed values with the session's input values, they get passed to the view on 'SolidEdge' save time.
                edgeBarControl.Compiler.LastCommittedValues = new Dictionary<string, string>();
                foreach (string key in Inputs.Keys)
                {
                    var vobj = Inputs[key];
                    if (vobj == null) continue;
                    var vstr = vobj.ToString();
                    if (string.IsNullOrEmpty(vstr)) continue;
                    if (vstr == "0") continue;
                    edgeBarControl.Compiler.LastCommittedValues.Add(key, vstr);
                }
                return true;
            }
        }

        /// <summary>
        /// Serialises the current runner state as indented JSON.
        /// </summary>
        public string GetExecuteRulesStateJson()
        {
            JsonSerializerSettings jsonSettings = new JsonSerializerSettings { Formatting = Formatting.Indented };
            string json = JsonConvert.SerializeObject(_RunnerState, jsonSettings);
            return json;
        }
        /// <summary>
        /// Formats the progress as "percent% - caption" with bold tags removed. For example, 40 and
        /// "&lt;b&gt;Step&lt;/b&gt; 2" give "40% - Step 2".
        /// </summary>
        public string GetProgressInfo()
        {
            string percent = _RunnerState.Progress.Percentage.ToString();
            // remove html tags
            string caption = _RunnerState.Progress.Caption?.Replace("<b>", "")?.Replace("</b>", "");
            return percent + "% - " + caption;
        }
        /// <summary>
        /// Sends a stop command to the current runner and returns true without waiting for it to
        /// stop.
        /// </summary>
        public bool StopExecuteRules()
        {
            _RunnerState.Runner.SetCommand("STOP");
            return true;
        }
        public string GetLastLogResult()
        {
            return _RunnerState.ActiveLog.ToStringWithTimestamps();
        }
        public bool IsExecuteRulesRunning()
        {
            return (_RunnerState.State == RunnerState.ERunnerState.running);
        }
        /// <summary>
        /// Reports whether the active document's page is still rendering.
        /// </summary>
        public bool IsDesignConfigBusy()
        {
            MyEdgeBarControl ctrl = GetEdgeBarControlFromActiveDocument();
            if (ctrl == null) throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");
            return ctrl.IsWebPageRendering;
        }
        /// <summary>
        /// Unlike the other API methods, this returns false instead of throwing when no control, no
        /// data, or only empty data is found.
        /// </summary>
        public bool DesignConfigDataExists()
        {
            MyEdgeBarControl edgeBarControl = GetEdgeBarControlFromActiveDocument();
            if (edgeBarControl == null)
                return false;
            if (edgeBarControl.Data == null)
                return false;
            if (DataModelExt.IsEmpty(edgeBarControl.Data))
                return false;
            return true;
        }
        public string GetLastErrorMessage()
        {
            return _RunnerState.LastError;
        }
        public bool IsLastExecutionFailed()
        {
            return (_RunnerState.State == RunnerState.ERunnerState.failed);
        }
        /// <summary>
        /// Passes Target and Options to the active document's control and returns its result.
        /// </summary>
        public bool PackAndGo(string Target, string Options)
        {
            MyEdgeBarControl ctrl = GetEdgeBarControlFromActiveDocument();
            if (ctrl == null) throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");
            return ctrl.PackAndGo(Target, Options);
        }
        #endregion
    }
}

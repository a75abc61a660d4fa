/*
 * Implements a COM-visible Solid Edge add-in that registers for the application and assembly
 * environments, adds one command button to the assembly environment and places one edge bar page
 * (a MyEdgeBarControl) beside each assembly document. OnConnection advises the application, add-in
 * and license event sinks through a connection point controller, and OnDisconnection unadvises
 * them. The edge bar controller captured when an assembly page is created is shared by the save,
 * command, help and license handlers and by the automation API, which finds a document's page by
 * document identity first and then by full name. The IDesignConfigApi region lets outside callers
 * read the active assembly's data, inputs, BOM and license tier. Its StartExecuteRules method
 * checks and compiles the data model, fills in missing inputs and starts an ExpressRunner. The
 * run's state sits in one shared RunnerState that the status, progress, log and stop methods read
 * afterwards.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using GardeFen.BaseAddin;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Interfaces;
using SolidEdge.Framework.Interop;
using Newtonsoft.Json;
using System.IO;
using Microsoft.Win32;
using GardeFen.DesignConfigAddin.Web;

namespace GardeFen.DesignConfigAddin
{
    /// <summary>
    /// The Guid and ProgId identify this COM class. OnRegister compares the ProgId text against
    /// another CLSID key, so the two places have to change together.
    /// </summary>
    [AddInCulture("en-EN")]
    [Guid("86406E62-96AA-4C8C-8AA7-22D75AF1246D")]
    [ProgId("GardeFen.Configurator.DesignConfigAddin")]
    [ComVisible(true)]
    public class DesignConfigAddin : SolidEdgeAddIn, ISEApplicationEvents, ISEAddInEventsEx2, ISEApplicationLicenseEvents,IDesignConfigApi
    {
        /// <summary>
        /// This is the standard COM HRESULT for "not implemented". The file-dialog callbacks below
        /// throw it inside a COMException, so the COM caller receives that code instead of a
        /// result.
        /// </summary>
        private const int E_NOTIMPL = unchecked((int)0x80004001);

        /// <summary>
        /// Holds the latest rules run: file name, last error, log, runner and progress. The
        /// constructor creates an empty one so the status getters have an object before any run.
        /// StartExecuteRules replaces it on every call, and the finalizer disposes it.
        /// </summary>
        private RunnerState _RunnerState;
        /// <summary>
        /// Tri-state cache. Null means the check has not run yet. IsAddinAvailable fills it once,
        /// and after that it is always true or false.
        /// </summary>
        private bool? _isAddinAvailable;
        /// <summary>
        /// Created in OnConnection and used by OnDisconnection to unadvise every sink that was
        /// advised through it.
        /// </summary>
        private ConnectionPointController _connectionPointController;

        /// <summary>
        /// The two fields above are set before the try block, so they are ready even if the debug
        /// or AppDomain setup below throws. Any exception inside the try is swallowed, so
        /// construction by COM does not fail because of a bad registry write or resolver hookup.
        /// </summary>
        public DesignConfigAddin() : base()
        {
            _isAddinAvailable = null;
            _RunnerState = new RunnerState();

            try
            {
                // The prefix is set before the level so that any later log line carries it.
                SolidEdgeAddIn.DebugPrefix = "SEDC";

                // An integer in this environment variable overrides the debug level; for example,
                // "3" sets DebugLevel to 3. An empty or non-numeric value such as "high" leaves
                // the level unchanged.
                var debugLevelStr = System.Environment.GetEnvironmentVariable("RD_DESIGNCONFIG_DBG");
                if (!string.IsNullOrEmpty(debugLevelStr))
                {
                    int level;
                    if (Int32.TryParse(debugLevelStr, out level))
                        SolidEdgeAddIn.DebugLevel = level;
                }

                // Visual styles, registry writes and the assembly resolver run only in the default
                // AppDomain, so a secondary domain that loads this type does not install a second handler.
                if (AppDomain.CurrentDomain.IsDefaultAppDomain())
                {
                    System.Windows.Forms.Application.EnableVisualStyles();
                    Models.AppSettings.WriteInstallPathToRegistry();
                    SolidEdgeAddIn.LogDebug("*** Initializing DesignConfigAddin.");

                    /// Experimental code. Fixes problems with loading the newer version of System.Memory.dll
                    /// that requires newer System.Runtime.CompilerServices.Unsafe.dll. This is specially visible when using the web view.
                    AppDomain.CurrentDomain.AssemblyResolve += (sender, args) =>
                    {
                        // The handler only acts for System.Memory. Every other name, or a missing
                        // file, returns null, so this handler does not resolve the request.
                        var assemblyName = new AssemblyName(args.Name);
                        SolidEdgeAddIn.LogDebug($"Resolving assembly: {assemblyName.FullName}");

                        if (assemblyName.Name == "System.Memory")
                        {
                            // The candidate file is the System.Memory.dll in the same folder as
                            // this add-in's own assembly, not one from the host's folder.
                            var dllPath = Path.Combine(Path.GetDirectoryName(GetType().Assembly.Location), "System.Memory.dll");
                            if (File.Exists(dllPath))
                            {
                                SolidEdgeAddIn.LogDebug($"Loading System.Memory.dll from path: {dllPath}");
                                return Assembly.LoadFrom(dllPath);
                            }
                            else
                                SolidEdgeAddIn.LogDebug($"Failed to find System.Memory.dll at path: {dllPath}");
                        }

                        //Leave null if nothing else helped us.
                        return null;
                    };
                }
            }
            catch (Exception ex)
            {
               //nothing to do
            }
        }

        /// <summary>
        /// Runs on the finalizer thread when the object is collected. It disposes the runner state,
        /// clears the shared image cache and logs only in the default AppDomain, as the constructor
        /// does.
        /// </summary>
        ~DesignConfigAddin()
        {
            DisposeRunnerState();
            UIUtil.ClearImageCache();

            if (AppDomain.CurrentDomain.IsDefaultAppDomain())
                SolidEdgeAddIn.LogDebug("*** Quit DesignConfigAddin.");
        }

        /// <summary>
        /// Called during COM registration. It enables the add-in for the Application and Assembly
        /// environment categories, adds titles and summaries for the US English and Italian
        /// cultures, and registers them. It then runs a cleanup of one other CLSID key. An
        /// exception in the main part is shown in a message box, with the stack trace as text and
        /// the message as caption.
        /// </summary>
        [ComRegisterFunction()]
        private static void OnRegister(Type t)
        {
            try
            {
                var settings = new RegistrationSettings(t);
                settings.Enabled = true;
                settings.Environments.Add(SolidEdgeSDK.EnvironmentCategories.Application);
                settings.Environments.Add(SolidEdgeSDK.EnvironmentCategories.Assembly);
                var cultureEnUS = System.Globalization.CultureInfo.GetCultureInfo(1033);
                settings.Titles.Add(cultureEnUS, "Design Configurator Addin");
                settings.Summaries.Add(cultureEnUS, "Design Configurator Addin for SolidEdge");
                // LCID 1040 is Italian, the language of the summary text.
                var cultureIt = System.Globalization.CultureInfo.GetCultureInfo(1040);
                settings.Titles.Add(cultureIt, "Design Configurator AddIn");
                settings.Summaries.Add(cultureIt, "Design Configurator Addin per SolidEdge");
                Register(settings);

                //fast fix of guid registration
                try
                {
                    // The cleanup reads the default value of CLSID\{guid}\ProgId for this fixed
                    // GUID. It deletes the whole CLSID\{guid} tree only when that value equals
                    // this class's ProgId. A missing key gives a null subKey, so nothing is
                    // deleted. Any exception is swallowed by the inner catch, so this step cannot
                    // stop the registration above.
                    var guidNew = new Guid("BF1C1BB8-75EE-444A-8DCE-0F1521D07640");

                    // The "B" format puts braces around the GUID, which matches how subkeys under
                    // CLSID are named.
                    var guidKeyPath = string.Format(@"CLSID\{0}", guidNew.ToString("B"));
                    bool anyBad = false;
                    using (var subKey = Registry.ClassesRoot.OpenSubKey($@"{guidKeyPath}\ProgId"))
                    {
                        var subKeyValue = subKey?.GetValue("").ToString();
                        if (!string.IsNullOrEmpty(subKeyValue) && subKeyValue.Equals("GardeFen.Configurator.DesignConfigAddin"))
                            anyBad = true;
                    }

                    if (anyBad)
                        Registry.ClassesRoot.DeleteSubKeyTree(guidKeyPath, throwOnMissingSubKey: false);
                }
                catch
                {
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Registry removal is left entirely to the base class's Unregister.
        /// </summary>
        [ComUnregisterFunction()]
        private static void OnUnregister(Type t)
        {
            Unregister(t);
        }

        /// <summary>
        /// Sets the GUI version first. It then publishes this object as the add-in's Object, so COM
        /// clients reading that property reach this object's IDesignConfigApi members. A failure
        /// there is only logged, so the event sinks are still advised.
        /// </summary>
        public override void OnConnection(SolidEdge.Framework.Interop.Application application, SeConnectMode ConnectMode, SolidEdge.Framework.Interop.AddIn AddInInstance)
        {
            SolidEdgeAddIn.LogDebug("*** OnConnection", 2);

            try
            {
                AddInEx.GuiVersion = 1;

                try
                {
                    AddInInstance.Object = this;
                }
                catch (Exception ex)
                {
                   SystemUtil.Debug("Cannot set AddIn Instance Object", ex);
                }

                // Application and license events are advised on the Application object, and add-in
                // events on the AddIn object. If construction here throws, the field stays null
                // and OnDisconnection's call fails into its own catch and log.
                _connectionPointController = new ConnectionPointController(this);
                _connectionPointController.AdviseSink<ISEApplicationEvents>(Application);
                _connectionPointController.AdviseSink<ISEAddInEventsEx2>(AddIn);
                _connectionPointController.AdviseSink<ISEApplicationLicenseEvents>(Application);
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("OnConnection", ex);
            }
        }

        /// <summary>
        /// Decides once per object whether the add-in may be used. The cache is set to false before
        /// anything can throw, so an exception leaves false and .Value never sees null. A missing
        /// version, or a major version below 222, gives false without asking the license manager.
        /// Later license changes are not seen because the answer is cached.
        /// </summary>
        private bool IsAddinAvailable()
        {
            try
            {
                if (_isAddinAvailable == null)
                {
                    _isAddinAvailable = false;
                    var seVersion = SolidEdgeVersion;
                    if (seVersion != null && seVersion.Major >= 222)
                        _isAddinAvailable = GardeFen.Managers.AILicenseManager.IsBasicLicenseAvailable();
                }
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("IsAddinAvailable", ex);
            }

            return _isAddinAvailable.Value;
        }

        /// <summary>
        /// Only the assembly environment goes on; every other category returns at once. A single
        /// command is registered with SetAddInInfoEx, and the command bar button is added only on
        /// the first connection to that environment.
        /// </summary>
        public override void OnConnectToEnvironment(SolidEdge.Framework.Interop.Environment environment, bool firstTime)
        {
            try
            {
                var catId = new Guid(environment.CATID);
                if (!catId.Equals(SolidEdgeSDK.EnvironmentCategories.Assembly))
                    return;

                SolidEdgeAddIn.LogDebug("*** OnConnectToEnvironment (Assembly)", 2);

                var commands = Array.CreateInstance(typeof(string), 1);
                var commandIds = Array.CreateInstance(typeof(int), 1);

                // The descriptor is one newline-separated string: the command id, then label,
                // description and label again. Its id must match the entry in commandIds at the
                // same index 0.
                string buttonDescriptor = $"{Const.COMMAND_DESIGN_CONFIG}\n{CommonStrings.AddinLabel}\n{CommonStrings.AddinDescription}\n{CommonStrings.AddinLabel}";
                commands.SetValue(buttonDescriptor, 0);
                commandIds.SetValue(Const.COMMAND_DESIGN_CONFIG, 0);

                string AddInPath = this.GetType().Assembly.Location;
                string DisplayName = CommonStrings.AddinLabel;
                int LoadBehavior = 1;
                var AddInEx = this.AddInEx2;
                // commands.Length is 1, the number of commands passed. The arrays are passed by
                // ref as the interop signature requires.
                AddInEx.SetAddInInfoEx(AddInPath, environment.CATID, DisplayName, LoadBehavior, LoadBehavior, -1, -1, commands.Length, ref commands, ref commandIds);

                // Creating the button has its own try, so a button failure is logged without
                // undoing the SetAddInInfoEx registration above.
                if (firstTime)
                {
                    try
                    {
                        var commandName = CommonStrings.AddinLabel;
                        var btn = AddInEx.AddCommandBarButton(environment.CATID, commandName, Const.COMMAND_DESIGN_CONFIG);
                        btn.Style = SeButtonStyle.seButtonIconAndCaptionBelow;
                    }
                    catch (Exception ex)
                    {
                        SystemUtil.Debug("OnConnectToEnvironment(firstTime)", ex);
                    }
                }

            }
            catch (Exception ex)
            {
                SystemUtil.Debug("OnConnectToEnvironment", ex);
            }
        }

        public override void OnDisconnection(SolidEdge.Framework.Interop.SeDisconnectMode DisconnectMode)
        {
            try
            {
                // Detaches every sink advised in OnConnection; failures are only logged.
                _connectionPointController.UnadviseAllSinks();

            }
            catch (Exception ex)
            {
                SystemUtil.Debug("OnDisconnection", ex);

            }
        }


        /// <summary>
        /// The controller from the most recent OnCreateEdgeBarPage for an assembly document, shared
        /// by the save, command, help, license and API paths. It stays null until the first
        /// assembly page is created. GetEdgeBarPage returns null for a null controller, so page
        /// lookups before then find nothing.
        /// </summary>
        private EdgeBarController _edgeBarController;

        /// <summary>
        /// Only assembly documents get a page; part, draft and sheet metal documents fall through
        /// without one. The existing-page check keeps a repeated call for the same document from
        /// adding a second page.
        /// </summary>
        public override void OnCreateEdgeBarPage(EdgeBarController controller, SolidEdge.Framework.Interop.SolidEdgeDocument document)
        {
            try
            {
                var t = document.Type;
                switch (t)
                {
                    case SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument:
                        SolidEdgeAddIn.LogDebug("*** OnCreateEdgeBarPage (Assembly)", 2);

                        // Stored on every assembly call, so the field always holds the controller
                        // seen last.
                        _edgeBarController = controller;

                        var existingPage = GetEdgeBarPage(controller, document);
                        var found = existingPage != null;
                        if (!found)
                        {
                            controller.Add<MyEdgeBarControl>(new GardeFen.BaseAddIn.EdgeBarPageConfiguration
                            {
                                Caption = "Design Configurator",
                                Index = 1,
                                NativeImageId = 1,
                                Title = "Design Configurator",
                                Tootip = "Design Configurator"
                            }, document);
                        }

                        break;
                    case SolidEdge.Framework.Interop.DocumentTypeConstants.igPartDocument:
                        break;
                    case SolidEdge.Framework.Interop.DocumentTypeConstants.igDraftDocument:
                        break;
                    case SolidEdge.Framework.Interop.DocumentTypeConstants.igSheetMetalDocument:
                        break;
                }

            }
            catch (Exception ex)
            {
                SystemUtil.Debug("OnCreateEdgeBarPage", ex);

            }
        }

        /// <summary>
        /// The out value must be assigned before the try. The assembly category then takes the
        /// cached availability, and every other category is hidden.
        /// </summary>
        public override void IsPageDisplayable(EdgeBarController controller, SolidEdge.Framework.Interop.SolidEdgeDocument document, Guid environmentCategory, out bool vbIsPageDisplayable)
        {
            vbIsPageDisplayable = true;

            try
            {
                if (environmentCategory.Equals(SolidEdgeSDK.EnvironmentCategories.Assembly))
                {
                    vbIsPageDisplayable = IsAddinAvailable();
                }
                else
                {
                    vbIsPageDisplayable = false;
                }
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("IsPageDisplayable", ex);

            }
        }

        /// <summary>
        /// Marks the control as unloading so it can tell that its page is being removed. A page
        /// without a control, or with a control of another type, is left alone.
        /// </summary>
        public override void OnRemovingEdgeBarPage(EdgeBarController controller, EdgeBarPage page, SolidEdge.Framework.Interop.SolidEdgeDocument document)
        {
            try
            {
                if (page != null && page.Control != null)
                {
                    MyEdgeBarControl myControl = page.Control as MyEdgeBarControl;
                    if (myControl != null)
                    {
                        myControl.EdgeBarPageUnloading = true;
                    }
                }
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("OnRemovingEdgeBarPage", ex);
            }

        }

        /// <summary>
        /// Every environment branch is empty, so no ribbon controls are created for any category.
        /// </summary>
        public override void OnCreateRibbon(RibbonController controller, Guid environmentCategory, bool firstTime)
        {
            if (environmentCategory.Equals(SolidEdgeSDK.EnvironmentCategories.Assembly))
            {
            }
            else if (environmentCategory.Equals(SolidEdgeSDK.EnvironmentCategories.Draft))
            {
            }
            else if (environmentCategory.Equals(SolidEdgeSDK.EnvironmentCategories.Part))
            {
            }
            else if (environmentCategory.Equals(SolidEdgeSDK.EnvironmentCategories.DMPart))
            {
            }
            else if (environmentCategory.Equals(SolidEdgeSDK.EnvironmentCategories.SheetMetal))
            {
            }
            else if (environmentCategory.Equals(SolidEdgeSDK.EnvironmentCategories.DMSheetMetal))
            {
            }
        }

        /// <summary>
        /// This and the other empty handlers in this class are members required by the advised
        /// event interfaces; they take no action.
        /// </summary>
        public void AfterActiveDocumentChange(object theDocument)
        {
        }

        /// <summary>
        /// Returns null for a null document or controller, or when there are no pages. The first
        /// pass matches on document identity. If several pages match, LastOrDefault picks the one
        /// enumerated last.
        /// </summary>
        EdgeBarPage GetEdgeBarPage(EdgeBarController controller, SolidEdge.Framework.Interop.SolidEdgeDocument doc)
        {
            EdgeBarPage result = null;

            try
            {
                if (doc == null || controller == null)
                    return null;
                if (controller.EdgeBarPages == null)
                    return null;
                if (controller.EdgeBarPages.Count() == 0)
                    return null;

                result = controller.EdgeBarPages.Where(x => (x.Document.Equals(doc))).LastOrDefault();

                //try to find the page by full name, because sometimes Document.Equals is not valid
                if (result == null)
                {
                    var docName = doc.FullName;
                    result = controller.EdgeBarPages.Where(x =>
                    {
                        try
                        {
                            if (x.Document.FullName == docName)
                                return true;
                        }
                        catch { }
                        return false;
                    }).LastOrDefault();
                }
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("GetEdgeBarPage", ex);
            }

            return result;
        }

        /// <summary>
        /// Returns null when there is no application, no active document, or an active document
        /// that does not cast to SolidEdgeDocument.
        /// </summary>
        private SolidEdge.Framework.Interop.SolidEdgeDocument GetActiveDocument()
        {
            SolidEdge.Framework.Interop.SolidEdgeDocument result = null;

            if (Application != null && Application.ActiveDocument != null)
                result = Application?.ActiveDocument as SolidEdge.Framework.Interop.SolidEdgeDocument;

            return result;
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

        public void BeforeDocumentSave(object theDocument)
        {
            SolidEdgeAddIn.LogDebug("*** BeforeDocumentSave", 2);

            try
            {
                //when a new document is just opened, Application is null
                //when we are closing, Applicaiton is null, checking .Visible prevents those bad occasions
                if (Application == null || Application.Visible == false)
                    return;

                var doc = theDocument as SolidEdge.Framework.Interop.SolidEdgeDocument;
                if (doc == null)
                    return;

                // Uses the shared controller, so a document saved before any assembly page exists,
                // or one without a page, is ignored.
                var page = GetEdgeBarPage(_edgeBarController, doc);
                if (page == null)
                    return;

                // A direct cast: a page holding another control type throws InvalidCastException
                // here, which the catch logs.
                var ctrl = (MyEdgeBarControl)page.Control;
                if (ctrl == null)
                    return;

                ctrl.OnBeforeDocumentSaveEvent(doc);
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("BeforeDocumentSave", ex);
            }
        }

        public void BeforeEnvironmentDeactivate(object theEnvironment)
        {
        }

        /// <summary>
        /// Gives back the license held through the license manager before the host quits.
        /// </summary>
        public void BeforeQuit()
        {
            SolidEdgeAddIn.LogDebug("*** BeforeQuit", 2);
            GardeFen.Managers.AILicenseManager.DisposeGardeFenLicense();
        }

        public void BeforeWindowDeactivate(object theWindow)
        {
        }

        /// <summary>
        /// Acts only on the add-in's own command. It brings the active document's page to the front
        /// by passing the page's window handle to the shared controller. With no page, nothing
        /// happens.
        /// </summary>
        public void OnCommand(int CommandID, ShortCutMenuContextConstants Context, DocumentTypeConstants ActiveDocumentType, object pActiveDocument, object pActiveWindow, object pActiveSelectSet)
        {
            try
            {
                if (CommandID == Const.COMMAND_DESIGN_CONFIG)
                {
                    if (pActiveDocument != null)
                    {
                        var activeDoc = pActiveDocument as SolidEdge.Framework.Interop.SolidEdgeDocument;
                        var theBar = GetEdgeBarPage(_edgeBarController, activeDoc);
                        if (theBar != null)
                        {
                            var theHwnd = theBar.Handle;
                            _edgeBarController.SetActivePage(activeDoc, theHwnd);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("OnCommand", ex);
            }
        }

        public void OnCommandHelp(int hFrameWnd, int HelpCommandID, int CommandID)
        {
            // Help requests are only logged.
            SystemUtil.Debug("OnCommandHelp");
        }

        /// <summary>
        /// Flags start at zero, with no enable bit, and gain seCmdActive_Enabled only when the
        /// add-in is available. For other command ids CommandFlags is left untouched, and
        /// MenuItemText is always null.
        /// </summary>
        public void OnCommandUpdateUI(int CommandID, ShortCutMenuContextConstants Context, DocumentTypeConstants ActiveDocumentType, object pActiveDocument, object pActiveWindow, object pActiveSelectSet, ref int CommandFlags, out string MenuItemText, ref int BitmapID)
        {
            MenuItemText = null;

            try
            {
                if (CommandID == Const.COMMAND_DESIGN_CONFIG)
                {
                    SolidEdge.Constant.Interop.SECommandActivation flags = 0;
                    if (IsAddinAvailable())
                    {
                        flags |= SolidEdge.Constant.Interop.SECommandActivation.seCmdActive_Enabled;
                    }
                    CommandFlags = (int)flags;
                }
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("OnCommandUpdateUI", ex);
            }
        }

        /// <summary>
        /// HelpURL is always returned null. Help is instead shown by the control's own OnHelp when
        /// the active document has a page.
        /// </summary>
        public void OnCommandOnLineHelp(int HelpCommandID, int CommandID, out string HelpURL)
        {
            HelpURL = null;

            try
            {
                if (CommandID == Const.COMMAND_DESIGN_CONFIG)
                {
                    var activeDoc = GetActiveDocument();
                    if (activeDoc == null)
                        return;

                    var theBar = GetEdgeBarPage(_edgeBarController, activeDoc);
                    if (theBar != null)
                    {
                        var ctrl = (MyEdgeBarControl)theBar.Control;
                        ctrl.OnHelp();
                    }
                }
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("OnCommandOnLineHelp", ex);
            }
        }

        public void WindowProc(int hWnd, int nMsg, int wParam, int lParam)
        {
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

        /// <summary>
        /// From here through PDM_OnFileOpenUI, and in SEEC_IsPreCPDEventSupported, each method
        /// throws a COMException carrying E_NOTIMPL instead of returning file names or flags.
        /// </summary>
        public void OnCreateInPlacePartUI(out string Filename, out string AppendToTitle, out string Template)
        {
            throw new COMException("Not implemented.", E_NOTIMPL);
        }

        public void OnFileNewUI(out string Filename, out string AppendToTitle)
        {
            throw new COMException("Not implemented.", E_NOTIMPL);
        }

        public void OnFileOpenUI(out string Filename, out string AppendToTitle)
        {
            throw new COMException("Not implemented.", E_NOTIMPL);
        }

        public void OnFileSaveAsImageUI(out string Filename, out string AppendToTitle, ref int Width, ref int Height, ref SeImageQualityType ImageQuality)
        {
            throw new COMException("Not implemented.", E_NOTIMPL);
        }

        public void OnFileSaveAsUI(out string Filename, out string AppendToTitle)
        {
            throw new COMException("Not implemented.", E_NOTIMPL);
        }

        public void OnPlacePartUI(out string Filename, out string AppendToTitle)
        {
            throw new COMException("Not implemented.", E_NOTIMPL);
        }

        public void OnNewFileUI(DocumentTypeConstants DocumentType, out string Filename, out string AppendToTitle)
        {
            throw new COMException("Not implemented.", E_NOTIMPL);
        }

        public void PDM_OnFileOpenUI(out string bstrFilename)
        {
            throw new COMException("Not implemented.", E_NOTIMPL);
        }

        public void SEEC_BeforeCPDDisplay(object pCPDInitializer, eCPDMode eCPDMode)
        {
        }

        public void SEEC_IsPreCPDEventSupported(out bool pvbPreCPDEventSupported)
        {
            throw new COMException("Not implemented.", E_NOTIMPL);
        }

        /// <summary>
        /// Always returns two empty arrays. The context switch has no effect, so no shortcut menu
        /// entries are added for any context.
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
            }
        }

        /// <summary>
        /// When the license manager reports a local license change, the event is ignored entirely.
        /// Otherwise only the two design-config feature names are forwarded: check-in goes to
        /// CheckInLicense and checkout to CheckOutLicense on the shared edge bar controller. Other
        /// features and other event contexts are ignored.
        /// </summary>
        public void OnApplicationLicense(ApplicationLicenseEvent Context, string FeatureName)
        {
            if (GardeFen.Managers.AILicenseManager.LicenseLocallyChanged)
                return;

            SolidEdgeAddIn.LogDebug($"*** OnApplicationLicense: {FeatureName}", 2);

            switch (Context)
            {
                case ApplicationLicenseEvent.ApplicationLicenseCheckin:

                    if (FeatureName == "sedesignconfigstd" || FeatureName == "sedesignconfigadv")
                    {
                        _edgeBarController.CheckInLicense(FeatureName);
                    }

                    break;
                case ApplicationLicenseEvent.ApplicationLicenseCheckout:

                    if (FeatureName == "sedesignconfigstd" || FeatureName == "sedesignconfigadv")
                    {
                        _edgeBarController.CheckOutLicense(FeatureName);
                    }

                    break;
            }
        }

        #region IDesignConfigApi

        /// <summary>
        /// Backs every API call. If the active document has a page, its control is re-initialized
        /// from that page. Otherwise a new, unshown control is initialized from the document, so
        /// API callers still get an answer when the panel was never opened. The document passed to
        /// InitByDoc is null when there is no active document.
        /// </summary>
        private MyEdgeBarControl GetEdgeBarControlFromActiveDocument()
        {
            MyEdgeBarControl control = null;
            var doc = GetActiveDocument();
            var page = GetEdgeBarPage(_edgeBarController, doc);
            if (page != null)
            {
                control = (MyEdgeBarControl)page.Control;
                control.InitByPage();
            }
            else
            {
                control = new MyEdgeBarControl();
                control.InitByDoc(doc);
            }
            return control;
        }

        /// <summary>
        /// Disposes once and nulls the field, so a second call does nothing.
        /// </summary>
        private void DisposeRunnerState()
        {
            if (_RunnerState != null)
            {
                _RunnerState.Dispose();
                _RunnerState = null;
            }
        }

        /// <summary>
        /// When fail, check last execution fail , throw exception
        /// </summary>
        public string GetActiveDataModelJson()
        {
            MyEdgeBarControl myControl = GetEdgeBarControlFromActiveDocument();
            if (myControl == null)
                throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");

            // The JSON text comes entirely from the control resolved above.
            return myControl.GetDataModelAsJson();
        }

        /// <summary>
        /// When fail, check last execution fail , throw exception
        /// </summary>
        public string GetActiveInputsJson()
        {
            MyEdgeBarControl myControl = GetEdgeBarControlFromActiveDocument();
            if (myControl == null)
                throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");

            // Same resolution as GetActiveDataModelJson; only the control method called differs.
            return myControl.GetDataInputsAsJson();
        }

        /// <summary>
        /// Returns the license tier from active assembly
        /// The VBA style 1 based OK
        /// </summary>
        public int GetActiveLicense()
        {
            // The parameterless form always escalates.
            return GetActiveLicense(true);
        }

        /// <summary>
        /// Returns the license tier from active assembly
        /// The VBA style 1 based OK
        /// Will escalate a BLOCK to STANDARD if the license is available
        /// </summary>
        public int GetActiveLicense(bool Escalate)
        {
            MyEdgeBarControl myControl = GetEdgeBarControlFromActiveDocument();
            if (myControl == null)
                throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");

            // With Escalate false, the tier is read as it stands. With true, EscalateLicense runs
            // first, so the returned tier reflects any change it made.
            if (Escalate)
                myControl.EscalateLicense();

            return myControl.TierLevel1Based;
        }

        /// <summary>
        /// Returns the version of the DesignConfigAddin
        /// </summary>
        public string GetDesignConfigVersion()
        {
            var assembly = Assembly.GetExecutingAssembly();
            var version = assembly.GetName().Version;
            return version.ToString();
        }

        /// <summary>
        /// When fail, check last execution fail , throw exception
        /// </summary>
        public string[] GetInputFields(bool RequiredOnly)
        {
            MyEdgeBarControl myControl = GetEdgeBarControlFromActiveDocument();
            if (myControl == null)
                throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");

            // With RequiredOnly true the control is asked for required fields only; what counts as
            // required is decided inside the control.
            return myControl.GetInputFields(RequiredOnly);
        }

        /// <summary>
        /// When fail, check last execution fail , throw exception
        /// </summary>
        public string GetActiveBomJson(string Options)
        {
            MyEdgeBarControl myControl = GetEdgeBarControlFromActiveDocument();
            if (myControl == null)
                throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");

            return myControl.GetBomAsJson(Options);
        }

        /// <summary>
        /// When fail, check last execution fail , throw exception
        /// </summary>
        public string GetActiveFile()
        {
            MyEdgeBarControl myControl = GetEdgeBarControlFromActiveDocument();
            if (myControl == null)
                throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");

            // Returns the full path of the control's assembly document, not just its name as used
            // in RunnerState.File.
            return myControl.AsmDoc.FullName;
        }

        /// <summary>
        /// Starts the execute rules. This is asynchronous method. After you call this, you can check the status with the methods below.
        /// Those Inputs, which are not filled in with a correct value, will be substituted from last incremental configuration. If these
        /// Inputs also failed the validation, the run will just fail.
        /// </summary>
        /// <param name="InputsAsJson">For example, {"width":"10cm","height":"2 inches","quantity":3}</param>
        /// <param name="Options">Do not know yet, not used</param>
        public bool StartExecuteRulesJson(string InputsAsJson, string Options)
        {
            // Json.NET turns a JSON object into a Hashtable of string keys and primitive values.
            // In the documented example, "quantity":3 becomes an integer value, which later
            // becomes "3" through Convert.ToString and ToString.
            var inputs = JsonConvert.DeserializeObject<Hashtable>(InputsAsJson);
            return StartExecuteRules(inputs, Options);
        }

        /// <summary>
        /// Starts the execute rules. This is asynchronous method. After you call this, you can check the status with the methods below.
        /// Those Inputs, which are not filled in with a correct value, will be substituted from last incremental configuration. If these
        /// Inputs also failed the validation, the run will just fail.
        /// </summary>
        public bool StartExecuteRules(Hashtable Inputs, string Options)
        {
            // The steps run in order: resolve the control, check data and models, compile, fill in
            // defaults, validate, then start the runner. Every check that fails stores a message
            // prefixed with "(file)" in LastError and returns false. Only an exception recorded by
            // the runner is thrown.
            MyEdgeBarControl edgeBarControl = GetEdgeBarControlFromActiveDocument();
            if (edgeBarControl == null)
                throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");

            // Waits up to 5000 ms for the panel's web page to settle; the run goes ahead even if
            // the page is still busy.
            edgeBarControl.WaitForWebPageIdle(5000);

            // A new state replaces the old one on every call, so the status getters only reflect
            // the latest attempt. File is the document's Name.
            _RunnerState = new RunnerState();
            _RunnerState.File = edgeBarControl.AsmDoc.Name;

            if (!edgeBarControl.HasDesignConfigData)
            {
                _RunnerState.LastError = $"({_RunnerState.File}) This assembly has no DesignConfig active data.";
                return false;
            }

            // Breakpoints are cleared from the data model before anything else touches it.
            DataModelExt.RemoveAllBreakpoints(edgeBarControl.Data);

            // An assembly with data but zero input fields fails here, before any model is checked.
            if (edgeBarControl.Data.Inputs.Count == 0)
            {
                _RunnerState.LastError = $"({_RunnerState.File}) This assembly has DesignConfig active data with missing input fields.";
                return false;
            }

            // Each model's file is first resolved against the assembly's path, and only then
            // checked. One missing or sick model fails the whole run. Drafts go through the same
            // two steps below.
            edgeBarControl.Data.Models.Values.ToList().ForEach(mdl => DataModelExt.CheckAndResolveFile(mdl, edgeBarControl.AsmPath));
            bool anyFailedOrMissing = edgeBarControl.Data.Models.Values.ToList().Any(mdl => mdl.IsFileMissing || mdl.IsSick);
            if (anyFailedOrMissing)
            {
                _RunnerState.LastError = $"({_RunnerState.File}) This assembly has one or more failing or missing models, please inspect with SEDC Addin.";
                return false;
            }

            edgeBarControl.Data.DraftModels.ToList().ForEach(mdl => DataModelExt.CheckAndResolveFile(mdl, edgeBarControl.AsmPath));
            var anyDraftFailed = edgeBarControl.Data.DraftModels.ToList().Any(mdl => mdl.IsFileMissing || mdl.IsSick);
            if (anyDraftFailed)
            {
                _RunnerState.LastError = $"({_RunnerState.File}) This assembly has one or more failing or missing drafts, please inspect with SEDC Addin.";
                return false;
            }

            // The dummy browser forwards progress reports to the new state's UpdateProgress, which
            // is what GetProgressInfo later reads.
            WebBrowserProxyDummy.ProgressDelegate del = new WebBrowserProxyDummy.ProgressDelegate(_RunnerState.UpdateProgress);
            WebBrowserProxyDummy dummyWb = new WebBrowserProxyDummy(del);

            var compiler = edgeBarControl.Compiler;
            var compilerResult = CompilerResult.Ok();
            // The model is compiled for input first; ComputeInitialValuesAsString depends on it.
            // Each failure records the name of the step that failed.
            compilerResult = compiler.CompileDataModelForInput();
            if (compilerResult.Failed)
            {
                _RunnerState.LastError = $"({_RunnerState.File}) CompileDataModelForInput: {compilerResult.ToString()}";
                return false;
            }

            Dictionary<string, string> defaultInitialValues;
            compilerResult = compiler.ComputeInitialValuesAsString(out defaultInitialValues);
            if (compilerResult.Failed)
            {
                _RunnerState.LastError = $"({_RunnerState.File}) ComputeInitialValuesAsString: {compilerResult.ToString()}";
                return false;
            }

            //this fills in the empty or null inputs with last input assembly values
            defaultInitialValues.Where(kvp => !string.IsNullOrEmpty(kvp.Value)).ToList().ForEach(kvp => 
            {
                // Only defaults with a value are applied, and a non-empty caller value is never
                // overwritten. For example, defaults {width:"10cm", height:"", depth:"5"} with
                // Inputs {width:""} leave Inputs as {width:"10cm", depth:"5"}: height is skipped
                // and depth is added. The caller's Hashtable is changed in place.
                string inputName = kvp.Key;
                string inputValue = kvp.Value;
                if (Inputs.ContainsKey(inputName))
                {
                    string inputVal = Convert.ToString(Inputs[inputName]);
                    if (string.IsNullOrEmpty(inputVal) && !string.IsNullOrEmpty(inputValue))
                    {
                        Inputs[inputName] = inputValue;
                    }
                }
                else
                {
                    //input field is not in the Inputs collection: Most probably the Input Field definition is
                    //missing in the STAR, or the Last Incremental State configuration is missing from the assembly,
                    Inputs.Add(inputName, inputValue);
                }
            });

            bool anyFailed;
            // A compiler failure and a validation failure are reported with different messages.
            // anyFailed is true when at least one input value did not pass validation.
            compilerResult = edgeBarControl.Compiler.SetInputValuesAndValidate(Inputs, out anyFailed);
            if (compilerResult.Failed)
            {
                _RunnerState.LastError = $"({_RunnerState.File}) SetInputValuesAndValidate: {compilerResult.ToString()}";
                return false;
            }

            if (anyFailed)
            {
                _RunnerState.LastError = $"({_RunnerState.File}) Validation failed, cannot execute rules";
                return false;
            }

            // Each run gets a fresh log. The runner is stored in the state before it starts, so
            // StopExecuteRules and GetLastLogResult can reach it at once. GoConfigure starts the
            // run on the runner's own thread.
            _RunnerState.ActiveLog = new GardeFen.Managers.LogManager();
            var exRunner = new ExpressRunner(edgeBarControl, _RunnerState.ActiveLog, dummyWb);
            _RunnerState.Runner = exRunner;
            exRunner.GoConfigure(false, true);
            
            // Waits at most 500 ms. A run that aborts or fails within that time is caught by the
            // check below, while a longer run keeps going in the background and this method
            // returns true.
            exRunner.RunnerThread.Join(500);
            
            if (exRunner.IsAbortOrFail)
            {
                if (exRunner.LastException != null)
                {
                    // An exception recorded by the runner is thrown to the COM caller. A failure
                    // without an exception only sets LastError.
                    throw exRunner.LastException;
                }
                else
                {
                    _RunnerState.LastError = $"({_RunnerState.File}) Runner internally aborted or failed.";
                    return false;
                }
            }

            //remember the input values - for first time configuration
            edgeBarControl.Compiler.LastCommittedValues = new Dictionary<string, string>();
            foreach (string inputName in Inputs.Keys)
            {
                var inputValueObj = Inputs[inputName];
                if (inputValueObj == null)
                    continue;

                var inputValue = inputValueObj.ToString();
                if (string.IsNullOrEmpty(inputValue))
                    continue;

                if (inputValue == "0") //first time configuration requires that all inputs are empty !
                    continue;

                edgeBarControl.Compiler.LastCommittedValues.Add(inputName, inputValue);
            }

            return true;
        }

       /// <summary>
       /// A static form of StartExecuteRules that works on a caller-supplied control and
       /// RunnerState and does not touch this object's _RunnerState. Error texts have no file
       /// prefix, and there is no check for zero input fields. A runner that fails without an
       /// exception returns false without setting LastError.
       /// </summary>
       public static bool StartExecuteRulesEx(MyEdgeBarControl edgeBarControl, RunnerState runnerState, Hashtable Inputs, string Options)
        {
            edgeBarControl.WaitForWebPageIdle(5000);


            if (!edgeBarControl.HasDesignConfigData)
            {
                runnerState.LastError = "This assembly has no DesignConfig active data.";
                return false;
            }

            string tag_IGNORESICKMODELS = Actions.CallSubConfigAction.Tag_IGNORESICKMODELS;
            // A substring test, so the tag may appear anywhere in Options among other text. When
            // present, missing or sick models and drafts no longer fail the run.
            bool IGNORESICKMODELS = !string.IsNullOrEmpty(Options) && Options.Contains(tag_IGNORESICKMODELS);

            DataModelExt.RemoveAllBreakpoints(edgeBarControl.Data);

            edgeBarControl.Data.Models.Values.ToList().ForEach(mdl => DataModelExt.CheckAndResolveFile(mdl, edgeBarControl.AsmPath));
            bool anyFailedOrMissing = edgeBarControl.Data.Models.Values.ToList().Any(mdl => (mdl.IsFileMissing || mdl.IsSick) );
            if ((anyFailedOrMissing) && (IGNORESICKMODELS == false))
            {
                runnerState.LastError = "This assembly has one or more failing or missing models, please inspect with SEDC Addin.";
                return false;
            }

            edgeBarControl.Data.DraftModels.ToList().ForEach(mdl => DataModelExt.CheckAndResolveFile(mdl, edgeBarControl.AsmPath));
            var anyDraftFailed = edgeBarControl.Data.DraftModels.ToList().Any(mdl => mdl.IsFileMissing || mdl.IsSick);
            if (anyDraftFailed && (IGNORESICKMODELS == false))
            {
                runnerState.LastError = "This assembly has one or more failing or missing drafts, please inspect with SEDC Addin.";
                return false;
            }

            // Progress goes to the supplied runnerState, so the caller must read progress from
            // that object, not from GetProgressInfo.
            WebBrowserProxyDummy.ProgressDelegate del = new WebBrowserProxyDummy.ProgressDelegate(runnerState.UpdateProgress);
            WebBrowserProxyDummy dummyWb = new WebBrowserProxyDummy(del);

            var compiler = edgeBarControl.Compiler;
            var compilerResult = CompilerResult.Ok();
            compilerResult = compiler.CompileDataModelForInput();
            if (compilerResult.Failed)
            {
                runnerState.LastError = compilerResult.ToString();
                return false;
            }

            Dictionary<string, string> defaultInitialValues;
            compilerResult = compiler.ComputeInitialValuesAsString(out defaultInitialValues);
            if (compilerResult.Failed)
            {
                runnerState.LastError = compilerResult.ToString();
                return false;
            }
 
            //this fills in the empty or null inputs with last input assembly values
            defaultInitialValues.Where(kvp => !string.IsNullOrEmpty(kvp.Value)).ToList().ForEach(kvp =>
            {
                string inputName = kvp.Key;
                string inputValue = kvp.Value;
                if (Inputs.ContainsKey(inputName))
                {
                    string inputVal = Convert.ToString(Inputs[inputName]);
                    if (string.IsNullOrEmpty(inputVal) && !string.IsNullOrEmpty(inputValue))
                    {
                        Inputs[inputName] = inputValue;
                    }
                }
                else
                {
                    //input field is not in the Inputs collection: Most probably the Input Field definition is
                    //missing in the STAR, or the Last Incremental State configuration is missing from the assembly,
                    Inputs.Add(inputName, inputValue);
                }
            });
        
            bool anyFailed;
            compilerResult = edgeBarControl.Compiler.SetInputValuesAndValidate(Inputs, out anyFailed);
            if (compilerResult.Failed)
            {
                runnerState.LastError = compilerResult.ToString();
                return false;
            }

            if (anyFailed)
            {
                runnerState.LastError = "Validation failed, cannot execute rules";
                return false;
            }

            runnerState.ActiveLog = new GardeFen.Managers.LogManager();
            var exRunner = new ExpressRunner(edgeBarControl, runnerState.ActiveLog, dummyWb);
            runnerState.Runner = exRunner;
            exRunner.GoConfigure(false, true);

            // The same 500 ms wait as the instance method; a longer run continues after this
            // method returns true.
            exRunner.RunnerThread.Join(500);

            if (exRunner.IsAbortOrFail)
            {
                if (exRunner.LastException != null)
                {
                    throw exRunner.LastException;
                }
                else
                { 
                    return false;
                }
            }


       

            //remember the input values - for first time configuration
            edgeBarControl.Compiler.LastCommittedValues = new Dictionary<string, string>();
            // Skips the same null, empty and "0" values as the instance method when rebuilding
            // LastCommittedValues.
            foreach (string inputName in Inputs.Keys)
             {
                    var inputValueObj = Inputs[inputName];
                    if (inputValueObj == null)
                        continue;

                    var inputValue = inputValueObj.ToString();
                    if (string.IsNullOrEmpty(inputValue))
                        continue;

                    if (inputValue == "0") //first time configuration requires that all inputs are empty !
                        continue;

                    edgeBarControl.Compiler.LastCommittedValues.Add(inputName, inputValue);
             }


            return true;
        }


        public string GetExecuteRulesStateJson()
        {
            // The whole shared state of the latest run is written out as indented JSON with
            // Json.NET.
            var settings = new JsonSerializerSettings()
            {
                Formatting = Formatting.Indented
            };

            var result = JsonConvert.SerializeObject(_RunnerState, settings);
            return result;
        }

        public string GetProgressInfo()
        {
            // Builds "percentage% - caption" with the bold tags removed. For example, Percentage
            // 40 and Caption "<b>Placing</b> parts" give "40% - Placing parts". A null caption
            // gives "40% - ", because concatenation treats null as empty.
            var percentageStr = _RunnerState.Progress.Percentage.ToString();
            var captionStr = _RunnerState.Progress.Caption?.Replace("<b>","").Replace("</b>","");
            var retStr = percentageStr + "% - " + captionStr;
 
           
            return retStr;
        }


        /// <summary>
        /// Sets the STOP command to the runner, so runner will abort.
        /// </summary>
        public bool StopExecuteRules()
        {
            // Sends STOP to the runner of the latest StartExecuteRules call and returns true
            // without waiting. The runner ends the run itself.
            _RunnerState.Runner.SetCommand("STOP");
            return true;
        }

        /// <summary>
        /// Gets the last log result.
        /// </summary>
        public string GetLastLogResult()
        {
            // Returns the log of the latest run, with a timestamp on each entry.
            string result = _RunnerState.ActiveLog.ToStringWithTimestamps();
            return result;
        }

        public bool IsExecuteRulesRunning()
        {
            // True only while the latest state reports running. Because of the 500 ms wait in the
            // start method, this may still be true after StartExecuteRules has returned.
            bool result = _RunnerState.State == RunnerState.ERunnerState.running;
            return result;
        }

        public bool IsDesignConfigBusy()
        {
            MyEdgeBarControl myControl = GetEdgeBarControlFromActiveDocument();
            if (myControl == null)
                throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");

            // Reports whether the resolved control's web page is still rendering;
            // StartExecuteRules waits on the same condition for up to 5000 ms.
            return myControl.IsWebPageRendering;
        }

        /// <summary>
        /// Unlike the other getters, this returns false instead of throwing when the control or its
        /// data is null, or when the data model is empty.
        /// </summary>
        public bool DesignConfigDataExists()
        {
            MyEdgeBarControl myControl = GetEdgeBarControlFromActiveDocument();
            if (myControl == null)
                return false;
            if (myControl.Data == null) 
                return false;
            if (DataModelExt.IsEmpty(myControl.Data)) 
                return false;

            return true;
        }

        public string GetLastErrorMessage()
        {
            // Holds the message set by the latest StartExecuteRules failure; a new call replaces
            // the state and the message with it.
            return _RunnerState.LastError;
        }

        public bool IsLastExecutionFailed()
        {
            // True only when the latest state reports failed. Early check failures in
            // StartExecuteRules only set LastError, so they do not necessarily show up here.
            return _RunnerState.State == RunnerState.ERunnerState.failed;
        }

        public bool PackAndGo(string Target, string Options)
        {
            MyEdgeBarControl myControl = GetEdgeBarControlFromActiveDocument();
            if (myControl == null)
                throw new ApplicationException("Cannot retrieve EdgeBarControl for active document.");

            // Target and Options are passed unchanged to the control, which does the packing and
            // returns its result.
            return myControl.PackAndGo(Target, Options);
        }
        #endregion


    }
}

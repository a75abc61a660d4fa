/*
 * Copies the material assets of an Inventor .adsklib library into a Solid Edge .mtl library, run
 * either from the command line with the library path as argument or, with no arguments, from this
 * dialog. Main stops with a message while an Inventor or Solid Edge process runs. Otherwise
 * INVMaterialDataMigartionToSE starts Inventor, writes each material with its physical values into
 * a temporary XML file, has Solid Edge create an empty library and import that file, and quits the
 * instances it started. The steps share static fields: the two application objects, the input and
 * output paths, Status and the run flags. The dialog keeps its last paths in user settings.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using VistaStyleFolderBrowser;
using INVmat2SEMat.Properties;

namespace INVmat2SEMat
{
    partial class INVMATtoMtlConversion : Form
    {
        /// <summary>
        /// Returns the handle of the console window this process is attached to; Main hides that
        /// window in dialog mode.
        /// </summary>
        [DllImport("kernel32.dll")]
        static extern IntPtr GetConsoleWindow();
        [DllImport("user32.dll")]
        static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);
        /// <summary>
        /// Show command passed to ShowWindow to hide the console window.
        /// </summary>
        private const int SW_HIDE = 0;

        /// <summary>
        /// Solid Edge instance shared by every step; startSE sets it and quitUtility closes it, so
        /// it must be non-null wherever quitUtility is called.
        /// </summary>
        public static SolidEdge.Framework.Interop.Application application = null;
        /// <summary>
        /// True only while this program holds a Solid Edge instance it started itself, so cleanup
        /// quits it; an instance fetched with GetActiveObject does not set it.
        /// </summary>
        public static bool isSEStarted = false;
        /// <summary>
        /// Set by startInventor once its new instance has an open document; cleanup checks it
        /// before calling StopInventor.
        /// </summary>
        public static bool isINVStarted = false;
        /// <summary>
        /// Input .adsklib path, taken from the command-line argument or from the dialog's text box
        /// when Run is clicked.
        /// </summary>
        private static string InvFilePath = "";
        /// <summary>
        /// Holds the chosen output folder until createMaterialLib turns it into the full .mtl file
        /// path; an empty value there means Solid Edge's own materials folder.
        /// </summary>
        public static string mtlFilePath = "";
        /// <summary>
        /// Dialog paths captured when Run is clicked and saved by SetPathForCurrentRun, so the next
        /// dialog session starts with them.
        /// </summary>
        private static string _strTxtFrmUI_SE = "";
        private static string _strTxtFrmUI_INV = "";
        /// <summary>
        /// True when no arguments were given; decides whether errors and prompts also appear as
        /// message boxes and whether console key waits are skipped.
        /// </summary>
        private static bool bIsUIApplication = false;
        /// <summary>
        /// Set when the user declines to overwrite an existing library;
        /// INVMaterialDataMigartionToSE then skips the import and still reports success.
        /// </summary>
        private static bool bNoOverwrite = false;
        /// <summary>
        /// Number of material assets in the opened library, shown in the completion message.
        /// </summary>
        private static int nTotalNumberOfMaterialsMigrated = 0;
        /// <summary>
        /// Filled from the Solid Edge instance's RegistryPath by GetOutputDirFromSEMaterialPath.
        /// </summary>
        private static string _strSERegistryPath = "";

        /// <summary>
        /// Temporary XML file that carries the materials from the Inventor step to the Solid Edge
        /// import; GetTempPath ends with a separator, so plain concatenation gives a valid path.
        /// </summary>
        private static string xmlOriginalFilePath = Path.GetTempPath() + "MaterialTableFile.xml";
        /// <summary>
        /// Inventor instance started by startInventor and read by readSLDMATtoXml; StopInventor
        /// needs it to be set.
        /// </summary>
        private static Inventor.Application _invApp;

        /// <summary>
        /// Sets the Win32 UI language of the calling thread from a language id; Main passes the low
        /// 16 bits of the culture's LCID.
        /// </summary>
        [DllImport("Kernel32.dll", CharSet = CharSet.Auto)]
        private static extern ushort SetThreadUILanguage(ushort LangId);

        public INVMATtoMtlConversion()
        {
            InitializeComponent();
            // FilterIndex is 1-based, so the first entry of the filter string loaded below is
            // preselected.
            INVOpenFileDialogBox.FilterIndex = 1;
            INVOpenFileDialogBox.Filter = Resource1.INVFileDialogFilter;
        }
        /// <summary>
        /// AssemblyResolve handler that loads localized resources from
        /// resdlls\&lt;culture&gt;\&lt;exe&gt;.resources.dll beside the executable. Requests for
        /// any other assembly get null, so the runtime handles them as it would without this
        /// handler.
        /// </summary>
        static System.Reflection.Assembly ResolveAssembly(object sender, ResolveEventArgs args)
        {
            string exeAssemblyName = Path.GetFileNameWithoutExtension(Application.ExecutablePath);
            AssemblyName resourceName = new AssemblyName(args.Name);
            // Matching is by simple name only and ignores case; for INVmat2SEMat.exe only
            // INVmat2SEMat.resources is handled here.
            if (!resourceName.Name.Equals(exeAssemblyName + ".resources", StringComparison.OrdinalIgnoreCase))
            {
                return null;
            }

            string baseDirectory = Path.GetDirectoryName(Application.ExecutablePath);
            string resourceFileName =
                   Path.GetFileName(Path.ChangeExtension(Application.ExecutablePath, ".resources.dll"));
            string culture = null;
            string path = null;

            // First, try to find a satellite assembly with the resources that exactly
            // matches the current culture settings.
            culture = resourceName.CultureInfo.LCID.ToString("x4");
            // The culture folder is the LCID in four lowercase hex digits; en-US, LCID 1033, looks
            // in resdlls\0409.
            path = Path.Combine(baseDirectory, "resdlls", culture, resourceFileName);
            try
            {
                // LoadFrom throws when the file is missing; the catch then lets the code fall
                // through to the parent culture.
                return System.Reflection.Assembly.LoadFrom(path);
            }
            catch (Exception e)
            {
                string ls_message = e.Message;
            }

            // If that failed, try to find a satellite assembly with the resources
            // that matches the parent culture (e.g. "en" if the current culture's
            // name is "en-US"). If this fails, no satellite assembly gets returned.
            culture = resourceName.CultureInfo.Parent.LCID.ToString("x4");
            // The parent culture's LCID is used the same way; for en-US the parent is en, LCID 9,
            // so the folder is resdlls\0009.
            path = Path.Combine(baseDirectory, "resdlls", culture, resourceFileName);
            try
            {
                return System.Reflection.Assembly.LoadFrom(path);
            }
            catch (Exception)
            {
            }
            // Returning null lets the resource manager fall back to the resources built into the
            // main assembly.
            return null;
        }

        /// <summary>
        /// Entry point: registers resource resolution, checks that neither application is running,
        /// then runs either the dialog or the command-line migration and reports the final Status.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {

            // Registered before the form is built, because building it is what first requests the
            // localized resources.
            AppDomain.CurrentDomain.AssemblyResolve += ResolveAssembly;
            // The console window and the thread UI language are Windows calls (kernel32/user32).
            bool bIsWindows = Environment.OSVersion.Platform == PlatformID.Win32NT;
            // Taken before the mode is known; IntPtr.Zero off Windows, where the handle is never
            // used.
            IntPtr _HideWindow = bIsWindows ? GetConsoleWindow() : IntPtr.Zero;
            int iCount = 0;

            // With no arguments the run is interactive, so errors found below also appear as
            // message boxes.
            if (args.Length == 0)
            {
                bIsUIApplication = true;
            }

            // Both checks come first so the combined case gets its own message; otherwise Status
            // holds the first of Solid Edge or Inventor found running.
            if (IsProcessRunning("Edge") == ErrorCode.SEProcExists && IsProcessRunning("Inventor") == ErrorCode.InvProcExists)
            {
                Status = ErrorCode.BothprocExists;
            }
            else
            {
                Status = IsProcessRunning("Edge");
                if (Status == ErrorCode.Success)
                {
                    Status = IsProcessRunning("Inventor");
                    if (Status == ErrorCode.Success)
                    {
                        bool bValidArgs = true;
                        while (iCount != args.Length)
                        {
                            // Every argument must contain the text .adsklib, matched
                            // case-sensitively; with several valid arguments the last one becomes
                            // InvFilePath, and the first invalid one stops the scan with
                            // InvalidArg.
                            if (args[iCount].Contains(".adsklib"))
                            {
                                InvFilePath = args[iCount];
                            }
                            else
                            {
                                Status = ErrorCode.InvalidArg;
                                bValidArgs = false;
                                break;
                            }
                            iCount++;
                        }

                        if (bValidArgs)
                        {
                            // No arguments here means dialog mode; with arguments the migration
                            // runs at once and writes to Solid Edge's materials folder, because
                            // mtlFilePath is still empty.
                            if (args.Length == 0)
                            {
                                string strLangCulture = System.Globalization.CultureInfo.CurrentCulture.Name;
                                // Sets the UI culture from the current regional culture so the
                                // satellite resources resolved above match the user's settings.
                                System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(strLangCulture);
                                // The Win32 thread UI language is set to match the .NET UI
                                // culture, so native dialogs use the same language.
                                // The console window is hidden only in dialog mode.
                                if (bIsWindows)
                                {
                                    SetThreadUILanguage((ushort)new System.Globalization.CultureInfo(strLangCulture, false).LCID);
                                    ShowWindow(_HideWindow, SW_HIDE);
                                }
                                bIsUIApplication = true;
                                // This blocks until the form closes. The dialog has done its
                                // work by then, so the program ends here; the call below only does
                                // the work in command-line mode.
                                System.Windows.Forms.Application.Run(new INVMATtoMtlConversion());
                                return;
                            }
                            INVMaterialDataMigartionToSE();
                        }
                    }
                }
            }
            // Reports whatever Status the process checks, the argument scan or the command-line
            // migration left; Success prints nothing.
            ShowErrorMessages(Status);
        }

        /// <summary>
        /// Runs the conversion in order: start Inventor, write the temporary XML, prepare the
        /// target library, import the XML. Each step runs only if the previous one returned
        /// Success, and the first failure code is the one reported. Instances started here are quit
        /// at the end whatever the outcome.
        /// </summary>
        public static void INVMaterialDataMigartionToSE()
        {

            try
            {

                // Inventor must be started first because readSLDMATtoXml reads the library through
                // _invApp.
                Status = startInventor();

                if (Status == ErrorCode.Success)
                {
                    Console.WriteLine("Please wait ...");
                    Status = readSLDMATtoXml(ref xmlOriginalFilePath);
                    if (Status == ErrorCode.Success)
                    {
                        // Starts Solid Edge and fixes mtlFilePath to the full .mtl path that
                        // writeMTLFile imports into.
                        Status = createMaterialLib();
                        if (Status == ErrorCode.Success)
                        {
                            // When the user declined to overwrite, the existing library is left as
                            // it is and the temporary XML is not imported.
                            if (!bNoOverwrite)
                            {
                                Status = writeMTLFile(ref xmlOriginalFilePath);
                                if (Status == ErrorCode.Success)
                                {
                                    // The temporary XML is removed only after a successful import;
                                    // otherwise it stays until basicXmlFormat overwrites it on the
                                    // next run.
                                    File.Delete(xmlOriginalFilePath);
                                }
                            }

                            if (Status == ErrorCode.Success)
                            {
                                Console.WriteLine("The material Library is successfully created in {0}", mtlFilePath);
                                if (bIsUIApplication)
                                {
                                    // The dialog paths are saved only after a successful run in
                                    // dialog mode.
                                    SetPathForCurrentRun();
                                    Cursor.Current = Cursors.Default;
                                    MessageBox.Show(Resource1.strINVMaterialMigrationComplete + nTotalNumberOfMaterialsMigrated.ToString(), Resource1.strINVTitle, MessageBoxButtons.OK);
                                    // Application.Exit asks the message loop to end but returns
                                    // here, so the status report and cleanup below still run.
                                    Application.Exit();
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                // An exception that no step handled itself replaces Status, so the code of the
                // step that failed is not kept.
                Status = ErrorCode.Exception;
            }

            ShowErrorMessages(Status);

            // Close SE
            if (isSEStarted == true)
            {
                // Cleanup uses the started flags, so only an instance this program started is quit
                // here.
                quitUtility();
                application = null;
                isSEStarted = false;

            }

            if (isINVStarted == true)
            {
                // StopInventor closes the documents before quitting; clearing the field and flag
                // afterwards keeps FormClosing from quitting the same instance again.
                StopInventor();
                _invApp = null;
                isINVStarted = false;
            }


        }

        /// <summary>
        /// Starts a new Inventor instance and opens a part document in it. It returns InvProcExists
        /// without starting anything if an Inventor process already exists, so this step only works
        /// with an instance it created itself.
        /// </summary>
        public static ErrorCode startInventor()
        {
            if (IsProcessRunning("Inventor") != ErrorCode.Success)
            {
                // In command-line mode the console waits for a key before the error is returned;
                // the dialog skips the wait.
                Console.WriteLine("\nEnter any key to exit.");
                if (!bIsUIApplication)
                {
                    Console.ReadKey();
                }
                return ErrorCode.InvProcExists;
            }
            try
            {
                // Created from the Inventor.Application ProgID through the same activation helper
                // used for Solid Edge.
                _invApp = Activator.CreateInstance(SolidEdgeHost.Activation.GetTypeFromProgID("Inventor.Application")) as Inventor.Application;

                //  To return a document, create a new parts document.
                _invApp.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, "", true);
                // Set only after the document was added; a failure before this point returns
                // InvAppLoadFail with the flag still false.
                isINVStarted = true;
            }
            catch (SystemException)
            {
                // Only SystemException is caught; COM failures arrive as COMException, which
                // derives from it.
                return ErrorCode.InvAppLoadFail;
            }

            return ErrorCode.Success;
        }

        /// <summary>
        /// Maps a status code to a console line and, in dialog mode, to a localized message box.
        /// Exception and InvalidArg go to the console only, and Success or any unlisted code shows
        /// nothing.
        /// </summary>
        public static void ShowErrorMessages(ErrorCode Error)
        {
            switch (Error)
            {
                case ErrorCode.Exception:
                    Console.WriteLine("Exception occured");
                    break;
                case ErrorCode.InvalidArg:
                    Console.WriteLine("Invalid Argument, please Provide valid Inventor material lib path");
                    break;
                case ErrorCode.InvAppLoadFail:
                    Console.WriteLine("Start Inventor process fail, please try again");
                    if (bIsUIApplication == true)
                    {
                        MessageBox.Show(Resource1.strInvFail, Resource1.strMessageTitle, MessageBoxButtons.OK);
                    }
                    break;
                case ErrorCode.INVLibLoadFail:
                    Console.WriteLine("Reading Inventor lib failed");
                    if (bIsUIApplication == true)
                    {
                        MessageBox.Show(Resource1.strInvLib, Resource1.strMessageTitle, MessageBoxButtons.OK);
                    }
                    break;
                case ErrorCode.SELibWriteFail:
                    Console.WriteLine("Writing material data to Solid Edge lib failed");
                    if (bIsUIApplication == true)
                    {
                        MessageBox.Show(Resource1.strSEWriteLibfail, Resource1.strMessageTitle, MessageBoxButtons.OK);
                    }
                    break;
                case ErrorCode.SELibCreateFail:
                    Console.WriteLine("Creating solid Edge lib fail");
                    if (bIsUIApplication == true)
                    {
                        MessageBox.Show(Resource1.strSELib, Resource1.strMessageTitle, MessageBoxButtons.OK);
                    }
                    break;
                case ErrorCode.SEAppLoadFail:
                    Console.WriteLine("Start Solid Edge process fail, please try again");
                    if (bIsUIApplication == true)
                    {
                        MessageBox.Show(Resource1.strSEProcessFail, Resource1.strMessageTitle, MessageBoxButtons.OK);
                    }
                    break;
                case ErrorCode.InvProcExists:
                    Console.WriteLine("Inventor application is running. Please close the application and start the process again.\nEnter any key to Exit");
                    if (bIsUIApplication == true)
                    {
                        MessageBox.Show(Resource1.strInvRunning, Resource1.strMessageTitle, MessageBoxButtons.OK);
                    }
                    break;
                case ErrorCode.SEProcExists:
                    Console.WriteLine("Solid Edge application is running. Please close the application and start the process again.\nEnter any key to Exit");
                    if (bIsUIApplication == true)
                    {
                        MessageBox.Show(Resource1.strSERunning, Resource1.strMessageTitle, MessageBoxButtons.OK);
                    }
                    break;
                case ErrorCode.SEMatFilePresent:
                    Console.WriteLine("The file '{0}' already exists! Provide a different name.", mtlFilePath);
                    if (bIsUIApplication == true)
                    {
                        MessageBox.Show(Resource1.strMatName + mtlFilePath, Resource1.strMessageTitle, MessageBoxButtons.OK);
                    }
                    // This case waits for a key in both modes.
                    Console.ReadKey();
                    break;
                case ErrorCode.BothprocExists:
                    Console.WriteLine("Inventor and Solid Edge, both applications are running. Please close the applications and try again.\nEnter any key to Exit");
                    if (bIsUIApplication == true)
                    {
                        MessageBox.Show(Resource1.strSEAndInvRunning, Resource1.strMessageTitle, MessageBoxButtons.OK);
                    }
                    break;
                default:
                    break;
            } 
        }

        /// <summary>
        /// Reports whether any process with exactly this name exists; GetProcessesByName takes the
        /// name without .exe. The code returned depends only on the name passed: InvProcExists for
        /// Inventor, SEProcExists for any other name, Success when none runs.
        /// </summary>
        public static ErrorCode IsProcessRunning(string sProcessName)
        {
            if (Process.GetProcessesByName(sProcessName).Length > 0)
            {
                if (sProcessName == "Inventor")
                {
                    return ErrorCode.InvProcExists;
                }
                else
                {
                    return ErrorCode.SEProcExists;
                }
            }
            return ErrorCode.Success;
        }

        /// <summary>
        /// Closes every document of _invApp, then quits the application; _invApp must not be null.
        /// </summary>
        public static void StopInventor()
        {
            // Close all documents without save
            foreach (Inventor.Document item in _invApp.Documents)
            {
                item.Close(true);
            }

            // Close Inventor 
            _invApp.Quit();
        }

        /// <summary>
        /// Reads name:value lines from a fixed text file into a dictionary and writes a sample
        /// Material element tree to test.xml in the current working directory.
        /// </summary>
        public static void basicInventorXmlFormat()
        {
            string[] strPropList = System.IO.File.ReadAllLines("D:\\Temp\\matFile.txt");
            XmlDocument xmlDoc = new XmlDocument();
            IDictionary<string, string> dict = new Dictionary<string, string>();
            List<XElement> xElementList = new List<XElement>();
            foreach (string item in strPropList)
            {
                if (item.Contains(':'))
                {
                    string[] strName = item.Split(':');
                    // Only the text before the first colon and the text between the first and
                    // second colon are kept; Dictionary.Add throws on a repeated name, which ends
                    // the method.
                    dict.Add(strName[0], strName[1]);
                }
            }
            XmlElement root = xmlDoc.CreateElement("Material");
            XmlElement xmlName = xmlDoc.CreateElement("DisplayName");
            XmlElement xmlCategory = xmlDoc.CreateElement("Category");
            XmlElement xmlApperance = xmlDoc.CreateElement("AssociatedAppearance");
            XmlElement xmlPhysicalProp = xmlDoc.CreateElement("Associated_Physical_Properties");
            XmlElement xmlLName = xmlDoc.CreateElement("Name");
            XmlElement xmlRO = xmlDoc.CreateElement("IsReadOnly");
            XmlElement xmlvalue = xmlDoc.CreateElement("Value");
            root.AppendChild(xmlName);
            root.AppendChild(xmlCategory);
            root.AppendChild(xmlApperance);
            root.AppendChild(xmlPhysicalProp);
            // Appending a node that is already a child moves it to the end, so DisplayName and
            // Name each appear once in the saved element.
            root.AppendChild(xmlName);
            root.AppendChild(xmlLName);
            root.AppendChild(xmlLName);
            root.AppendChild(xmlRO);
            root.AppendChild(xmlvalue);
            xmlDoc.AppendChild(root);
            xmlDoc.Save("test.xml");
        }

        /// <summary>
        /// Quits the Solid Edge instance held in application; callers clear the field and flag
        /// after it.
        /// </summary>
        public static void quitUtility()
        {
            application.Quit();
        }

        /// <summary>
        /// Works out the full .mtl path and makes sure a new, empty library of that name exists
        /// before the import. With an existing file, the dialog asks before overwriting and the
        /// command line stops with SEMatFilePresent; a No answer sets bNoOverwrite and returns
        /// Success. Any exception becomes SELibCreateFail.
        /// </summary>
        public static ErrorCode createMaterialLib()
        {
            SolidEdge.Framework.Interop.MatTable pMTable = null;
            string sLibName = null;
            // Captured before mtlFilePath gets the file name appended, so it holds the output
            // folder chosen in the dialog.
            string strRegistryPath = mtlFilePath;
            DialogResult askUserPromptToOverwriteMat = DialogResult.None;
            try
            {
                // On the first call of a run this starts a hidden instance; when one is already
                // held, the field is refreshed from the running Solid Edge object.
                if (application == null)
                {
                    if (startSE() != ErrorCode.Success)
                    {
                        return ErrorCode.SEAppLoadFail;
                    }
                }
                else
                {
                    //Get a reference to existing application
                    application = (SolidEdge.Framework.Interop.Application)SolidEdgeHost.Activation.GetActiveObject("SolidEdge.Application");
                }

                if (application == null)
                {
                    return ErrorCode.SEAppLoadFail;
                }
                // All library operations below go through this material table object.
                pMTable = application.GetMaterialTable();
                // An empty output folder means the command-line case or an empty dialog field: the
                // library then goes into Solid Edge's current materials folder.
                if (mtlFilePath == string.Empty)
                {
                    // C:\libs\Steel.adsklib gives Steel; a path with no file name gives an empty
                    // name and the fallback INVMatLib.
                    sLibName = Path.GetFileNameWithoutExtension(InvFilePath);
                    if (sLibName.Length == 0)
                    {
                        sLibName = "INVMatLib";
                    }
                    string strMaterialFolderPath = "";
                    pMTable.GetMaterialsFolderPath(out strMaterialFolderPath);

                    strRegistryPath = strMaterialFolderPath;
                    // Keeps a single separator: folder C:\Mat and folder C:\Mat\ both give
                    // C:\Mat\Steel.mtl. Last() throws on an empty folder string, which ends in
                    // SELibCreateFail.
                    if (strMaterialFolderPath.Last() != '\\')
                    {
                        mtlFilePath = strMaterialFolderPath + @"\" + sLibName + ".mtl";
                    }
                    else
                    {
                        mtlFilePath = strMaterialFolderPath + sLibName + ".mtl";
                    }
                }
                else
                {
                    sLibName = Path.GetFileNameWithoutExtension(InvFilePath);
                    // Output folder D:\out and library Steel give D:\out\Steel.mtl.
                    mtlFilePath = mtlFilePath + @"\" + sLibName + ".mtl";
                }

                if (File.Exists(mtlFilePath))
                {
                    Console.WriteLine("The file '{0}' already exists! Provide a different name.", mtlFilePath);
                    if (bIsUIApplication)
                    {
                        askUserPromptToOverwriteMat = MessageBox.Show(Resource1.strINVFileOverwrite, Resource1.strMessageTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                    }
                    // In command-line mode there is no prompt: the run stops and nothing is imported.
                    else
                    {
                        return ErrorCode.SEMatFilePresent;
                    }
                }
                // A new library is created when no file exists, or when the user agreed to
                // overwrite.
                if (!File.Exists(mtlFilePath) || askUserPromptToOverwriteMat == DialogResult.Yes)
                {
                    if (askUserPromptToOverwriteMat == DialogResult.Yes)
                    {
                        // The old file is removed so the library can be created anew under the
                        // same name.
                        File.Delete(mtlFilePath);
                    }
                    string strMaterialFolderPath = "";
                    pMTable.GetMaterialsFolderPath(out strMaterialFolderPath);
                    // The materials folder setting is switched to strRegistryPath only for the
                    // CreateNewMaterialLibrary call and restored right after, so Solid Edge's own
                    // setting ends as it started; when both are equal nothing is switched.
                    if (!string.Equals(strRegistryPath, strMaterialFolderPath))
                    {
                        pMTable.SetMaterialsFolderPath(strRegistryPath);
                    }

                    pMTable.CreateNewMaterialLibrary(sLibName);
                    if (!string.Equals(strRegistryPath, strMaterialFolderPath))
                    {
                        pMTable.SetMaterialsFolderPath(strMaterialFolderPath);
                    }
                }
                else if (askUserPromptToOverwriteMat == DialogResult.No)
                {
                    // Only reached in dialog mode, since the command line returned above.
                    bNoOverwrite = true;
                    return ErrorCode.Success;
                }
            }
            catch (Exception)
            {
                return ErrorCode.SELibCreateFail;
            }
            return ErrorCode.Success;
        }

        /// <summary>
        /// Starts a hidden Solid Edge instance with alerts off and stores it in application. It
        /// refuses with SEProcExists while any Solid Edge process runs, and it waits one second
        /// before marking the instance as started.
        /// </summary>
        public static ErrorCode startSE()
        {
            try
            {
                if (IsProcessRunning("Edge") != ErrorCode.Success)
                {
                    Console.WriteLine("\nEnter any key to exit.");
                    if (!bIsUIApplication)
                    {
                        Console.ReadKey();
                    }
                    return ErrorCode.SEProcExists;
                }

                application = (SolidEdge.Framework.Interop.Application)Activator.CreateInstance(SolidEdgeHost.Activation.GetTypeFromProgID("SolidEdge.Application"));
                // Hidden with alerts off so no Solid Edge window or prompt appears during the
                // migration.
                application.Visible = false;
                application.DisplayAlerts = false;
                Thread.Sleep(1000);
                isSEStarted = true;

            }
            catch (Exception)
            {
                Console.WriteLine("Could not start solid Edge");
                return ErrorCode.SEAppLoadFail;
            }
            return ErrorCode.Success;
        }

        /// <summary>
        /// Sets the caller's variable to a fixed installation folder string, whatever it held
        /// before.
        /// </summary>
        public static void getDefaultPath(ref string defaultPath)
        {
            try
            {
                defaultPath = @"C:\Program Files\Siemens\Solid Edge 2019\";
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Has Solid Edge import the XML at xmlFilePath into the library at mtlFilePath, which
        /// createMaterialLib must already have set to the full file path. A failed start gives
        /// SEAppLoadFail, and any exception gives SELibWriteFail.
        /// </summary>
        public static ErrorCode writeMTLFile(ref string xmlFilePath)
        {
            try
            {
                if (application == null)
                {
                    if (startSE() != ErrorCode.Success)
                    {
                        return ErrorCode.SEAppLoadFail;
                    }
                }
                else
                {
                    //Get a reference to existing application
                    application = (SolidEdge.Framework.Interop.Application)SolidEdgeHost.Activation.GetActiveObject("SolidEdge.Application");
                }
                SolidEdge.Framework.Interop.MatTable pMTable = application.GetMaterialTable();

                pMTable.ImportMaterialDataFromFile(xmlFilePath, mtlFilePath);
                Console.WriteLine("material file has succesfully written");
            }
            catch (Exception)
            {
                return ErrorCode.SELibWriteFail;
            }
            return ErrorCode.Success;
        }

        /// <summary>
        /// Appends twelve Property elements to one Material element, indexed 20 to 31 in the order
        /// of strXmlProperty. The first three are text: Face Style gets the material's display name
        /// and the other two stay empty. The rest come from slots 3 to 11 of
        /// materialArrayNameValue, which are zeroed afterwards for reuse.
        /// </summary>
        public static void writeMaterialDataToFile(ref XmlElement xmlMatElement, ref InventorMaterialFile invmat, ref XmlDocument xmlDoc)
        {
            short qq = 0;
            try
            {
                // Names in the order of their indices: Face Style is 20, Density 23, Elongation
                // 31.
                string[] strXmlProperty = new string[] {
                        "Face Style",
                        "Fill Style",
                        "VSPlus Style",
                        "Density",
                        "Coef. of Thermal Exp",
                        "Thermal Conductivity",
                        "Specific Heat",
                        "Modulus of Elasticity",
                        "Poisson's Ratio",
                        "Yield Stress",
                        "Ultimate Stress",
                        "Elongation"
                    };

                // Slots 0 to 2 of the numeric array are never read; these three properties take
                // text values instead.
                for (qq = 0; qq < 3; qq++)
                {
                    XmlElement matProperty = xmlDoc.CreateElement("Property");
                    xmlMatElement.AppendChild(matProperty);
                    matProperty.SetAttribute("Index", (qq + 20).ToString());
                    matProperty.SetAttribute("Name", strXmlProperty[qq]);
                    if (qq == 0)
                    {
                        matProperty.SetAttribute("Value", invmat.m_swatchColorFaceStyle);
                    }
                    if (qq == 1)
                    {
                        matProperty.SetAttribute("Value", "");
                    }
                    if (qq == 2)
                    {
                        matProperty.SetAttribute("Value", "");
                    }
                }

                for (qq = 3; qq != 12; qq++)
                {
                    XmlElement matProperty = xmlDoc.CreateElement("Property");
                    matProperty.SetAttribute("Index", (qq + 20).ToString());
                    matProperty.SetAttribute("Name", strXmlProperty[qq]);

                    // Fixed-point with 20 decimals and a dot as separator under any culture: 7850
                    // gives 7850.00000000000000000000, and 0,5 under a comma culture becomes
                    // 0.50000000000000000000.
                    matProperty.SetAttribute("Value", invmat.materialArrayNameValue[qq].ToString("f20").Replace(",", "."));

                    xmlMatElement.AppendChild(matProperty);
                }
                // An exception above is swallowed, leaving the element with the properties added
                // so far, and the caller still appends it.
                init(ref invmat);
            }
            catch (SystemException)
            {
            }
        }

        /// <summary>
        /// Zeroes the first twelve slots of the value array, which must hold at least twelve
        /// entries. Slots no physical property fills, such as Elongation in slot 11, are written as
        /// zero.
        /// </summary>
        public static void init(ref InventorMaterialFile inv)
        {
            for (int qq = 0; qq < 12; qq++)
            {
                inv.materialArrayNameValue[qq] = Convert.ToDouble(0);
            }
        }

        /// <summary>
        /// Writes the empty skeleton MaterialLibraryFile, Version with Value 1, MaterialData and
        /// Materials, and saves it over any file at xmlFilePath. xmlDoc must be empty, since a
        /// document takes only one root element.
        /// </summary>
        public static void basicXmlFormat(ref XmlDocument xmlDoc, ref string xmlFilePath)
        {
            XmlElement root = xmlDoc.CreateElement("MaterialLibraryFile");
            xmlDoc.AppendChild(root);

            XmlElement xmlVersion = xmlDoc.CreateElement("Version");
            root.AppendChild(xmlVersion);
            xmlVersion.SetAttribute("Value", "1");

            XmlElement xmlMatData = xmlDoc.CreateElement("MaterialData");
            root.AppendChild(xmlMatData);

            XmlElement xmlMatProps = xmlDoc.CreateElement("Materials");
            xmlMatData.AppendChild(xmlMatProps);

            xmlDoc.Save(xmlFilePath);
        }

        /// <summary>
        /// Turns each material asset of the Inventor library at InvFilePath into a Material element
        /// under MaterialLibraryFile/MaterialData/Materials and saves the file. Physical values
        /// come from the material's own physical asset when a match is found, otherwise from a
        /// fixed generic physical asset, and some are scaled before storage. Needs _invApp started;
        /// a library that cannot be opened returns InvalidArg after a message box, even on the
        /// command line.
        /// </summary>
        public static ErrorCode readSLDMATtoXml(ref string xmlFilePath)
        {
            XmlDocument xmlDoc = new XmlDocument();
            basicXmlFormat(ref xmlDoc, ref xmlFilePath);
            // The skeleton is saved and loaded back, so the XPath below finds the Materials node.
            xmlDoc.Load(xmlFilePath);
            XmlElement root = xmlDoc.DocumentElement;

            XmlElement xmlMaterialDirectory;
            XmlNode xmlMatNode = xmlDoc.SelectSingleNode("//MaterialLibraryFile/MaterialData/Materials");

            Inventor.AssetLibraries assetLibs = _invApp.AssetLibraries;
            Inventor.AssetLibrary assetLib = null;
            try
            {
                assetLib = _invApp.AssetLibraries.Open(InvFilePath);
            }
            catch (SystemException)
            {
                MessageBox.Show(Resource1.strInvMatLibError, Resource1.strINVTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return ErrorCode.InvalidArg;
            }

            if (assetLib == null)
            {
                Console.WriteLine("Library not found");
                return ErrorCode.INVLibLoadFail;
            }
            foreach (Inventor.MaterialAsset matAsset in assetLib.MaterialAssets)
            {
                // Set to the same total on every pass; with no materials the loop never runs and
                // the counter keeps its earlier value.
                nTotalNumberOfMaterialsMigrated = assetLib.MaterialAssets.Count;
                InventorMaterialFile InvFile = new InventorMaterialFile();

                // root is reused for the current Material element; the document root is no longer
                // needed once xmlMatNode was found.
                root = xmlDoc.CreateElement("Material");
                string strMaterialName = "";

                strMaterialName = matAsset.DisplayName;
                root.SetAttribute("Name", strMaterialName);
                xmlMaterialDirectory = xmlDoc.CreateElement("MaterialDirectory");
                xmlMaterialDirectory.SetAttribute("Name", matAsset.CategoryName);

                // A category name containing a colon gets an extra nested MaterialDirectory named
                // after the material.
                if (matAsset.CategoryName.Contains(':'))
                {
                    XmlElement xmlMaterialSA = xmlDoc.CreateElement("MaterialDirectory");
                    xmlMaterialSA.SetAttribute("Name", matAsset.DisplayName);
                    xmlMaterialDirectory.AppendChild(xmlMaterialSA);
                }
                root.AppendChild(xmlMaterialDirectory);

                init(ref InvFile);
                // The display name also becomes the Face Style value written by
                // writeMaterialDataToFile.
                InvFile.m_swatchColorFaceStyle = matAsset.DisplayName;

                Inventor.Asset oMatPhysicalAsset = null;
                int index = 0;
                // index becomes 2 once a match is found and stays 0 otherwise; 1 marks an
                // exception for one asset and is reset so the search goes on with the next one.
                foreach (Inventor.Asset physicalAsset in assetLib.PhysicalAssets)
                {
                    try
                    {
                        string physicalName = physicalAsset.Name;
                        // Only the part after the last colon is compared: a physical properties
                        // name such as Lib:Steel matches the physical asset named Steel.
                        string[] matName = matAsset.PhysicalPropertiesAsset.Name.Split(':');
                        if (physicalName == matName[matName.Length - 1])
                        {
                            oMatPhysicalAsset = physicalAsset;
                            index = 2;
                            break;
                        }
                    }
                    catch (SystemException)
                    {
                        index = 1;
                    }
                    if (index == 1)
                    {
                        index = 0;
                    }
                }

                if (index == 2)
                {
                    // Asset values are indexed from 1 to Count. Each float value is matched by
                    // display name or internal name to a fixed slot: 3 density, 4 thermal
                    // expansion, 5 conductivity, 6 specific heat, 7 modulus, 8 Poisson's ratio, 9
                    // yield, 10 tensile strength.
                    for (int q = 1; q <= oMatPhysicalAsset.Count; q++)
                    {
                        if (oMatPhysicalAsset[q].ValueType == Inventor.AssetValueTypeEnum.kAssetValueTypeFloat)
                        {
                            Inventor.FloatAssetValue fValue = (Inventor.FloatAssetValue)oMatPhysicalAsset[q];
                            if (fValue.DisplayName.Equals("Density") || fValue.Name.Equals("structural_Density"))
                            {
                                InvFile.materialArrayNameValue[3] = fValue.Value;
                            }
                            else if (fValue.DisplayName.Equals("Thermal Expansion Coefficient") || fValue.Name.Equals("structural_Thermal_expansion_coefficient"))
                            {
                                // Divided by one million: a value of 12 is stored as 0.000012.
                                InvFile.materialArrayNameValue[4] = fValue.Value / 1000000;
                            }
                            else if (fValue.DisplayName.Equals("Thermal Conductivity") || fValue.Name.Equals("structural_Thermal_conductivity"))
                            {

                                InvFile.materialArrayNameValue[5] = fValue.Value;
                            }
                            else if (fValue.DisplayName.Equals("Specific Heat") || fValue.Name.Equals("structural_Specific_heat"))
                            {

                                // Multiplied by 1000, as are the modulus, yield and tensile
                                // values: 0.46 becomes 460.
                                InvFile.materialArrayNameValue[6] = fValue.Value * 1000;
                            }
                            else if (fValue.DisplayName.Equals("Young's Modulus") || fValue.Name.Equals("structural_Young_modulus"))
                            {
                                InvFile.materialArrayNameValue[7] = fValue.Value * 1000; // Modulus of Elasticity
                            }
                            else if (fValue.DisplayName.Equals("Poisson's Ratio") || fValue.Name.Equals("structural_Poisson_ratio"))
                            {
                                InvFile.materialArrayNameValue[8] = fValue.Value;
                            }
                            else if (fValue.DisplayName.Equals("Yield Strength") || fValue.Name.Equals("structural_Minimum_yield_stress"))
                            {
                                InvFile.materialArrayNameValue[9] = fValue.Value * 1000;
                            }
                            else if (fValue.DisplayName.Equals("Tensile Strength") || fValue.Name.Equals("structural_Minimum_tensile_strength"))
                            {
                                InvFile.materialArrayNameValue[10] = fValue.Value * 1000;
                            }
                        }
                    }
                }
                else
                {
                    // With no matching physical asset, the values come from one fixed generic
                    // physical asset of a fixed library in assetLibs; the same slots and scaling
                    // apply.
                    Inventor.Asset oMatPhysicalGeneric = assetLibs["AFEFC330-5E61-4E24-814F-AE810148B79D"].PhysicalAssets["PhysicalGen_103"];
                    for (int q = 1; q <= oMatPhysicalGeneric.Count; q++)
                    {
                        if (oMatPhysicalGeneric[q].ValueType == Inventor.AssetValueTypeEnum.kAssetValueTypeFloat)
                        {
                            Inventor.FloatAssetValue fValue = (Inventor.FloatAssetValue)oMatPhysicalGeneric[q];
                            if (fValue.DisplayName.Equals("Density") || fValue.Name.Equals("structural_Density"))
                            {
                                InvFile.materialArrayNameValue[3] = fValue.Value;
                            }
                            else if (fValue.DisplayName.Equals("Thermal Expansion Coefficient") || fValue.Name.Equals("structural_Thermal_expansion_coefficient"))
                            {
                                InvFile.materialArrayNameValue[4] = fValue.Value / 1000000;
                            }
                            else if (fValue.DisplayName.Equals("Thermal Conductivity") || fValue.Name.Equals("structural_Thermal_conductivity"))
                            {

                                InvFile.materialArrayNameValue[5] = fValue.Value;
                            }
                            else if (fValue.DisplayName.Equals("Specific Heat") || fValue.Name.Equals("structural_Specific_heat"))
                            {

                                InvFile.materialArrayNameValue[6] = fValue.Value * 1000;
                            }
                            else if (fValue.DisplayName.Equals("Young's Modulus") || fValue.Name.Equals("structural_Young_modulus"))
                            {
                                InvFile.materialArrayNameValue[7] = fValue.Value * 1000; // Modulus of Elasticity
                            }
                            else if (fValue.DisplayName.Equals("Poisson's Ratio") || fValue.Name.Equals("structural_Poisson_ratio"))
                            {
                                InvFile.materialArrayNameValue[8] = fValue.Value;
                            }
                            else if (fValue.DisplayName.Equals("Yield Strength") || fValue.Name.Equals("structural_Minimum_yield_stress"))
                            {
                                InvFile.materialArrayNameValue[9] = fValue.Value * 1000;
                            }
                            else if (fValue.DisplayName.Equals("Tensile Strength") || fValue.Name.Equals("structural_Minimum_tensile_strength"))
                            {
                                InvFile.materialArrayNameValue[10] = fValue.Value * 1000;
                            }
                        }
                    }
                }
                // Writes the slots as properties and zeroes them; the element joins the Materials
                // node only after its properties are in place.
                writeMaterialDataToFile(ref root, ref InvFile, ref xmlDoc);
                xmlMatNode.AppendChild(root);
            }
            // Saved once, after the loop, to the same path the skeleton was written to.
            xmlDoc.Save(xmlFilePath);
            return ErrorCode.Success;
        }
        #region UI

        /// <summary>
        /// Opens the file dialog at the folder of the current path, or in Documents when the box is
        /// empty, and puts the chosen file into the text box.
        /// </summary>
        private void btINVFilePathBrowse_Click(object sender, EventArgs e)
        {
            string sInvMaterialFilePath = "";
            if (!String.IsNullOrEmpty(txtboxInvFilePath.Text))
            {
                try
                {
                    // GetDirectoryName throws on a path with invalid characters; the dialog then
                    // opens with an empty initial folder.
                    sInvMaterialFilePath = Path.GetDirectoryName(txtboxInvFilePath.Text);
                }
                catch (Exception)
                {
                    Status = ErrorCode.Exception;
                }
            }
            else
            {
                sInvMaterialFilePath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            }

            INVOpenFileDialogBox.Title = Resource1.strOpenFile;
            INVOpenFileDialogBox.InitialDirectory = sInvMaterialFilePath;
            if (INVOpenFileDialogBox.ShowDialog() == DialogResult.OK)
            {
                // Setting Text raises TextChanged, which may enable Run; a file without the
                // library extension disables it again right after.
                txtboxInvFilePath.Text = INVOpenFileDialogBox.FileName;
                if (!txtboxInvFilePath.Text.EndsWith(Resource1.strExtension_ADSKLIB))
                {
                    MessageBox.Show(Resource1.strInvalidINVMaterialFile, Resource1.strINVTitle, MessageBoxButtons.OK);
                    btRunExecute.Enabled = false;
                    return;
                }
                tooltipINVFilePath.SetToolTip(this.txtboxInvFilePath, txtboxInvFilePath.Text);
            }
        }

        /// <summary>
        /// Opens a folder picker at the current output folder, or Documents when empty, and writes
        /// the chosen folder to the text box; Show returns false on cancel, leaving the box
        /// unchanged.
        /// </summary>
        private void btSEFilePathBrowse_Click(object sender, EventArgs e)
        {
            string sSEFilePath = "";
            if (!String.IsNullOrEmpty(txtboxSEFilePath.Text))
            {
                sSEFilePath = txtboxSEFilePath.Text;

            }
            else
            {
                sSEFilePath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            }

            var dlg = new VistaStyleFolderBrowser.FolderSelectDialog();
            dlg.InitialDirectory = sSEFilePath;
            dlg.Title = Resource1.strSelFolder;
            if (dlg.Show(this.Handle))
            {
                txtboxSEFilePath.Text = dlg.FileName;
                tooltipSEFilePath.SetToolTip(this.txtboxSEFilePath, txtboxSEFilePath.Text);
            }
        }

        /// <summary>
        /// Runs the migration from the dialog. The input must contain .adsklib and the output
        /// folder must exist; an empty output folder is accepted and means Solid Edge's materials
        /// folder. An existing target .mtl is confirmed with the user and deleted here before the
        /// pipeline starts.
        /// </summary>
        private void btRunExecute_Click(object sender, EventArgs e)
        {
            string sName = null;
            string sWholepath = null;
            DialogResult askUserForMaterialFileOverwrite = DialogResult.None;
            if (txtboxInvFilePath.Text.Contains(".adsklib"))
            {
                // A non-empty path that is not a folder only shows a warning; the static paths
                // then keep their previous values.
                if (!Directory.Exists(txtboxSEFilePath.Text) && txtboxSEFilePath.Text != String.Empty)
                {
                    MessageBox.Show(Resource1.strINVProvideCorrectFolderPath, Resource1.strINVWarning, MessageBoxButtons.OK);
                }
                else
                {
                    // Used at Post execution time, to set the temp path at run time
                    _strTxtFrmUI_SE = txtboxSEFilePath.Text;
                    _strTxtFrmUI_INV = txtboxInvFilePath.Text;
                    Cursor.Current = Cursors.WaitCursor;
                    InvFilePath = txtboxInvFilePath.Text;
                    mtlFilePath = txtboxSEFilePath.Text;
                    btRunExecute.Enabled = false;
                    // Cleared for each run so a No answer from an earlier run does not skip this
                    // import.
                    bNoOverwrite = false;
                }
                sName = Path.GetFileNameWithoutExtension(InvFilePath);
                // Input C:\libs\Steel.adsklib and output D:\out give D:\out\Steel.mtl.
                sWholepath = mtlFilePath + @"\" + sName + ".mtl";
                if (File.Exists(sWholepath))
                {
                    Console.WriteLine("The file '{0}' already exists! Provide a different name.", sWholepath);
                    if (bIsUIApplication)
                    {
                        askUserForMaterialFileOverwrite = MessageBox.Show(Resource1.strINVFileOverwrite, Resource1.strMessageTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                    }
                }
                if (!File.Exists(sWholepath) || askUserForMaterialFileOverwrite == DialogResult.Yes)
                {
                    if (askUserForMaterialFileOverwrite == DialogResult.Yes)
                    {
                        File.Delete(sWholepath);
                    }
                    // With the file deleted just before, createMaterialLib finds no existing file
                    // and creates the library without asking again.
                    INVMaterialDataMigartionToSE();
                    if (bNoOverwrite)
                    {
                        // Re-enables Run when the run ended without importing.
                        btRunExecute.Enabled = true;
                    }
                }
                else if (askUserForMaterialFileOverwrite == DialogResult.No)
                {
                    // Declining ends the run without any migration; the success message shows the
                    // counter as it stands, 0 when nothing has run yet in this process.
                    bNoOverwrite = true;
                    Console.WriteLine("The material Library is successfully created in {0}", mtlFilePath);
                    if (bIsUIApplication)
                    {
                        SetPathForCurrentRun();
                        Cursor.Current = Cursors.Default;
                        MessageBox.Show(Resource1.strINVMaterialMigrationComplete + nTotalNumberOfMaterialsMigrated.ToString(), Resource1.strINVTitle, MessageBoxButtons.OK);
                        Application.Exit();
                    }
                }
            }
            else
            {
                // Run stays disabled until a path change re-evaluates it through TextChanged.
                MessageBox.Show(Resource1.strINVValidadsklinPath, Resource1.strINVWarning, MessageBoxButtons.OK);
                btRunExecute.Enabled = false;
            }
        }
        /// <summary>
        /// Returns Solid Edge's current materials folder, starting a hidden instance when none is
        /// held and quitting it again afterwards. Returns an empty string when no instance could be
        /// obtained or an exception occurs.
        /// </summary>
        private string GetOutputDirFromSEMaterialPath()
        {
            string strRegistryPath = "";
            try
            {
                if (application == null)
                {
                    startSE();
                    // Set even when startSE failed; the null check below then catches the failed
                    // start.
                    isSEStarted = true;
                }
                if (application == null)
                {
                    MessageBox.Show(Resource1.strMsg_SolidEdgeNotStarted, Resource1.strMessageTitle, MessageBoxButtons.OK);
                    return "";
                }
                _strSERegistryPath = application.RegistryPath;
                SolidEdge.Framework.Interop.MatTable pMTable = application.GetMaterialTable();
                pMTable.GetMaterialsFolderPath(out strRegistryPath);
                // If an exception skips this, isSEStarted stays true and FormClosing quits the
                // instance.
                if (isSEStarted == true)
                {
                    quitUtility();
                    application = null;
                    isSEStarted = false;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
            return strRegistryPath;

        }

        /// <summary>
        /// Fills both text boxes with the defaults: Solid Edge's materials folder and the active
        /// material library of Inventor's active project.
        /// </summary>
        private void btResetToDefault_Click(object sender, EventArgs e)
        {
            btResetToDefault.UseMnemonic = true;
            string sSEPath = "";
            string sInvPath = "";
            try
            {
                Cursor.Current = Cursors.WaitCursor;

                sSEPath = GetOutputDirFromSEMaterialPath();
                sInvPath = GetMaterialFilePathFromINV();
                // GetFullPath throws on the empty string returned when Inventor failed, so the
                // catch leaves the Inventor box empty while the Solid Edge path is still shown.
                sInvPath = Path.GetFullPath(sInvPath);
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                string ls_message = ex.Message;
                Status = ErrorCode.Exception;
            }
            txtboxSEFilePath.Text = sSEPath;
            txtboxInvFilePath.Text = sInvPath;
            // Setting Text above already re-evaluated Run through TextChanged; this call applies
            // the state with both boxes set.
            EnableOrDisableRunBtn();
        }

        /// <summary>
        /// This quits any application instance the program started. Application.Run then returns
        /// and Main ends the program.
        /// </summary>
        private void INVMATtoMtlConversion_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (isINVStarted == true)
            {
                StopInventor();
                _invApp = null;
                isINVStarted = false;
            }

            if (isSEStarted == true)
            {
                quitUtility();
                application = null;
                isSEStarted = false;
            }
        }
        /// <summary>
        /// Restores the paths saved by the last successful run; the TextChanged handlers and the
        /// call below update the Run button.
        /// </summary>
        private void INVMATtoMtlConversion_Load(Object sender, EventArgs e)
        {
            string strSEstoredPath = "";
            string strInvstoredPath = "";
            bool bIsPresent = false;

            GetStoredPathFromLastRun(ref strSEstoredPath, ref strInvstoredPath, ref bIsPresent);

            txtboxSEFilePath.Text = strSEstoredPath;
            txtboxInvFilePath.Text = strInvstoredPath;
            EnableOrDisableRunBtn();
        }

        /// <summary>
        /// Reads the saved paths from user settings; isFound is true once a run has saved them. A
        /// settings failure leaves the values not yet read empty.
        /// </summary>
        private void GetStoredPathFromLastRun(ref string strDirOutputFromSE, ref string strMaterialPathfFromInv, ref bool isFound)
        {
            strDirOutputFromSE = "";
            strMaterialPathfFromInv = "";
            isFound = false;
            try
            {

                if (Settings.Default.IsFirstRun)
                {
                    isFound = false;
                }
                else
                {
                    isFound = true;
                }
                strDirOutputFromSE = Settings.Default.MATERIAL_DB_SE_PATH;
                strMaterialPathfFromInv = Settings.Default.MATERIAL_DB_INV_PATH;
            }
            catch
            {
            }
        }
        /// <summary>
        /// Enables Run only when both boxes are filled, the input file exists, and the output
        /// folder exists and passes IsWriteable. An existing library with an empty output box
        /// leaves Run disabled.
        /// </summary>
        private void EnableOrDisableRunBtn()
        {
            btRunExecute.Enabled = false; // Assume to be disabled initially
            string invmatFile = txtboxInvFilePath.Text;
            string matfilepath = txtboxSEFilePath.Text;
            // The checks on each box run only when it is non-empty; the emptiness test at the end
            // covers the rest.
            if (!String.IsNullOrEmpty(invmatFile) && !File.Exists(invmatFile))
            {
                return;
            }
            if (!String.IsNullOrEmpty(matfilepath))
            {
                if (!Directory.Exists(matfilepath))
                {
                    return;
                }
                else
                {
                    if (!IsWriteable(new DirectoryInfo(matfilepath)))
                    {
                        return;
                    }
                }
            }
            if (String.IsNullOrEmpty(invmatFile) || String.IsNullOrEmpty(matfilepath))
            {
                return;
            }
            btRunExecute.Enabled = true;
        }
        /// <summary>
        /// Decides from the directory's access rules whether the current Windows user may write to
        /// it. Only rules for the user's SID or one of the user's groups count; a matching Deny
        /// rule with any write right returns false at once, and the result is true only if a
        /// matching Allow rule carries all the write rights tested.
        /// </summary>
        public static bool IsWriteable(DirectoryInfo me)
        {
            AuthorizationRuleCollection rules;
            WindowsIdentity identity;
            try
            {
                // Explicit and inherited rules are both read, with identities as SIDs so they
                // compare with the user's SID and group list.
                rules = me.GetAccessControl().GetAccessRules(true, true, typeof(SecurityIdentifier));
                identity = WindowsIdentity.GetCurrent();
            }
            catch (UnauthorizedAccessException ex) // current user does not have the permission to access ACL information
            {
                string ls_message = ex.Message;
                Status = ErrorCode.Exception;
                return false;
            }
            catch (PlatformNotSupportedException) // no access rules outside Windows (Mono): the read-only mark tells whether the user may write
            {
                return (me.Attributes & FileAttributes.ReadOnly) == 0;
            }

            bool isAllow = false;
            // identity.User is the user's SID; its string form matches the IdentityReference
            // strings read as SIDs above.
            string currentUserIdentityName = identity.User.Value;
            foreach (FileSystemAccessRule rule in rules)
            {
                if (rule.IdentityReference.ToString() == currentUserIdentityName || identity.Groups.Contains(rule.IdentityReference))
                {
                    // Writeable access checking Denied
                    if (rule.FileSystemRights.HasFlag(FileSystemRights.Write)
                        || rule.FileSystemRights.HasFlag(FileSystemRights.WriteAttributes)
                        || rule.FileSystemRights.HasFlag(FileSystemRights.WriteData)
                        || rule.FileSystemRights.HasFlag(FileSystemRights.AppendData)
                        || rule.FileSystemRights.HasFlag(FileSystemRights.WriteData))
                    {
                        if (rule.AccessControlType == AccessControlType.Deny)
                        {
                            return false;
                        }
                    }

                    // Full access checking. Admin account usually Contain this rights, it'll need this if statement to identify
                    if (rule.FileSystemRights.HasFlag(FileSystemRights.Write)
                        && rule.FileSystemRights.HasFlag(FileSystemRights.WriteAttributes)
                        && rule.FileSystemRights.HasFlag(FileSystemRights.WriteData)
                        && rule.FileSystemRights.HasFlag(FileSystemRights.AppendData)
                        && rule.FileSystemRights.HasFlag(FileSystemRights.WriteData)
                        && rule.AccessControlType == AccessControlType.Allow
                        )
                    {
                        // FileSystemRights.Write itself combines WriteData, AppendData and
                        // WriteAttributes, so HasFlag(Write) needs all of them: a Modify or
                        // FullControl rule qualifies, a rule granting only WriteData does not. The
                        // loop goes on, so a later Deny rule still returns false.
                        isAllow = true;
                    }
                }
            }
            return isAllow;
        }

        /// <summary>
        /// Escape closes the form; KeyPreview is set on the form, so the key reaches this handler
        /// even while a control has focus.
        /// </summary>
        private void INVMATtoMtlConversion_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }

        /// <summary>
        /// Returns the active material library file of Inventor's active design project. It
        /// attaches to a running Inventor if one exists, otherwise starts one and quits it
        /// afterwards; any failure shows a message and returns an empty string.
        /// </summary>
        private string GetMaterialFilePathFromINV()
        {
            string sMaterialLibFilePath = "";
            try
            {
                Inventor.Application oInventer = null;
                bool bIsInvOpened = false;
                try
                {
                    oInventer = (Inventor.Application)SolidEdgeHost.Activation.GetActiveObject("Inventor.Application");
                    if (oInventer != null)
                    {
                        bIsInvOpened = true;
                    }
                }
                catch (Exception)
                {
                    // GetActiveObject throws when no instance is registered; only this newly
                    // created instance is quit below.
                    oInventer = (Inventor.Application)Activator.CreateInstance(SolidEdgeHost.Activation.GetTypeFromProgID("Inventor.Application"));
                }
                // This also hides an instance that was already running.
                oInventer.Visible = false;
                Thread.Sleep(1000);
                Inventor.DesignProjectManager pjtManager = oInventer.DesignProjectManager;

                string activeProjectName = pjtManager.ActiveDesignProject.FullFileName;
                sMaterialLibFilePath = pjtManager.ActiveDesignProject.ActiveMaterialLibrary.LibraryFilename;

                if (!bIsInvOpened && oInventer != null)
                {
                    oInventer.Quit();
                    oInventer = null;
                }
            }
            catch
            {
                MessageBox.Show(Resource1.strMsg_InvsNotStarted, Resource1.strMessageTitle, MessageBoxButtons.OK);
            }
            return sMaterialLibFilePath;

        }
        private void txtboxInvFilePath_TextChanged(object sender, EventArgs e)
        {
            // The tooltip shows the full path, which may be wider than the box; Run is
            // re-evaluated on every change.
            tooltipINVFilePath.SetToolTip(this.txtboxInvFilePath, txtboxInvFilePath.Text);
            EnableOrDisableRunBtn();
        }

        private void txtboxSEFilePath_TextChanged(object sender, EventArgs e)
        {
            // The tooltip shows the full output folder; Run is re-evaluated on every change.
            tooltipSEFilePath.SetToolTip(this.txtboxSEFilePath, txtboxSEFilePath.Text);
            EnableOrDisableRunBtn();
        }

        /// <summary>
        /// Saves the dialog paths captured when Run was clicked and clears IsFirstRun, so the next
        /// start restores them; a failure only sets Status.
        /// </summary>
        private static void SetPathForCurrentRun()
        {
            try
            {
                Settings.Default.MATERIAL_DB_SE_PATH = _strTxtFrmUI_SE;
                Settings.Default.MATERIAL_DB_INV_PATH = _strTxtFrmUI_INV;
                Settings.Default.IsFirstRun = false;
                Settings.Default.Save();
            }
            catch (Exception)
            {
                Status = ErrorCode.Exception;
            }
        }

        /// <summary>
        /// Checks the paths when the input box loses focus and reports the first problem found:
        /// wrong extension or missing input file, then a missing or non-writable output folder. It
        /// only shows messages; the Run button state is left to EnableOrDisableRunBtn.
        /// </summary>
        private void TxtBoxINVFilePath_LeaveFocus(object sender, EventArgs e)
        {
            string sInvPath = txtboxInvFilePath.Text;
            string sSEPath = txtboxSEFilePath.Text;
            if (!String.IsNullOrEmpty(sInvPath) && !String.IsNullOrEmpty(sInvPath))
            {
                if (!sInvPath.EndsWith(Resource1.strExtension_ADSKLIB))
                {
                    MessageBox.Show(Resource1.strInvalidINVMaterialFile, Resource1.strINVTitle, MessageBoxButtons.OK);
                    // Returning here skips the output folder checks.
                    return;
                }
                if (!File.Exists(sInvPath))
                {
                    MessageBox.Show(Resource1.strImproperDoc + "\n" + sInvPath, Resource1.strDocumentError, MessageBoxButtons.OK);
                    return;
                }
            }
            if (!String.IsNullOrEmpty(sSEPath))
            {
                if (!Directory.Exists(sSEPath))
                {
                    MessageBox.Show(Resource1.strImproperDoc + "\n" + sSEPath, Resource1.strDocumentError, MessageBoxButtons.OK);
                    return;
                }
                else
                {
                    if (!IsWriteable(new DirectoryInfo(sSEPath)))
                    {
                        MessageBox.Show(Resource1.strReadOnly, Resource1.strINVTitle, MessageBoxButtons.OK);
                        return;
                    }
                }
            }
        }
        #endregion UI
    }
}

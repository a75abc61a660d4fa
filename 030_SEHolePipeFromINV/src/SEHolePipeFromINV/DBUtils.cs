/*
 * Migrates hole and thread tables from two Excel workbooks in an Inventor folder, thread.xls and
 * clearance.xls, into Solid Edge hole databases built from inch or metric Excel templates, driving
 * Excel through COM interop. Main uses console mode when given exactly four arguments and
 * otherwise runs a form, and INVHoleDataMigToSE does the migration. It first walks each worksheet
 * of thread.xls, asks OpenSEExcelTemplate for a cleared copy of the right template under a derived
 * database name, and fills it with MigrateThreadSheet. It then walks clearance.xls and adds hole
 * rows through MigrateHoleSheet and CopyCells. The static sets ProcessedFiles and SkipFile carry
 * state between the two passes, and one shared Excel instance is opened at the start and quit at
 * the end.
 */
#region using directives

using Microsoft.Office.Interop.Excel;
using SolidEdge.Framework.Interop;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Reflection.Emit;
using System.Runtime.InteropServices;
using System.Security;
using System.Threading;
using System.Text.RegularExpressions;
using System.Globalization;
using System.Windows.Forms;
using SEholeTxt;

#endregion

namespace SEHolePipeFromINV
{
    /// <summary>
    /// Keeps the migration state in static fields shared by every method; INVHoleDataMigToSE clears
    /// the name map and both file sets at the start of each run.
    /// </summary>
    class DBUtils
    {
        private INVHoleDBUI_Form uiForm = new INVHoleDBUI_Form();
        static Dictionary<Worksheet, FileInfo> SheetFileMapping = new Dictionary<Worksheet, FileInfo>();
        static DirectoryInfo SE = null;
        /// <summary>
        /// Holds the last status or error text. The Proceed exit prints it when it is not empty,
        /// and each handled failure or the success path overwrites it.
        /// </summary>
        static String Message = "";
        static SolidEdge.Framework.Interop.Application application = null;
        /// <summary>
        /// Holds output paths that already existed when a thread sheet first targeted them. The
        /// clearance pass skips these too, so a file made before the run is not written by either
        /// pass.
        /// </summary>
        static HashSet<string> SkipFile = new HashSet<string>();
        /// <summary>
        /// Holds output paths created in this run. OpenSEExcelTemplate reopens such a file instead
        /// of refusing it, which lets several thread sheets that map to one database append into
        /// the same file.
        /// </summary>
        static HashSet<string> ProcessedFiles = new HashSet<string>();
        /// <summary>
        /// Maps each source worksheet name to its database name without extension. For example, a
        /// metric sheet "ISO Threads" maps to "INV_ISO Metric". Because Add is used, a name can be
        /// entered only once per run.
        /// </summary>
        public static IDictionary<string, string> mapDataBaseNames = new Dictionary <string, string>();

        /// <summary>
        /// Set when Main got any count other than four arguments and started the form. Later code
        /// then shows message boxes and inserts a backslash between folder and file names.
        /// </summary>
        public static bool bIsUIApplication = false;
        /// <summary>
        /// Set to true only at the end of a migration that got through both workbooks.
        /// </summary>
        public static bool bIsMigComplete = false;
        /// <summary>
        /// Holds the single Excel instance used by every workbook call. OpenExcelApp creates it and
        /// CloseExcelApp releases it.
        /// </summary>
        private static Microsoft.Office.Interop.Excel.Application xlApp;

        // Hide the Command Prompt console screen
        const int SW_HIDE = 0;
        [DllImport("Kernel32.dll", CharSet = CharSet.Auto)]
        private static extern ushort SetThreadUILanguage(ushort LangId);
        /// <summary>
        /// Used with ShowWindow to hide the console when the form takes over.
        /// </summary>
        [DllImport("kernel32.dll")]
        static extern IntPtr GetConsoleWindow();
        [DllImport("user32.dll")]
        static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

        /// <summary>
        /// Quits the shared Excel instance if one is open and drops the reference, so a later
        /// OpenExcelApp starts a new one. The forced collection runs after the reference is
        /// dropped.
        /// </summary>
        public static void CloseExcelApp()
        {
            if (xlApp != null)
            {
                xlApp.Quit();
                xlApp = null;
            }
            GC.Collect();
        }

        /// <summary>
        /// Appends a backslash when the path doesn't end in one and reports whether it did. For
        /// example, "Data" becomes "Data\" and returns true, "Data\" is left as is and returns
        /// false, and an empty string becomes a lone backslash.
        /// </summary>
        public static bool addTrailingSlash(ref string path)
        {
            bool changed = false;
            if (!path.EndsWith("\\"))
            {
                path = path + "\\";
                changed = true;
            }
            return changed;
        }

        // Giving priority to Arguments : Language can be passed as arguments
        //<InventorHoleDBDir>  <SolidEdgeBaseFilesDir>
        [STAThread]
        static void Main(string[] args)
        {
            // The resolver is hooked before any localized resource is touched, so lookups of the
            // satellite resource assembly for the UI culture can be served from the resdlls folder
            // beside the executable.
            AppDomain.CurrentDomain.AssemblyResolve += ResolveAssembly;
            int i = 0;
            string CultureName = System.Globalization.CultureInfo.CurrentCulture.Name;
            System.Threading.Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(CultureName);
            // The Win32 thread UI language is set to the same LCID so that native dialogs match
            // the managed UI culture.
            // kernel32 and user32 are there only on Windows.
            bool bIsWindows = System.Environment.OSVersion.Platform == PlatformID.Win32NT;
            // Takes the LCID of the current culture, for example 1033 for en-US, and narrows it to
            // the 16-bit value that SetThreadUILanguage takes.
            ushort LangId = (ushort)(new CultureInfo(CultureName, false).LCID);
            if (bIsWindows)
                SetThreadUILanguage(LangId);

            // Fetched before argument handling so the form branch can hide this window; it stays
            // zero off Windows.
            IntPtr hWndCmdWindow = bIsWindows ? GetConsoleWindow() : IntPtr.Zero;
            foreach (string strArgument in args)
            {
                // Write out the argument that is being processed
                i++;
                Console.WriteLine("\nArgument #{0} = {1}", i, strArgument);
            }
            Console.WriteLine("\n\n");

            string InventorBackUpDir = "";
            string SolidEdgeFilesFolder = "";
            string SolidEdgeInchTemplateFile = "";
            string SolidEdgeMMTemplateFile = "";
            // Exactly four arguments select console mode, in this order: Inventor folder, Solid
            // Edge output folder, inch template, metric template. Any other count, including none,
            // opens the form instead.
            if (args.Length == 4)
            {
                InventorBackUpDir = args[0];
                // Console-mode folders are given a trailing backslash because file names are later
                // appended to them directly, as in SolidEdgeFilesFolder + sheetName and
                // INVFileFolder + "thread.xls".
                addTrailingSlash(ref InventorBackUpDir);
                SolidEdgeFilesFolder = args[1];
                addTrailingSlash(ref SolidEdgeFilesFolder);
                SolidEdgeInchTemplateFile = args[2];
                // A template given without a backslash or slash is treated as a file name inside the
                // target folder.
                if(!SolidEdgeInchTemplateFile.Contains("\\") && !SolidEdgeInchTemplateFile.Contains("/"))
                {
                    SolidEdgeInchTemplateFile = SolidEdgeFilesFolder + SolidEdgeInchTemplateFile;
                }
                SolidEdgeMMTemplateFile = args[3];
                if(!SolidEdgeMMTemplateFile.Contains("\\") && !SolidEdgeMMTemplateFile.Contains("/"))
                {
                    SolidEdgeMMTemplateFile = SolidEdgeFilesFolder + SolidEdgeMMTemplateFile;
                }
            }
            else
            {
                CultureName = System.Globalization.CultureInfo.CurrentCulture.Name;
                System.Threading.Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(CultureName);

                //  Removing the Console
                if (bIsWindows)
                    ShowWindow(hWndCmdWindow, SW_HIDE);
                // Set before the form runs so that later migration code shows message boxes and
                // uses the UI path joining. Application.Run blocks until the form closes.
                bIsUIApplication = true;
                //Run UI
                System.Windows.Forms.Application.Run(new INVHoleDBUI_Form());                
            }
            // Reached in both modes; in console mode it receives the four parsed paths and runs
            // the whole migration.
            INVHoleDataMigToSE(ref InventorBackUpDir, ref SolidEdgeFilesFolder, ref SolidEdgeInchTemplateFile, ref SolidEdgeMMTemplateFile, CultureName,ref bIsMigComplete);
        }

        /// <summary>
        /// Runs one full migration and always leaves through the Proceed label. Each handled
        /// failure sets Message, shows a box in UI mode and jumps there, and success reaches it
        /// after both passes. The common exit therefore quits Excel on every handled outcome.
        /// </summary>
        public static void INVHoleDataMigToSE(ref string INVFileFolder, ref string SolidEdgeFilesFolder, ref string inchTemplateName, ref string mmTemplateName, string strCultureName, ref bool bIsMigComplete)
        {
            #region Build the Sheets and open each Workbooks
            string inchtemplatefile = " ";
            string tapredthreadfile = null;
            Workbook XLtapperedthread = null;
            Workbook XLinchtemplate = null;
            Workbook XLthreadFile = null;
            Worksheet XLtaperedWrksht = null;
            WriteMode copyMode = WriteMode.Append;
            DirectoryInfo INV = null;
            // A run begins with no sheet mapped and no database made or skipped (the dialog may
            // run again).
            mapDataBaseNames.Clear();
            SkipFile.Clear();
            ProcessedFiles.Clear();

            // Excel is started here and reused by every Open below. If it fails to start, xlApp
            // stays null and the first Open fails into its catch block.
            OpenExcelApp();

            // Only a SecurityException from the constructor is handled here; other constructor
            // exceptions propagate to the caller.
            try
            {
                INV = new DirectoryInfo(INVFileFolder);
            }
            catch (SecurityException)
            {
                Message = "Folder Path for Inventor Excel Files is inaccessible!";
                if (bIsUIApplication)
                {
                    System.Windows.Forms.MessageBox.Show(Resources.str_InvExlFilePath, Resources.strMessageTitle, MessageBoxButtons.OK);
                }                
                goto Proceed;
            }
            if (INV == null)
            {
                Message = "Invalid Folder Path for Inventor";
                if (bIsUIApplication)
                {
                    System.Windows.Forms.MessageBox.Show(Resources.str_InvFolderPath, Resources.strMessageTitle, MessageBoxButtons.OK);
                }                
                goto Proceed;
            }

            try
            {
                SE = new DirectoryInfo(SolidEdgeFilesFolder);
            }
            catch (SecurityException)
            {
                Message = "Folder Path for Solid Edge Excel Files is inaccessible!";
                if (bIsUIApplication)
                {
                    System.Windows.Forms.MessageBox.Show(Resources.str_SEExlFilePath, Resources.strMessageTitle, MessageBoxButtons.OK);
                }                
                goto Proceed;
            }
            if (SE == null)
            {
                Message = "Invalid Folder Path for Solid Edge";
                if (bIsUIApplication)
                {
                    System.Windows.Forms.MessageBox.Show(Resources.str_SEFolderPath, Resources.strMessageTitle, MessageBoxButtons.OK);
                }                
                goto Proceed;
            }

            // UI-mode folders don't pass through addTrailingSlash, so a backslash is inserted
            // before the fixed file names. Console-mode folders already end in one.
            if (bIsUIApplication)
            {
                tapredthreadfile = INVFileFolder + "\\thread.xls";
                inchtemplatefile = INVFileFolder + "\\clearance.xls";
            }
            else
            {
                tapredthreadfile = INVFileFolder + "thread.xls";
                inchtemplatefile = INVFileFolder + "clearance.xls";
            }
            try
            {
                XLthreadFile = xlApp.Workbooks.Open(tapredthreadfile);
            }
            catch (System.Exception)
            {
                Message = "Failed to open the file :\t" + tapredthreadfile + " \n in Microsoft Excel! \nPlease check whether the file exists at the given path or not!";
                if (bIsUIApplication)
                {
                    System.Windows.Forms.MessageBox.Show(Resources.strOfficeInstall, Resources.strMessageTitle, MessageBoxButtons.OK);
                }
                goto Proceed;
            }
            // A sheet whose first word, upper-cased, is one of these standards is named by that
            // word alone. Any other sheet keeps its full name.
            HashSet<string> templateList = new HashSet<string>();
            templateList.Add("ANSI");
            templateList.Add("ISO");
            templateList.Add("DIN");
            templateList.Add("JIS"); 
            templateList.Add("BSP");
            templateList.Add("GB");
            templateList.Add("GOST");

            UnitSystem units;
            ThreadType thread_type;

            Console.WriteLine("\nPlease Wait...{0} File is Migrating..", tapredthreadfile);
            foreach (Worksheet ws in XLthreadFile.Worksheets)
            {
                String XLfileName, XLtempFile;
                
                string unitName = ws.Cells[1, 1].Value;
                units = unitName.Contains("I") ? UnitSystem.Imperial : UnitSystem.Metric;
                if (unitName.Contains("X"))
                {
                    Console.WriteLine("\n{0} contains External Threads Data only.\nIgnoring Migration for the threads in {0}", ws.Name);
                    continue;
                }
                else if (unitName.Contains("T"))
                    thread_type = ThreadType.Tapered_Thread;
                else if(ws.Name.ToLower().Contains("pipe"))
                    thread_type = ThreadType.Straight_Pipe;
                else
                    thread_type = ThreadType.Standard_Thread;

                // For example, a sheet "iso metric profile" gives INV_ISO, while "Whitworth
                // threads" gives INV_Whitworth threads with its original case kept.
                string sheetName = ws.Name.Split(' ')[0].ToUpper();
                if (templateList.Contains(sheetName))
                    sheetName = "INV_" + sheetName;
                else
                    sheetName = "INV_" + ws.Name;
                            
                // UI mode inserts a backslash between folder and file, while console mode relies
                // on the trailing one added in Main. Imperial sheets use the inch template and a "
                // Inch.xlsx" name; metric sheets use the metric template and " Metric.xlsx".
                if (bIsUIApplication)
                {
                    if (units == UnitSystem.Imperial)
                    {
                        // Each worksheet name is mapped once across both source workbooks: the
                        // clearance pass leaves a name mapped here as it is.
                        mapDataBaseNames.Add(ws.Name,  sheetName + " Inch");
                        XLfileName = SolidEdgeFilesFolder + "\\" + sheetName + " Inch.xlsx";
                        XLtempFile = inchTemplateName;
                    }
                    else
                    {
                        mapDataBaseNames.Add(ws.Name, sheetName + " Metric");
                        XLfileName = SolidEdgeFilesFolder + "\\" + sheetName + " Metric.xlsx";
                        XLtempFile = mmTemplateName;
                    }
                }
                else
                {
                    if (units == UnitSystem.Imperial)
                    {
                        mapDataBaseNames.Add(ws.Name, sheetName + " Inch");
                        XLfileName = SolidEdgeFilesFolder + sheetName + " Inch.xlsx";
                        XLtempFile = inchTemplateName;
                    }
                    else
                    {
                        mapDataBaseNames.Add(ws.Name, sheetName + " Metric");
                        XLfileName = SolidEdgeFilesFolder + sheetName + " Metric.xlsx";
                        XLtempFile = mmTemplateName;
                    }
                }
                // The result is "" when a workbook is ready to write. It is "1" when the output
                // existed before this run and wasn't made by it; the sheet is then skipped and the
                // file recorded so the clearance pass skips it too. Any other text is an error
                // that ends the run.
                string result = OpenSEExcelTemplate(ref XLtempFile, ref XLfileName, out XLinchtemplate);
                if (result.CompareTo("1") == 0)
                {
                    Console.WriteLine("\nOmitting the migration of threads to the file {0} as it existed even before starting migration!", XLfileName);
                    SkipFile.Add(XLfileName);
                    continue;
                }
                else if(result.CompareTo("")!=0)
                {
                    goto Proceed;
                }
                Console.WriteLine("\nStarting Migration of {0}...", ws.Name);
                // Thread rows go to the fourth worksheet of the output copy.
                XLtaperedWrksht = XLinchtemplate.Worksheets[4];
                MigrateThreadSheet(XLinchtemplate, ws, XLtaperedWrksht, WriteMode.Append, units, thread_type);
                // Saving on close matters here: a later sheet mapped to the same file reopens it
                // from disk through ProcessedFiles, and MigrateThreadSheet finds its write row
                // from the saved rows.
                XLinchtemplate.Close(true);
                ProcessedFiles.Add(XLfileName);
                Console.WriteLine("\nFinished Migrating {0}...", ws.Name);

            }
            // Closes whatever is still open, including thread.xls, without saving, so the source
            // workbook is not written.
            foreach (Workbook XLwb in xlApp.Workbooks)
            {
                Console.WriteLine("\nClosing File {0} without saving...", XLwb.Name);
                XLwb.Close(false);
            }
            Console.WriteLine("\nThread Data Migration Completed!!!\n");

            try
            {
                XLtapperedthread = xlApp.Workbooks.Open(inchtemplatefile);
            }
            catch (System.Exception)
            {
                Message = "Failed to open the file :\t" + inchtemplatefile + " \n in Microsoft Excel! \nPlease check whether the file exists at the given path or not!";
                if (bIsUIApplication)
                {
                    System.Windows.Forms.MessageBox.Show(Resources.strOfficeInstall, Resources.strMessageTitle, MessageBoxButtons.OK);
                }
                goto Proceed;
            }

            Console.WriteLine("\n\n\nPlease wait...{0} File Migartion Starts.. ", inchtemplatefile);
            foreach (Worksheet ws in XLtapperedthread.Worksheets)
            {
                String XLfileName, XLtempFile;
                string sheetName = ws.Name.Split(' ')[0].ToUpper();
                if (templateList.Contains(sheetName))
                    sheetName = "INV_" + sheetName;
                else
                    sheetName = "INV_" + ws.Name;

                string unitType = ws.Cells[1, 1].Value;


                units = unitType.Contains("I") ? UnitSystem.Imperial : UnitSystem.Metric;
                if (bIsUIApplication)
                {
                    if (units == UnitSystem.Imperial)
                    {
                        // In UI mode these two sheets are left out of the name map but are still
                        // migrated. A sheet named as one of thread.xls keeps the mapping the thread
                        // pass gave it, as a name can be added only once.
                        if (!ws.Name.Contains("Unified Screw Threads") && !ws.Name.Contains("Metric M Profile") && !mapDataBaseNames.ContainsKey(ws.Name))
                        {
                            mapDataBaseNames.Add(ws.Name, sheetName + " Inch");
                        }
                        XLfileName = SolidEdgeFilesFolder + "\\" + sheetName + " Inch.xlsx";
                        XLtempFile = inchTemplateName;
                    }
                    else
                    {
                        if (!ws.Name.Contains("Unified Screw Threads") && !ws.Name.Contains("Metric M Profile") && !mapDataBaseNames.ContainsKey(ws.Name))
                        {
                            mapDataBaseNames.Add(ws.Name, sheetName + " Metric");
                        }
                            
                        XLfileName = SolidEdgeFilesFolder + "\\" + sheetName + " Metric.xlsx";
                        XLtempFile = mmTemplateName;
                    }
                }
                else
                {
                    if (units == UnitSystem.Imperial)
                    {
                        // Console mode maps every clearance sheet name that the thread pass hasn't
                        // already mapped.
                        if (!mapDataBaseNames.ContainsKey(ws.Name))
                            mapDataBaseNames.Add(ws.Name, sheetName + " Inch");
                        XLfileName = SolidEdgeFilesFolder + sheetName + " Inch.xlsx";
                        XLtempFile = inchTemplateName;
                    }
                    else
                    {
                        if (!mapDataBaseNames.ContainsKey(ws.Name))
                            mapDataBaseNames.Add(ws.Name, sheetName + " Metric");
                        XLfileName = SolidEdgeFilesFolder + sheetName + " Metric.xlsx";
                        XLtempFile = mmTemplateName;
                    }
                }                    
                // Files skipped in the thread pass are skipped here as well. Any other non-empty
                // return ends the run, including "1" for a file that existed before the run but
                // that no thread sheet targeted.
                if (SkipFile.Contains(XLfileName))
                {
                    Console.WriteLine("\nOmitting the migration of threads to the file {0} as it existed even before starting migration!", XLfileName);
                    continue;
                }
                else if(OpenSEExcelTemplate(ref XLtempFile, ref XLfileName, out XLinchtemplate).CompareTo("")!=0)
                {
                    goto Proceed;
                }
                Console.WriteLine("\nStarting Migration of {0}...", ws.Name);
                // copyMode is Append, so MigrateHoleSheet writes below the last filled row of each
                // target sheet.
                MigrateHoleSheet(XLinchtemplate, ws, copyMode, units);
                XLinchtemplate.Close(true);
                Console.WriteLine("\nFinished Migrating {0}...", ws.Name);

            }

            // Closing File without saving to avoid change in date of the file                
            foreach (Workbook XLwb in xlApp.Workbooks)
            {
                Console.WriteLine("\nClosing File {0} without saving...", XLwb.Name);
                XLwb.Close(false);
            }

            // Reached only when both passes finish; the success text and flag are set here and
            // nowhere else.
            Message = "Hole Data is successfully Migrated in " + SolidEdgeFilesFolder;
            bIsMigComplete = true;

            #endregion
        // Common exit for success and every handled failure. It prints Message, quits Excel, and
        // in console mode waits for a key so the output stays readable.
        Proceed:
            if (!Message.Equals(""))
            { Console.WriteLine(Message); }
            CloseExcelApp();
            if (!bIsUIApplication)
            {
                Console.ReadKey();
            }
        }

        /// <summary>
        /// Creates the shared Excel instance only when none exists, so repeated calls reuse it. A
        /// SystemException during creation is printed and leaves xlApp null.
        /// </summary>
        public static void OpenExcelApp()
        {
            try
            {
                if (xlApp == null)
                {
                    xlApp = new Microsoft.Office.Interop.Excel.Application();
                }
            }
            catch (SystemException ex)
            {
                Console.WriteLine(ex.Message);
            }
        }

        /// <summary>
        /// Quits the Solid Edge application held in the static field when one is set; otherwise
        /// does nothing.
        /// </summary>
        public static void quitUtility()
        {
            if(application != null)
            application.Quit();
        }

        /// <summary>
        /// Serves only requests for the executable's own resources assembly, such as
        /// MyTool.resources for MyTool.exe; any other name returns null so normal resolution goes
        /// on. It first looks in resdlls\&lt;LCID&gt; beside the executable, with the LCID as four
        /// lowercase hex digits (0407 for de-DE). It then tries the parent culture's folder (0007
        /// for de). A failed load falls through to the next try.
        /// </summary>
        private static System.Reflection.Assembly ResolveAssembly(object sender, ResolveEventArgs args)
        {
            string resxDLLFileName = System.IO.Path.GetFileNameWithoutExtension(System.Windows.Forms.Application.ExecutablePath);
            AssemblyName assemblyName = new AssemblyName(args.Name);
            if (!assemblyName.Name.Equals(resxDLLFileName + ".resources", StringComparison.OrdinalIgnoreCase))
                return null;

            // Load assembly from where EXE is located
            string folderPath = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);

            string resxFileName = System.IO.Path.GetFileName(System.IO.Path.ChangeExtension(System.Windows.Forms.Application.ExecutablePath, ".resources.dll"));
            Debug.WriteLine("using resource language folder " + assemblyName.CultureInfo.LCID.ToString("x4"));
            string resxLangPath = System.IO.Path.Combine(folderPath, @"resdlls\" + assemblyName.CultureInfo.LCID.ToString("x4") + @"\" + resxFileName);
            try
            {
                return System.Reflection.Assembly.LoadFrom(resxLangPath);
            }
            catch(Exception e)
            {
                string s = e.Message;
            }

            // try sub language name fallback
            Debug.WriteLine("using resource language folder " + assemblyName.CultureInfo.Parent.LCID.ToString("x4"));
            resxLangPath = System.IO.Path.Combine(folderPath, @"resdlls\" + assemblyName.CultureInfo.Parent.LCID.ToString("x4") + @"\" + resxFileName);
            try
            {
                return System.Reflection.Assembly.LoadFrom(resxLangPath);
            }
            catch (Exception)
            {
            }

            return null;
        }
        /// <param name="SolidEdgeXlsTemplate"></param>
        /// <param name="OutFile"></param>
        /// <param name="XlInWorkBook"></param>
        public static string OpenSEExcelTemplate(ref string SolidEdgeXlsTemplate, ref string OutFile, out Workbook XlInWorkBook)
        {
            // Gives the caller an open workbook for OutFile and reports the outcome in the return
            // value. When OutFile doesn't exist, the template is opened, saved as a copy to
            // OutFile and closed, and the copy is opened and cleared below. When OutFile exists,
            // it is reopened only if this run created it; otherwise the method returns "1" with a
            // null workbook. Failures set Message and return that text, so any non-empty value
            // other than "1" means an error.
            XlInWorkBook = null;
            // Restarts Excel when CloseExcelApp has already run or Excel never started.
            if (xlApp == null)
            {
                OpenExcelApp();
            }
            if (!File.Exists(OutFile))
            {
                try
                {
                    XlInWorkBook = xlApp.Workbooks.Open(SolidEdgeXlsTemplate);
                }
                catch (System.Exception)
                {
                    Message = "Failed to open the file :\t" + SolidEdgeXlsTemplate + " \n in Microsoft Excel! \nPlease check whether the file exists at the given path or not!";
                    if (bIsUIApplication)
                    {
                        System.Windows.Forms.MessageBox.Show(Resources.strFileError + SolidEdgeXlsTemplate, Resources.strMessageTitle, MessageBoxButtons.OK);
                    }
                    
                    return Message;
                }
                if (XlInWorkBook == null)
                {
                    Message = "Failed to open the file :\t" + SolidEdgeXlsTemplate + " \n in Microsoft Excel! \nPlease check whether the file exists at the given path or not!";
                    if (bIsUIApplication)
                    {
                        System.Windows.Forms.MessageBox.Show(Resources.strFileError + SolidEdgeXlsTemplate, Resources.strMessageTitle, MessageBoxButtons.OK);
                    }                    
                    return Message;
                }
                // SaveCopyAs writes the copy without changing the template on disk. The template
                // workbook is then closed and the copy opened in its place.
                XlInWorkBook.SaveCopyAs(OutFile);
                XlInWorkBook.Close();

                try
                {
                    XlInWorkBook = xlApp.Workbooks.Open(OutFile);
                }
                catch (System.Exception)
                {
                    Message = "Failed to open the file :\t" + OutFile + " \n in Microsoft Excel! \nPlease check whether the file exists at the given path or not!";
                    if (bIsUIApplication)
                    {
                        System.Windows.Forms.MessageBox.Show(Resources.strFileError + OutFile, Resources.strMessageTitle, MessageBoxButtons.OK);
                    }                    
                    return Message;
                }

                int countWs = XlInWorkBook.Worksheets.Count;
                // Sheets 1 and 2 keep their contents. From sheet 3 on, entire rows from 2 up to
                // the used-range row count are cleared; for example, a used range of 40 rows
                // clears rows 2 to 40, leaving row 1.
                for (int i = 3; i <= countWs; i++)
                {
                    Worksheet ws = XlInWorkBook.Sheets[i];
                    if (ws.UsedRange.Rows.Count > 1)
                    {
                        var range = ws.get_Range("A2:A" + ws.UsedRange.Rows.Count);
                        range.EntireRow.Clear();
                    }
                    XlInWorkBook.Save();
                }
                return "";
            }
            else
            {
                if (ProcessedFiles.Contains(OutFile))
                {
                    XlInWorkBook = xlApp.Workbooks.Open(OutFile);
                    return "";
                }
                else
                {
                    XlInWorkBook = null;
                    return "1";                    
                }
            }
        }

        /// <param name="SEWorkBook"></param>
        /// <param name="ThreadWorksheet"></param>
        /// <param name="SEWorksheet"></param>
        /// <param name="copymode"></param>
        public static void MigrateThreadSheet(Workbook SEWorkBook, Worksheet ThreadWorksheet, Worksheet SEWorksheet, WriteMode copymode, UnitSystem units, ThreadType thread_type)
        {
            // Appends one row to SEWorksheet for each row of ThreadWorksheet from row 4 to the
            // last filled cell in column A. Non-tapered rows with an empty column 21 are skipped.
            // The sheet-level thread_type chooses between the tapered layout and the standard/pipe
            // layout, and within the latter a per-row class decides whether the pipe columns are
            // written. Every written row gets the type, its text name, the derived thread name and
            // the column-5 factor in columns 1, 2, 3 and 22.
            string strPitchType = ThreadWorksheet.Cells[1, 1].Value;

            var sortCol = 1;
            // A backward Find that starts at A1 wraps to the bottom of the column, so it returns
            // the lowest non-empty row of column A. If column A holds no value, Find gives null
            // and the .Row call throws.
            int last_row = ThreadWorksheet.Cells[1, sortCol].EntireColumn.Find("*", System.Reflection.Missing.Value, Microsoft.Office.Interop.Excel.XlFindLookIn.xlValues, Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, Microsoft.Office.Interop.Excel.XlSearchDirection.xlPrevious, false, System.Reflection.Missing.Value, System.Reflection.Missing.Value).Row;
            int first_readRow = 4;
            // Find goes upward from row last_row of the target's column A, wrapping past row 1,
            // and writing starts one row below the first filled cell it meets. A fresh copy keeps
            // only row 1.
            int current_writeRow = SEWorksheet.Cells[last_row, sortCol].EntireColumn.Find("*", System.Reflection.Missing.Value, Microsoft.Office.Interop.Excel.XlFindLookIn.xlValues, Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, Microsoft.Office.Interop.Excel.XlSearchDirection.xlPrevious, false, System.Reflection.Missing.Value, System.Reflection.Missing.Value).Row + 1;

            // Indexed by (int)thread_type for column 2, so ThreadType's values must match these
            // positions.
            string[] thread_types = { "All Type", "Standard Thread", "Straight Pipe Thread", "Tapered Pipe Thread" };
            // Order matters because the first match wins; UNS is tried before NS, so a name ending
            // in UNS is not reduced to NS.
            string[] sizeableThreads = { "UNM", "UNC","M", "UNF", "UNEF", "UNS", "UN", "NS", "TR", "G", "Rp", "Rd"};
            string[] taperedThreads = { "NPT", "Rc", "M" };
            string threadName = null;
            bool bIsSizableThread = false;
            bool bIsTaperedThread = false;
            double Conversion_Factor = 0.0;
            ThreadType row_thread_type;
            for (int current_Readrow = first_readRow; current_Readrow <= last_row; current_Readrow++)
            {
                // Column 5 is read as a double. When A1 contains Q the value is inverted, and for
                // a metric sheet then scaled by 25.4; for example, 20 gives 0.05 and then 1.27.
                Conversion_Factor = ThreadWorksheet.Cells[current_Readrow, 5].Value;
                if (strPitchType.Contains("Q"))
                {
                    Conversion_Factor = 1.0 / Conversion_Factor;
                    if(units == UnitSystem.Metric)
                        Conversion_Factor = Conversion_Factor * 25.4;
                }
                if (thread_type == ThreadType.Tapered_Thread)
                {
                    // Tapered rows take the name from column 2 and match a prefix (metric) or
                    // suffix (imperial) from taperedThreads. For example, metric "Rc 1/8" with
                    // factor 0.907 gives Rcx0.907, and imperial "1/8 NPT" gives NPT. With no
                    // match, threadName stays the full string.
                    string ThreadNameFullString = ThreadWorksheet.Cells[current_Readrow, 2].Value.ToString();
                    foreach (string taps in taperedThreads)
                    {
                        if (units == UnitSystem.Metric)
                            bIsTaperedThread = ThreadNameFullString.StartsWith(taps);
                        else
                            bIsTaperedThread = ThreadNameFullString.EndsWith(taps);
                        if (bIsTaperedThread == true)
                        {
                            if (units == UnitSystem.Metric)
                            {
                                threadName = taps + "x" + Conversion_Factor;
                                break;
                            }
                            else
                            {
                                threadName = taps;
                                break;
                            }                                
                        }
                        threadName = ThreadNameFullString;
                    }
                    // Text format is set before the name is written so Excel stores it as text
                    // rather than converting it to a number or date.
                    SEWorksheet.Cells[current_writeRow, 4].NumberFormat = "@";
                    SEWorksheet.Cells[current_writeRow, 4].Value = ThreadNameFullString;
                    SEWorksheet.Cells[current_writeRow, 5] = ThreadWorksheet.Cells[current_Readrow, 3];
                    SEWorksheet.Cells[current_writeRow, 6] = ThreadWorksheet.Cells[current_Readrow, 19];
                    SEWorksheet.Cells[current_writeRow, 9] = ThreadWorksheet.Cells[current_Readrow, 3];
                    SEWorksheet.Cells[current_writeRow, 10] = ThreadWorksheet.Cells[current_Readrow, 14];
                    SEWorksheet.Cells[current_writeRow, 11] = ThreadWorksheet.Cells[current_Readrow, 12];
                    SEWorksheet.Cells[current_writeRow, 12] = ThreadWorksheet.Cells[current_Readrow, 21];
                    SEWorksheet.Cells[current_writeRow, 13] = ThreadWorksheet.Cells[current_Readrow, 17];
                    SEWorksheet.Cells[current_writeRow, 14].NumberFormat = "@";
                    SEWorksheet.Cells[current_writeRow, 14].Value = ThreadNameFullString;
                    SEWorksheet.Cells[current_writeRow, 15].NumberFormat = "@";
                    SEWorksheet.Cells[current_writeRow, 15] = ThreadNameFullString;
                }

                else
                {
                    string ThreadNameFullString = ThreadWorksheet.Cells[current_Readrow, 3].Value.ToString();
                    string threadClass = ThreadWorksheet.Cells[current_Readrow, 6].Value;
                    string pipeClass = ThreadWorksheet.Cells[current_Readrow, 14].Value;

                    #region THREAD TYPES
                    // Rows with an empty column 21 are skipped without writing and without
                    // advancing the write row, so the output has no gap.
                    if (ThreadWorksheet.Cells[current_Readrow, 21].Value == null)
                    {
                        showProgress(current_Readrow, first_readRow, last_row);
                        continue;
                    }
                    // A class of A or B in column 6 or 14 makes the row straight pipe. This choice
                    // only decides the name rules and the pipe columns; columns 1 and 2 still use
                    // the sheet-level type.
                    if ((threadClass == "A") || (pipeClass == "A") || (threadClass == "B") || (pipeClass == "B"))
                        row_thread_type = ThreadType.Straight_Pipe;
                    else
                        row_thread_type = ThreadType.Standard_Thread;
                    #endregion
                    // Get the name of the current thread
                    threadName = null;
                    // Metric names match by prefix and imperial names by suffix. Metric standard
                    // rows add x and column 5; for example, "M10x1.5" with 1.5 in column 5 gives
                    // Mx1.5.
                    foreach (string standard in sizeableThreads)
                    {
                        if (units == UnitSystem.Metric)
                            bIsSizableThread = ThreadNameFullString.StartsWith(standard);
                        else
                            bIsSizableThread = ThreadNameFullString.EndsWith(standard);
                        if (bIsSizableThread == true)
                        {   
                            if( units == UnitSystem.Metric && row_thread_type == ThreadType.Standard_Thread)
                            {
                                threadName = standard + "x" + ThreadWorksheet.Cells[current_Readrow,5].Value;
                            }
                            else
                            {
                                threadName = standard;
                            }
                            break;
                        }
                    }

                    // When no listed standard matches, the name is built from column 4, cleaned by
                    // the pattern only when that leaves some text. Metric standard rows add x and
                    // column 5, and every such name ends in _Class plus column 6. For example, an
                    // imperial row with ABC in column 4, left unchanged by the pattern, and class
                    // 2B gives ABC_Class2B.
                    if(threadName == null)
                    {
                        if (row_thread_type == ThreadType.Standard_Thread)
                        {
                            threadName = ThreadWorksheet.Cells[current_Readrow, 4].Value;
                            threadName = Regex.Replace(threadName, @"[\d-x]", string.Empty);
                            if (threadName == "")
                                threadName = ThreadWorksheet.Cells[current_Readrow, 4].Value;
                        }

                        else
                            threadName = ThreadWorksheet.Cells[current_Readrow, 4].Value;

                        if (units == UnitSystem.Metric && row_thread_type == ThreadType.Standard_Thread)
                        {
                            threadName = threadName + "x" + ThreadWorksheet.Cells[current_Readrow, 5].Value;
                        }
                        threadName = threadName + "_Class" + ThreadWorksheet.Cells[current_Readrow, 6].Value;
                        bIsSizableThread = true;
                    }
                    // Source-to-target columns for these rows are 4 to 4, 1 to 5, 21 to 6 and 15
                    // to 7; straight pipe rows also copy 11 to 8 and 7 to 9.
                    SEWorksheet.Cells[current_writeRow, 4] = ThreadWorksheet.Cells[current_Readrow, 4];
                    SEWorksheet.Cells[current_writeRow, 5] = ThreadWorksheet.Cells[current_Readrow, 1];
                    SEWorksheet.Cells[current_writeRow, 6] = ThreadWorksheet.Cells[current_Readrow, 21];

                    SEWorksheet.Cells[current_writeRow, 7] = ThreadWorksheet.Cells[current_Readrow, 15];
                    
                    if (row_thread_type == ThreadType.Straight_Pipe)
                    {
                        SEWorksheet.Cells[current_writeRow, 8] = ThreadWorksheet.Cells[current_Readrow, 11];
                        SEWorksheet.Cells[current_writeRow, 9] = ThreadWorksheet.Cells[current_Readrow, 7];
                    }
                }

                // Columns 1 and 2 carry the sheet-level type passed in, not the per-row one.
                SEWorksheet.Cells[current_writeRow, 1] = thread_type;
                SEWorksheet.Cells[current_writeRow, 2] = thread_types[(int)thread_type];
                SEWorksheet.Cells[current_writeRow, 3] = threadName;
                SEWorksheet.Cells[current_writeRow, 22] = Conversion_Factor;
                current_writeRow++;
                showProgress(current_Readrow, first_readRow, last_row);
            }
        }

        /// <param name="SEWorkBook"></param>
        /// <param name="INVworksheet"></param>
        /// <param name="copymode"></param>
        public static void MigrateHoleSheet(Workbook SEWorkBook, Worksheet INVworksheet, WriteMode copymode, UnitSystem units)
        {
            // Appends hole rows from INVworksheet to the simple, counterbore and countersink
            // sheets, which are worksheets 3, 5 and 6 of SEWorkBook. Each source row from 4 to the
            // last filled cell of column A adds three rows to the simple sheet. It also adds three
            // rows to the counterbore sheet when column 8 reads "1", or to the countersink sheet
            // otherwise. So ten source rows add 30 simple rows and 30 rows split across the other
            // two.
            Microsoft.Office.Interop.Excel.Range used = INVworksheet.UsedRange;
            Worksheet grthSmple, CounterboreSmple, CountersinkSmple;
            grthSmple = SEWorkBook.Worksheets[3];
            CounterboreSmple = SEWorkBook.Worksheets[5];
            CountersinkSmple = SEWorkBook.Worksheets[6];
            int rowCount = used.Rows.Count;
            int lastrow = INVworksheet.Cells[1, 1].EntireColumn.Find("*", System.Reflection.Missing.Value, Microsoft.Office.Interop.Excel.XlFindLookIn.xlValues, Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, Microsoft.Office.Interop.Excel.XlSearchDirection.xlPrevious, false, System.Reflection.Missing.Value, System.Reflection.Missing.Value).Row;
            int currentWrecord = 4;
            // Each target sheet starts one row below its last filled cell in column A. In
            // Overwrite mode all three restart at row 2, leaving row 1.
            int grthEnd = grthSmple.Cells[1, 1].EntireColumn.Find("*", System.Reflection.Missing.Value, Microsoft.Office.Interop.Excel.XlFindLookIn.xlValues, Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, Microsoft.Office.Interop.Excel.XlSearchDirection.xlPrevious, false, System.Reflection.Missing.Value, System.Reflection.Missing.Value).Row + 1;
            int counterboreEnd = CounterboreSmple.Cells[1, 1].EntireColumn.Find("*", System.Reflection.Missing.Value, Microsoft.Office.Interop.Excel.XlFindLookIn.xlValues, Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, Microsoft.Office.Interop.Excel.XlSearchDirection.xlPrevious, false, System.Reflection.Missing.Value, System.Reflection.Missing.Value).Row + 1;
            int countersinkEnd = CountersinkSmple.Cells[1, 1].EntireColumn.Find("*", System.Reflection.Missing.Value, Microsoft.Office.Interop.Excel.XlFindLookIn.xlValues, Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, Microsoft.Office.Interop.Excel.XlSearchDirection.xlPrevious, false, System.Reflection.Missing.Value, System.Reflection.Missing.Value).Row + 1;
            if (copymode == WriteMode.Overwrite)
            {
                grthEnd = 2; counterboreEnd = 2; countersinkEnd = 2;
            }

            for (int current_Readrow = currentWrecord; current_Readrow <= lastrow; current_Readrow++)
            {
                // Column 8 is compared as text, so a numeric 1 also matches through ToString.
                if (INVworksheet.Cells[current_Readrow, 8].Value.ToString().Equals("1"))
                {
                    CopyCells(ref CounterboreSmple, ref INVworksheet, ref counterboreEnd, ref current_Readrow, HoleType.CounterBore);
                }
                else
                {
                    CopyCells(ref CountersinkSmple, ref INVworksheet, ref countersinkEnd, ref current_Readrow, HoleType.CounterSink);
                }
                // The write-row counters are passed by ref, so each CopyCells call advances that
                // sheet's counter by three.
                CopyCells(ref grthSmple, ref INVworksheet, ref grthEnd, ref current_Readrow, HoleType.Simple);
                showProgress(current_Readrow, currentWrecord, lastrow);
            }
        }
        /// <summary>
        /// Writes three rows, Close, Normal and Loose, for one source row. Columns 1 and 2 are
        /// copied, column 3 gets the size name, and column 4 comes from source column 3, 4 or 5 in
        /// turn. Counterbore and countersink rows also copy source columns 6 and 7 into 5 and 6,
        /// and countersink rows put -1 in column 7. current_writeRow ends three rows further on,
        /// while current_Readrow is not changed.
        /// </summary>
        public static void CopyCells(ref Worksheet SEworksheet, ref Worksheet INVworksheet, ref int current_writeRow, ref int current_Readrow, HoleType type)
        {
            string[] sizeNames = { "Close", "Normal", "Loose" };

            for (int j = 0; j < 3; j++)
            {
                if (type != HoleType.Simple)
                {
                    SEworksheet.Cells[current_writeRow, 5] = INVworksheet.Cells[current_Readrow, 6];
                    SEworksheet.Cells[current_writeRow, 6] = INVworksheet.Cells[current_Readrow, 7];
                }
                if (type == HoleType.CounterSink)
                {
                    SEworksheet.Cells[current_writeRow, 7] = -1;
                }
                SEworksheet.Cells[current_writeRow, 1] = INVworksheet.Cells[current_Readrow, 1];
                SEworksheet.Cells[current_writeRow, 2] = INVworksheet.Cells[current_Readrow, 2];
                SEworksheet.Cells[current_writeRow, 3] = sizeNames[j];
                SEworksheet.Cells[current_writeRow, 4] = INVworksheet.Cells[current_Readrow, 3 + j];
                current_writeRow++;
            }
        }

        /// <summary>
        /// Prints the share of rows done, rounded to the nearest percent, over the same console
        /// line via \r. For example, first 4, last 14 and current 9 give 5 × 10 + 0.5 = 50.5, shown
        /// as 50; the last row gives 100.
        /// </summary>
        public static void showProgress(int current_Readrow, int first_readRow, int lastRow)
        {
            Int32 percent = (int)(((current_Readrow - first_readRow) * (100.0 / (lastRow - first_readRow))) + .5);
            Console.Write("\r{0}% Migration Completed...", percent);
        }
    }
}

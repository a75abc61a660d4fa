/*
 * Runs a Windows form that gathers four paths (an Inventor hole database folder, a Solid Edge
 * output folder, and inch and metric Excel templates) and hands them to DBUtils for the migration.
 * Paths come back from application settings on Load. Populate Default fills them by asking hidden
 * Solid Edge and Inventor instances created through their ProgIDs, and the folder and file dialogs
 * let the user pick them by hand. Each picker enables Run once all four boxes hold text. Run
 * copies the boxes into static fields, and SetPathForCurrentRun saves those to settings for the
 * next start. Closing the form, including by Escape, ends the whole process.
 */
using System;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using vistaBStyleFolderBrw = VistaStyleFolderBrowser;

namespace SEHolePipeFromINV
{
    public partial class INVHoleDBUI_Form : Form
    {
        /// <summary>
        /// Solid Edge instance shared by startSE, GetOutputDirFromSEHolePath and QuitUtility. It is
        /// null while none is held, and GetOutputDirFromSEHolePath sets it back to null after
        /// quitting an instance it started.
        /// </summary>
        static SolidEdge.Framework.Interop.Application application;
        /// <summary>
        /// Overwritten from the Solid Edge instance each time GetOutputDirFromSEHolePath reaches
        /// it.
        /// </summary>
        public static string _strSERegistryPath;
        /// <summary>
        /// Gates the message box in startSE; while false, a failed start only writes a line to the
        /// console.
        /// </summary>
        public static bool bIsUIApplication = false;
        /// <summary>
        /// Copies of the four text boxes taken by btn_Run_Click. SetPathForCurrentRun saves exactly
        /// these, so they must be set before it runs. Only the last has an initializer, but static
        /// strings start as null anyway.
        /// </summary>
        public static string _strTxtFrmUI_SE, _strTxtFrmUI_INV, _strTxtFrmUI_INCHTEMP, _strTxtFrmUI_METRICTEMP = null;
        /// <summary>
        /// Instance copies of the same four paths. They are passed by reference to the migration
        /// call, which can therefore reassign them.
        /// </summary>
        public string INVFolderPath, SolidEdgeFilesFolderPath, inchTemplatePath, mmTemplatePath;
        /// <summary>
        /// Set to true once Inventor answered in GetSldedbFilePathFromINV; nothing in this form
        /// clears it.
        /// </summary>
        public static Boolean isINVStarted = false;
        /// <summary>
        /// Set when GetOutputDirFromSEHolePath starts Solid Edge itself. Nothing here resets it, so
        /// from then on every call also quits the shared instance when it finishes.
        /// </summary>
        public static Boolean isSEStarted = false;
        /// <summary>
        /// Filled by reference from the migration call; Run shows the completion message and the
        /// mapping dialog only when it is true.
        /// </summary>
        public static bool bIsMigComplete = false;// to decide if dialog result shall be displayed or not
        /// <summary>
        /// Only builds the controls and wires the handlers; saved paths are put into the boxes
        /// later, by the Load handler.
        /// </summary>
        public INVHoleDBUI_Form()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Opens the mapping form modally, so this form waits until it is closed; a completed run
        /// opens the same form.
        /// </summary>
        private void btn_HoleMapping_Click(object sender, EventArgs e)
        {
            this.btn_HoleMapping.UseMnemonic = true;
            INVHoleMappingUI_Form invhole = new INVHoleMappingUI_Form();
            invhole.ShowDialog();
        }

        /// <summary>
        /// Picks the Inventor hole database folder. The dialog starts at the current text, or at
        /// the user's documents folder when the box is empty. Cancelling leaves the box as it was,
        /// and this handler can enable Run but never disables it.
        /// </summary>
        private void btn_INVHoleDBFile_Click(object sender, EventArgs e)
        {
            btn_INVHoleDBFile.UseMnemonic = true;
            string strPath = null;
            if (!string.IsNullOrEmpty(txt_INVHoleDBFile.Text))
            {
                strPath = txt_INVHoleDBFile.Text;

            }
            else
            {
                strPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            }
            vistaBStyleFolderBrw.FolderSelectDialog objFSD = new vistaBStyleFolderBrw.FolderSelectDialog();
            objFSD.InitialDirectory = strPath;
            objFSD.Title = Resources.strSelFolder;
            // Text and tooltip change only when Show returns true, and FileName is then taken as
            // the chosen folder.
            if (objFSD.Show(this.Handle))
            {
                this.txt_INVHoleDBFile.Text = objFSD.FileName;
                toolTip_LocMigInvHOleDBFile.SetToolTip(this.txt_INVHoleDBFile, this.txt_INVHoleDBFile.Text);
            }
            // Picking a path here only enables Run when the other three boxes are already filled.
            // For example, with an empty metric box Run keeps its previous state.
            if (!string.IsNullOrEmpty(txt_INVHoleDBFile.Text) && (!string.IsNullOrEmpty(txt_INVHoleDBMigFileLoc.Text)) && (!string.IsNullOrEmpty(txt_INVHoleInchTemp.Text) && (!string.IsNullOrEmpty(txt_INVHoleMetricTemp.Text))))
            {
                btn_Run.Enabled = true;
            }
        }

        /// <summary>
        /// Same flow as the database folder picker, for the Solid Edge output folder; Run later
        /// refuses this path if the folder does not exist on disk.
        /// </summary>
        private void btn_INVHoleDBMigFileLoc_Click(object sender, EventArgs e)
        {
            btn_INVHoleDBMigFileLoc.UseMnemonic = true;
            string strPath = null;
            if (!string.IsNullOrEmpty(txt_INVHoleDBMigFileLoc.Text))
            {
                strPath = txt_INVHoleDBMigFileLoc.Text;
            }
            else
            {
                strPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            }
            vistaBStyleFolderBrw.FolderSelectDialog objFSD = new vistaBStyleFolderBrw.FolderSelectDialog();
            objFSD.InitialDirectory = strPath;
            objFSD.Title = Resources.strSelFolder;
            if (objFSD.Show(this.Handle))
            {
                txt_INVHoleDBMigFileLoc.Text = objFSD.FileName;
                toolTip_LocMigInvHOleDBFile.SetToolTip(this.txt_INVHoleDBMigFileLoc, this.txt_INVHoleDBMigFileLoc.Text);
            }
            if (!string.IsNullOrEmpty(txt_INVHoleDBFile.Text) && (!string.IsNullOrEmpty(txt_INVHoleDBMigFileLoc.Text)) && (!string.IsNullOrEmpty(txt_INVHoleInchTemp.Text) && (!string.IsNullOrEmpty(txt_INVHoleMetricTemp.Text))))
            {
                btn_Run.Enabled = true;
            }
        }

        /// <summary>
        /// Picks the inch template. The path must contain "ANSI Inch.xlsx" with exact case, so
        /// "C:\T\ANSI Inch.xlsx" is accepted while "C:\T\ansi inch.xlsx" only brings a warning.
        /// </summary>
        private void btn_INVHoleInchTemp_Click(object sender, EventArgs e)
        {
            btn_INVHoleInchTemp.UseMnemonic = true;
            try
            {
                InvInchTempDLG.Filter = "(*.xlsx)|*.xlsx";//define required type of extensions
                InvInchTempDLG.Title = Resources.strOpenFile;
                // FileName and the pattern are read before the result is tested. On Cancel the
                // result is not OK, so only the Run check at the end takes effect.
                DialogResult dr = InvInchTempDLG.ShowDialog();
                string filename = InvInchTempDLG.FileName;
                string extension = Path.GetExtension(filename);
                string pattern1 = "ANSI Inch.xlsx";
                // Contains matches anywhere in the full path, so a file named "Old ANSI Inch.xlsx"
                // also passes.
                bool isContain1 = filename.Contains(pattern1);
                if (dr == DialogResult.OK)
                {
                    if (!isContain1)
                    {
                        MessageBox.Show(Resources.strInchTempFilePath, Resources.strMsgInchTemp, MessageBoxButtons.OK);
                        // Returning here skips the Run check below, leaving the button as it was.
                        return;
                    }
                    else
                    {
                        this.txt_INVHoleInchTemp.Text = this.InvInchTempDLG.FileName;
                        if (string.IsNullOrEmpty(txt_INVHoleInchTemp.Text))
                        {
                            MessageBox.Show(Resources.strInchTempFilePath, Resources.strMessageTitle, MessageBoxButtons.OK);
                            return;
                        }
                        else
                        {
                            toolTip_InvInchTemp.SetToolTip(this.txt_INVHoleInchTemp, this.txt_INVHoleInchTemp.Text);
                        }
                    }
                }
            }
            catch (Exception es)
            {
                // An exception only shows its message; the Run check after the catch still runs.
                MessageBox.Show(es.Message);
            }
            if (!string.IsNullOrEmpty(txt_INVHoleDBFile.Text) && (!string.IsNullOrEmpty(txt_INVHoleDBMigFileLoc.Text)) && (!string.IsNullOrEmpty(txt_INVHoleInchTemp.Text) && (!string.IsNullOrEmpty(txt_INVHoleMetricTemp.Text))))
            {
                btn_Run.Enabled = true;
            }
        }

        /// <summary>
        /// Same flow as the inch picker, but the path must contain "ISO Metric.xlsx". That differs
        /// from the "ANSI Metric.xlsx" name that getDefaultPath searches for.
        /// </summary>
        private void btn_INVHoleMetricTemp_Click(object sender, EventArgs e)
        {
            this.btn_INVHoleMetricTemp.UseMnemonic = true;
            try
            {
                InvMetricTempDLG.Filter = "(*.xlsx)|*.xlsx";//define required type of extensions
                InvMetricTempDLG.Title = Resources.strOpenFile;
                DialogResult dr = InvMetricTempDLG.ShowDialog();
                string filename = InvMetricTempDLG.FileName;
                string extension = Path.GetExtension(filename);
                string pattern1 = "ISO Metric.xlsx";
                bool isContain1 = filename.Contains(pattern1);
                if (dr == DialogResult.OK)
                {
                    if (!isContain1)
                    {
                        MessageBox.Show(Resources.strMetricTempFilePath, Resources.strMsgMetricTemp, MessageBoxButtons.OK);
                        // Returning here skips the Run check at the end, as in the inch picker.
                        return;
                    }
                    else
                    {
                        this.txt_INVHoleMetricTemp.Text = this.InvMetricTempDLG.FileName;
                        if (string.IsNullOrEmpty(txt_INVHoleMetricTemp.Text))
                        {
                            MessageBox.Show(Resources.strMetricTempFilePath, Resources.strMessageTitle, MessageBoxButtons.OK);
                            return;
                        }
                        else
                        {
                            toolTip_InvMetricTemp.SetToolTip(this.txt_INVHoleMetricTemp, this.txt_INVHoleMetricTemp.Text);
                        }
                    }
                }
            }
            catch (Exception es)
            {
                MessageBox.Show(es.Message);
            }
            if (!string.IsNullOrEmpty(txt_INVHoleDBFile.Text) && (!string.IsNullOrEmpty(txt_INVHoleDBMigFileLoc.Text)) && (!string.IsNullOrEmpty(txt_INVHoleInchTemp.Text) && (!string.IsNullOrEmpty(txt_INVHoleMetricTemp.Text))))
            {
                btn_Run.Enabled = true;
            }
        }

        /// <summary>
        /// Creates a new hidden Solid Edge instance with alerts off and waits one second before
        /// returning. If creation throws, the field keeps its earlier value, so callers test it for
        /// null afterwards.
        /// </summary>
        public static void startSE()
        {
            try
            {
                application = (SolidEdge.Framework.Interop.Application)Activator.CreateInstance(SolidEdgeHost.Activation.GetTypeFromProgID("SolidEdge.Application"));
                application.Visible = false;
                application.DisplayAlerts = false;
                Thread.Sleep(1000);
            }
            catch (Exception e)
            {
                Console.WriteLine("Could not start solid Edge");
                if (bIsUIApplication)
                    MessageBox.Show(Resources.strMsg_SolidEdgeNotStarted, Resources.strMessageTitle, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Asks Solid Edge for its hole size file and returns that path without ".txt", which
        /// serves as the default output folder. For example, "D:\SE\Holes.txt" becomes
        /// "D:\SE\Holes". Replace removes every ".txt" in the string, not only the ending. It
        /// returns "" when Solid Edge cannot be started, and null when the parameter comes back
        /// null or a call throws.
        /// </summary>
        private string GetOutputDirFromSEHolePath()
        {
            string HOLE_DB_MIGRATED_SE = null;
            try
            {
                // A held instance is reused; otherwise one is started, and the flag records that
                // this code must quit it afterwards.
                if (application == null)
                {
                    startSE();
                    isSEStarted = true;
                }
                if (application == null)
                {
                    MessageBox.Show(Resources.strMsg_SolidEdgeNotStarted, Resources.strMessageTitle, MessageBoxButtons.OK);
                    return "";
                }
                _strSERegistryPath = application.RegistryPath;
                application.GetMaterialTable();
                object obj = null;
                // The value comes back through the ref object and is cast straight to string; a
                // value of another type throws into the catch below.
                application.GetGlobalParameter(SolidEdge.Framework.Interop.ApplicationGlobalConstants
                             .seApplicationGlobalHoleSizeFile, ref obj);
                if (obj != null)
                {
                    HOLE_DB_MIGRATED_SE = (String)obj;
                    HOLE_DB_MIGRATED_SE = HOLE_DB_MIGRATED_SE.Replace(".txt", "");
                }
                // QuitUtility quits the instance, then the field is cleared so the next call
                // starts a fresh one.
                if (isSEStarted == true)
                {
                    QuitUtility();
                    application = null;
                }

            }
            catch (Exception ex)
            {
                // After an error the message is shown, and whatever was assigned before the throw
                // is returned, null if nothing was.
                MessageBox.Show(ex.Message);
            }
            return HOLE_DB_MIGRATED_SE;
        }

        /// <summary>
        /// This method finds the database location where sldedb file is present.
        /// </summary>
        /// <returns></returns>
        private string GetSldedbFilePathFromINV()
        {
            // The result is the active project's DesignDataPath, then "XLS\", then the culture
            // name. For example, "C:\Data\Design Data\" gives "C:\Data\Design Data\XLS\en-US". No
            // separator is added before "XLS", so the result depends on how DesignDataPath ends.
            string SldedbFileFullPathFromINV = null;
            string appLCID = CultureInfo.CurrentCulture.Name;
            try
            {
                Inventor.Application inventorApp = null;
                Boolean appAlreadyRunning = false;
                //get hole file path
                try
                {
                    // A running Inventor is used first. When GetActiveObject throws, a new
                    // instance is created instead, and only that created instance is quit at the
                    // end.
                    inventorApp = (Inventor.Application)SolidEdgeHost.Activation.GetActiveObject("Inventor.Application");
                    if (inventorApp != null)
                    {
                        appAlreadyRunning = true;
                    }
                }
                catch (Exception ex)
                {
                    inventorApp = (Inventor.Application)Activator.CreateInstance(SolidEdgeHost.Activation.GetTypeFromProgID("Inventor.Application"));
                }
                // This also hides an Inventor session that was already running before this call.
                inventorApp.Visible = false;
                Thread.Sleep(1000);
                Inventor.DesignProjectManager designProjectManager = inventorApp.DesignProjectManager;
                string projectFullFileName = designProjectManager.ActiveDesignProject.FullFileName;

                SldedbFileFullPathFromINV = designProjectManager.ActiveDesignProject.DesignDataPath + "XLS\\" + appLCID;
                isINVStarted = true;
                // A session that was already running stays open, so the user's own Inventor is
                // never quit here.
                if (appAlreadyRunning == false && inventorApp != null)
                {
                    inventorApp.Quit();
                    inventorApp = null;
                }
            }
            catch
            {
                // Any failure, such as no instance or no active project, shows this one message
                // and returns null.
                MessageBox.Show(Resources.strMsg_INVNotStarted, Resources.strMessageTitle, MessageBoxButtons.OK);
            }
            return SldedbFileFullPathFromINV;
        }

        /// <summary>
        /// This function fills the form with the default source folder, the hole file
        /// location and the inch and metric template files.
        /// </summary>
        public void getDefaultPath()
        {
            // Queries Solid Edge and Inventor for the two folders, puts them in their boxes, then
            // searches the Solid Edge folder for the two templates. GetOutputDirFromSEHolePath
            // runs twice and only the second result is kept. bIsPreviousRunHolder is still false
            // at the check, so both queries always run.
            string HOLE_DB_MIGRATED_SE = null;
            string SldedbFileFullPathFromINV = null;
            string strInchTempPath = null;
            string strMetricTempPath = null;
            bool bIsPreviousRunHolder = false;
            GetOutputDirFromSEHolePath();

            if (bIsPreviousRunHolder != true)
            {
                HOLE_DB_MIGRATED_SE = GetOutputDirFromSEHolePath();
                SldedbFileFullPathFromINV = GetSldedbFilePathFromINV();
            }
            txt_INVHoleDBFile.Text = SldedbFileFullPathFromINV;
            toolTip_INVHoleDBLoc.SetToolTip(this.txt_INVHoleDBFile, this.txt_INVHoleDBFile.Text);
            txt_INVHoleDBMigFileLoc.Text = HOLE_DB_MIGRATED_SE;
            toolTip_LocMigInvHOleDBFile.SetToolTip(this.txt_INVHoleDBMigFileLoc, this.txt_INVHoleDBMigFileLoc.Text);

            #region GET INCH TEMPLATE PATH

            // The template searches run only when Solid Edge gave a folder; otherwise the inch and
            // metric boxes keep what they held.
            if (!string.IsNullOrEmpty(HOLE_DB_MIGRATED_SE))
            {
                // A folder that does not exist gives no file. With a literal pattern GetFiles
                // returns at most the one exact name.
                string[] INVInchtempFilePath = Directory.Exists(HOLE_DB_MIGRATED_SE) ? Directory.GetFiles(HOLE_DB_MIGRATED_SE, "ANSI Inch.xlsx") : new string[0];
                // The match below joins the folder and the name as GetFiles does, with the
                // separator of the system.
                string strInchCheck = Path.Combine(HOLE_DB_MIGRATED_SE, "ANSI Inch.xlsx");
                foreach (string path in INVInchtempFilePath)
                {
                    // == compares with exact case, so a file whose name on disk differs in case
                    // from "ANSI Inch.xlsx" goes to the else branch.
                    if (path == strInchCheck)
                    {
                        txt_INVHoleInchTemp.Text = path;
                        toolTip_InvInchTemp.SetToolTip(this.txt_INVHoleInchTemp, this.txt_INVHoleInchTemp.Text);
                        break;
                    }
                    else
                    {
                        // This call overwrites HOLE_DB_MIGRATED_SE and SldedbFileFullPathFromINV
                        // by reference with the saved settings, so the metric search below uses
                        // the saved folder. Both checks that follow empty the inch box.
                        GetStoredPathFromLastRun(ref HOLE_DB_MIGRATED_SE, ref SldedbFileFullPathFromINV, ref strInchTempPath, ref strMetricTempPath, ref bIsPreviousRunHolder);
                        if (!string.IsNullOrEmpty(strInchTempPath))//check for null condition
                        {
                            txt_INVHoleInchTemp.Text = null;//path not exist present then set it to null
                            toolTip_InvInchTemp.SetToolTip(this.txt_INVHoleInchTemp, this.txt_INVHoleInchTemp.Text);
                        }
                        if (string.IsNullOrEmpty(strInchTempPath))//check for null condition
                        {
                            txt_INVHoleInchTemp.Text = null;//path not exist present then set it to null
                            toolTip_InvInchTemp.SetToolTip(this.txt_INVHoleInchTemp, this.txt_INVHoleInchTemp.Text);
                        }
                    }
                }
                // With no inch template found, the saved Solid Edge folder goes into a separate
                // local and replaces HOLE_DB_MIGRATED_SE only when it is not empty. The output box
                // keeps the Solid Edge value; only the metric search uses the replacement. The
                // inch box is emptied either way.
                if (INVInchtempFilePath.Length == 0)
                {
                    string strInchTemp = null;
                    GetStoredPathFromLastRun(ref strInchTemp, ref SldedbFileFullPathFromINV, ref strInchTempPath, ref strMetricTempPath, ref bIsPreviousRunHolder);
                    if (!string.IsNullOrEmpty(strInchTemp))
                    {
                        HOLE_DB_MIGRATED_SE = strInchTemp;
                    }
                    if (!string.IsNullOrEmpty(strInchTempPath))//check for null condition
                    {
                        txt_INVHoleInchTemp.Text = null;//path not exist present then set it to null
                        toolTip_InvInchTemp.SetToolTip(this.txt_INVHoleInchTemp, this.txt_INVHoleInchTemp.Text);
                    }
                    if (string.IsNullOrEmpty(strInchTempPath))//check for null condition
                    {
                        txt_INVHoleInchTemp.Text = null;//path not exist present then set it to null
                        toolTip_InvInchTemp.SetToolTip(this.txt_INVHoleInchTemp, this.txt_INVHoleInchTemp.Text);
                    }
                }
            }

            #endregion

            #region GET METRIC TEMPLATE PATH

            if (!string.IsNullOrEmpty(HOLE_DB_MIGRATED_SE))
            {
                // Searches for "ANSI Metric.xlsx" in a folder that may by now be the saved one
                // rather than the one Solid Edge gave.
                string[] INVMetrictempFilePath = Directory.Exists(HOLE_DB_MIGRATED_SE) ? Directory.GetFiles(HOLE_DB_MIGRATED_SE, "ANSI Metric.xlsx") : new string[0];
                string strMetricCheck = Path.Combine(HOLE_DB_MIGRATED_SE, "ANSI Metric.xlsx");
                foreach (string path in INVMetrictempFilePath)
                {
                    if (path == strMetricCheck)
                    {
                        txt_INVHoleMetricTemp.Text = path;
                        toolTip_InvMetricTemp.SetToolTip(this.txt_INVHoleMetricTemp, this.txt_INVHoleMetricTemp.Text);
                        break;
                    }
                    else
                    {
                        // Unlike the inch search, a result whose full path does not match is still
                        // shown in the metric box.
                        txt_INVHoleMetricTemp.Text = path;
                        toolTip_InvMetricTemp.SetToolTip(this.txt_INVHoleMetricTemp, this.txt_INVHoleMetricTemp.Text);
                    }
                }
                // With no metric template found, the saved folder is read the same way as for the
                // inch template, and the metric box is emptied.
                if (INVMetrictempFilePath.Length == 0)
                {
                    string strMetricTemp = null;
                    GetStoredPathFromLastRun(ref strMetricTemp, ref SldedbFileFullPathFromINV, ref strInchTempPath, ref strMetricTempPath, ref bIsPreviousRunHolder);
                    if (!string.IsNullOrEmpty(strMetricTemp))
                    {
                        HOLE_DB_MIGRATED_SE = strMetricTemp;
                    }
                    if (!string.IsNullOrEmpty(strMetricTempPath))//check for null condition
                    {
                        txt_INVHoleMetricTemp.Text = null;//path not exist present then set it to null
                        toolTip_InvMetricTemp.SetToolTip(this.txt_INVHoleMetricTemp, this.txt_INVHoleMetricTemp.Text);
                    }
                    if (string.IsNullOrEmpty(strMetricTempPath))//check for null condition
                    {
                        txt_INVHoleMetricTemp.Text = null;//path not exist present then set it to null
                        toolTip_InvMetricTemp.SetToolTip(this.txt_INVHoleMetricTemp, this.txt_INVHoleMetricTemp.Text);
                    }
                }
            }
            // Unlike the pickers, this check also disables Run when any box is empty.
            if (!string.IsNullOrEmpty(txt_INVHoleDBFile.Text) && !string.IsNullOrEmpty(txt_INVHoleDBMigFileLoc.Text) && !string.IsNullOrEmpty(txt_INVHoleInchTemp.Text) && !string.IsNullOrEmpty(txt_INVHoleMetricTemp.Text))
            {
                btn_Run.Enabled = true;
            }
            else
            {
                btn_Run.Enabled = false;
            }
            #endregion
        }

        private void btn_PopulateDefault_Click(object sender, EventArgs e)
        {
            this.btn_PopulateDefault.UseMnemonic = true;
            // The wait cursor covers the Solid Edge and Inventor queries; an exception from
            // getDefaultPath would skip the reset.
            Cursor.Current = Cursors.WaitCursor;
            getDefaultPath();
            Cursor.Current = Cursors.Default;
        }
        #region Get stored file path from configuration file
        /// <param name="strDirOutputFromSE"></param>
        /// <param name="strHolexlsPathFromINV"></param>
        /// <param name="strInchTempPath"></param>
        /// <param name="strMetricTempPath"></param>
        /// <param name="isFound"></param>
        private void GetStoredPathFromLastRun(ref string strDirOutputFromSE, ref string strHolexlsPathFromINV, ref string strInchTempPath, ref string strMetricTempPath, ref bool isFound)
        {
            // All outputs are cleared first, so a failing settings read leaves null for every
            // value not yet read.
            strDirOutputFromSE = null;
            strHolexlsPathFromINV = null;
            strInchTempPath = null;
            strMetricTempPath = null;
            isFound = false;
            try
            {
                // isFound is true once any run has saved paths, since only SetPathForCurrentRun
                // clears IsFirstRun.
                if (SEHolePipeFromINV.Properties.Settings.Default.IsFirstRun)
                    isFound = false;
                else
                    isFound = true;
                // The four saved values are returned as stored, without checking that they still
                // exist on disk.
                strDirOutputFromSE = SEHolePipeFromINV.Properties.Settings.Default.HOLE_DB_SE_PATH;
                strHolexlsPathFromINV = SEHolePipeFromINV.Properties.Settings.Default.HOLE_DB_INV_PATH;
                strInchTempPath = SEHolePipeFromINV.Properties.Settings.Default.HOLE_DB_INCHTEMP_PATH;
                strMetricTempPath = SEHolePipeFromINV.Properties.Settings.Default.HOLE_DB_METRICTEMP_PATH;
            }
            catch (Exception es)
            {
                MessageBox.Show(es.Message);
            }
        }
        #endregion

        #region Set stored file path in configuration file
        /// <summary>
        /// Writes the four static copies to settings, marks that a run has happened and saves, so
        /// the next Load restores them. It reads only the static fields, so btn_Run_Click must fill
        /// them first.
        /// </summary>
        private static void SetPathForCurrentRun()
        {
            try
            {
                SEHolePipeFromINV.Properties.Settings.Default.HOLE_DB_SE_PATH = _strTxtFrmUI_SE;
                SEHolePipeFromINV.Properties.Settings.Default.HOLE_DB_INV_PATH = _strTxtFrmUI_INV;
                SEHolePipeFromINV.Properties.Settings.Default.HOLE_DB_INCHTEMP_PATH = _strTxtFrmUI_INCHTEMP;
                SEHolePipeFromINV.Properties.Settings.Default.HOLE_DB_METRICTEMP_PATH = _strTxtFrmUI_METRICTEMP;
                SEHolePipeFromINV.Properties.Settings.Default.IsFirstRun = false;
                SEHolePipeFromINV.Properties.Settings.Default.Save();
            }
            catch (Exception es)
            {
                MessageBox.Show(es.Message);
            }
        }
        #endregion

        /// <summary>
        /// When all four boxes hold text, Run checks the output folder, copies the paths, runs the
        /// migration and saves the paths. If the migration reports completion, it then offers the
        /// mapping form. Otherwise it reports the first empty box.
        /// </summary>
        private void btn_Run_Click(object sender, EventArgs e)
        {
            btn_Run.UseMnemonic = true;
            Cursor.Current = Cursors.WaitCursor;
            if (!string.IsNullOrEmpty(txt_INVHoleDBFile.Text) && !string.IsNullOrEmpty(txt_INVHoleDBMigFileLoc.Text) && !string.IsNullOrEmpty(txt_INVHoleInchTemp.Text) && !string.IsNullOrEmpty(txt_INVHoleMetricTemp.Text))
            {
                // Only the Solid Edge output folder is checked on disk here; the other three paths
                // go to the migration unchecked.
                if (!Directory.Exists(txt_INVHoleDBMigFileLoc.Text) && txt_INVHoleDBMigFileLoc.Text != string.Empty)
                {
                    MessageBox.Show(Resources.strFillMigratedPath, Resources.strMessageTitle, MessageBoxButtons.OK);
                    return;
                }
                else
                {
                    btn_Run.UseMnemonic = true;
                    _strTxtFrmUI_INV = txt_INVHoleDBFile.Text;
                    _strTxtFrmUI_SE = txt_INVHoleDBMigFileLoc.Text;
                    _strTxtFrmUI_INCHTEMP = txt_INVHoleInchTemp.Text;
                    _strTxtFrmUI_METRICTEMP = txt_INVHoleMetricTemp.Text;
                    INVFolderPath = this.txt_INVHoleDBFile.Text;
                    SolidEdgeFilesFolderPath = this.txt_INVHoleDBMigFileLoc.Text;
                    inchTemplatePath = this.txt_INVHoleInchTemp.Text;
                    mmTemplatePath = this.txt_INVHoleMetricTemp.Text;
                    btn_Run.Enabled = true;
                    DBUtils dbsolidPipe = new DBUtils();
                    string appLCID = CultureInfo.CurrentCulture.Name;
                    // Paths and the completion flag go by reference; the culture name, such as
                    // "en-US", is the same value used to build the Inventor folder.
                    DBUtils.INVHoleDataMigToSE(ref INVFolderPath, ref SolidEdgeFilesFolderPath, ref inchTemplatePath, ref mmTemplatePath, appLCID, ref bIsMigComplete);
                    Cursor.Current = Cursors.Default;

                    /*Set current path to configuration file*/
                    SetPathForCurrentRun();

                    // Settings are saved before this check, so the paths are kept even when the
                    // migration did not complete.
                    if (bIsMigComplete == true)
                    {
                        // The mapping form opens after the user dismisses the completion message
                        // with OK.
                        if (MessageBox.Show(Resources.strMigCompleted, Resources.strMessageTitle, MessageBoxButtons.OK) == System.Windows.Forms.DialogResult.OK)
                        {
                            btn_HoleMapping.UseMnemonic = true;
                            INVHoleMappingUI_Form formInvHole = new INVHoleMappingUI_Form();
                            formInvHole.ShowDialog();
                        }
                    }
                }
            }
            else
            {
                // Empty boxes are reported in this order: output folder, database folder, inch
                // template, metric template. Only the first empty one gets a message on each
                // click.
                if (txt_INVHoleDBMigFileLoc.Text == string.Empty)
                {
                    MessageBox.Show(Resources.strFillMigratedPath, Resources.strMessageTitle, MessageBoxButtons.OK);
                    return;
                }
                if (this.txt_INVHoleDBFile.Text == string.Empty)
                {
                    MessageBox.Show(Resources.strCleaThreadFolderLoc, Resources.strMessageTitle, MessageBoxButtons.OK);
                    return;
                }
                if (this.txt_INVHoleInchTemp.Text == string.Empty)
                {
                    MessageBox.Show(Resources.strInchTempFilePath, Resources.strMessageTitle, MessageBoxButtons.OK);
                    return;
                }
                if (this.txt_INVHoleMetricTemp.Text == string.Empty)
                {
                    MessageBox.Show(Resources.strMetricTempFilePath, Resources.strMessageTitle, MessageBoxButtons.OK);
                }
            }
        }
        public static void QuitUtility()
        {
            // Quits whatever instance the static field holds, so callers must make sure it is not
            // null, as GetOutputDirFromSEHolePath does.
            application.Quit();
        }

        /// <summary>
        /// Restores the four boxes and their tooltips from settings. Run is enabled only when all
        /// four saved values are non-empty, and the paths are not checked on disk.
        /// </summary>
        private void INVHoleDBUI_Form_Load(object sender, EventArgs e)
        {
            string strPathHole = null;
            string strPathINV = null;
            string strPathInchtemp = null;
            string strPathMetrictemp = null;
            bool bIsPreviousRunLocationSaved = false;

            /*setting files path populated in current user data folder*/
            GetStoredPathFromLastRun(ref strPathHole, ref strPathINV, ref strPathInchtemp, ref strPathMetrictemp, ref bIsPreviousRunLocationSaved);
            txt_INVHoleDBMigFileLoc.Text = strPathHole;
            txt_INVHoleDBFile.Text = strPathINV;
            txt_INVHoleInchTemp.Text = strPathInchtemp;
            txt_INVHoleMetricTemp.Text = strPathMetrictemp;
            toolTip_LocMigInvHOleDBFile.SetToolTip(this.txt_INVHoleDBFile, this.txt_INVHoleDBFile.Text);
            toolTip_LocMigInvHOleDBFile.SetToolTip(this.txt_INVHoleDBMigFileLoc, this.txt_INVHoleDBMigFileLoc.Text);
            toolTip_InvInchTemp.SetToolTip(this.txt_INVHoleInchTemp, this.txt_INVHoleInchTemp.Text);
            toolTip_InvMetricTemp.SetToolTip(this.txt_INVHoleMetricTemp, this.txt_INVHoleMetricTemp.Text);
            if (!string.IsNullOrEmpty(txt_INVHoleDBFile.Text) && !string.IsNullOrEmpty(txt_INVHoleDBMigFileLoc.Text) && !string.IsNullOrEmpty(txt_INVHoleInchTemp.Text) && !string.IsNullOrEmpty(txt_INVHoleMetricTemp.Text))
            {
                btn_Run.Enabled = true;
            }
            else
            {
                btn_Run.Enabled = false;
            }
        }

        private void INVHole_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Environment.Exit ends the whole process with code 0 from inside FormClosing, so
            // closing this form cannot be cancelled and ends the program.
            Environment.Exit(0);
        }

        private void INVHoleDBUI_KeyDown(object sender, KeyEventArgs e)
        {
            // KeyPreview is set on the form, so Escape reaches this handler even when a child
            // control has focus; Close then raises FormClosing, which exits.
            if (e.KeyCode == Keys.Escape)
                this.Close();
        }
    }
}

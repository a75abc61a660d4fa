/*
 * A user control that edits where an input field gets its bound values: a database connection and
 * SELECT query, an Excel file and cell range, or a delimited text file, one per tab. Initialize
 * must run first, because every button handler works through the Main object it stores. SetData
 * copies a field's settings into the controls, GetData writes them back, and the selected tab
 * decides the field's ExternalSource. Each text or selection change runs UpdateUI, which
 * recomputes which buttons are enabled and raises DataChanged. The Import buttons fetch rows
 * through Main.Compiler.Runtime, ask for confirmation, and hand the rows to subscribers through
 * ImportValuesRequest instead of changing the field themselves.
 */
using Newtonsoft.Json;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.DesignConfigAddin.Properties;
using GardeFen.Managers;
using GardeFen.VisualBasic.Utility;
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Panels.Values;

namespace GardeFen.DesignConfigAddin.Panels.Values
{
    public partial class pnlExternalValues : UserControl
    {
        /// <summary>
        /// Field most recently given to SetData. The import handlers return early while it is null,
        /// and UpdateUI keeps all three Import buttons disabled until it is set.
        /// </summary>
        private InputField Field;
        /// <summary>
        /// Stored by Initialize. It decides whether the database "With Header" box is shown and is
        /// passed on to the database query wizard.
        /// </summary>
        private bool CheckboxValueMode;

        /// <summary>
        /// Only builds the designer controls; Initialize still has to be called before any button
        /// handler can use Main.
        /// </summary>
        public pnlExternalValues()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Raised with the fetched rows and the header flag once the user has confirmed an import;
        /// subscribers decide what to do with the rows.
        /// </summary>
        public event EventHandler<ImportValuesEventArgs> ImportValuesRequest;
        protected virtual void OnImportValuesRequest(ImportValuesEventArgs e)
        {
            // Copying the delegate to a local first means an unsubscribe between the null check
            // and the call cannot leave a null handler; the other two raisers use the same
            // pattern.
            var handler = ImportValuesRequest;
            if (handler != null) handler(this, e);
        }

        public event EventHandler<EventArgs> HelpButtonClick;
        protected virtual void OnHelpButtonClick(EventArgs e)
        {
            var handler = HelpButtonClick;
            if (handler != null) handler(this, e);
        }

        /// <summary>
        /// Raised from UpdateUI with null event args, so it fires on every text or separator
        /// change, including each one SetData makes while loading a field.
        /// </summary>
        public event EventHandler<EventArgs> DataChanged;
        protected virtual void OnDataChanged(EventArgs e)
        {
            var handler = DataChanged;
            if (handler != null) handler(this, e);
        }

        #region Init

        /// <summary>
        /// Stores the owner and the mode, fills the separator combo from EExternalFieldSepType,
        /// translates the captions, then applies theme and owner-drawn tooltip fixes to the
        /// controls.
        /// </summary>
        public void Initialize(MyEdgeBarControl Main, bool CheckboxValueMode)
        {
            this.Main = Main;
            this.CheckboxValueMode = CheckboxValueMode;
            UIUtil.FillComboWithEnum(cbDatafileSep, typeof(InputField.EExternalFieldSepType), false, false, true);
            // The database header box is shown only in checkbox value mode; the Excel and datafile
            // header boxes stay visible in both modes.
            chkDbHasHeader.Visible = CheckboxValueMode;
            Translate();
            UIUtil.ThemeControlFix(this);
            UIUtil.MakeToolTipOwnerDraw(toolTip1);
        }

        /// <summary>
        /// Replaces every designer caption and tooltip with its LanguageManager string, giving the
        /// English text as the fallback. The three Import buttons share one key, as do their
        /// tooltips.
        /// </summary>
        private void Translate()
        {
            labelHelp.Text = LanguageManager.LNG("pnlExternalValues_labelHelp", "Select a source for bound values");
            tabPageDatabase.Text = LanguageManager.LNG("pnlExternalValues_tabPageDatabase", "Database");
            lblDBConnStr.Text = LanguageManager.LNG("pnlExternalValues_lblDBConnStr", "Database Connection String");
            toolTip1.SetToolTip(btnConnString, LanguageManager.LNG("pnlExternalValues_tipConnString", "Connection Wizard"));
            lblSqlSelectQuery.Text = LanguageManager.LNG("pnlExternalValues_lblSqlSelectQuery", "SQL SELECT Query");
            toolTip1.SetToolTip(btnSqlQuery, LanguageManager.LNG("pnlExternalValues_tipSqlQuery", "Query Wizard"));
            btnSqlImport.Text = LanguageManager.LNG("pnlExternalValues_btnValuesImport", "Import Values");
            toolTip1.SetToolTip(btnSqlImport, LanguageManager.LNG("pnlExternalValues_tipValuesImport", "Import as static values"));
            chkDbHasHeader.Text = LanguageManager.LNG("pnlExternalValues_chkDbHasHeader", "With Header");
            tabPageExcel.Text = LanguageManager.LNG("pnlExternalValues_tabPageExcel", "Excel");
            lblExcelFile.Text = LanguageManager.LNG("pnlExternalValues_lblExcelFile", "Excel file ( .xls/.xlsx file or {F:xxx} embedded resource )");
            toolTip1.SetToolTip(btnExcelFile, LanguageManager.LNG("pnlExternalValues_tipExcelFile", "Excel File"));
            lblExcelRange.Text = LanguageManager.LNG("pnlExternalValues_lblExcelRange", "Range Cell (A1:R5 or Sheet1!A1:R5 )");
            toolTip1.SetToolTip(btnExcelRange, LanguageManager.LNG("pnlExternalValues_tipExcelRange", "Autodetect Range"));
            btnExcelImport.Text = LanguageManager.LNG("pnlExternalValues_btnValuesImport", "Import Values");
            toolTip1.SetToolTip(btnExcelImport, LanguageManager.LNG("pnlExternalValues_tipValuesImport", "Import as static values"));
            chkExcelHasHeader.Text = LanguageManager.LNG("pnlExternalValues_chkExcelHasHeader", "With Header");
            tabPageDatafile.Text = LanguageManager.LNG("pnlExternalValues_tabPageDatafile", "Datafile");
            lblTextFile.Text = LanguageManager.LNG("pnlExternalValues_lblTextFile", "Text file ( one value for each line )");
            toolTip1.SetToolTip(btnDataFile, LanguageManager.LNG("pnlExternalValues_tipDataFile", "Text File"));
            lblFieldSeparator.Text = LanguageManager.LNG("pnlExternalValues_lblFieldSeparator", "Field Separator ( only if importing Labels, Images, ... )");
            btnTextfileImport.Text = LanguageManager.LNG("pnlExternalValues_btnValuesImport", "Import Values");
            toolTip1.SetToolTip(btnTextfileImport, LanguageManager.LNG("pnlExternalValues_tipValuesImport", "Import as static values"));
            chkDatafileHasHeader.Text = LanguageManager.LNG("pnlExternalValues_chkDatafileHasHeader", "With Header");
        }

        #endregion

        /// <summary>
        /// Field is assigned before the controls change, so the UpdateUI runs triggered by each
        /// TextChanged already test the new field when they enable the Import buttons.
        /// </summary>
        public void SetData(InputField field)
        {
            Field = field;

            // With no field, every box is cleared, the separator is deselected and the Database
            // tab is shown; UpdateUI then disables all three Import buttons because Field is null.
            if (field == null)
            {
                tbConnString.Text = "";
                tbSqlQuery.Text = "";
                tbExcelFile.Text = "";
                tbExcelRange.Text = "";
                chkExcelHasHeader.Checked = false;
                tbDataFile.Text = "";
                cbDatafileSep.SelectedIndex = -1;
                chkDatafileHasHeader.Checked = false;
                tabControl1.SelectedIndex = 0;
            }
            else
            {
                tbConnString.Text = field.ExternalDbConnString;
                tbSqlQuery.Text = field.ExternalDbQuery;

                tbExcelFile.Text = field.ExternalExcelFile;
                tbExcelRange.Text = field.ExternalExcelRange;
                chkExcelHasHeader.Checked = field.ExternalExcelHasHeader;

                tbDataFile.Text = field.ExternalDataFile;
                chkDatafileHasHeader.Checked = field.ExternalDataFileHasHeader;
                UIUtil.SelectComboValueEnum(cbDatafileSep, field.ExternalDataFileSep);

                // Tab order follows the designer: 0 Database, 1 Excel, 2 Datafile. A source value
                // outside these three cases leaves whichever tab was already selected.
                switch (field.ExternalSource)
                {
                    case InputField.EExternalSourceType.database: tabControl1.SelectedIndex = 0; break;
                    case InputField.EExternalSourceType.excel: tabControl1.SelectedIndex = 1; break;
                    case InputField.EExternalSourceType.datafile: tabControl1.SelectedIndex = 2; break;
                }
            }

            // Called explicitly at the end because assigning text that is already equal raises no
            // TextChanged, and checkbox changes have no handler that reaches UpdateUI.
            UpdateUI();
        }

        /// <summary>
        /// Writes every tab's settings back, not just the selected one, so switching tabs keeps the
        /// values of the other sources on the field.
        /// </summary>
        public void GetData(InputField field)
        {
            if (field == null) return;

            field.ExternalDbConnString = tbConnString.Text;
            field.ExternalDbQuery = tbSqlQuery.Text;

            field.ExternalExcelFile = tbExcelFile.Text;
            field.ExternalExcelRange = tbExcelRange.Text;
            field.ExternalExcelHasHeader = chkExcelHasHeader.Checked;

            field.ExternalDataFile = tbDataFile.Text;
            field.ExternalDataFileHasHeader = chkDatafileHasHeader.Checked;
            // The separator is written only when an entry is selected; with SelectedIndex -1 the
            // field keeps the separator it already had.
            if (cbDatafileSep.SelectedIndex >= 0)
                field.ExternalDataFileSep = (InputField.EExternalFieldSepType)(object)UIUtil.GetComboSelectedEnum(cbDatafileSep);

            // Any index outside 0 to 2 leaves ExternalSource unchanged.
            switch (tabControl1.SelectedIndex)
            {
                case 0: field.ExternalSource = InputField.EExternalSourceType.database; break;
                case 1: field.ExternalSource = InputField.EExternalSourceType.excel; break;
                case 2: field.ExternalSource = InputField.EExternalSourceType.datafile; break;
            }
        }

        #region Database handling

        private void btnConnString_Click(object sender, EventArgs e)
        {
            try
            {
                var conn = tbConnString.Text;
                // The connection text is passed by ref, and the box is updated only when
                // EditConnectionString returns true; if it returns false the text is left as it
                // was.
                if (Main.Compiler.EditConnectionString(Main.Window, ref conn))
                {
                    tbConnString.Text = conn;
                }
                UpdateUI();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        private void tbConnString_TextChanged(object sender, EventArgs e)
        {
            UpdateUI();
        }

        private void btnSqlQuery_Click(object sender, EventArgs e)
        {
            try
            {
                // The wizard gets the connection string after CryptUtility.SmartAutoDecrypt, while
                // the text box keeps the form the user entered. The query is passed by ref and
                // copied back only on an OK result.
                var conn = CryptUtility.SmartAutoDecrypt(tbConnString.Text);
                var query = tbSqlQuery.Text;
                var result = FormDatabaseWizard.ShowDatabaseWizard(Main.Window, Main.Settings.UserSettings, conn, CheckboxValueMode, ref query);
                if (result == DialogResult.OK)
                {
                    tbSqlQuery.Text = query;
                }
                UpdateUI();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        private void tbSqlQuery_TextChanged(object sender, EventArgs e)
        {
            UpdateUI();
        }

        /// <summary>
        /// The flow is: fetch the rows, warn and stop when there are none, ask to confirm above 100
        /// rows, ask before replacing existing values, add a header row if requested, then raise
        /// ImportValuesRequest. Answering anything but Yes to a prompt stops the import.
        /// </summary>
        private void btnSqlImport_Click(object sender, EventArgs e)
        {
            try
            {
                if (Field == null) return;

                var conn = CryptUtility.SmartAutoDecrypt(tbConnString.Text);
                var query = tbSqlQuery.Text;
                var header = chkDbHasHeader.Checked;
                // The connection string goes through the same SmartAutoDecrypt step as in the
                // query wizard handler before being used for the fetch.
                var data = Main.Compiler.Runtime.GetDatabaseTable(conn, query);

                if (data == null || data.Length == 0)
                {
                    UIUtil.ShowWarningDialog(Main, "The database query produced no data.");
                    return;
                }

                // The limit counts data rows only, because the header row has not been added yet:
                // 150 rows prompts, exactly 100 does not.
                if (data.Length > 100)
                {
                    var message = string.Format("The query generated {0} rows, are you sure do you want to continue ?", data.Length);
                    var dialog1 = UIUtil.ShowYesNoConfirmDialog(Main.Window, message, "Import warning");
                    if (dialog1 != DialogResult.Yes) return;
                }

                if (Field.Values.Count > 0)
                {
                    var message = "Do you want to overwrite current field values and import from database ?";
                    var dialog1 = UIUtil.ShowYesNoConfirmDialog(Main.Window, message, "Import warning");
                    if (dialog1 != DialogResult.Yes) return;
                }

                // For a database the header is not part of the result set, so column names are
                // read from the query's schema and put in front of the rows; 3 fetched rows become
                // 4 rows, with the names first.
                if (header)
                {
                    var info = Main.Compiler.Runtime.GetDatabaseSchema(conn, query);
                    if (info == null || info.Length == 0)
                    {
                        UIUtil.ShowWarningDialog(Main, "Cannot read database schema to extract column names.");
                        return;
                    }
                    // The first element of each schema row is used as a column name, one entry per
                    // schema row.
                    var names = info.Select(x => x[0]).ToArray();
                    var lines = data.ToList();
                    lines.Insert(0, names);
                    data = lines.ToArray();
                }

                OnImportValuesRequest(new ImportValuesEventArgs(data, header));
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        #endregion

        #region Excel handling

        /// <summary>
        /// ThemeDisabled is wrapped in a using, so the theme is restored when the block ends,
        /// including the early return when the dialog is cancelled.
        /// </summary>
        private void btnExcelFile_Click(object sender, EventArgs e)
        {
            try
            {
                string file;

                using (SolidEdgeUtil.ThemeDisabled(Main.SEApp))
                {
                    openFileDialog1.Title = "Select an excel file";
                    openFileDialog1.Filter = "Excel files (*.xls;*.xlsx)|*.xls;*.xlsx";
                    openFileDialog1.AutoUpgradeEnabled = true;
                    openFileDialog1.Multiselect = false;
                    openFileDialog1.CheckFileExists = true;
                    openFileDialog1.CheckPathExists = true;
                    // The dialog starts from the current box text and from Main.AsmPath. The
                    // chosen path is stored through Main.ShortizeFile, which is why the range and
                    // import handlers pass the box text through Main.ResolveFile before using it.
                    openFileDialog1.FileName = tbExcelFile.Text;
                    openFileDialog1.InitialDirectory = Main.AsmPath;                    
                    var dialog1 = openFileDialog1.ShowDialog();
                    if (dialog1 != DialogResult.OK) return;
                }

                file = openFileDialog1.FileName;                
                tbExcelFile.Text = Main.ShortizeFile(file);
                UpdateUI();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        /// <summary>
        /// Fills the range box from the first row of GetExcelInfo, joining its first two entries
        /// with "!"; for example "Sheet1" and "A1:R5" give "Sheet1!A1:R5", the form the range label
        /// suggests.
        /// </summary>
        private void btnExcelRange_Click(object sender, EventArgs e)
        {
            try
            {
                var file = Main.ResolveFile(tbExcelFile.Text);
                // An empty resolved path is reported as a missing file before any Excel read is
                // tried.
                if (string.IsNullOrEmpty(file))
                {
                    UIUtil.ShowWarningDialog(Main, "Excel file not found.");                    
                    return;
                }

                var data = Main.Compiler.Runtime.GetExcelInfo(file);
                if (data == null || data.Length == 0)
                {
                    UIUtil.ShowWarningDialog(Main, "Cannot extract valid range data from excel file.");
                    return;
                }

                tbExcelRange.Text = data[0][0] + "!" + data[0][1];
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        /// <summary>
        /// Follows the same confirm-then-raise sequence as the database import, with translated
        /// captions and messages. The header flag is passed through and no row is added, so the
        /// header check needs no schema lookup for Excel.
        /// </summary>
        private void btnExcelImport_Click(object sender, EventArgs e)
        {
            try
            {
                if (Field == null) return;

                var caption = LanguageManager.LNG("pnlExternalValues_excelimptitle", "Import warning");

                var file = Main.ResolveFile(tbExcelFile.Text);
                var range = tbExcelRange.Text;
                var header = chkExcelHasHeader.Checked;

                var data = Main.Compiler.Runtime.GetExcelTable(file, range);

                if (data == null || data.Length == 0)
                {
                    var message1 = LanguageManager.LNG("pnlExternalValues_excelnodata", "The excel fetch produced no data.");
                    UIUtil.ShowWarningDialog(Main, message1, caption);
                    return;
                }

                if (data.Length > 100)
                {
                    // The translated text keeps the {0} placeholder, and string.Format puts the
                    // row count into it, for example 250 rows.
                    var message1 = LanguageManager.LNG("pnlExternalValues_excelconfirm", "The excel fetch generated {0} rows, are you sure do you want to continue ?");
                    var message2 = string.Format(message1, data.Length);
                    var dialog = UIUtil.ShowYesNoConfirmDialog(Main, message2, caption);
                    if (dialog != DialogResult.Yes) return;
                }

                if (Field.Values.Count > 0)
                {
                    var message1 = LanguageManager.LNG("pnlExternalValues_exceloverwrite", "Do you want to overwrite current values and import from excel ?");
                    var dialog1 = UIUtil.ShowYesNoConfirmDialog(Main, message1, caption);
                    if (dialog1 != DialogResult.Yes) return;
                }

                OnImportValuesRequest(new ImportValuesEventArgs(data, header));
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        private void tbExcelFile_TextChanged(object sender, EventArgs e)
        {
            UpdateUI();
        }

        private void tbExcelRange_TextChanged(object sender, EventArgs e)
        {
            UpdateUI();
        }

        #endregion

        #region Datafile handling

        /// <summary>
        /// Matches the Excel file picker except for the title and the *.txt;*.dat filter, and
        /// stores the shortened path in the datafile box.
        /// </summary>
        private void btnDataFile_Click(object sender, EventArgs e)
        {
            try
            {
                string file;

                using (SolidEdgeUtil.ThemeDisabled(Main.SEApp))
                {
                    openFileDialog1.Title = "Select a text datafile";
                    openFileDialog1.Filter = "Text datafiles (*.txt;*.dat)|*.txt;*.dat";
                    openFileDialog1.AutoUpgradeEnabled = true;
                    openFileDialog1.Multiselect = false;
                    openFileDialog1.CheckFileExists = true;
                    openFileDialog1.CheckPathExists = true;
                    openFileDialog1.FileName = tbDataFile.Text;
                    openFileDialog1.InitialDirectory = Main.AsmPath;
                    var dialog1 = openFileDialog1.ShowDialog();
                    if (dialog1 != DialogResult.OK) return;
                }

                file = openFileDialog1.FileName;
                tbDataFile.Text = Main.ShortizeFile(file);
                UpdateUI();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        private void tbDataFile_TextChanged(object sender, EventArgs e)
        {
            UpdateUI();
        }

        private void cbDatafileSep_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdateUI();
        }

        /// <summary>
        /// Maps the selected enum entry to the separator string through DataModelExt. The import
        /// button that calls this is enabled only when an entry is selected.
        /// </summary>
        private string GetDatafileSeparator()
        {
            var sep = (InputField.EExternalFieldSepType)(object)UIUtil.GetComboSelectedEnum(cbDatafileSep);
            return DataModelExt.GetDatafileSeparator(sep);
        }

        /// <summary>
        /// Same sequence as the Excel import: resolve the path, fetch rows split by the chosen
        /// separator, warn when there are none, confirm above 100 rows and before overwriting
        /// existing values, then raise the request with the header flag unchanged.
        /// </summary>
        private void btnTextfileImport_Click(object sender, EventArgs e)
        {
            try
            {
                if (Field == null) return;

                var file = Main.ResolveFile(tbDataFile.Text);
                var sep = GetDatafileSeparator();
                var header = chkDatafileHasHeader.Checked;

                var lines = Main.Compiler.Runtime.GetDatafileTable(file, sep);

                if (lines == null || lines.Length == 0)
                {
                    UIUtil.ShowWarningDialog(Main, "The datafile fetch produced no data.");
                    return;
                }

                if (lines.Length > 100)
                {
                    var message = string.Format("The datafile fetch generated {0} rows, are you sure do you want to continue ?", lines.Length);
                    var dialog1 = UIUtil.ShowYesNoConfirmDialog(Main, message, "Import warning");
                    if (dialog1 != DialogResult.Yes) return;
                }

                if (Field.Values.Count > 0)
                {
                    var message = "Do you want to overwrite current values and import from datafile ?";
                    var dialog1 = UIUtil.ShowYesNoConfirmDialog(Main, message, "Import warning");
                    if (dialog1 != DialogResult.Yes) return;
                }

                OnImportValuesRequest(new ImportValuesEventArgs(lines, header));
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        #endregion

        /// <summary>
        /// Enabling rules: the query wizard needs a connection string; database import also needs a
        /// query; range detection needs a file; Excel import also needs a range; datafile import
        /// needs a file and a separator. All three imports also need a field from SetData.
        /// </summary>
        private void UpdateUI()
        {
            btnSqlQuery.Enabled = tbConnString.Text.Length > 0;
            // Testing btnSqlQuery.Enabled here reuses the connection-string check made on the line
            // above, so the order of these two lines matters; the Excel pair reuses
            // btnExcelRange.Enabled in the same way.
            btnSqlImport.Enabled = tbSqlQuery.Text.Length > 0 && btnSqlQuery.Enabled && Field != null;

            btnExcelRange.Enabled = tbExcelFile.Text.Length > 0;
            btnExcelImport.Enabled = tbExcelRange.Text.Length > 0 && btnExcelRange.Enabled && Field != null;
            // Each header checkbox follows its own Import button, so it is greyed out whenever
            // importing from that source is not possible.
            chkExcelHasHeader.Enabled = btnExcelImport.Enabled;

            btnTextfileImport.Enabled = tbDataFile.Text.Length > 0 && cbDatafileSep.SelectedIndex >= 0 && Field != null;
            chkDatafileHasHeader.Enabled = btnTextfileImport.Enabled;

            OnDataChanged(null);
        }

        /// <summary>
        /// Answers from the enabled states that UpdateUI last set, so it is true when any of the
        /// three sources is fully filled in, not only the one on the selected tab, and false while
        /// no field is set.
        /// </summary>
        public bool IsDatasourceDefined()
        {
            if (btnSqlImport.Enabled) return true;
            else if (btnExcelImport.Enabled) return true;
            else if (btnTextfileImport.Enabled) return true;
            else return false;
        }

        #region Misc

        /// <summary>
        /// The header help label only forwards the click; what help to show is left to
        /// HelpButtonClick subscribers.
        /// </summary>
        private void btnHelp_Click(object sender, EventArgs e)
        {
            OnHelpButtonClick(new EventArgs());
        }

        #endregion

        #region Helper methos
        
        /// <summary>
        /// These getters give callers direct access to the source text boxes; text set through them
        /// raises TextChanged and so reruns UpdateUI.
        /// </summary>
        public TextBox GetExcelFileControl()
        {
            return tbExcelFile;
        }

        public TextBox GetExcelRangeControl()
        {
            return tbExcelRange;
        }

        public TextBox GetConnStringControl()
        {
            return tbConnString;
        }

        public TextBox GetDatabaseQueryControl()
        {
            return tbSqlQuery;
        }

        public TextBox GetDataFileControl()
        {
            return tbDataFile;
        }

        #endregion
    }
}

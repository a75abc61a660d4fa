/*
 * Lets a user pick a table or view from a database and assemble a SELECT statement from its
 * columns, which is handed back to the caller through a ref string. ShowDatabaseWizard creates the
 * form, opens the connection through InitializeDb, shows the dialog and closes the connection
 * afterwards. Choosing a table loads its columns into the list view and into _fields, which share
 * the same DbFieldDetail objects. The user then binds columns to roles through the context menu,
 * or ticks checkboxes in checkbox value mode. Each change rebuilds the query preview in
 * UpdateQuery, and the preview text becomes the result when OK is pressed.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Models;
using GardeFen.Managers;
using GardeFen.VisualBasic.Utility;
using System.ComponentModel;

namespace GardeFen.DesignConfigAddin.Forms
{
    public partial class FormDatabaseWizard : Form
    {
        /// <summary>
        /// Opened by InitializeDb and closed by DisposeDb; stays null if opening fails, and the
        /// table-selection handler then returns early.
        /// </summary>
        private IDbConnection _conn;

        /// <summary>
        /// The three provider flags are filled by OpenDBConnection through ref and passed unchanged
        /// to every DBUtility schema call and to DbFieldDetail.
        /// </summary>
        private bool _UseOdbc;
        private bool _UseMsOra;
        private bool _UseMySql;
        /// <summary>
        /// When true, UpdateQuery leaves table and column names without surrounding [ ] brackets.
        /// </summary>
        private bool _no_sql_brackets;
        /// <summary>
        /// Checkbox value mode: columns are chosen by ticking them, and the role context menu is
        /// suppressed.
        /// </summary>
        private bool _chkValMode;

        /// <summary>
        /// Each caption is looked up by key, with the designer's English text passed as the second
        /// argument; the two buttons take shared strings instead.
        /// </summary>
        private void Translate()
        {
            this.Text = LanguageManager.LNG("formDatabaseWizard_text", "Database Values Query Wizard" );
            colHeaderField.Text = LanguageManager.LNG("formDatabaseWizard_colHeaderField", "Field" );
            colHeaderType.Text = LanguageManager.LNG("formDatabaseWizard_colHeaderType", "Datatype" );
            colHeaderRole.Text = LanguageManager.LNG("formDatabaseWizard_colHeaderRole", "Role" );
            colHeaderDesc.Text = LanguageManager.LNG("formDatabaseWizard_colHeaderDesc", "Description" );
            toolStripMenuItemValue.Text = LanguageManager.LNG("formDatabaseWizard_toolStripMenuItemValue", "Bind as VALUE" );
            toolStripMenuItemLabel.Text = LanguageManager.LNG("formDatabaseWizard_toolStripMenuItemLabel", "Bind as LABEL" );
            toolStripMenuItemImage.Text = LanguageManager.LNG("formDatabaseWizard_toolStripMenuItemImage", "Bind as IMAGE" );
            toolStripMenuItemVisib.Text = LanguageManager.LNG("formDatabaseWizard_toolStripMenuItemVisib", "Bind as VISIBLE" );
            toolStripMenuItemTags.Text = LanguageManager.LNG("formDatabaseWizard_toolStripMenuItemTags", "Bind as TAGS" );
            toolStripMenuItemUnsel.Text = LanguageManager.LNG("formDatabaseWizard_toolStripMenuItemUnsel", "Remove binding" );
            lblQuery.Text = LanguageManager.LNG("formDatabaseWizard_lblQuery", "Query preview" );
            lblValues.Text = LanguageManager.LNG("formDatabaseWizard_lblValues", "Specify value, prompt, image, visibility, tags fileds" );
            lblTable.Text = LanguageManager.LNG("formDatabaseWizard_lblTable", "Select a table" );
            btnOk.Text = CommonStrings.OK;
            btnCancel.Text = CommonStrings.Cancel;

        }
        public FormDatabaseWizard()
        {
            // Translate must run after InitializeComponent, because it writes to controls that
            // InitializeComponent creates.
            InitializeComponent();
            Translate();

            // ItemChecked only matters once CheckBoxes is turned on, which happens in checkbox
            // value mode when a table is selected.
            listViewFields.ItemChecked += ListViewFields_ItemChecked;

            UIUtil.ThemeControlFix(this);
            if (GraphicUtil.IsHighDPI(this))
            {
                UIUtil.ChangeFontSize(this, 1);
            }            
        }

        private void ListViewFields_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            UpdateQuery();
        }

        /// <summary>
        /// Returns Abort when the connection or schema lists cannot be loaded, and the dialog is
        /// then never shown. The query argument is overwritten only on OK. The finally block closes
        /// the connection and disposes the form on every path, including Abort and exceptions.
        /// </summary>
        public static DialogResult ShowDatabaseWizard(IWin32Window owner, UserSettings settings, string connstring, bool CheckboxValueMode,
            ref string query)
        {
            FormDatabaseWizard form = new FormDatabaseWizard();
            try
            {
                connstring = CryptUtility.SmartAutoDecrypt(connstring);

                // Preloads the preview with the caller's existing query so that Cancel or an
                // untouched dialog leaves it visible.
                form.tbQuery.Text = query;
                if (!form.InitializeDb(connstring, CheckboxValueMode))
                    return DialogResult.Abort;
                DialogResult res = form.ShowDialog(owner);
                if (res == DialogResult.OK)
                {
                    query = form.tbQuery.Text;
                }
                return res;
            }
            finally
            {
                form.DisposeDb();
                form.Dispose();
            }
        }

        /// <summary>
        /// Tables are added first and views after them, into the same combo box. Names that are
        /// empty or start with "MSys" or "$" are skipped. Returns false if the connection cannot be
        /// opened or either schema list is null, and leaves any open connection for DisposeDb to
        /// close.
        /// </summary>
        public bool InitializeDb(string connstring, bool CheckboxValueMode)
        {
            try
            {
                cbTables.Items.Clear();

                _chkValMode = CheckboxValueMode;

                _conn = DBUtility.OpenDBConnection(connstring, ref _UseOdbc, ref _UseMsOra, ref _UseMySql);

                if (_conn == null)
                    return false;

                // This is decided from the connection string alone and read later by UpdateQuery.
                _no_sql_brackets = DBUtility.IsSqlBracketsNotAllowedByConnString(connstring);


                DataTable dataTable = DBUtility.GetDBTablesDataTable(_conn, _UseOdbc, _UseMsOra, _UseMySql);
                if (dataTable == null)
                {
                    return false;
                }


                foreach (DataRow rowView in dataTable.Rows)
                {
                    string nome = rowView["TABLE_NAME"]?.ToString() ?? string.Empty;
                    if (string.IsNullOrEmpty(nome)) { continue; }
                    if (nome.StartsWith("MSys") || nome.StartsWith("$"))
                        // Skip Microsoft tables
                        continue;
                    cbTables.Items.Add(nome);
                }

                dataTable = DBUtility.GetDBViewsDataTable(_conn, _UseOdbc, _UseMsOra, _UseMySql);
                if (dataTable == null)
                {
                    return false;
                }
                foreach (DataRow rowView in dataTable.Rows)
                {
                    string nome = rowView["TABLE_NAME"]?.ToString() ?? string.Empty;
                    if (string.IsNullOrEmpty(nome)) { continue; }

                    if (nome.StartsWith("MSys") || nome.StartsWith("$"))
                        continue;
                    cbTables.Items.Add(nome);
                }

                return true;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Safe to call when InitializeDb failed before opening, because a null connection is
        /// skipped.
        /// </summary>
        public void DisposeDb()
        {
            if (_conn != null)
            {
                DBUtility.CloseDBConnection(ref _conn);
            }
        }

        /// <summary>
        /// HelpButton is enabled in the designer, so the title bar shows a help button that opens
        /// this help file at a fixed topic.
        /// </summary>
        private void FormDatabaseWizard_HelpButtonClicked(object sender, CancelEventArgs e)
        {
            HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2029");

        }


        /// <summary>
        /// Setting DialogResult before Close makes ShowDialog return OK, which is how
        /// ShowDatabaseWizard knows to copy the preview text.
        /// </summary>
        private void BtnOk_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void BtnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Clears the list view and _fields together so they stay parallel. The preview is not
        /// rebuilt here; it changes on the next role change or check. Errors are shown in a dialog
        /// instead of being propagated out of the event.
        /// </summary>
        private void cbTables_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                listViewFields.Items.Clear();
                _fields.Clear();
                if (_chkValMode)
                {
                    // CheckBoxes is only ever switched on; each wizard call builds a new form, so
                    // the setting does not carry over to another call.
                    listViewFields.CheckBoxes = true;
                }
                string table_name = cbTables.Text;
                if (string.IsNullOrEmpty(table_name)) return;
                if (_conn == null) return;

                List<string> keysOrdered = new List<string>();

                DataTable dtfields = DBUtility.GetDBSchemaTableDataTable(_conn, table_name, _UseOdbc, _UseMsOra, _UseMySql, ref keysOrdered);

                // Each DbFieldDetail is stored both as the item's Tag and in _fields, so a role
                // set through the list item is visible to GetSelState and UpdateQuery.
                foreach (DataRow rowView in dtfields.Rows)
                {
                    var dbfield = new DbFieldDetail(rowView, _UseOdbc, keysOrdered);
                    var lstItem = new ListViewItem(dbfield.Name);
                    lstItem.SubItems.Add(dbfield.DataType);
                    lstItem.SubItems.Add(dbfield.eRole_Text);
                    var desc = dbfield.Description;
                    // For example, Description "Name" with MaxChar 50 becomes "Name (MAXCHAR=50)".
                    // With an empty description, Trim drops the leading space and leaves
                    // "(MAXCHAR=50)".
                    if (dbfield.MaxChar > 0)
                        desc += string.Format(" (MAXCHAR={0})", dbfield.MaxChar);
                    lstItem.SubItems.Add(desc.Trim());
                    lstItem.Tag = dbfield;
                    // These keys match the two names given to the image list entries in
                    // InitializeComponent.
                    lstItem.ImageKey = dbfield.IsPrimaryKey ? "PRIMARYKEY" : "FIELD";
                    _fields.Add(dbfield);
                    listViewFields.Items.Add(lstItem);
                }
                listViewFields.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent);
                // Column 2 is Role; sizing it to its header keeps the title readable when its
                // values are short or empty.
                listViewFields.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.HeaderSize);
                UpdateUI();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// OK is enabled only while the preview contains text.
        /// </summary>
        private void UpdateUI()
        {
            btnOk.Enabled = tbQuery.Text.Length > 0;
        }

        /// <summary>
        /// Holds the columns of the currently selected table in list order, as the same objects
        /// stored in the items' Tag.
        /// </summary>
        private List<DbFieldDetail> _fields = new List<DbFieldDetail>();

        /// <summary>
        /// Each flag reports whether any column already holds that role. The context menu uses
        /// these flags to keep a role from being offered to a second column.
        /// </summary>
        private SelState GetSelState()
        {
            SelState ret = new SelState();
            ret.Value = _fields.Any(fd => fd.eRole == DbFieldDetail.E_FieldRole.Value);
            ret.Label = _fields.Any(fd => fd.eRole == DbFieldDetail.E_FieldRole.Label);
            ret.Image = _fields.Any(fd => fd.eRole == DbFieldDetail.E_FieldRole.Image);
            ret.Visib = _fields.Any(fd => fd.eRole == DbFieldDetail.E_FieldRole.Visible);
            ret.Tags = _fields.Any(fd => fd.eRole == DbFieldDetail.E_FieldRole.Tags);
            return ret;
        }

        private DbFieldDetail GetSelectedField()
        {
            if (listViewFields.SelectedItems == null) return null;
            if (listViewFields.SelectedItems.Count == 0) return null;
            return listViewFields.SelectedItems[0].Tag as DbFieldDetail;
        }

        private ListViewItem GetSelectedItem()
        {
            if (listViewFields.SelectedItems == null) return null;
            if (listViewFields.SelectedItems.Count == 0) return null;
            return listViewFields.SelectedItems[0];
        }

        /// <summary>
        /// Cancelled in checkbox value mode or when no row is selected. Every role already held by
        /// some column is disabled first. The switch then checks the selected column's own role and
        /// disables it as well, and enables Remove binding only when that column has a role.
        /// </summary>
        private void contextMenuStrip1_Opening(object sender, CancelEventArgs e)
        {
            if (_chkValMode)
            {
                e.Cancel = true;
                return;
            }
            var selectedField = GetSelectedField();
            if(selectedField == null)
            {
                e.Cancel = true;
                return;
            }
            SelState state = GetSelState();
            toolStripMenuItemValue.Enabled = !state.Value;
            toolStripMenuItemLabel.Enabled = !state.Label;
            toolStripMenuItemImage.Enabled = !state.Image;
            toolStripMenuItemVisib.Enabled = !state.Visib;
            toolStripMenuItemTags.Enabled = !state.Tags;

            toolStripMenuItemValue.Checked = false;
            toolStripMenuItemLabel.Checked = false;
            toolStripMenuItemImage.Checked = false;
            toolStripMenuItemVisib.Checked = false;
            toolStripMenuItemTags.Checked = false;

            switch (selectedField.eRole)
            {
                case DbFieldDetail.E_FieldRole.None:
                    toolStripMenuItemUnsel.Enabled = false;
                    break;
                case DbFieldDetail.E_FieldRole.Value:
                    toolStripMenuItemValue.Checked = true;
                    toolStripMenuItemValue.Enabled = false;
                    toolStripMenuItemUnsel.Enabled = true;
                    break;
                case DbFieldDetail.E_FieldRole.Label:
                    toolStripMenuItemLabel.Checked = true;
                    toolStripMenuItemLabel.Enabled = false;
                    toolStripMenuItemUnsel.Enabled = true;
                    break;
                case DbFieldDetail.E_FieldRole.Image:
                    toolStripMenuItemImage.Checked = true;
                    toolStripMenuItemImage.Enabled = false;
                    toolStripMenuItemUnsel.Enabled = true;
                    break;
                case DbFieldDetail.E_FieldRole.Visible:
                    toolStripMenuItemVisib.Checked = true;
                    toolStripMenuItemVisib.Enabled = false;
                    toolStripMenuItemUnsel.Enabled = true;
                    break;
                case DbFieldDetail.E_FieldRole.Tags:
                    toolStripMenuItemTags.Checked = true;
                    toolStripMenuItemTags.Enabled = false;
                    toolStripMenuItemUnsel.Enabled = true;
                    break;
            }
        }

        /// <summary>
        /// Changes the DbFieldDetail object itself, so _fields sees the change without a separate
        /// update. The Role column is widened only when a role is set; removing a binding keeps the
        /// current width.
        /// </summary>
        private void SetSelectedFieldRole(DbFieldDetail.E_FieldRole value)
        {
            var item = GetSelectedItem();
            if (item == null) return;
            var dbfield = item.Tag as DbFieldDetail;
            dbfield.eRole = value;
            item.SubItems[2].Text = dbfield.eRole_Text;
            if (value != DbFieldDetail.E_FieldRole.None)
                listViewFields.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.ColumnContent);
            listViewFields.Refresh();
            UpdateUI();
            UpdateQuery();
        }

        private void toolStripMenuItemValue_Click(object sender, EventArgs e)
        {
            SetSelectedFieldRole(DbFieldDetail.E_FieldRole.Value);
        }

        private void toolStripMenuItemLabel_Click(object sender, EventArgs e)
        {
            SetSelectedFieldRole(DbFieldDetail.E_FieldRole.Label);
        }

        private void toolStripMenuItemImage_Click(object sender, EventArgs e)
        {
            SetSelectedFieldRole(DbFieldDetail.E_FieldRole.Image);
        }

        private void toolStripMenuItemVisible_Click(object sender, EventArgs e)
        {
            SetSelectedFieldRole(DbFieldDetail.E_FieldRole.Visible);
        }

        private void toolStripMenuItemTags_Click(object sender, EventArgs e)
        {
            SetSelectedFieldRole(DbFieldDetail.E_FieldRole.Tags);
        }

        private void toolStripMenuItemUnselect_Click(object sender, EventArgs e)
        {
            SetSelectedFieldRole(DbFieldDetail.E_FieldRole.None);
        }

        /// <summary>
        /// In normal mode, roles are added in the order Value, Label, Image, Visible, Tags. Each
        /// role is added only if every earlier role in that order was found, so Value and Image
        /// bound without Label gives only the Value column. Example: Id as Value and Name as Label
        /// on table Customers gives "SELECT [Id], [Name] FROM [Customers]". In checkbox mode, the
        /// checked items are used in list order.
        /// </summary>
        private void UpdateQuery()
        {
            List<string> toSelectElements = new List<string>();

            // The table name is read from the combo box text, which InitializeDb filled from the
            // schema lists.
            string TBANM = cbTables.Text;

            if (_chkValMode)
            {
                foreach (ListViewItem item in listViewFields.CheckedItems)
                {
                    toSelectElements.Add(item.Text);
                }
            }
            else
            {
                DbFieldDetail field = _fields.FirstOrDefault(fd => fd.eRole == DbFieldDetail.E_FieldRole.Value);
                if (field != null)
                {
                    toSelectElements.Add(field.Name);
                }
                if (field != null)
                {
                    field = _fields.FirstOrDefault(fd => fd.eRole == DbFieldDetail.E_FieldRole.Label);
                    if (field != null)
                    {
                        toSelectElements.Add(field.Name);
                    }
                }
                if (field != null)
                {
                    field = _fields.FirstOrDefault(fd => fd.eRole == DbFieldDetail.E_FieldRole.Image);
                    if (field != null)
                    {
                        toSelectElements.Add(field.Name);
                    }
                }

                if (field != null)
                {
                    field = _fields.FirstOrDefault(fd => fd.eRole == DbFieldDetail.E_FieldRole.Visible);
                    if (field != null)
                    {
                        toSelectElements.Add(field.Name);
                    }
                }

                if (field != null)
                {
                    field = _fields.FirstOrDefault(fd => fd.eRole == DbFieldDetail.E_FieldRole.Tags);
                }
                if (field != null)
                {
                    toSelectElements.Add(field.Name);
                }
            }
            // With no columns, the preview is emptied, and the UpdateUI call that follows then
            // disables OK.
            if (toSelectElements.Count > 0)
            {
                string br1 = _no_sql_brackets ? "" : "[";
                string br2 = _no_sql_brackets ? "" : "]";

                for (int l = 0; l < toSelectElements.Count; l++)
                {
                    toSelectElements[l] = br1 + toSelectElements[l] + br2;
                }

                tbQuery.Text = "SELECT " + string.Join(", ", toSelectElements.ToArray()) +
                " FROM " + br1 + TBANM + br2;
            }
            else tbQuery.Text = "";

            UpdateUI();

        }
    }

    /// <summary>
    /// One flag per bindable role, filled by GetSelState to decide which context menu items are
    /// enabled.
    /// </summary>
    public class SelState
    {
        public bool Value;
        public bool Label;
        public bool Image;
        public bool Visib;
        public bool Tags;
    }

}

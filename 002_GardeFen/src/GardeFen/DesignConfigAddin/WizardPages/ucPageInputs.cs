// The wizard's inputs page (step 2). It lists the DataModel's InputFields and
// edits the selected one: its properties and where its values come from (a table, an expression
// or an external source).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.WizardPages
{
    using GardeFen.DesignConfigAddin.Panels;
    using GardeFen.DesignConfigAddin.Panels.Values;

    /// <summary>
    /// The page edits one InputField at a time. Selecting a row in listViewInputs calls EditInput,
    /// which first writes the previous field back through EndEditInput and then loads the new one
    /// into the property controls and the values views. Changes stay in the controls until
    /// EndEditInput copies them into the field. That happens on each change of selection, on add
    /// and move, on leaving the page and before saving. Every call that reaches Main needs OnInit
    /// to have run first.
    /// </summary>
    public class ucPageInputs : UserControl, IWizardPage<MyEdgeBarControl>
    {
        internal readonly ToolStrip toolStripInputs = new ToolStrip();
        internal readonly ToolStripButton tsbAddInput = new ToolStripButton();
        internal readonly ToolStripButton tsbDeleteInput = new ToolStripButton();
        internal readonly ToolStripButton tsbMoveUp = new ToolStripButton();
        internal readonly ToolStripButton tsbMoveDown = new ToolStripButton();
        internal readonly ListView listViewInputs = new ListView();
        internal readonly SplitContainer splitContainer1 = new SplitContainer();
        internal readonly TextBox tbName = new TextBox();
        internal readonly TextBox tbLabel = new TextBox();
        internal readonly TextBox tbDescription = new TextBox();
        internal readonly ComboBox cbDataType = new ComboBox();
        internal readonly ComboBox cbControlType = new ComboBox();
        internal readonly ComboBox cbUomType = new ComboBox();
        internal readonly CheckBox cbRequired = new CheckBox();
        internal readonly TextBox tbInitialValue = new TextBox();
        internal readonly TextBox tbVisibleRule = new TextBox();
        internal readonly ComboBox cbSourceType = new ComboBox();
        internal readonly DataGridView gridValues = new DataGridView();
        internal readonly pnlExpressionValues pnlExpValues = new pnlExpressionValues();
        internal readonly pnlExternalValues pnlExtValues = new pnlExternalValues();
        private readonly TableLayoutPanel tableProps = new TableLayoutPanel();
        private readonly Panel panelValues = new Panel();

        /// <summary>
        /// The field whose values the controls show, or null when none is open. EndEditInput clears
        /// it before writing back, so a second EndEditInput with no EditInput in between saves
        /// nothing.
        /// </summary>
        private InputField _editField;
        /// <summary>
        /// True while EditInput loads a field into the controls. EndEditInput saves nothing while
        /// it is set, so half-loaded control values never reach a field.
        /// </summary>
        private bool _loading;
        /// <summary>
        /// Returned as the page description by OnPageInfo until Translate replaces it with the
        /// translated text.
        /// </summary>
        private string lng_pageDesc = "Inputs";

        /// <summary>
        /// Set by OnInit; the data, settings and dirty marking used by every other method come
        /// through it.
        /// </summary>
        public MyEdgeBarControl Main { get; private set; }

        public ucPageInputs()
        {
            Dock = DockStyle.Fill;
            splitContainer1.Dock = DockStyle.Fill;
            splitContainer1.Orientation = Orientation.Horizontal;
            toolStripInputs.GripStyle = ToolStripGripStyle.Hidden;
            tsbAddInput.Text = "+";
            tsbDeleteInput.Text = "-";
            tsbMoveUp.Text = "\u25B2";
            tsbMoveDown.Text = "\u25BC";
            tsbAddInput.Click += (s, e) => AddInput();
            // Delete and the move buttons act on the row selected at the time of the click; the
            // called methods return at once when there is none.
            tsbDeleteInput.Click += (s, e) => DeleteInput(SelectedInput);
            tsbMoveUp.Click += (s, e) => MoveInput(SelectedInput, -1);
            tsbMoveDown.Click += (s, e) => MoveInput(SelectedInput, 1);
            toolStripInputs.Items.AddRange(new ToolStripItem[] { tsbAddInput, tsbDeleteInput, tsbMoveUp, tsbMoveDown });
            listViewInputs.Dock = DockStyle.Fill;
            listViewInputs.View = View.Details;
            listViewInputs.FullRowSelect = true;
            listViewInputs.HideSelection = false;
            listViewInputs.MultiSelect = false;
            listViewInputs.Columns.Add(CommonStrings.Name, 110);
            listViewInputs.Columns.Add("Label", 150);
            listViewInputs.Columns.Add("Type", 70);
            // The ListView raises this also when the old row is deselected before the new one is
            // selected. EditInput(null) therefore saves and closes the old field first, and the
            // next event opens the new one.
            listViewInputs.SelectedIndexChanged += (s, e) => EditInput(SelectedInput);
            splitContainer1.Panel1.Controls.Add(listViewInputs);
            // The tool strip is added after the list, so it is docked first and takes the top
            // edge; the list fills what remains.
            splitContainer1.Panel1.Controls.Add(toolStripInputs);

            cbDataType.DropDownStyle = ComboBoxStyle.DropDownList;
            // Only these four data types are offered, while the other combo boxes list every value
            // of their enum.
            cbDataType.Items.AddRange(new object[] { InputField.EFieldDataType.@string, InputField.EFieldDataType.@double, InputField.EFieldDataType.integer, InputField.EFieldDataType.boolean });
            cbControlType.DropDownStyle = ComboBoxStyle.DropDownList;
            cbControlType.Items.AddRange(Enum.GetValues(typeof(InputField.EFieldControlType)).Cast<object>().ToArray());
            cbUomType.DropDownStyle = ComboBoxStyle.DropDownList;
            cbUomType.Items.AddRange(Enum.GetValues(typeof(InputField.EFieldUomType)).Cast<object>().ToArray());
            cbSourceType.DropDownStyle = ComboBoxStyle.DropDownList;
            cbSourceType.Items.AddRange(Enum.GetValues(typeof(InputField.EValueSourceType)).Cast<object>().ToArray());
            // Changing the source shows the matching values view at once, before anything is
            // written to the field.
            cbSourceType.SelectedIndexChanged += (s, e) => ShowValuesPanel();
            cbRequired.AutoSize = true;

            tableProps.Dock = DockStyle.Top;
            tableProps.AutoSize = true;
            tableProps.ColumnCount = 2;
            tableProps.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            tableProps.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f));
            AddRow(CommonStrings.Name, tbName);
            AddRow("Label", tbLabel);
            AddRow("Description", tbDescription);
            AddRow("Data type", cbDataType);
            AddRow("Control", cbControlType);
            AddRow("Units", cbUomType);
            AddRow("Required", cbRequired);
            AddRow("Initial value", tbInitialValue);
            AddRow("Visible if", tbVisibleRule);
            AddRow("Values from", cbSourceType);

            gridValues.Dock = DockStyle.Fill;
            // Keeps the empty new-row placeholder at the end of the grid, which ReadValuesGrid
            // skips.
            gridValues.AllowUserToAddRows = true;
            gridValues.AllowUserToDeleteRows = true;
            gridValues.RowHeadersVisible = false;
            gridValues.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            // ReadValuesGrid reads the cells by index and FillValuesGrid adds them in this order,
            // so the four columns must stay value, prompt, image, tags.
            gridValues.Columns.Add("colValue", CommonStrings.Value);
            gridValues.Columns.Add("colPrompt", "Prompt");
            gridValues.Columns.Add("colImage", "Image");
            gridValues.Columns.Add("colTags", "Tags");
            pnlExpValues.Dock = DockStyle.Fill;
            pnlExtValues.Dock = DockStyle.Fill;
            // Both panels send their import to one handler, which always writes into the tabular
            // values.
            pnlExpValues.ImportValuesRequest += ValuesPanel_ImportValuesRequest;
            pnlExtValues.ImportValuesRequest += ValuesPanel_ImportValuesRequest;
            panelValues.Dock = DockStyle.Fill;
            // The three value views are stacked in one panel, and ShowValuesPanel makes one of
            // them visible according to the chosen source.
            panelValues.Controls.Add(gridValues);
            panelValues.Controls.Add(pnlExpValues);
            panelValues.Controls.Add(pnlExtValues);
            splitContainer1.Panel2.Controls.Add(panelValues);
            // Added last, the property table is docked first and takes the top of the lower pane;
            // the values panel fills the space below it.
            splitContainer1.Panel2.Controls.Add(tableProps);
            // The property pane stays disabled until EditInput opens a field.
            splitContainer1.Panel2.Enabled = false;
            Controls.Add(splitContainer1);
        }

        /// <summary>
        /// Grows the table by one row and puts the caption in column 0 and the control in column 1
        /// of that new last row. The first call, for example, raises RowCount from 0 to 1 and fills
        /// row 0.
        /// </summary>
        private void AddRow(string label, Control ctl)
        {
            ctl.Dock = DockStyle.Fill;
            tableProps.RowCount++;
            tableProps.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left }, 0, tableProps.RowCount - 1);
            tableProps.Controls.Add(ctl, 1, tableProps.RowCount - 1);
        }

        /// <summary>
        /// Each row's Tag carries its InputField. With MultiSelect off at most one row is selected,
        /// and null means none.
        /// </summary>
        public InputField SelectedInput => listViewInputs.SelectedItems.Count > 0 ? (InputField)listViewInputs.SelectedItems[0].Tag : null;

        /// <summary>Adds a text input under a new unique name, last in the form, and opens it.</summary>
        public InputField AddInput()
        {
            // Saves the open field before the list is rebuilt, so its unsaved edits are not lost
            // when its row goes away.
            EndEditInput();
            string name = "Input_1";
            // Starts from Input_1 and changes the name with UIUtil.IncrementString until no field
            // of the data model carries it.
            while (Main.Data.GetFieldByName(name) != null)
                UIUtil.IncrementString(ref name);
            var field = new InputField
            {
                Name = name,
                Label = name,
                Position = Main.Data.GetLastInputPosition() + 1,
                DataType = InputField.EFieldDataType.@string,
                ControlType = InputField.EFieldControlType.textbox,
            };
            Main.Data.Inputs.Add(field);
            // The list is rebuilt before SelectInput so that the new field's row exists. Selecting
            // it raises SelectedIndexChanged, which opens it in EditInput.
            FillInputList();
            SelectInput(field);
            Main.MarkDocumentAsDirty();
            return field;
        }

        public void DeleteInput(InputField field)
        {
            if (field == null)
                return;
            // Whatever the controls hold is dropped rather than written into a field that may be
            // the one being removed.
            EndEditInput(false);
            Main.Data.Inputs.Remove(field);
            FillInputList();
            Main.MarkDocumentAsDirty();
        }

        /// <summary>Swaps the input's position with its neighbour before (-1) or after (+1).</summary>
        public void MoveInput(InputField field, int step)
        {
            if (field == null)
                return;
            EndEditInput();
            // Positions are first renumbered 1..n in their current order, so gaps or equal
            // positions can't spoil the swap. Positions 3, 3, 7 become 1, 2, 3, and moving the
            // third up gives it 2 and the second 3.
            List<InputField> ordered = Main.Data.InputsOrdered();
            for (int i = 0; i < ordered.Count; i++)
                ordered[i].Position = i + 1;
            int idx = ordered.IndexOf(field);
            int to = idx + step;
            // An input already first (step -1) or last (step +1), or one not in the list, stays
            // where it is.
            if (idx < 0 || to < 0 || to >= ordered.Count)
                return;
            int pos = ordered[to].Position;
            ordered[to].Position = field.Position;
            field.Position = pos;
            // The rebuilt list has lost its selection. Selecting the field again reopens it, since
            // EndEditInput has already closed it.
            FillInputList();
            SelectInput(field);
            Main.MarkDocumentAsDirty();
        }

        /// <summary>
        /// Matches rows by reference, so a null or unlisted field selects nothing.
        /// </summary>
        public void SelectInput(InputField field)
        {
            foreach (ListViewItem lvi in listViewInputs.Items)
            {
                if (lvi.Tag == field)
                {
                    lvi.Selected = true;
                    lvi.EnsureVisible();
                    return;
                }
            }
        }

        /// <summary>
        /// Rebuilds every row in position order, which loses the selection, so callers reselect.
        /// BeginUpdate and EndUpdate hold off repainting until all rows are in.
        /// </summary>
        private void FillInputList()
        {
            listViewInputs.BeginUpdate();
            listViewInputs.Items.Clear();
            foreach (InputField field in Main.Data.InputsOrdered())
                listViewInputs.Items.Add(new ListViewItem(new[] { field.Name, field.Label, field.DataType.ToString() }) { Tag = field });
            listViewInputs.EndUpdate();
        }

        private void EditInput(InputField field)
        {
            // Reselecting the open field is ignored, so its unsaved text in the controls is not
            // loaded over.
            if (field == _editField)
                return;
            // The previous field is written back before _editField points at the new one.
            EndEditInput();
            _editField = field;
            // With null, the controls get the defaults below and the pane stays disabled.
            splitContainer1.Panel2.Enabled = field != null;
            _loading = true;
            try
            {
                tbName.Text = field?.Name ?? "";
                tbLabel.Text = field?.Label ?? "";
                tbDescription.Text = field?.Description ?? "";
                cbDataType.SelectedItem = field?.DataType ?? InputField.EFieldDataType.@string;
                cbControlType.SelectedItem = field?.ControlType ?? InputField.EFieldControlType.textbox;
                cbUomType.SelectedItem = field?.UomType ?? InputField.EFieldUomType.none;
                cbRequired.Checked = field?.Required ?? false;
                tbInitialValue.Text = field?.InitialValue ?? "";
                tbVisibleRule.Text = field?.VisibleRule ?? "";
                cbSourceType.SelectedItem = field?.SourceType ?? InputField.EValueSourceType.tabular;
                FillValuesGrid(field?.Values);
                // The expression panel gets the field even when it is null. The external panel is
                // initialized and filled only for a field, with a flag saying whether the field's
                // control is a checkbox.
                pnlExpValues.SetData(field);
                if (field != null)
                {
                    pnlExtValues.Initialize(Main, field.ControlType == InputField.EFieldControlType.checkbox);
                    pnlExtValues.SetData(field);
                }
            }
            finally { _loading = false; }
            // Called directly because assigning the same source type as the previous field raises
            // no SelectedIndexChanged, so the values view would not otherwise follow the new
            // field.
            ShowValuesPanel();
        }

        private void FillValuesGrid(List<FieldValue> values)
        {
            gridValues.Rows.Clear();
            // A field without values gives an empty grid.
            foreach (FieldValue v in values ?? new List<FieldValue>())
                gridValues.Rows.Add(v.StringValue, v.Prompt, v.Image, v.Tags);
        }

        /// <summary>The value rows of the grid; the FieldValues already there keep their rules.</summary>
        private List<FieldValue> ReadValuesGrid(List<FieldValue> old)
        {
            var values = new List<FieldValue>();
            foreach (DataGridViewRow row in gridValues.Rows)
            {
                if (row.IsNewRow)
                    continue;
                string value = Convert.ToString(row.Cells[0].Value);
                if (string.IsNullOrEmpty(value))
                    continue;
                FieldValue fv = old?.FirstOrDefault(o => o.StringValue == value && !values.Contains(o)) ?? new FieldValue();
                fv.Value = value;
                fv.Prompt = Convert.ToString(row.Cells[1].Value);
                fv.Image = Convert.ToString(row.Cells[2].Value);
                fv.Tags = Convert.ToString(row.Cells[3].Value);
                values.Add(fv);
            }
            return values;
        }

        private void ShowValuesPanel()
        {
            // With no source chosen, the grid is shown.
            var src = cbSourceType.SelectedItem is InputField.EValueSourceType t ? t : InputField.EValueSourceType.tabular;
            gridValues.Visible = src == InputField.EValueSourceType.tabular;
            pnlExpValues.Visible = src == InputField.EValueSourceType.expression;
            pnlExtValues.Visible = src == InputField.EValueSourceType.external;
        }

        /// <summary>A value panel's import: the table's first column becomes the listed values.</summary>
        private void ValuesPanel_ImportValuesRequest(object sender, ImportValuesEventArgs e)
        {
            // Ignored when no field is open or the panel sends no table.
            if (_editField == null || e.Table == null)
                return;
            _editField.ValuesImportFromTable(e.Table, e.HasHeader);
            // The grid is refilled because EndEditInput later reads the values back from it; stale
            // rows would otherwise overwrite the imported values.
            FillValuesGrid(_editField.Values);
            // Switching to tabular raises SelectedIndexChanged, which shows the grid with the
            // imported values.
            cbSourceType.SelectedItem = InputField.EValueSourceType.tabular;
        }

        /// <summary>The edited input takes the page's values (or, without <paramref name="save"/>, keeps its own).</summary>
        private void EndEditInput(bool save = true)
        {
            InputField field = _editField;
            // Cleared before any check, so even a discarded edit leaves the page with no open
            // field.
            _editField = null;
            if (field == null || !save || _loading)
                return;
            // The name is stored trimmed; the label and description are stored as typed.
            field.Name = tbName.Text.Trim();
            field.Label = tbLabel.Text;
            field.Description = tbDescription.Text;
            // Each enum is taken only when the combo box holds a value of that type, so an empty
            // selection keeps the field's own value.
            if (cbDataType.SelectedItem is InputField.EFieldDataType dt) field.DataType = dt;
            if (cbControlType.SelectedItem is InputField.EFieldControlType ct) field.ControlType = ct;
            if (cbUomType.SelectedItem is InputField.EFieldUomType ut) field.UomType = ut;
            field.Required = cbRequired.Checked;
            field.InitialValue = tbInitialValue.Text;
            field.VisibleRule = tbVisibleRule.Text;
            if (cbSourceType.SelectedItem is InputField.EValueSourceType st) field.SourceType = st;
            // The grid's values are written whatever the source type. The expression panel always
            // writes, and the external panel writes only for an external source.
            field.Values = ReadValuesGrid(field.Values);
            pnlExpValues.GetData(field);
            if (field.SourceType == InputField.EValueSourceType.external)
                pnlExtValues.GetData(field);
            // The row is updated in place, because rebuilding the list would drop the selection.
            foreach (ListViewItem lvi in listViewInputs.Items)
            {
                if (lvi.Tag == field)
                {
                    lvi.SubItems[0].Text = field.Name;
                    lvi.SubItems[1].Text = field.Label;
                    lvi.SubItems[2].Text = field.DataType.ToString();
                }
            }
            // The document is marked dirty on every save, whether or not a value changed.
            Main.MarkDocumentAsDirty();
        }

        #region IWizardPage

        public void OnInit(MyEdgeBarControl state)
        {
            // Must run before any other page call, as Main is set only here.
            Main = state;
            pnlExpValues.Initialize(Main);
            Translate();
            // A saved splitter distance of zero or less leaves the default layout.
            if (Main.Settings?.UserSettings != null && Main.Settings.UserSettings.InputSplitter > 0)
                splitContainer1.SplitterDistance = Main.Settings.UserSettings.InputSplitter;
        }

        private void Translate()
        {
            lng_pageDesc = LanguageManager.LNG("ucPageInputs_pageDesc", "Inputs");
            tsbAddInput.ToolTipText = LanguageManager.LNG("ucPageInputs_addInput", "Add input");
            tsbDeleteInput.ToolTipText = LanguageManager.LNG("ucPageInputs_deleteInput", "Delete input");
        }

        /// <summary>Options may name an input by its link id (as the assembly page's quick actions do).</summary>
        public void OnEnterPage(string options)
        {
            // The selection is read before FillInputList clears the rows.
            InputField selected = SelectedInput;
            FillInputList();
            if (!string.IsNullOrEmpty(options))
            {
                // An input matches the options by link id or by name; the first input in
                // Main.Data.Inputs that matches either is taken.
                InputField field = Main.Data.Inputs.FirstOrDefault(f => f.LinkID() == options || f.Name == options);
                if (field != null)
                    SelectInput(field);
            }
            // The page reopens the input selected before (its edit ended on leaving the page).
            if (SelectedInput == null)
                SelectInput(selected);
            // _editField is null after leaving the page, so this reloads the field even when it is
            // the same one.
            EditInput(SelectedInput);
        }

        public void OnLeavePage()
        {
            // Writes the open field back, then stores the splitter distance in the user settings.
            EndEditInput();
            if (Main.Settings?.UserSettings != null)
                Main.Settings.UserSettings.InputSplitter = splitContainer1.SplitterDistance;
        }

        public void OnReloadPage()
        {
            // The controls' values are dropped rather than written into the reloaded data.
            EndEditInput(false);
            FillInputList();
        }

        public void OnClearPage()
        {
            // Drops the controls' values and empties the list.
            EndEditInput(false);
            listViewInputs.Items.Clear();
        }

        public void OnLockPage(bool value) { Enabled = !value; }
        public void OnTranslatePage() { Translate(); }
        public void OnThemeChange() { }

        public void OnBeforeSave()
        {
            // Writes the open field back and then reopens it without reloading the controls.
            // Editing goes on after the save, and the next EndEditInput writes again.
            InputField field = _editField;
            EndEditInput();
            _editField = field;
        }

        public void OnPageInfo(ref PageInfo info)
        {
            info.CanActivate = true;
            info.CanSave = true;
            info.CanSearch = false;
            info.CanTranslate = true;
            info.CanReload = true;
            info.CanHelp = true;
            info.PageDesc = lng_pageDesc;
        }

        public void OnSearchNext(string text) { }
        public void OnHelp() { HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2002"); }
        public void OnLicenseChange() { }
        public void OnNotifyPage(string eventName, object eventArg) { }

        #endregion
    }
}

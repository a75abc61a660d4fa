/*
 * Runs the dialog that sets up a ForEach loop action: the item variable name, the item type and
 * the list expression the loop walks over. The expression can be typed in directly, or built from
 * one of three tabs: a numeric range, a grid of literal values, or an external data source
 * (database, Excel range or delimited file). EditCodeLoopParameters creates the form, Initialize
 * loads the stored parameters, and the OK button saves them back. Save-pending flags remember tab
 * edits that have not yet been turned into an expression, so OK can build that expression first.
 * Column 0 of the grid holds row numbers, and that number marks which rows count as data.
 */
using System;
using System.Windows.Forms;

using GardeFen.Managers;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Actions;
using GardeFen.DesignConfigAddin.Attributes;
using C1.Win.C1FlexGrid;
using GardeFen.DesignConfigAddin.Panels.Values;
using System.ComponentModel;
using System.Globalization;
using System.Collections.Generic;
using System.Linq;
using GardeFen.VisualBasic.Utility;
using System.IO;

namespace GardeFen.DesignConfigAddin.Forms
{
    public partial class FormCodeLoop : Form
    {
        /// <summary>
        /// Editor host passed to Initialize. It is used for expression editing, shortening file
        /// paths, the structure dialog and as the owner of some error dialogs, so Initialize must
        /// run before any of these handlers fire.
        /// </summary>
        private MyEdgeBarControl _main;
        #region //Members

        ModelInfo _model;
        ModelAction _action;
        CodeLoopAction _codeloop;
        /// <summary>
        /// Structure fields for the Structure item type. LoadParameters fills the list, an import
        /// with a multi-column header rebuilds it, the structure dialog edits it by reference, and
        /// SaveParameters stores it serialized.
        /// </summary>
        List<FieldType> _fields;

        /// <summary>
        /// Each pending flag is set when a control on its tab changes while that tab's Update
        /// Expression button is enabled. It is cleared once the expression has been rebuilt from
        /// that tab. BtnOk_Click only checks the flag of the selected tab.
        /// </summary>
        bool _RangeSavePending;
        bool _ValuesSavePending;
        bool _DatasourceSavePending;
        /// <summary>
        /// True while Initialize loads values, so text and grid changes made by code do not raise
        /// save-pending flags.
        /// </summary>
        bool _LockEvents;

        /// <summary>
        /// Item types offered in cbItemType. The selection is stored as the enum name through
        /// GetComboSelectedEnumAsString, and LoadParameters parses it back with String as the
        /// fallback. Each member carries a language key through LanguageKey.
        /// </summary>
        public enum EItemValueDataType
        {
            [LanguageKey("K_Enum_String")]
            String = 0,

            [LanguageKey("K_Enum_Integer")]
            Integer = 1,

            [LanguageKey("K_Enum_Double")]
            Double = 2,

            [LanguageKey("K_Enum_Vector")]
            Vector = 3,

            [LanguageKey("K_Enum_Tablerow")]
            Tablerow = 4,

            [LanguageKey("K_Enum_Struct")]
            Structure = 5,

            [LanguageKey("K_Enum_Model")]
            Model = 6,
        }


        #endregion //Members

        #region //Public Methods

        /// <summary>
        /// Only wires events here. Values and translations are loaded later by Initialize.
        /// </summary>
        public FormCodeLoop()
        {
            InitializeComponent();

            // The list expression box and the three range boxes share the same two handlers.
            // OnControlModified tells them apart by sender.
            this.tbfxExpression.ButtonClick += Expression_ButtonClick;
            this.tbfxExpression.TextChanged += Expression_TextChanged;

            this.tbfxFromRng.ButtonClick += Expression_ButtonClick;
            this.tbfxFromRng.TextChanged += Expression_TextChanged;

            this.tbfxToRng.ButtonClick += Expression_ButtonClick;
            this.tbfxToRng.TextChanged += Expression_TextChanged;

            this.tbfxStepRng.ButtonClick += Expression_ButtonClick;
            this.tbfxStepRng.TextChanged += Expression_TextChanged;

            // Grid cell edits count as a change on the Values tab.
            this.gridValues.AfterEdit += (object sender, RowColEventArgs e) => {
                OnControlModified(sender);
            };

            // Adding or deleting rows shifts row positions, so the numbers in column 0 are
            // rewritten.
            this.gridValues.AfterAddRow += GridValues_AfterAddRow;
            this.gridValues.AfterDeleteRow += GridValues_AfterDeleteRow;

            this.pnlExternalValues1.HelpButtonClick += PnlExternalValues1_HelpButtonClick;
            this.pnlExternalValues1.ImportValuesRequest += PnlExternalValues1_ImportValuesRequest;
            this.pnlExternalValues1.DataChanged += PnlExternalValues1_DataChanged;

            cbItemType.SelectedValueChanged += CbItemType_SelectedValueChanged;

            if (GraphicUtil.IsHighDPI(this))
            {
                UIUtil.ChangeFontSize(this, 1.0f);
            }
        }

        /// <summary>
        /// Renumbers after the grid removes a row, keeping column 0 equal to each row's position.
        /// </summary>
        private void GridValues_AfterDeleteRow(object sender, RowColEventArgs e)
        {
            UpdateGridRowNumbers();
        }

        /// <summary>
        /// Numbers the new row and any rows after it.
        /// </summary>
        private void GridValues_AfterAddRow(object sender, RowColEventArgs e)
        {
            UpdateGridRowNumbers();
        }

        /// <summary>
        /// Maps the changed control to its tab's pending flag. Any other sender, such as
        /// tbfxExpression, sets no flag.
        /// </summary>
        private void OnControlModified(object ctl)
        {
            if (_LockEvents) return;

            if (ctl == null) return;

            // A flag is only raised when that tab's update button is enabled. Callers run this
            // before UpdateUI, so the button state seen here is the one from before this change.
            if (ctl == tbfxFromRng || ctl == tbfxToRng || ctl == tbfxStepRng)
            {
                if (btnCreateRangeExp.Enabled) _RangeSavePending = true;
            }
            else if (ctl == gridValues)
            {
                if (btnCreateValuesExp.Enabled) _ValuesSavePending = true;
            }
            else if (ctl == pnlExternalValues1)
            {
                if (btnCreateDataSourceExp.Enabled) _DatasourceSavePending = true;
            }
        }
        /// <summary>
        /// Opens the expression editor for whichever text box raised the event. The editor is bound
        /// to _model with "ModelType" and shows a prompt asking for a list expression.
        /// </summary>
        private void Expression_ButtonClick(object sender, EventArgs e)
        {
            try
            {
                bool result = _main.EditExpression((Control)sender, _model, "ModelType", LanguageManager.LNG("formCodeLoop_popup", "Select an expression returning a list")); //// Select expression returning a List.
                if (!result) return;
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Marks the tab as changed, then refreshes button states from the new text.
        /// </summary>
        private void Expression_TextChanged(object sender, EventArgs e)
        {
            OnControlModified(sender);
            UpdateUI();
        }

        /// <summary>
        /// Changing the item type renames and locks or unlocks grid columns to match it, then
        /// updates which buttons apply.
        /// </summary>
        private void CbItemType_SelectedValueChanged(object sender, EventArgs e)
        {
            SetGridStyle(GetValuesDataType(), _fields);
            UpdateUI();
        }

        /// <summary>
        /// Applies translated texts to labels, tabs and tooltips. It also fills the item type combo
        /// and selects index 0, which LoadParameters may then change.
        /// </summary>
        private void Translate()
        {
            this.Text = LanguageManager.LNG("formCodeLoop_text", "ForEach Loop Settings");

            lblActionName.Text = LanguageManager.LNG("formCodeLoop_lblActionName", "Item Variable");

            lblItemType.Text = LanguageManager.LNG("formCodeLoop_lblItemType", "Item Type");
            lblListExpression.Text = LanguageManager.LNG("formCodeLoop_lblListExpression", "List Expression");
                        
            tabPageRange.Text = LanguageManager.LNG("formCodeLoop_tabPageRange", "Range");
            lblRangeDef.Text = LanguageManager.LNG("formCodeLoop_lblRangeDef", "Range definition");
            lblRangeFrom.Text = LanguageManager.LNG("formCodeLoop_lblRangeFrom", "From");
            lblRangeTo.Text = LanguageManager.LNG("formCodeLoop_lblRangeTo", "To");
            lblRangeStep.Text = LanguageManager.LNG("formCodeLoop_lblRangeStep", "Step");
            btnCreateRangeExp.Text = LanguageManager.LNG("formCodeLoop_updateExp", "Update Expression");

            tabPageValues.Text = LanguageManager.LNG("formCodeLoop_tabPageValues", "Values");
            lblValDef.Text = LanguageManager.LNG("formCodeLoop_lblValDef", "Values definition");
            toolTip1.SetToolTip(btnGridClear, LanguageManager.LNG("formCodeLoop_btnGridClear", "Clear Values"));
            toolTip1.SetToolTip(btnEditExcel, LanguageManager.LNG("formCodeLoop_btnEditExcel", "Edit Values with Excel"));
            toolTip1.SetToolTip(btnColDel, LanguageManager.LNG("formCodeLoop_btnColDel", "Remove Value Column"));
            toolTip1.SetToolTip(btnColAdd, LanguageManager.LNG("formCodeLoop_btnColAdd", "Add Value Column"));
            btnCreateValuesExp.Text = LanguageManager.LNG("formCodeLoop_updateExp", "Update Expression");

            tabPageDatasource.Text = LanguageManager.LNG("formCodeLoop_tabPageDatasource", "DataSource");
            btnCreateDataSourceExp.Text = LanguageManager.LNG("formCodeLoop_updateExp", "Update Expression");

            // The combo is filled here, so it has no items before Initialize runs.
            UIUtil.FillComboWithEnum(cbItemType, typeof(EItemValueDataType), false, false, true);
            cbItemType.SelectedIndex = 0;

            btnOk.Text = CommonStrings.OK;
            btnCancel.Text = CommonStrings.Cancel;          
        }

        /// <summary>
        /// Stores the context objects and loads the form with events locked. The finally block
        /// always clears _LockEvents, so user edits are tracked afterwards even if loading stopped
        /// partway.
        /// </summary>
        public void Initialize(MyEdgeBarControl main, ModelInfo model, ModelAction action, CodeLoopAction codeloop)
        {
            _main = main;
            _model = model;
            _action = action;
            _codeloop = codeloop;

            _LockEvents = true;
            try
            {
                // The data source panel starts from an empty input named "Loop". LoadParameters
                // replaces it with the stored settings.
                pnlExternalValues1.Initialize(main, true);
                InputField emptyData = new InputField() { Name = "Loop" };
                pnlExternalValues1.SetData(emptyData);

                Translate();

                UIUtil.ThemeControlFix(this);

                if (GraphicUtil.IsHighDPI(this))
                {
                    UIUtil.ChangeFontSize(this, 1.0f);
                }

                // Resets the grid to a header row and one empty data row before the stored values
                // are loaded.
                ClearGridValues();

                LoadParameters();
                UpdateUI();
            }
            catch
            {
            }
            finally
            {
                _LockEvents = false;
            }
        }

        /// <summary>
        /// Handles a table imported through the data source panel. The grid is filled first, then
        /// the item type combo is switched to fit the data, and the Values tab is shown.
        /// </summary>
        private void ImportValues(string[][] values, bool hasHeader)
        {

            bool multicolumn, numeric;
            string[] header;

            // ImportGridValues fills the grid and reports whether the first data row has several
            // columns and whether all its cells are numeric.
            ImportGridValues(values, hasHeader, out header, out multicolumn, out numeric);

            //// Header with more than 1 column
            if (multicolumn && (hasHeader && (header.Length != 0)))
            {
                // A header with multi-column data becomes a Structure, with one field per header
                // name.
                UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.Structure);

                _fields.Clear();
                // Every field gets the same data type, based on the first data row. For example,
                // header ["Width","Label"] with first row ["2","3"] gives two Number fields.
                foreach (var item in header)
                {
                    // Automatically create structure fields from header names
                    var fields = new FieldType()
                    {
                        Name = item.Variabilize(),
                        DataType = (numeric ? InputField.EFieldDataType.Number : InputField.EFieldDataType.String),
                        Description = "Imported column header"
                    };

                    _fields.Add(fields);
                }

                // The grid is read back and reapplied so the header row shows the new field names
                // and types.
                SetGridValues(GetGridValues(), EItemValueDataType.Structure, _fields);
            }
            else if (multicolumn)
            {
                if (numeric)
                    UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.Vector);
                else
                    UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.Tablerow);
            }
            else
            {
                // Single-column data picks Double when numeric, otherwise String.
                if (numeric)
                    UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.Double);
                else
                    UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.String);
            }

            tabControl1.SelectedTab = tabPageValues;
            UpdateUI();
        }

        #endregion //Methods

        #region Methods

        /// <summary>
        /// Entry point for editing a loop action. Initialize runs before the stored size and
        /// location are restored. Layout is saved only when the result is OK, and the form is
        /// disposed before the result is returned. With null settings both layout steps are
        /// skipped.
        /// </summary>
        public static DialogResult EditCodeLoopParameters(IWin32Window owner, Models.UserSettings settings, MyEdgeBarControl main, ModelInfo model, ModelAction action, CodeLoopAction codeloop)
        {
            var form = new FormCodeLoop();
            form.Initialize(main, model, action, codeloop);

            if (settings != null)
                UIUtil.RestoreSizeAndLocation(form, settings.FormCodeLoop_Location, settings.FormCodeLoop_Size, settings.FormCodeLoop_Max);

            DialogResult result = form.ShowDialog(owner);

            if (settings != null && result == DialogResult.OK)
                UIUtil.SaveSizeAndLocation(form, ref settings.FormCodeLoop_Location, ref settings.FormCodeLoop_Size, ref settings.FormCodeLoop_Max);

            form.Dispose();
            return result;
        }


        //-----
        /// <summary>
        /// Load the parameters
        /// </summary>
        private void LoadParameters()
        {
            // Loads in two passes: first the saved form state, then the current expression. A
            // recognized function in the expression overrides the tab, item type and fields chosen
            // by the first pass.
            txtItemVarName.Text = _action.RefEntity;

            tbfxExpression.Text = _action.Expression;

            // Load ItemType main combo

            string typeValues = _codeloop.GetParamValue(_action, CodeLoopAction.Param_ItemType);
            // An unreadable or empty stored type falls back to String. The combo is only changed
            // when a value was stored.
            EItemValueDataType eItemType = typeValues.ParseEnum(EItemValueDataType.String);
            if (!string.IsNullOrEmpty(typeValues))
            {
                UIUtil.SelectComboValueEnum(cbItemType, eItemType);
            }

            // Load structure fields

            string structValues = _codeloop.GetParamValue(_action, CodeLoopAction.Param_ItemFields);
            // _fields is set before the grid is styled at the end of this method.
            _fields = DataModelExt.DeserializeStructureFields(structValues);
            UpdateStructureTooltip();

            // Load form state           

            string formState = _codeloop.GetParamValue(_action, CodeLoopAction.Param_FormState);
            var values = CodeLoopFormState.FromJson(formState);

            // Selects the tab recorded when the form was last saved with OK.
            switch (values.LoopValueSource)
            {
                case CodeLoopFormState.ELoopValueSourceType.Range:
                    tabControl1.SelectedTab = tabPageRange;
                    break;
                case CodeLoopFormState.ELoopValueSourceType.Values:
                    tabControl1.SelectedTab = tabPageValues;
                    break;
                case CodeLoopFormState.ELoopValueSourceType.Datasource:
                    tabControl1.SelectedTab = tabPageDatasource;
                    break;
            }

            // 1) Load form state: Range Fields

            tbfxFromRng.Text = values.RangeFrom;
            tbfxToRng.Text = values.RangeTo;
            tbfxStepRng.Text = values.RangeStep;

            // 1) Load form state: External datasource

            InputField inData = new InputField()
            {
                ExternalSource = values.ExternalSource,
                ExternalExcelFile = values.ExternalExcelFile,
                ExternalExcelRange = values.ExternalExcelRange,
                ExternalExcelHasHeader = values.ExternalExcelHasHeader,
                ExternalDbConnString = values.ExternalDbConnString,
                ExternalDbQuery = values.ExternalDbQuery,
                ExternalDataFile = values.ExternalDataFile,
                ExternalDataFileSep = values.ExternalDataFileSep,
                ExternalDataFileHasHeader = values.ExternalDataFileHasHeader
            };

            pnlExternalValues1.SetData(inData);


            // 2) Load form state from functions in using expression

            string strRange = string.Empty;
            string strFuncArgs = string.Empty;

            // 2) Load form state: Range Fields from string functions

            if (_action.Expression.DecodeFuncArgsInString("IntegerRange", ref strRange))
            {
                tabControl1.SelectedTab = tabPageRange;

                UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.Integer);

                var args = strRange.Split(",".ToCharArray());
                switch (args.Count())
                {
                    case 2:
                        tbfxFromRng.Text = args[0].Trim();
                        tbfxToRng.Text = args[1].Trim();
                        break;

                    case 3:
                        tbfxFromRng.Text = args[0].Trim();
                        tbfxToRng.Text = args[1].Trim();
                        tbfxStepRng.Text = args[2].Trim();
                        break;
                    default:
                        break;
                }

            }
            else if (_action.Expression.DecodeFuncArgsInString("DecimalRange", ref strRange))
            {
                tabControl1.SelectedTab = tabPageRange;

                UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.Double);

                var args = strRange.Split(",".ToCharArray());
                switch (args.Count())
                {
                    case 2:
                        tbfxFromRng.Text = args[0].Trim();
                        tbfxToRng.Text = args[1].Trim();
                        break;

                    case 3:
                        tbfxFromRng.Text = args[0].Trim();
                        tbfxToRng.Text = args[1].Trim();
                        tbfxStepRng.Text = args[2].Trim();
                        break;
                    default:
                        break;
                }
            }

            // 2) Load form state: Value Fields from string functions

            else if (_action.Expression.DecodeFuncArgsInString("GetLoopValues", ref strFuncArgs))
            {
                tabControl1.SelectedTab = tabPageValues;
                switch (strFuncArgs.RemoveQuote().ToLowerInvariant())
                {
                    case "string":
                        UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.String);
                        break;
                    case "integer":
                        UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.Integer);
                        break;
                    case "double":
                        UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.Double);
                        break;
                    case "double[]":
                        UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.Vector);
                        break;
                    case "string[]":
                        UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.Tablerow);
                        break;
                    case "structure":
                        UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.Structure);
                        break;
                    case "modeltype":
                    case "model":
                        UIUtil.SelectComboValueEnum(cbItemType, EItemValueDataType.Model);
                        break;
                    default:
                        break;
                }
            }

            // 2) Load form state: External datasource from string functions

            else if (_action.Expression.DecodeFuncArgsInString("TableDB", ref strFuncArgs))
            {
                // The text before the first comma is the connection string and the rest is the
                // query.
                var args = strFuncArgs.Split(",".ToCharArray(), 2);
                tabControl1.SelectedTab = tabPageDatasource;
                InputField inDataDb = new InputField() { Name = "Loop", SourceType = InputField.EValueSourceType.external, ExternalSource = InputField.EExternalSourceType.database };

                if (args.Length > 0)
                    inDataDb.ExternalDbConnString = args[0].RemoveQuote();

                if (args.Length > 1)
                    inDataDb.ExternalDbQuery = args[1].RemoveQuote();

                pnlExternalValues1.SetData(inDataDb);
            }
            else if (_action.Expression.DecodeFuncArgsInString("ExcelRange", ref strFuncArgs))
            {
                // This split has no limit. Only the file (first) and the range (second) arguments
                // are read, and further arguments are ignored.
                var args = strFuncArgs.Split(",".ToCharArray());
                tabControl1.SelectedTab = tabPageDatasource;
                InputField inDataXls = new InputField() { Name = "Loop", SourceType = InputField.EValueSourceType.external, ExternalSource = InputField.EExternalSourceType.excel };

                if (args.Length > 0)
                {
                    string excelFile = args[0].RemoveQuote();
                    inDataXls.ExternalExcelFile = excelFile;
                }

                if (args.Length > 1)
                    inDataXls.ExternalExcelRange = args[1].RemoveQuote();

                pnlExternalValues1.SetData(inDataXls);
            }
            else if (_action.Expression.DecodeFuncArgsInString("ReadTableFromFile", ref strFuncArgs))
            {
                // The second argument is converted by GetDatafileSeparator before being stored as
                // the panel's separator setting.
                var args = strFuncArgs.Split(",".ToCharArray(), 2);
                tabControl1.SelectedTab = tabPageDatasource;
                InputField inDataTxt = new InputField() { Name = "Loop", SourceType = InputField.EValueSourceType.external, ExternalSource = InputField.EExternalSourceType.datafile };

                if (args.Length > 0)
                    inDataTxt.ExternalDataFile = args[0].RemoveQuote();

                if (args.Length > 1)
                    inDataTxt.ExternalDataFileSep = DataModelExt.GetDatafileSeparator(args[1].RemoveQuote());

                pnlExternalValues1.SetData(inDataTxt);
            }

            // Load grid values from json

            string valuesJson = _codeloop.GetParamValue(_action, CodeLoopAction.Param_Values);
            var loopValues = CodeLoopGridValues.FromJson(valuesJson);
            SetGridValues(loopValues, eItemType, _fields);
        }

        /// <summary>
        /// Writes every setting back to the action: variable name, expression, grid values, item
        /// type, structure fields and a form state holding all three tabs' inputs. Nothing here
        /// checks whether the expression matches the tabs.
        /// </summary>
        private void SaveParameters()
        {
            _action.RefEntity = txtItemVarName.Text;
            _action.Expression = tbfxExpression.Text;

            // Save grid values to json

            var loopValues = GetGridValues();
            string valuesJson = loopValues.ToJson();
            _codeloop.SetParamValue(_action, CodeLoopAction.Param_Values, valuesJson);

            // Save main combo value

            string eItemType = UIUtil.GetComboSelectedEnumAsString<EItemValueDataType>(cbItemType);
            _codeloop.SetParamValue(_action, CodeLoopAction.Param_ItemType, eItemType);

            // Save structure fields

            string structValues = DataModelExt.SerializeStructureFields(_fields);
            _codeloop.SetParamValue(_action, CodeLoopAction.Param_ItemFields, structValues);

            // 1) Save form state ; Selected tab

            CodeLoopFormState formState = new CodeLoopFormState();
            // If no tab matches, LoopValueSource keeps whatever default CodeLoopFormState gives
            // it.
            if (tabControl1.SelectedTab == tabPageRange)
            {
                formState.LoopValueSource = CodeLoopFormState.ELoopValueSourceType.Range;
            }

            if (tabControl1.SelectedTab == tabPageValues)
            {
                formState.LoopValueSource = CodeLoopFormState.ELoopValueSourceType.Values;
            }

            if (tabControl1.SelectedTab == tabPageDatasource)
            {
                formState.LoopValueSource = CodeLoopFormState.ELoopValueSourceType.Datasource;
            }

            // 1) Save form state ; Range tab

            formState.RangeFrom = tbfxFromRng.Text;
            formState.RangeTo = tbfxToRng.Text;
            formState.RangeStep = tbfxStepRng.Text;

            // 1) Save form state ; Datasource tab

            InputField inData = new InputField();
            pnlExternalValues1.GetData(inData);

            if (inData != null)
            {
                formState.ExternalSource = inData.ExternalSource;
                formState.ExternalExcelFile = inData.ExternalExcelFile;
                formState.ExternalExcelRange = inData.ExternalExcelRange;
                formState.ExternalExcelHasHeader = inData.ExternalExcelHasHeader;
                formState.ExternalDbConnString = inData.ExternalDbConnString;
                formState.ExternalDbQuery = inData.ExternalDbQuery;
                formState.ExternalDataFile = inData.ExternalDataFile;
                formState.ExternalDataFileSep = inData.ExternalDataFileSep;
                formState.ExternalDataFileHasHeader = inData.ExternalDataFileHasHeader;
            }

            // 1) Save form state ; Store as json

            _codeloop.SetParamValue(_action, CodeLoopAction.Param_FormState, formState.ToJson());
        }
        #endregion //Methods

        #region //Range

        /// <summary>
        /// Recomputes which buttons apply from the current item type and inputs. It is called after
        /// every change that can alter them.
        /// </summary>
        private void UpdateUI()
        {
            var dtype = GetValuesDataType();

            // A range expression needs From and To filled in and a numeric item type. Step may be
            // empty.
            btnCreateRangeExp.Enabled = (tbfxFromRng.Text.Length > 0) &&
                                        (tbfxToRng.Text.Length > 0) &&
                                        (dtype == EItemValueDataType.Integer || dtype == EItemValueDataType.Double);

            btnStructureType.Enabled = (dtype == EItemValueDataType.Structure);

            // Counts grid rows minus the header row. A cleared grid keeps one empty data row, so
            // the count is 1 and the button stays enabled.
            btnCreateValuesExp.Enabled = (GetGridValuesRowCount() > 0);

            btnCreateDataSourceExp.Enabled = pnlExternalValues1.IsDatasourceDefined();

            // Column 0 holds row numbers, so more than two columns means more than one value
            // column.
            btnGridClear.Enabled = (gridValues.Cols.Count > 2);
            btnEditExcel.Enabled = true;
            btnColAdd.Enabled = true;
            btnColDel.Enabled = (gridValues.Cols.Count > 2);
            // Single-value types only use the first value column, so adding or removing columns is
            // disabled for them.
            switch (dtype)
            {
                case EItemValueDataType.String:
                case EItemValueDataType.Integer:
                case EItemValueDataType.Double:
                    // No add column
                    btnColAdd.Enabled = false;
                    btnColDel.Enabled = false;
                    break;
            }            
        }

        /// <summary>
        /// Returns the combo's type when it is Integer or Double, and Integer for any other type.
        /// </summary>
        private EItemValueDataType GetRangeDataType()
        {
            switch (UIUtil.GetComboSelectedEnum<EItemValueDataType>(cbItemType))
            {
                case EItemValueDataType.Integer: return EItemValueDataType.Integer;
                case EItemValueDataType.Double: return EItemValueDataType.Double;
            }

            return EItemValueDataType.Integer;
        }

        private void btnCreateRangeExp_Click(object sender, EventArgs e)
        {
            DoCreateRangeExp();
        }

        /// <summary>
        /// Writes the range as a function call into the list expression. Integer: From 1, To 10,
        /// Step "" or "1" gives IntegerRange(1,10), and Step 2 gives IntegerRange(1,10,2). Double
        /// always writes three arguments, so an empty step gives DecimalRange(0,1,1). The box texts
        /// are inserted as typed, without checks.
        /// </summary>
        private void DoCreateRangeExp()
        {
            try
            {
                switch (GetRangeDataType())
                {
                    case EItemValueDataType.Integer:
                        if(tbfxStepRng.Text == "" || tbfxStepRng.Text == "1")
                        {
                            tbfxExpression.Text = $"IntegerRange({tbfxFromRng.Text},{tbfxToRng.Text})";
                        }
                        else
                        {
                            tbfxExpression.Text = $"IntegerRange({tbfxFromRng.Text},{tbfxToRng.Text},{tbfxStepRng.Text})";
                        }
                        break;

                    case EItemValueDataType.Double:
                        if (tbfxStepRng.Text == "")
                        {
                            tbfxExpression.Text = $"DecimalRange({tbfxFromRng.Text},{tbfxToRng.Text},1)";
                        }
                        else
                        {
                            tbfxExpression.Text = $"DecimalRange({tbfxFromRng.Text},{tbfxToRng.Text},{tbfxStepRng.Text})";
                        }
                        break;
                    default:
                        break;
                }

                // The expression now matches the Range tab, so OK does not rebuild it.
                _RangeSavePending = false;

            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }

        }

        #endregion //Range

        #region //Values

        private EItemValueDataType GetValuesDataType()
        {
            return UIUtil.GetComboSelectedEnum<EItemValueDataType>(cbItemType);
        }

        /// <summary>
        /// String, Integer and Double hold one value per row. All other types use several columns.
        /// </summary>
        private bool IsSingleColumnDataType(EItemValueDataType eItemType)
        {
            switch (eItemType)
            {
                case EItemValueDataType.String:
                case EItemValueDataType.Integer:
                case EItemValueDataType.Double:
                    return true;
                default:
                    break;
            }

            return false;
        }

        private void btnCreateValuesExp_Click(object sender, EventArgs e)
        {
            DoCreateValuesExp();
        }

        /// <summary>
        /// Checks the grid against the selected item type, then sets the expression to
        /// GetLoopValues with that type's name. On a failed check it returns before clearing
        /// _ValuesSavePending, and BtnOk_Click relies on that to keep the dialog open.
        /// </summary>
        private void DoCreateValuesExp()
        {
            try
            {
                switch (GetValuesDataType())
                {
                    case EItemValueDataType.String:
                        if (!ValidateStringList()) return;
                        tbfxExpression.Text = $"GetLoopValues(\"string\")";
                        break;
                    case EItemValueDataType.Integer:
                        if (!ValidateIntegerList()) return;
                        tbfxExpression.Text = $"GetLoopValues(\"integer\")";
                        break;
                    case EItemValueDataType.Double:
                        if (!ValidateDoubleList()) return;
                        tbfxExpression.Text = $"GetLoopValues(\"double\")";
                        break;
                    case EItemValueDataType.Vector:
                        if (!ValidateVectorList()) return;
                        tbfxExpression.Text = $"GetLoopValues(\"double[]\")";
                        break;
                    case EItemValueDataType.Tablerow:
                        if (!ValidateTableList()) return;
                        tbfxExpression.Text = $"GetLoopValues(\"string[]\")";
                        break;
                    case EItemValueDataType.Structure:
                        if (!ValidateStructureList()) return;
                        tbfxExpression.Text = $"GetLoopValues(\"structure\")";
                        break;
                    case EItemValueDataType.Model:
                        // Model rows get the same check as Structure rows.
                        if (!ValidateStructureList()) return; //- Same validation as structure
                        tbfxExpression.Text = $"GetLoopValues(\"modeltype\")";
                        break;
                    default:
                        break;
                }
                _ValuesSavePending = false;
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Returns the column that FirstColumn takes from the grid values. Rows without a row
        /// number are already excluded by GetGridValues.
        /// </summary>
        private string[] GetValueRows()
        {
            var values = GetGridValues();
            return values.FirstColumn<string>();
        }


        #region //Type validators

        /// <summary>
        /// Any text is a valid string item.
        /// </summary>
        private bool ValidateStringList()
        {
            return true;
        }

        /// <summary>
        /// Uses int.TryParse with the current culture. "12" passes, "1.5" and "abc" fail, and an
        /// empty cell read as null fails.
        /// </summary>
        private bool ValidateIntegerList()
        {
            string[] rows = GetValueRows();

            if (rows.ToList().Any(s =>
            {
                return !int.TryParse(s, out _);
            }))
            {
                UIUtil.ShowWarningDialog(this, "One or more elements appear not of number type.");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Only a leading sign, digits and a point are accepted, in the invariant culture. "2.5"
        /// and "-2.5" pass. "1,5", "1e3" and " 2" fail.
        /// </summary>
        private bool ValidateDoubleList()
        {
            string[] rows = GetValueRows();

            // One failing cell is enough to show the warning and reject the list.
            if (rows.ToList().Any(s =>
            {
                return !IsNumeric(s);
            }))
            {
                UIUtil.ShowWarningDialog(this, "One or more elements appear not of decimal type.");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Each cell must parse as a vector through TryParseVector, for example "(1.5, 2; 3)".
        /// </summary>
        private bool ValidateVectorList()
        {
            string[] rows = GetValueRows();

            if (rows.ToList().Any(s =>
            {
                return !TryParseVector(s, out _);
            }))
            {
                UIUtil.ShowWarningDialog(this, "One or more elements appear not in vector format ( x.y , ... , x.y ).");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Table rows are accepted without checks.
        /// </summary>
        private bool ValidateTableList()
        {
            string[] rows = GetValueRows();

            // no need to validate tablerows
            return true;
        }

        /// <summary>
        /// Structure and Model rows are accepted without checks.
        /// </summary>
        private bool ValidateStructureList()
        {
            string[] rows = GetValueRows();

            // no need to validate structs
            return true;
        }

        #endregion //Type validators

        /// <summary>
        /// Removes surrounding parentheses and splits on commas and semicolons, parsing each part
        /// in the invariant culture. "(1.5, 2; 3)" gives [1.5, 2, 3]. An empty part becomes 0, so
        /// "1,,2" gives [1, 0, 2]. Text that is empty after trimming returns false. The finally
        /// block sets vec in every case, so on a failed parse it holds the values read before the
        /// failure.
        /// </summary>
        public static bool TryParseVector(string s, out double[] vec)
        {
            var vList = new List<double>();
            try
            {
                s = s.Trim().TrimStart('(').TrimEnd(')').Trim();
                if (string.IsNullOrWhiteSpace(s)) return false;

                var vItems = s.Split(",;".ToCharArray());
                vItems.ToList().ForEach(vItem =>
                {
                    if (string.IsNullOrWhiteSpace(vItem))
                        vList.Add(0);
                    else
                        vList.Add(Double.Parse(vItem.Trim(), CultureInfo.InvariantCulture));
                });
                return true;
            }
            catch
            {
                return false;
            }
            finally
            {
                vec = vList.ToArray();
            }
        }

        /// <summary>
        /// Same parsing as TryParseVector, but without the empty check: "" or "()" gives [0]. A
        /// part that does not parse throws to the caller.
        /// </summary>
        public static double[] ParseVector(string s)
        {
            var vList = new List<double>();
            try
            {
                s = s.Trim().TrimStart('(').TrimEnd(')').Trim();

                var vItems = s.Split(",;".ToCharArray());
                vItems.ToList().ForEach(vItem =>
                {
                    if (string.IsNullOrWhiteSpace(vItem))
                        vList.Add(0);
                    else
                        vList.Add(Double.Parse(vItem.Trim(), CultureInfo.InvariantCulture));
                });
            }
            catch (Exception ex)
            {
                throw ex;
            }

            return vList.ToArray();
        }

        /// <summary>
        /// Splits on '|' and ';' and trims each part. Parentheses are kept and blank parts become
        /// empty strings, so "a| b ;" gives ["a", "b", ""].
        /// </summary>
        public static string[] ParseTable(string s)
        {
            var vList = new List<string>();
            try
            {
                s = s.Trim(); ///- Keep leading parenthesis ( ( ... ) )

                var vItems = s.Split("|;".ToCharArray());
                vItems.ToList().ForEach(vItem =>
                {
                    if (string.IsNullOrWhiteSpace(vItem))
                        vList.Add("");
                    else
                        vList.Add(vItem.Trim());
                });
            }
            catch (Exception ex)
            {
                throw ex;
            }

            return vList.ToArray();
        }


        #endregion //Values

        #region //DataSource

        /// <summary>
        /// Raised by the panel with an imported table and a has-header flag. Failures are shown to
        /// the user instead of being passed on.
        /// </summary>
        private void PnlExternalValues1_ImportValuesRequest(object sender, ImportValuesEventArgs e)
        {
            try
            {

                ImportValues(e.Table, e.HasHeader);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(_main, ex);
            }

        }

        private void PnlExternalValues1_HelpButtonClick(object sender, EventArgs e)
        {
            HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2042"); //DesignConfig
        }

        /// <summary>
        /// Panel edits mark the DataSource tab as changed and may enable its update button.
        /// </summary>
        private void PnlExternalValues1_DataChanged(object sender, EventArgs e)
        {
            OnControlModified(sender);
            UpdateUI();
        }

        private void btnCreateDataSourceExp_Click(object sender, EventArgs e)
        {
            DoCreateDataSourceExp();
        }

        /// <summary>
        /// Builds the expression from the panel's current source type. Text values are put between
        /// quotes as they are. The Excel file path is first shortened by _main, and the data file
        /// separator is passed through GetDatafileSeparator. The Excel call gets an empty third
        /// argument, which LoadParameters ignores when reading it back. Other source types leave
        /// the expression unchanged.
        /// </summary>
        private void DoCreateDataSourceExp()
        {
            try
            {
                InputField inData = new InputField() { Name = "Loop" };
                pnlExternalValues1.GetData(inData);

                switch (inData.ExternalSource)
                {
                    case InputField.EExternalSourceType.database:
                        tbfxExpression.Text = $"TableDB(\"{inData.ExternalDbConnString}\",\"{inData.ExternalDbQuery}\")";
                        break;

                    case InputField.EExternalSourceType.excel:
                        string excelFile = _main.ShortizeFile(inData.ExternalExcelFile);
                        tbfxExpression.Text = $"ExcelRange(\"{excelFile}\",\"{inData.ExternalExcelRange}\",\"\")";
                        break;

                    case InputField.EExternalSourceType.datafile:
                        string sep = DataModelExt.GetDatafileSeparator(inData.ExternalDataFileSep);
                        tbfxExpression.Text = $"ReadTableFromFile(\"{inData.ExternalDataFile}\",\"{sep}\")";
                        break;

                    default:
                        break;
                }

                _DatasourceSavePending = false;
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        #endregion //DataSource

        #region //Grid

        /// <summary>
        /// This is the same rule as ValidateDoubleList, so "-3" counts as numeric and "1e5" does
        /// not.
        /// </summary>
        private bool IsNumeric(string s)
        {
            // Allows only a leading sign and a decimal point, in the invariant culture. Null or
            // empty text returns false.
            return (Double.TryParse(s, NumberStyles.AllowDecimalPoint | NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, out _));
        }

        /// <summary>
        /// Utility method to prepare data for display from header and values lists 
        /// </summary>
        private void ImportGridValues(string[][] table, bool hasHeader, out string[] header, out bool multicolumn, out bool numeric)
        {
            multicolumn = false;
            numeric = false;
            header = new string[] { };

            string FileContent = string.Empty;

            var lTable = table.ToList();
            if (lTable.Count == 0) return;

            //- If there is a header, separate it
            if (hasHeader)
            {
                header = lTable[0];
                lTable.RemoveAt(0);
            }

            //- Check data integrity:
            multicolumn = lTable[0].Length > 1;
            numeric = lTable[0].ToList().All(x => IsNumeric(x));


            var rTable = new List<string[]>(lTable.Count);
            // Rows where every cell is blank are dropped.
            foreach (string[] row in lTable)
            {
                //- Remove empty rows
                if (row.All(x => string.IsNullOrWhiteSpace(x))) continue;

                rTable.Add(row);
            }

            var values = new CodeLoopGridValues()
            {
                Header = header,
                Table = rTable.ToArray()
            };

            // Create inspecting the list of values

            var eItemType = GetValuesDataType();

            // Multi-column data cannot be shown under a single-value type, so the grid is styled
            // as Vector or Tablerow instead. The combo itself is left as it is, and ImportValues
            // sets it afterwards.
            if (multicolumn && IsSingleColumnDataType(eItemType))
            {
                if (numeric)
                    eItemType = EItemValueDataType.Vector;
                else
                    eItemType = EItemValueDataType.Tablerow;
            }

            SetGridValues(values, eItemType, _fields);
        }


        /// <summary>
        /// Fills the grid from stored or imported values. Row 0 and column 0 are reserved for the
        /// header and the row numbers. The first data row sets the number of value columns, and the
        /// header is resized to match: three-value rows with a two-name header give a header of
        /// [name1, name2, null]. Empty input resets the grid to the cleared layout, styled for the
        /// given type.
        /// </summary>
        private void SetGridValues(CodeLoopGridValues values, EItemValueDataType eItemType, List<FieldType> fields)
        {
            int col = 0;

            if ((values.Table == null) || (values.Rows.Count == 0))
            {
                ClearGridValues();
                SetGridStyle(eItemType, fields);
                UpdateGridRowNumbers();
                return;
            }

            if (values.Table.Length > 0)
            {
                // Set number of columns required
                col = values.Table[0].Count();
                Array.Resize<string>(ref values.Header, col);
            }

            if (values.Header.Length > col)
                col = values.Header.Length;

            // One more column than values, for the row-number column.
            gridValues.Cols.Count = col + 1;
            // One more row than data rows, for the header row.
            gridValues.Rows.Count = values.Table.Length + 1;

            for (int i = 0; i < values.Header.Length; i++)
            {
                gridValues.SetData(0, i + 1, values.Header[i]);
            }

            for (int i = 0; i < values.Table.Length; i++)
            {
                object[] row = values.Table[i];

                for (int j = 0; j < col; j++)
                {
                    gridValues.SetData(i + 1, j + 1, row[j]);
                }
            }

            // Styling rewrites row 0, so header texts written above are replaced by the names the
            // item type gives the columns.
            SetGridStyle(eItemType, fields);
            UpdateGridRowNumbers();
        }

        /// <summary>
        /// Writes column titles into row 0 and locks or unlocks columns for the item type. Field
        /// names are written first for every type, then the type-specific titles replace them.
        /// </summary>
        private void SetGridStyle(EItemValueDataType eItemType, List<FieldType> fields)
        {
            string colName = string.Empty;

            const string SetDefaultName = "List of";
            const string STR_DefaultFormat_V = "V[{0}] ({1})";
            const string STR_DefaultFormat_FT = "F[{0}]";
            const string STR_DefaultFormat_ST = "S[{0}] ({1})";
            const string STR_DefaultFormat_MT = "M[{0}]";

            // Set HEADER values
            if (fields != null)
            {
                for (int i = 0; i < gridValues.Cols.Count - 1; i++)
                {
                    if (i < fields.Count)
                        colName = fields[i].Name + " (" + fields[i].DataType.ToString() + ")";
                    else
                        colName = string.Format(STR_DefaultFormat_FT, i);

                    gridValues.SetData(0, i + 1, colName);
                }
            }

            switch (eItemType)
            {
                // Single-value types: only the first column gets a title ("List of" plus the
                // translated type name). The rest are blank and locked.
                case EItemValueDataType.String:
                    for (int i = 0; i < gridValues.Cols.Count - 1; i++)
                    {
                        colName = string.Empty;
                        if (i == 0) colName = SetDefaultName + " " + LanguageManager.TranslateEnum(EItemValueDataType.String);
                        gridValues.SetData(0, i + 1, colName);
                    }
                    DisableExtraColumns(true);
                    break;
                case EItemValueDataType.Integer:
                    for (int i = 0; i < gridValues.Cols.Count - 1; i++)
                    {
                        colName = string.Empty;
                        if (i == 0) colName = SetDefaultName + " " + LanguageManager.TranslateEnum(EItemValueDataType.Integer);
                        gridValues.SetData(0, i + 1, colName);
                    }
                    DisableExtraColumns(true);
                    break;
                case EItemValueDataType.Double:
                    for (int i = 0; i < gridValues.Cols.Count - 1; i++)
                    {
                        colName = string.Empty;
                        if (i == 0) colName = SetDefaultName + " " + LanguageManager.TranslateEnum(EItemValueDataType.Double);
                        gridValues.SetData(0, i + 1, colName);
                    }
                    DisableExtraColumns(true);
                    break;
                // Each column is titled by its zero-based index. Tablerow columns read "S[0]
                // (String)", "S[1] (String)", and so on. Vector columns use V[...] with Double.
                case EItemValueDataType.Tablerow:
                    for (int i = 0; i < gridValues.Cols.Count - 1; i++)
                    {
                        colName = string.Format(STR_DefaultFormat_ST, i, LanguageManager.TranslateEnum(EItemValueDataType.String));
                        gridValues.SetData(0, i + 1, colName);
                    }
                    DisableExtraColumns(false);
                    break;
                case EItemValueDataType.Vector:
                    for (int i = 0; i < gridValues.Cols.Count - 1; i++)
                    {
                        colName = string.Format(STR_DefaultFormat_V, i, LanguageManager.TranslateEnum(EItemValueDataType.Double));
                        gridValues.SetData(0, i + 1, colName);
                    }
                    DisableExtraColumns(false);
                    break;
                // Columns covered by _fields show the field name and type. Extra columns fall back
                // to F[index], so three columns with two fields end in "F[2]".
                case EItemValueDataType.Structure:
                    for (int i = 0; i < gridValues.Cols.Count - 1; i++)
                    {
                        if (fields != null && i < fields.Count)
                            colName = $"{fields[i].Name} ({fields[i].DataType})";
                        else
                            colName = string.Format(STR_DefaultFormat_FT, i);

                        gridValues.SetData(0, i + 1, colName);
                    }
                    DisableExtraColumns(false);
                    break;

                // The first three columns are named Name, File and Key. Later columns become M[3],
                // M[4], and so on.
                case EItemValueDataType.Model:
                    for (int i = 0; i < gridValues.Cols.Count - 1; i++)
                    {
                        switch (i)
                        {
                            case 0:
                                colName = "Name";
                                break;
                            case 1:
                                colName = "File";
                                break;
                            case 2:
                                colName = "Key";
                                break;
                            default:
                                colName = string.Format(STR_DefaultFormat_MT, i);
                                break;
                        }
                        gridValues.SetData(0, i + 1, colName);
                    }
                    DisableExtraColumns(false);
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Column 1 always stays editable. With disable set, columns 2 and up become read-only and
        /// take the Fixed style, so they look like header cells.
        /// </summary>
        private void DisableExtraColumns(bool disable)
        {
            for (int i = 1; i < gridValues.Cols.Count; i++)
            {
                //- If it is the first value column, always enable for edition no matter the "disable" flag value
                if (i == 1)
                {
                    gridValues.Cols[i].AllowEditing = true;
                    gridValues.Cols[i].Style = gridValues.Styles.Normal;
                    continue;
                }

                //- If the following flag is on, disable all other columns
                gridValues.Cols[i].AllowEditing = !disable;
                gridValues.Cols[i].Style = disable ? gridValues.Styles.Fixed : gridValues.Styles.Normal;
            }
        }

        /// <summary>
        /// Read list of values in the grid
        /// </summary>
        private CodeLoopGridValues GetGridValues()
        {
            CodeLoopGridValues values = new CodeLoopGridValues();

            values.Header = GetGridRow(0).Cast<string>().ToArray();

            //Get rows but skip empty
            int rows = gridValues.Rows.Count;
            var rTable = new List<object[]>(rows);
            for (int i = 1; i < rows; i++)
            {
                if (string.IsNullOrEmpty(gridValues.Rows[i][0]?.ToString())) continue;

                rTable.Add(GetGridRow(i));
            }

            values.Table = rTable.ToArray();
            return values;
        }

        /// <summary>
        /// Reads columns 1 and up of one row as strings. Empty cells give null.
        /// </summary>
        private object[] GetGridRow(int iRow)
        {
            List<string> values = new List<string>(gridValues.Cols.Count - 1);
            for (int i = 1; i < gridValues.Cols.Count; i++)
            {
                values.Add(gridValues.GetData(iRow, i)?.ToString());
            }
            return values.ToArray();
        }

        private int GetGridValuesRowCount()
        {
            return gridValues.Rows.Count - 1;
        }

        /// <summary>
        /// Update row identifier on column 0
        /// </summary>
        private void UpdateGridRowNumbers()
        {
            int rows = gridValues.Rows.Count;

            for (int i = 1; i < rows; i++) //- Skip headers
            {
                if ((gridValues.Rows[i].IsNew) && (gridValues.Rows[i][1] == null)) continue;

                gridValues.SetData(i, 0, i.ToString());
            }
        }

        /// <summary>
        /// Resets to one header row and one empty data row, with the number column and one value
        /// column. The data row gets number 1, so it counts as a row.
        /// </summary>
        private void ClearGridValues()
        {
            gridValues.Rows.Count = 2; //- Remember: headers count as first row
            gridValues.Cols.Count = 2;

            gridValues.SetData(1, 1, string.Empty);
            UpdateGridRowNumbers();
        }

        private void btnExcelClear_Click(object sender, EventArgs e)
        {
            try
            {
                ClearGridValues();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(_main, ex);
            }
        }

        /// <summary>
        /// Adds a value column at the end. Restyling gives it a title and an editable state that
        /// fit the item type.
        /// </summary>
        private void btnColAdd_Click(object sender, EventArgs e)
        {
            try
            {
                gridValues.Cols.Count += 1;

                SetGridStyle(GetValuesDataType(), _fields);

                UpdateUI();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(_main, ex);
            }
        }

        /// <summary>
        /// Removes the last column together with any values in it.
        /// </summary>
        private void btnColDel_Click(object sender, EventArgs e)
        {
            try
            {
                if (gridValues.Cols.Count <= 1) return; //- Can't remove any more columns at this point

                gridValues.Cols.Count -= 1;

                SetGridStyle(GetValuesDataType(), _fields);

                UpdateUI();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(_main, ex);
            }
        }


        // Grid - Context menu

        private void contextMenuStrip1_Opening(object sender, CancelEventArgs e)
        {
            tsmiDelRow.Enabled = gridValues.Rows.Count > 1;

            var rg = gridValues.Selection;
            if (rg.TopRow <= 0)
            {
                e.Cancel = true;
            }

            tsmiDelRow.Enabled = (rg.LeftCol == 0 || rg.RightCol == gridValues.Cols.Count - 1);
        }

        /// <summary>
        /// Inserts an empty row above the top selected row, then renumbers so column 0 stays in
        /// step with row positions.
        /// </summary>
        private void tsmiAddRow_Click(object sender, EventArgs e)
        {
            try
            {
                var rg = gridValues.Selection;

                gridValues.Rows.Insert(rg.TopRow);
                UpdateGridRowNumbers();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(_main, ex);
            }
        }

        /// <summary>
        /// Checks the same selection rule as the menu before removing the top selected row.
        /// </summary>
        private void tsmiDelRow_Click(object sender, EventArgs e)
        {
            try
            {
                var rg = gridValues.Selection;

                if (rg.LeftCol == 0 || rg.RightCol == gridValues.Cols.Count - 1)
                {
                    gridValues.Rows.Remove(rg.TopRow);
                    UpdateGridRowNumbers();
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(_main, ex);
            }
        }

        #endregion //Grid

        #region //Excel Edit

        private void btnEditExcel_Click(object sender, EventArgs e)
        {
            // This runs on the UI thread, so the grid and dialogs are only used from that thread.
            // The dialog waits while Excel is open.
            EditWithExcel();
        }

        /// <summary>
        /// Writes the grid, with a header row, to a temporary .xlsx file and hands it to
        /// ExcelManager.EditWithExcel. If that reports a save, the grid is cleared and rebuilt from
        /// newTable, the same list that was passed in. If Ctrl was held when the edit started, the
        /// temporary file is opened in Notepad afterwards instead of being deleted.
        /// </summary>
        private void EditWithExcel()
        {
            string tmpFile = "";
            bool bCtrlPressed = false;
            try
            {
                var values = GetGridValues();
                bCtrlPressed = KeyboardUtil.IsCtrlPressed();

                var newTable = new List<string[]>();
                var newheader = values.Header.ToList();

                //- Name header as blank columns
                for (int i = 0; i < newheader.Count; i++)
                {
                    // Blank column titles get a name built from "COL_" and SafeUtil.IntToLetters
                    // of the column index, so every column has a header cell.
                    if (string.IsNullOrWhiteSpace(newheader[i]))
                        newheader[i] = "COL_" + SafeUtil.IntToLetters(i);
                }

                newTable.Add(newheader.ToArray());

                foreach (var row in values.AsTableRowList())
                {
                    newheader = new List<string>();
                    newheader.AddRange(row);
                    newTable.Add(newheader.ToArray());
                }


                // Part of a new GUID keeps the temporary file name unique between edits.
                string guid = KeygenUtils.CreateGUID(true).Substring(8);

                tmpFile = Path.Combine(Path.GetTempPath(), "$$RD_LoopTable_" + guid + ".csv");

                var options = ExcelOptions.DefaultCsv().WithCsvSepHeader().WithCsvSeparator("\t");

                // The file finally used is .xlsx with the default Excel options. The CSV name and
                // options above are replaced here.
                tmpFile = Path.ChangeExtension(tmpFile, ".xlsx");  ///- It can respect table format at formatting exports.
                options = ExcelOptions.DefaultXls();

                bool saved = ExcelManager.EditWithExcel(tmpFile, newTable, options);
                // Nothing was saved, so the grid is left as it was.
                if (!saved) return;

                this.InvokeIfRequired(() => ClearGridValues());
                this.InvokeIfRequired(() =>
                {
                    // The first row of newTable is taken as the header, and the item type is
                    // guessed again from the data.
                    ImportGridValues(newTable.ToArray(), hasHeader: true,
                        out string[] header, out bool multi, out bool numeric);

                    UIUtil.ShowInfoDialog(this, LanguageManager.LNG("formCodeLoop_LoopTableUpdated", "Loop Values updated successfully."));
                });
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
            finally
            {
                ///- Remove temporary files
                if (!string.IsNullOrEmpty(tmpFile) && File.Exists(tmpFile))
                {
                    if (bCtrlPressed) //- Dev Tool
                    { //- Open with notepad:
                        SystemUtil.OpenWithNotepad(tmpFile);
                    }
                    else //- Delete it normally
                    {
                        try { File.Delete(tmpFile); } catch (Exception) { }
                    }
                }
            }
        }

        #endregion //Excel Edit

        #region //Data type actions

        /// <summary>
        /// The structure dialog edits _fields by reference. Only the tooltip and the button states
        /// are refreshed here, so the grid column titles change at the next SetGridStyle call.
        /// </summary>
        private void btnStructureType_Click(object sender, EventArgs e)
        {
            string name = string.Empty;

            var dialog = FormStructureType.ShowStructureType(_main, "", _main, ref _fields);
            UpdateStructureTooltip();
            UpdateUI();
        }

        /// <summary>
        /// Lists each field with its translated type and description. With no fields the tooltip is
        /// empty.
        /// </summary>
        private void UpdateStructureTooltip()
        {
            string tooltip = string.Empty;

            if (_fields != null && _fields.Count > 0)
            {
                tooltip = "Structure type:" + Environment.NewLine + Environment.NewLine;
                _fields.ForEach(f =>
                {
                    tooltip += f.Name + " (" + LanguageManager.TranslateEnum(f.DataType) + ") \t" + f.Description + "\n";
                });
            }

            toolTip1.SetToolTip(btnStructureType, tooltip);
        }

        #endregion //Data type actions

        #region //Form Actions

        private void FormCodeLoop_HelpButtonClicked(object sender, CancelEventArgs e)
        {
            HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2064"); //DesignConfig
        }

        /// <summary>
        /// Before saving, turns any pending edits on the selected tab into the expression. A failed
        /// values check keeps _ValuesSavePending set, so the method returns and the dialog stays
        /// open for correction. Range and data source rebuilds do not block the save. The tab is
        /// identified by the Tag set in the designer.
        /// </summary>
        private void BtnOk_Click(object sender, EventArgs e)
        {
            try
            {


                //- Save pending logic
                switch (tabControl1.SelectedTab.Tag)
                {
                    case "RANGE":
                        if (_RangeSavePending)
                        {
                            DoCreateRangeExp();
                        }
                        break;

                    case "VALUES":
                        if (_ValuesSavePending)
                        {
                            DoCreateValuesExp();
                            if (_ValuesSavePending) return;
                        }
                        break;

                    case "DATASOURCE":
                        if (_DatasourceSavePending)
                        {
                            DoCreateDataSourceExp();
                        }
                        break;
                }

                // Saving happens only after the pending expression has been rebuilt, so the saved
                // expression matches the tab.
                SaveParameters();
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
                return;
            }

        }

        /// <summary>
        /// Closes without calling SaveParameters, so the action keeps its earlier settings.
        /// </summary>
        private void BtnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        #endregion //Form Actions

    }
}

/*
 * Edits one rename rule: its name and an ordered list of segments (ConditionRow objects) shown in
 * an ObjectListView with a type column and an expression column. The host calls OnInit first to
 * attach Main, then OnStartEditRule to bind a rule; that takes a backup clone and loads the rule
 * into the controls. OnEndEditRule, OnLeavePage and OnBeforeSave write the name and the row order
 * back through SaveRule, while OnRestoreEditRule copies the backup back and reloads. Adding and
 * deleting rows changes thisRule.Conditions directly and then rebuilds the list. The model chosen
 * in the toolbar combo feeds the preview text of Base and Item rows, the property and variable
 * pickers, and the test run that compiles and previews the rule.
 */
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.DesignConfigAddin.Panels.Interfaces;
using GardeFen.DesignConfigAddin.Properties;
using GardeFen.DesignConfigAddin.WizardPages;
using static GardeFen.DesignConfigAddin.WizardPages.ucPageRules;
using GardeFen.Managers;
using GardeFen.VisualBasic.Utility;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Resources;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Panels
{
    public partial class pnlRenameRule : UserControl, IRulePanel
    {
        #region private vars
        /// <summary>
        /// Rule under edit; it stays null until OnStartEditRule, and LoadRule and SaveRule return
        /// at once while it is null. The list view is bound to its Conditions list, so adding or
        /// removing rows there shows up after a rebuild.
        /// </summary>
        private RuleItem thisRule;
        /// <summary>
        /// Clone of the rule taken when editing starts and again after each save; OnRestoreEditRule
        /// copies it back, and SaveRule reads its Name as the previous name when it checks for a
        /// rename.
        /// </summary>
        private RuleItem _ruleBackup = null;
        /// <summary>
        /// Display values for Base and Item rows, set by HighLightSelectedModel from the chosen
        /// model and reset to empty when no model is chosen.
        /// </summary>
        private string _CurrModelBase;
        private string _CurrModelItem;
        /// <summary>
        /// Caption passed to the expression editor; the constructor sets an English default, and
        /// Translate replaces it when a translation exists.
        /// </summary>
        private string lng_compiler_selected_model;
        #endregion

        /// <summary>
        /// Called from OnInit and OnTranslatePage. The current caption is passed to LNG as the
        /// fallback, so the default survives when the language has no such key.
        /// </summary>
        private void Translate()
        { // translate UI runtime
            toolTip1.SetToolTip(btnHelp, CommonStrings.Help);
            lng_compiler_selected_model =
                LanguageManager.LNG("compiler_selected_model",
                lng_compiler_selected_model);
        }

        public pnlRenameRule()
        {
            // Must be set before Translate runs, because Translate passes this value on as the
            // fallback text.
            lng_compiler_selected_model = "Selected model for rule action";
            InitializeComponent();
            toolStripSegments.Renderer = new UIUtil.ToolStripRendererEx(Color.Transparent);

            // When an edit to the name box is committed, the text is normalized with Variabilize.
            // If a different rule already has that name, a warning is shown and the box is reset
            // to thisRule.Name, which is the name from the last save. Otherwise the box shows the
            // normalized text.
            UIUtil.TextBoxEditCommit(tbRuleName, (tb) =>
            {
                // SetRuleName raises lockEvents while it writes the box, so names written by code
                // return here without being checked.
                if (lockEvents) return;
                string text = RuleUtil.Variabilize(tb.Text);
                RuleItem otherRule = Main.Data.GetRuleByName(text);
                // Reference comparison: a rule that keeps its own name is not counted as a
                // duplicate.
                if (otherRule != null && otherRule != thisRule)
                {
                    UIUtil.ShowWarningDialog(this, string.Format(CommonStrings.DuplicatedRule, text));
                    SetRuleName(thisRule.Name);
                }
                else
                    SetRuleName(text);
            }); //verify duplicated name

            listViewSegments.KeyDown += ListViewSegments_KeyDown;
            // Returns an image key for each segment type; the keys resolve against Main.ImageList,
            // which OnInit attaches. Any type not listed falls back to the CONST image.
            olvColSegment.ImageGetter = row =>
            {
                var segment = (ConditionRow)row;
                switch (segment.SegmentType)
                {
                    case ConditionRow.ESegmentType.Base: return "COMP-RENAME";
                    case ConditionRow.ESegmentType.Text: return "CONST";
                    case ConditionRow.ESegmentType.Func: return "FUNCRULE";
                    case ConditionRow.ESegmentType.Vars: return "CADVAR";
                    case ConditionRow.ESegmentType.Prop: return "CADPROP";
                    case ConditionRow.ESegmentType.Item: return "FIELD";
                    case ConditionRow.ESegmentType.Data: return "INPUT";
                    default: return "CONST";
                }
            };
            olvColSegment.AspectName = "SegmentType";
            // When an edit of a segment type ends, the button states are refreshed, because a
            // row's type decides how it is shown.
            UIUtil.AddEnumEditHandler(listViewSegments, olvColSegment.Index, (e) =>
            {
                UpdatePageUI();
            }, typeof(ConditionRow.ESegmentType), false, false, true);
            // Shows the segment type as localized text, using the enum name when no translation
            // exists. An exception is logged and leaves the cell blank.
            olvColSegment.AspectGetter = row =>
            {
                string name = null;
                try
                {
                    var segment = (ConditionRow)row;
                    if (segment == null)
                        return null;
                    var key = LanguageManager.GetLanguageKeyFromEnum(segment.SegmentType);
                    name = LanguageManager.LNG(key, segment.SegmentType.ToString());
                }
                catch (Exception ex)
                {
                    SystemUtil.Debug(ex.ToString());
                }
                return name;
            };

            olvColExpression.AspectName = "Expression";
            // An empty stored expression is shown as the placeholder text instead of an empty
            // cell.
            olvColExpression.AspectToStringConverter = value =>
            {
                var txt = (string)value;
                if (string.IsNullOrEmpty(txt))
                {
                    return CommonStrings.Missing_Expression_PlaceHolder;
                }
                else
                    return txt;
            };
            // Base and Item rows do not show their stored Expression. They show the chosen model's
            // file base name or document number, or a hint in parentheses when no model is chosen,
            // so changing the combo changes what these rows display.
            olvColExpression.AspectGetter = row =>
            {
                var row2 = (ConditionRow)row;
                if (row2 == null) return null;
                switch (row2.SegmentType)
                {
                    case ConditionRow.ESegmentType.Base: return ((string.IsNullOrEmpty(_CurrModelBase) ? "  (model base filename)" : _CurrModelBase));
                    case ConditionRow.ESegmentType.Item: return ((string.IsNullOrEmpty(_CurrModelItem) ? "  (model item number)" : _CurrModelItem));
                }
                return row2.Expression;
            };
            // The predicate passed to the renderer matches text that is blank or whitespace or
            // that starts with "<".
            olvColExpression.Renderer = new UIUtil.MyRedBaseRender(
                (txt) => string.IsNullOrWhiteSpace(txt) || txt.StartsWith("<"));
            // Cell edits in the expression column get their editor control from _SegmentEditor,
            // which chooses it by the row's segment type.
            UIUtil.AddCustomControlEditHandler(listViewSegments, olvColExpression.Index, (arg) => _SegmentEditor(arg), null);
        }

        public void OnInit(MyEdgeBarControl state)
        {
            // Main must be assigned first: Translate, the image list and every later handler read
            // it.
            this.Main = state;
            Translate();

            this.listViewSegments.SmallImageList = Main.ImageList;
            // The drag source and the rearranging drop sink let users reorder rows. SaveRule
            // copies listViewSegments.Objects back into Conditions, so the order shown in the list
            // becomes the stored order.
            this.listViewSegments.DragSource = new BrightIdeasSoftware.SimpleDragSource();
            this.listViewSegments.DropSink = new UIUtil.MyOLVRearrangingDropSink();

            // Toolbar icons are scaled to 24x24 in high-DPI mode and keep the designer default
            // otherwise.
            if (Main.IsHighDPIMode)
            {
                toolStripSegments.ImageScalingSize = new Size(24, 24);
            }

            UIUtil.ThemeControlFix(this);
            UIUtil.MakeToolTipOwnerDraw(toolStripSegments);
            UIUtil.MakeToolTipOwnerDraw(toolTip1);
        }
        public void OnTranslatePage()
        {
            Translate();
        }
        public void OnThemeChange()
        { // invoked when theme changes
        }

        public void OnBeforeSave()
        {
            // Writes pending edits from the controls into the rule before the host saves.
            SaveRule();
        }

        public void OnClearPage()
        {
        }

        public void OnLockPage(bool value)
        {
        }

        public void OnEnterPage(string options)
        {
        }

        public void OnLeavePage()
        { // invoked when page is about to be exited
            // Saves the rule, then passes an empty search text so any previous search highlight in
            // the name box is cleared.
            SaveRule();
            UIUtil.SelectInTextBox(null, ref _lastTextBoxFound, "");
        }

        public void OnReloadPage()
        {
        }

        public void OnSearchNext(string text)
        {
        }

        public void OnHelp()
        {
            // Opens the panel's topic in the help file.
            HelpManager.ShowHelp(this, @"Help\sedc_help.chm", "2016");
        }

        public void OnLicenseChange()
        {
        }

        public void OnNotifyPage(string eventName, object eventArg)
        {
        }

        /// <summary>
        /// The panel allows saving, translating and help, but not search or reload.
        /// </summary>
        public void OnPageInfo(ref PageInfo info)
        {
            info.CanActivate = true;
            info.CanSave = true;
            info.CanSearch = false;
            info.CanTranslate = true;
            info.CanReload = false;
            info.CanHelp = true;
            info.PageDesc = "";
        }

        #region Interface implementation
        public void OnStartEditRule(RuleItem rule)
        {
            // The order matters. The combo is refilled with the selected models, and the backup is
            // cloned before LoadRule, so a later restore returns to the state the rule had when
            // editing began.
            thisRule = rule;

            UIUtil.FillComboWithObjectListTS<ModelInfo>(cbSourceModel, Main.Data.SelectedModels(), "Name", true); //refresh drop down
            _ruleBackup = (RuleItem)thisRule.Clone();
            LoadRule();
        }
        public void OnEndEditRule()
        {
            SaveRule();
        }
        public void OnRestoreEditRule()
        {
            // Copies the backup into the same object rather than replacing the reference, so
            // anything holding thisRule sees the restored state. LoadRule then rebinds the list to
            // it.
            thisRule.CopyFrom(_ruleBackup);
            LoadRule();
        }        
        public List<string> CheckRule()
        {
            // No validation is done here; null means there are no messages.
            return null;
        }
        public void OnSelectText(RuleSearchItemFound found, string textSearch)
        {
            // Only a match in the rule name is highlighted; matches in other targets are ignored.
            switch (found.eTarget)
            {
                case RuleSearchItemFound.E_RuleSearchTarget.Name:
                    UIUtil.SelectInTextBox(this.tbRuleName, ref _lastTextBoxFound, textSearch);
                    break;
                default:
                    break;
            }
        }
        #endregion

        private void LoadRule()
        {
            if (thisRule == null)
                return;
            // Goes through SetRuleName so that loading does not trigger the duplicate-name check.
            SetRuleName(thisRule.Name);

            listViewSegments.Items.Clear();
            // The list is bound to the rule's own Conditions list. AutoResizeColumns then sizes
            // the columns to their headers.
            listViewSegments.SetObjects(thisRule.Conditions);
            listViewSegments.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize);

            UpdatePageUI();
        }

        private void SaveRule()
        {
            if (thisRule == null)
                return;

            // A rename is judged against the name saved last, not the name when the page opened,
            // because _ruleBackup is refreshed after every save.
            var previousName = _ruleBackup?.Name;
            var newName = tbRuleName.Text;
            if (SafeUtil.IsStringRenamed(previousName, newName))
            {
                List<string> lstRulesUsingVar;
                // References to the old name are rewritten only when the old name is in use. The
                // compiler's VariableRename is passed as the callback that ReplaceVariable
                // applies.
                if (Main.Data.IsVariableInUse(previousName, out lstRulesUsingVar))
                {
                    var fn = new DataModelExt.ReplaceVariableCallBackDelegate(Main.Compiler.VariableRename);
                    Main.Data.ReplaceVariable(previousName, newName, fn);
                }
            }

            thisRule.Name = tbRuleName.Text;
            // ToList copies the rows before Conditions is cleared, so the copy stays intact even
            // if the view enumerates that same list.
            var segments = listViewSegments.Objects.Cast<ConditionRow>().ToList();
            thisRule.Conditions.Clear();
            thisRule.Conditions.AddRange(segments);

            // The backup is refreshed, so the next rename check and any restore both start from
            // this saved state.
            _ruleBackup = (RuleItem)thisRule.Clone();

            // Tells the rules page to refresh, so it shows the new name and segments.
            Main.SignalToRulesPage("REFRESH", "");
        }

        private void SetRuleName(string ruleName)
        {
            // The finally block resets lockEvents even if setting Text throws, so later user edits
            // are still checked.
            try
            {
                lockEvents = true;
                tbRuleName.Text = ruleName;
            }
            finally
            {
                lockEvents = false;
            }
        }

        private void ButtonHelp_Click(object sender, EventArgs e)
        {
            OnHelp();
        }

        private void UpdatePageUI()
        {
            // The test button needs both a chosen model and at least one row; the line at the end
            // overwrites the value assigned here. The delete button needs a selected row.
            bool enableTest = (cbSourceModel.Text != "");
            tbRuleTest.Enabled = enableTest;

            tsbDelRow.Enabled = listViewSegments.SelectedItem != null;

            tbRuleTest.Enabled = enableTest & (listViewSegments.Items.Count > 0);
        }

        private ModelInfo GetSelectedModel()
        {
            return UIUtil.GetComboSelectedValueTS<ModelInfo>(cbSourceModel);
        }

        private void cbSourceModel_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Updates the preview values first; BuildList(true) then redraws the Base and Item
            // cells with them while keeping the selection and scroll position.
            HighLightSelectedModel();

            listViewSegments.BuildList(true);
            UpdatePageUI();
        }

        private void HighLightSelectedModel()
        {
            // Both values are reset before the lookup, so a failure or an empty selection leaves
            // the rows showing their hints.
            _CurrModelBase = "";
            _CurrModelItem = "";
            try
            {
                var selected = GetSelectedModel();
                if (selected != null)
                {
                    _CurrModelBase = PathUtil.GetFileBase(selected.File);
                    _CurrModelItem = selected.DocNum;
                }
                // Highlight is called even when no model is selected (null). Any exception here is
                // discarded.
                Main.Highlight(selected, false);
            }
            catch (Exception)
            {
            }
        }       

        private void tsbAddRow_Click(object sender, EventArgs e)
        {
            AddSegment();
        }

        private void tsbDelRow_Click(object sender, EventArgs e)
        {
            DelSegment();
        }

        private void AddSegment()
        {
            // A new row is an output row of type Func with an empty expression, so it shows the
            // missing-expression placeholder. It is appended at the end of Conditions.
            var row = new ConditionRow
            {
                Name = "",
                RowType = ConditionRow.ECondRowType.outrow,
                Expression = "",
                SegmentType = ConditionRow.ESegmentType.Func
            };
            thisRule.Conditions.Add(row);

            listViewSegments.BuildList();
            UpdatePageUI();
        }

        private void DelSegment()
        {
            // Nothing happens when no row is selected.
            if (listViewSegments.SelectedIndex < 0)
                return;

            var row = (ConditionRow)listViewSegments.SelectedObject;
            if (row == null)
                return;

            thisRule.Conditions.Remove(row);
            listViewSegments.BuildList();
            UpdatePageUI();
        }

        /// <summary>
        /// Delete or Cancel on the list removes the selected row through DeleteCondition.
        /// Exceptions are swallowed.
        /// </summary>
        private void ListViewSegments_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.KeyCode == Keys.Cancel || e.KeyCode == Keys.Delete)
                {
                    var olv = (BrightIdeasSoftware.ObjectListView)sender;
                    if (olv != null && olv.SelectedObject != null)
                    {
                        var condition = (ConditionRow)olv.SelectedObject;
                        DeleteCondition(olv, condition); //feat: rename rule - delete config rows
                    }
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Removes the row from the rule and rebuilds the list while keeping its view state. Null
        /// input or an exception leaves the rule unchanged.
        /// </summary>
        private void DeleteCondition(BrightIdeasSoftware.ObjectListView olv, ConditionRow condition)
        {
            try
            {
                if (condition == null) return;

                thisRule.Conditions.Remove(condition);

                if (olv != null)
                    olv.BuildList(true);
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Chooses the cell editor by segment type. Text gets a plain TextBox. Func, Prop and Vars
        /// get a text box with a button that opens the expression editor, the property picker or
        /// the variable picker. Data gets a drop-down of input names in InputsOrdered order. Base,
        /// Item and any other type get null.
        /// </summary>
        private Control _SegmentEditor(BrightIdeasSoftware.CellEditEventArgs arg)
        {
            var row = arg.RowObject as ConditionRow;
            if (row == null) return null;
            switch (row.SegmentType)
            {
                case ConditionRow.ESegmentType.Text:
                {
                    var txtEd = new TextBox();
                    return txtEd;
                }
                case ConditionRow.ESegmentType.Func:
                {
                    var ed = new TextBoxWithButton
                    {
                        ButtonEnabled = true,
                        ButtonImage = GardeFen.DesignConfigAddin.Properties.Resources.formula_16,
                        ButtonTooltip = "Expression",
                        ButtonVisible = true,
                        UseImageTooltip = false
                    };
                    ed.ButtonClick += SegmentEditor_ButtonClick;
                    return ed;
                }
                case ConditionRow.ESegmentType.Prop:
                {
                    var ed = new TextBoxWithButton
                    {
                        ButtonEnabled = true,
                        ButtonImage = GardeFen.DesignConfigAddin.Properties.Resources.Properties_16,
                        ButtonTooltip = "Use placeholders {propname} for join multiple properties",
                        ButtonVisible = true,
                        UseImageTooltip = false
                    };
                    ed.ButtonClick += PropertyEditor_ButtonClick;
                    return ed;
                }
                case ConditionRow.ESegmentType.Vars:
                {
                    var ed = new TextBoxWithButton
                    {
                        ButtonEnabled = true,
                        ButtonImage = GardeFen.DesignConfigAddin.Properties.Resources.Var_Table_16,
                        ButtonTooltip = "Use placeholders {varname} for join multiple variables",
                        ButtonVisible = true,
                        UseImageTooltip = false
                    };
                    ed.ButtonClick += VariableEditor_ButtonClick;
                    return ed;
                }
                case ConditionRow.ESegmentType.Data:
                {
                    var cb = new ComboBox();
                    cb.Items.AddRange(Main.Data.InputsOrdered().Select(x => x.Name).ToArray());
                    cb.DropDownStyle = ComboBoxStyle.DropDownList;
                    return cb;
                }
            }
            return null;
        }

        private void SegmentEditor_ButtonClick(object sender, EventArgs e)
        {
            // Opens the expression editor on the editing control with the chosen model, which may
            // be null. The editor's return value is ignored.
            var model = GetSelectedModel();
            if (!Main.EditExpression((Control)sender, model,
                "ModelType",
                lng_compiler_selected_model))
            {
            }
        }

        /// <summary>
        /// Without a chosen model, the general expression editor opens instead. Otherwise the name
        /// between GetVar(Me," and ") is treated as the current variable; when the picker returns a
        /// new name, every quoted copy of the old name in the text is replaced. For example, with
        /// Length found and Width picked, GetVar(Me,"Length") &amp; "mm" becomes GetVar(Me,"Width")
        /// &amp; "mm".
        /// </summary>
        private void VariableEditor_ButtonClick(object sender, EventArgs e)
        {
            var model = GetSelectedModel();
            if (model == null)
            {
                SegmentEditor_ButtonClick(sender, e);
                return;
            }

            var text = ((Control)sender).Text;
            var currentVarName = VBNetUtility.ExtractStrBetweenChars(text, "GetVar(Me,\"", "\")");
            //extract with quotes var name, wherever it is in the text, and replace it with new selected one
            var newExpression = text;
            var newVarName = SelectVar(model, currentVarName);
            // An empty result, from a cancelled dialog or an error, leaves the text unchanged.
            if (string.IsNullOrEmpty(newVarName))
            {
                return;
            }

            if (!string.IsNullOrEmpty(currentVarName))
            {
                newExpression = newExpression.Replace($"\"{currentVarName}\"", $"\"{newVarName}\"");
            }
            else
            {
                // When no current variable was found, the whole text is replaced with a single
                // GetVar call.
                newExpression = $"GetVar(Me,\"{newVarName}\")";
            }
            ((Control)sender).Text = newExpression;
        }
        /// <summary>
        /// Works like VariableEditor_ButtonClick but for GetProp(Me,"...") calls. It passes
        /// ReadIntent so the picker uses the read exclusion list.
        /// </summary>
        private void PropertyEditor_ButtonClick(object sender, EventArgs e)
        {
            var model = GetSelectedModel();
            if (model == null)
            {
                SegmentEditor_ButtonClick(sender, e);
                return;
            }

            var text = ((Control)sender).Text;
            var currentPropName = VBNetUtility.ExtractStrBetweenChars(text, "GetProp(Me,\"", "\")");
            //extract with quotes prop name, wherever it is in the text, and replace it with new selected one
            var newExpression = text;
            var newPropName = SelectProp(model, currentPropName, ReadIntent: true);
            if (string.IsNullOrEmpty(newPropName))
            {
                return;
            }

            if (!string.IsNullOrEmpty(currentPropName))
            {
                newExpression = newExpression.Replace($"\"{currentPropName}\"", $"\"{newPropName}\"");
            }
            else
            {
                newExpression = $"GetProp(Me,\"{newPropName}\")";
            }
            ((Control)sender).Text = newExpression;
        }

        private void listViewSegments_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdatePageUI();
        }

        private string SelectProp(ModelInfo selModel, string selProp, bool ReadIntent)
        {
            try
            {
                if (selModel == null)
                    return null;

                // The ReadIntent flag chooses which list of property names is excluded from the
                // picker.
                var excludedProps = ReadIntent
                    ? Const.Def_ExcludedPropProperties_Read
                    : Const.Def_ExcludedPropProperties_Write;

                List<PropertyItem> lstItems = null;
                // Drawing models read their properties by file path through SEApp. Other models
                // first resolve their document or occurrence from Refkey within KeyContext.
                if (selModel.IsDrawingModel())
                {
                    var localPath = selModel.File;
                    lstItems = SolidEdgeUtil.GetProperties(Main.SEApp, localPath,
                        Const.Def_ExcludedPropCategories, excludedProps, false, true);
                }
                else
                {
                    var selValue = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext,
                        selModel.Refkey, selModel.Name);
                    lstItems = SolidEdgeUtil.GetProperties(selValue,
                        Const.Def_ExcludedPropCategories, excludedProps, false, true);
                }

                // When no properties are found, null is returned without showing a dialog.
                if (lstItems == null || lstItems.Count == 0)
                {
                    return null;
                }

                var outLstItems = new List<PropertyItem>();
                var result = FormPropertySelector.ShowPropertySelector(
                    Main.Window,
                    Main.Settings?.UserSettings,
                    diaName: selModel.Name,
                    allowGetValue: false,
                    lstItems,
                    lstFilterSelectedItemsNames: selProp,
                    ref outLstItems);
                if (result == DialogResult.OK && outLstItems.Any())
                {
                    // Only the first chosen item is used. Every "Custom/" in its fully qualified
                    // name is removed, so "Custom/Material" becomes "Material".
                    var propItem = outLstItems.FirstOrDefault();
                    var propName = propItem.FullyQualifiedPropName();
                    propName = propName.Replace("Custom/", "");
                    return propName;
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
            return null;
        }

        private string SelectVar(ModelInfo selModel, string selVar)
        {
            try
            {
                if (selModel == null)
                    return null;

                var selValue = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext,
                    selModel.Refkey, selModel.Name);
                // Variables of both selector kinds are offered. An empty result returns null
                // without a dialog.
                var lstItems = SolidEdgeUtil.GetVariables(selValue, SolidEdgeUtil.E_VarSelectorType.Both);
                if (lstItems == null || lstItems.Count == 0)
                {
                    return null;
                }
                var outLstItems = new List<VariableItem>();
                var result = FormVariableSelector.ShowVariableSelector(
                    Main.Window,
                    Main.Settings?.UserSettings,
                    selModel.Name,
                    false,
                    true,
                    FormVariableSelector.E_VarFilterType.Both,
                    true,
                    lstItems,
                    selVar,
                    null,
                    ref outLstItems);
                if (result == DialogResult.OK && outLstItems.Any())
                {
                    var varItem = outLstItems.FirstOrDefault();
                    // System variables are returned by SystemName and others by Name.
                    return varItem.IsSystem ? varItem.SystemName : varItem.Name;
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
            return null;
        }

        /// <summary>
        /// The checks run in a fixed order: a model must be chosen, there must be at least one row,
        /// and the name must not be empty. Then the input data model is compiled, and after that
        /// the chosen model; any failure shows its message and stops. PreviewRule runs on thisRule
        /// as it stands, since rows added or removed are already in its Conditions.
        /// </summary>
        private void tbRuleTest_Click(object sender, EventArgs e)
        {
            try
            {
                var selectedModel = GetSelectedModel();
                if (selectedModel == null)
                {
                    UIUtil.ShowWarningDialog(this, "No model selected");
                    return;
                }
                if (thisRule.Conditions.Count == 0)
                {
                    UIUtil.ShowWarningDialog(this, "No segments defined");
                    return;
                }
                if (string.IsNullOrEmpty(tbRuleName.Text))
                {
                    UIUtil.ShowWarningDialog(this, "No rule name defined");
                    return;
                }
                var res = Main.Compiler.CompileDataModelForInput();
                if (res.Failed)
                {
                    UIUtil.ShowWarningDialog(this, res.ToStringUI());
                    return;
                }
                res = Main.Compiler.CompileForCurrentModel(selectedModel);
                if (res.Failed)
                {
                    UIUtil.ShowWarningDialog(this, res.ToStringUI());
                    return;
                }

                string testResult, testMessages;
                testResult = Main.Compiler.PreviewRule(thisRule, out testMessages);
                
                // Any preview message counts as a failure, even when a result was also returned.
                if (!string.IsNullOrEmpty(testMessages))
                {
                    UIUtil.ShowWarningDialog(this, testMessages);
                    return;
                }
                if (string.IsNullOrEmpty(testResult))
                {
                    UIUtil.ShowWarningDialog(this, "No value returned");
                    return;
                }
                // Path.GetExtension keeps the leading dot, so a result ABC for a .par file is
                // shown as "ABC [.par]".
                testResult += " [" + Path.GetExtension(selectedModel.ShortFileName()) + "]";
                UIUtil.ShowInfoDialog(this, testResult, $"Rule Name for model {selectedModel.Name}");
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }
    }
}

/*
 * A WinForms panel that edits one conditional-table rule: its name, and an ordered list of
 * condition rows, each with an expression and an operator of "" or "OR". The host calls OnInit
 * first to supply Main, then OnStartEditRule, which stores the rule plus a cloned backup and loads
 * both into the text box and list view. Adding and deleting rows changes thisRule.Conditions
 * directly. SaveRule runs on leave, end of edit and before save, writes the name and the row order
 * back, and renames variable references when the name changed. lockEvents stops the name-commit
 * handler from firing while SetRuleName writes the text box.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using BrightIdeasSoftware;

namespace GardeFen.DesignConfigAddin.Panels {
    public partial class pnlConditionTable : UserControl, GardeFen.DesignConfigAddin.Panels.Interfaces.IRulePanel {

        /// <summary>
        /// Each LNG call takes a lookup key and the English text to fall back on. It runs from
        /// OnInit and again from OnTranslatePage.
        /// </summary>
        void Translate() {
            toolTip1.SetToolTip(btnHelp, CommonStrings.Help);
            lblCondRule.Text       = GardeFen.Managers.LanguageManager.LNG("pnlConditionTable_lblCondRule", "Conditional Table Rule");

            tsbAddRow.Text         = GardeFen.Managers.LanguageManager.LNG("pnlConditionTable_tsbAddRow", "Add Condition");
            tsbAddRow.ToolTipText  = tsbAddRow.Text;
            olvCondExp.Text        = GardeFen.Managers.LanguageManager.LNG("pnlConditionTable_olvCondExp", "Condition");
            olvCondOper.Text       = GardeFen.Managers.LanguageManager.LNG("pnlConditionTable_olvCondOper", "Operator");
        }


        public pnlConditionTable() {
            InitializeComponent();
            this.toolStripConditions.Renderer = new UIUtil.ToolStripRendererEx(System.Drawing.Color.Transparent);

            // Rule Name
            UIUtil.TextBoxEditCommit(tbRuleName, (TextBox tb) => {
                // SetRuleName sets lockEvents while it writes the text box, so writes from code
                // return here instead of being validated again.
                if(lockEvents)
                    return;
                // The duplicate check uses the name after Variabilize. ReferenceEquals skips the
                // rule being edited, so committing its own name again is not a duplicate. On a
                // clash the box reverts to thisRule.Name, which only changes in SaveRule.
                string newName = RuleUtil.Variabilize(tb.Text);
                var existingRule = DataModelExt.GetRuleByName(Main.Data, newName);
                if(existingRule != null && !ReferenceEquals(existingRule, thisRule)) {
                    UIUtil.ShowWarningDialog(this, string.Format(CommonStrings.DuplicatedRule, newName));
                    SetRuleName(thisRule.Name);
                } else
                    SetRuleName(newName);
            });

            this.listViewConditions.KeyDown += ListViewConditions_KeyDown;
            // Conditions
            olvCondExp.AspectName = "Expression";
            // A null or empty expression is displayed as the missing-expression placeholder rather
            // than as a blank cell.
            olvCondExp.AspectToStringConverter = delegate(object value) {
                if(string.IsNullOrEmpty((string)value))
                    return CommonStrings.Missing_Expression_PlaceHolder;
                else
                    return (string)value;
            };
            // Cell text that is blank or starts with "<" is drawn by the red renderer.
            olvCondExp.Renderer = new UIUtil.MyRedBaseRender((string txt) => string.IsNullOrWhiteSpace(txt) || txt.StartsWith("<"));

            // Editing an expression cell uses a fresh TextBoxWithButton built by _ConditionEditor.
            UIUtil.AddCustomControlEditHandler(listViewConditions, olvCondExp.Index, this._ConditionEditor, null);


            olvCondOper.AspectName = "Operator";
            // The operator drop-down offers only "" and "OR". New rows start with "", which
            // matches the first choice.
            UIUtil.AddDropDownEditHandler(listViewConditions, olvCondOper.Index, false, null, null,
                                          new object[] { "", "OR" });

        }


        public void OnInit(MyEdgeBarControl state) {
            Main = state;
            Translate();
            // Drag source and rearranging drop sink let rows be reordered. SaveRule reads the list
            // view's object order, so the dragged order is the one that is saved.
            this.listViewConditions.DragSource = new SimpleDragSource();
            this.listViewConditions.DropSink = new UIUtil.MyOLVRearrangingDropSink();
            // In high-DPI mode the toolbar images grow from the designer's 20x20 to 24x24.
            if(Main.IsHighDPIMode) {
                this.toolStripConditions.ImageScalingSize = new Size(24, 24);
            }
            UIUtil.ThemeControlFix(this);
            UIUtil.MakeToolTipOwnerDraw(toolStripConditions);
            UIUtil.MakeToolTipOwnerDraw(toolTip1);
        }
        public void OnTranslatePage() {
            Translate();
        }
        public void OnThemeChange() {
        }
        /// <summary>
        /// OnBeforeSave, OnLeavePage and OnEndEditRule all funnel into SaveRule.
        /// </summary>
        public void OnBeforeSave() {
            SaveRule();
        }
        public void OnClearPage() {
        }
        public void OnLockPage(bool value) {
        }
        public void OnEnterPage(string options) {
        }
        public void OnLeavePage() {
            SaveRule();
        }
        public void OnReloadPage() {
        }
        public void OnSearchNext(string text) {
        }
        public void OnHelp() {
            GardeFen.Managers.HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2014");
        }
        public void OnLicenseChange() {
        }
        public void OnNotifyPage(string eventName, object eventArg) {
        }
        public void OnPageInfo(ref GardeFen.Managers.PageInfo info) {
            info.CanActivate = true;
            info.CanSave = true;
            info.CanSearch = false;
            info.CanTranslate = true;
            info.CanReload = false;
            info.CanHelp = true;
            info.PageDesc = "";
        }
        /// <summary>
        /// The clone is the baseline for OnRestoreEditRule and for rename detection in SaveRule.
        /// </summary>
        public void OnStartEditRule(RuleItem rule) {
            thisRule = rule;
            _ruleBackup = thisRule.Clone();
            LoadRule();
        }
        public void OnEndEditRule() {
            SaveRule();
        }
        /// <summary>
        /// The selected index is kept only if it still exists after reload. For example, index 3 is
        /// dropped if the restored rule has three rows.
        /// </summary>
        public void OnRestoreEditRule() {
            try {
                int selIndex = this.listViewConditions.SelectedIndex;
                thisRule.CopyFrom(_ruleBackup);
                LoadRule();
                if(selIndex < listViewConditions.Items.Count)
                    listViewConditions.SelectedIndex = selIndex;
                listViewConditions.Focus();
            } catch(Exception e) {
                UIUtil.ShowExceptionDialog(this, e);
            }
        }
        /// <summary>
        /// Always reports no problems for this rule type.
        /// </summary>
        public List<string> CheckRule() {
            return new List<string>();
        }
        public void OnSelectText(GardeFen.DesignConfigAddin.WizardPages.ucPageRules.RuleSearchItemFound found, string textSearch) {
            switch(found.eTarget) {
            case GardeFen.DesignConfigAddin.WizardPages.ucPageRules.RuleSearchItemFound.E_RuleSearchTarget.Name:
                UIUtil.SelectInTextBox(this.tbRuleName, ref _lastTextBoxFound, textSearch);
                break;
            case GardeFen.DesignConfigAddin.WizardPages.ucPageRules.RuleSearchItemFound.E_RuleSearchTarget.Condition: {
                    // Rows are matched by comparing their hash code with found.CondID. If none
                    // match, FirstOrDefault yields null and null is assigned.
                    this.listViewConditions.SelectedObject = this.thisRule.Conditions.FirstOrDefault(c => c.GetHashCode() == found.CondID);
                    break;
                }
            }
        }
        #region private


        /// <summary>
        /// Does nothing before OnStartEditRule has supplied a rule.
        /// </summary>
        void LoadRule() {
            if(thisRule == null)
                return;
            SetRuleName(thisRule.Name);

            listViewConditions.Items.Clear();
            listViewConditions.SetObjects(thisRule.Conditions);
            listViewConditions.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize);
        }

        void SaveRule() {
            if(thisRule == null)
                return;
            // oldName comes from the backup, meaning the last saved name. If that name is used as
            // a variable, ReplaceVariable rewrites its uses to the text-box value via the
            // compiler's rename callback.
            string oldName = _ruleBackup?.Name;
            string newName = tbRuleName.Text;
            if(SafeUtil.IsStringRenamed(oldName, newName)) {
                if(DataModelExt.IsVariableInUse(Main.Data, oldName, out _)) {
                    var replaceVariableCallBack = new DataModelExt.ReplaceVariableCallBackDelegate(Main.Compiler.VariableRename);
                    DataModelExt.ReplaceVariable(Main.Data, oldName, newName, replaceVariableCallBack);
                }
            }
            thisRule.Name = tbRuleName.Text;
            // The conditions list is rebuilt in the list view's display order, so reordering by
            // drag is kept.
            var newConds = listViewConditions.Objects.Cast<ConditionRow>().ToList();
            thisRule.Conditions.Clear();
            thisRule.Conditions.AddRange(newConds);
            // The backup is refreshed so the next save compares against this name and does not
            // rename again.
            _ruleBackup = thisRule.Clone();
            // Tells the rules page to refresh after every save.
            Main.SignalToRulesPage("REFRESH", "");
        }

        /// <summary>
        /// The finally block clears lockEvents even if setting the text throws.
        /// </summary>
        void SetRuleName(string ruleName) {
            try {
                lockEvents = true;
                tbRuleName.Text = ruleName;
            } finally {
                lockEvents = false;
            }
        }

        /// <summary>
        /// A new row is a boolean row with an empty name, expression and operator, so it shows the
        /// missing-expression placeholder.
        /// </summary>
        void AddCondition() {
            var newCond = new ConditionRow {
                Name = "",
                RowType = ConditionRow.ECondRowType.boolean,
                Expression = "",
                Operator = ""
            };
            thisRule.Conditions.Add(newCond);
            this.listViewConditions.BuildList();
        }

        /// <summary>
        /// Exceptions during removal are swallowed. A null condition or list view only skips the
        /// matching step.
        /// </summary>
        void DeleteCondition(ObjectListView olv, ConditionRow condition) {
            try {
                if(condition == null) return;
                thisRule.Conditions.Remove(condition);
                if(olv != null)
                    olv.BuildList(true);
            } catch(Exception) {
            }
        }
        void ListViewConditions_KeyDown(object sender, KeyEventArgs e) {
            try {
                // Delete or Cancel removes the selected row. MultiSelect is off, so at most one
                // row is removed.
                if(e.KeyCode == Keys.Cancel || e.KeyCode == Keys.Delete) {
                    var olv = (ObjectListView)sender;
                    if(olv != null && olv.SelectedObject != null) {
                        ConditionRow condition = (ConditionRow)olv.SelectedObject;
                        DeleteCondition(olv, condition);
                    }
                }
            } catch(Exception) {
            }
        }

        void ConditionEditor_ButtonClick(object sender, EventArgs e) {
            // Opens the expression editor anchored to the editing control. The returned value is
            // not acted on.
            if(!Main.EditExpression((Control)sender, null, null, null, false)) {
            }
        }
        /// <summary>
        /// A new editor and click handler are created for each cell edit.
        /// </summary>
        Control _ConditionEditor(CellEditEventArgs arg) {
            var tc = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton {
                ButtonEnabled = true,
                ButtonImage = Properties.Resources.formula_16,
                ButtonTooltip = "Edit formula",
                ButtonVisible = true,
                UseImageTooltip = false
            };
            tc.ButtonClick += this.ConditionEditor_ButtonClick;

            return tc;
        }

        void TsbAddRow_Click(object sender, EventArgs e) {
            AddCondition();
        }
        void ButtonHelp_Click(object sender, EventArgs e) {
            OnHelp();
        }
        #endregion

        #region Designer ...
        /// <summary>
        /// Disposes the designer's component container, which owns toolTip1.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if(disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. The help label's tooltip set here is replaced by Translate.
        /// </summary>
        private void InitializeComponent(){
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(pnlConditionTable));
            this.tbRuleName = new System.Windows.Forms.TextBox();
            this.lblCondRule = new System.Windows.Forms.Label();
            this.listViewConditions = new BrightIdeasSoftware.ObjectListView();
            this.olvCondExp = new BrightIdeasSoftware.OLVColumn();
            this.olvCondOper = new BrightIdeasSoftware.OLVColumn();
            this.toolStripConditions = new System.Windows.Forms.ToolStrip();
            this.tsbAddRow = new System.Windows.Forms.ToolStripButton();
            this.btnHelp = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.listViewConditions)).BeginInit();
            this.toolStripConditions.SuspendLayout();
            this.SuspendLayout();
            // 
            // tbRuleName
            // 
            this.tbRuleName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbRuleName.Location = new System.Drawing.Point(157, 34);
            this.tbRuleName.Name = "tbRuleName";
            this.tbRuleName.Size = new System.Drawing.Size(140, 20);
            this.tbRuleName.TabIndex = 16;
            // 
            // lblCondRule
            // 
            this.lblCondRule.Location = new System.Drawing.Point(26, 34);
            this.lblCondRule.Name = "lblCondRule";
            this.lblCondRule.Size = new System.Drawing.Size(128, 19);
            this.lblCondRule.TabIndex = 15;
            this.lblCondRule.Text = "Conditional Table Rule";
            this.lblCondRule.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // listViewConditions
            // 
            this.listViewConditions.Activation = System.Windows.Forms.ItemActivation.OneClick;
            this.listViewConditions.AllColumns.Add(this.olvCondExp);
            this.listViewConditions.AllColumns.Add(this.olvCondOper);
            this.listViewConditions.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.listViewConditions.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.listViewConditions.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.DoubleClick;
            this.listViewConditions.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.olvCondExp,
            this.olvCondOper});
            this.listViewConditions.Cursor = System.Windows.Forms.Cursors.Default;
            this.listViewConditions.FullRowSelect = true;
            this.listViewConditions.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewConditions.HideSelection = false;
            this.listViewConditions.Location = new System.Drawing.Point(0, 59);
            this.listViewConditions.MultiSelect = false;
            this.listViewConditions.Name = "listViewConditions";
            this.listViewConditions.OwnerDraw = false;
            this.listViewConditions.ShowGroups = false;
            this.listViewConditions.Size = new System.Drawing.Size(297, 241);
            this.listViewConditions.TabIndex = 19;
            this.listViewConditions.UseCompatibleStateImageBehavior = false;
            this.listViewConditions.UseHotControls = false;
            this.listViewConditions.View = System.Windows.Forms.View.Details;
            // 
            // olvCondExp
            // 
            this.olvCondExp.CellEditUseWholeCell = true;
            this.olvCondExp.Groupable = false;
            this.olvCondExp.MinimumWidth = 200;
            this.olvCondExp.Text = "Conditions";
            this.olvCondExp.UseFiltering = false;
            this.olvCondExp.Width = 200;
            // 
            // olvCondOper
            // 
            this.olvCondOper.MaximumWidth = 120;
            this.olvCondOper.MinimumWidth = 60;
            this.olvCondOper.Text = "Operator";
            // 
            // toolStripConditions
            // 
            this.toolStripConditions.AutoSize = false;
            this.toolStripConditions.BackColor = System.Drawing.SystemColors.Control;
            this.toolStripConditions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripConditions.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.toolStripConditions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbAddRow});
            this.toolStripConditions.Location = new System.Drawing.Point(0, 0);
            this.toolStripConditions.Name = "toolStripConditions";
            this.toolStripConditions.Padding = new System.Windows.Forms.Padding(0);
            this.toolStripConditions.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.toolStripConditions.Size = new System.Drawing.Size(300, 25);
            this.toolStripConditions.TabIndex = 21;
            // 
            // tsbAddRow
            // 
            this.tsbAddRow.Image = ((System.Drawing.Image)(resources.GetObject("tsbAddRow.Image")));
            this.tsbAddRow.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbAddRow.Name = "tsbAddRow";
            this.tsbAddRow.Size = new System.Drawing.Size(109, 22);
            this.tsbAddRow.Text = "Add Condition";
            this.tsbAddRow.Click += new System.EventHandler(this.TsbAddRow_Click);
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnHelp.BackColor = System.Drawing.SystemColors.Control;
            this.btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
            this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
            this.btnHelp.Location = new System.Drawing.Point(275, 3);
            this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(22, 22);
            this.btnHelp.TabIndex = 95;
            this.toolTip1.SetToolTip(this.btnHelp, "Expose a global boolean as variable from a condition table containing multiple expressions and logical operators");
            this.btnHelp.Click += new System.EventHandler(this.ButtonHelp_Click);
            // 
            // pnlConditionTable
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.toolStripConditions);
            this.Controls.Add(this.listViewConditions);
            this.Controls.Add(this.tbRuleName);
            this.Controls.Add(this.lblCondRule);
            this.Name = "pnlConditionTable";
            this.Size = new System.Drawing.Size(300, 300);
            ((System.ComponentModel.ISupportInitialize)(this.listViewConditions)).EndInit();
            this.toolStripConditions.ResumeLayout(false);
            this.toolStripConditions.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

    }
}

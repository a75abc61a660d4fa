/*
 * Turns a driven variable of a chosen source model into a named rule, and restores the rule if
 * editing is undone. OnInit must run first, because almost every other member reads Main.
 * OnStartEditRule then keeps the rule and a clone of it. LoadRule copies the rule's fields into
 * the controls, and SaveRule writes them back, first rewriting references to the old name in other
 * rules when the name changes. The lockEvents flag is shared by the name commit handler,
 * SetRuleName and the model combo handler, so the panel's own writes to the controls are not
 * treated as user edits. The variable selector reports each move through _VarSelected so the model
 * can highlight it.
 */
using GardeFen.DesignConfigAddin.WizardPages;
using GardeFen.Expressions;
using GardeFen.Managers;
using GardeFen.QuerySystem;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Panels
{
    public partial class pnlVariableRule : UserControl, Interfaces.IRulePanel
    {
        /// <summary>
        /// Sets the label texts and the two message templates that SelectVar formats later; each
        /// template takes the model name as {0}. It runs again on OnTranslatePage, so a language
        /// change replaces the English defaults.
        /// </summary>
        private void Translate()
        {
            lblVarRule.Text = GardeFen.Managers.LanguageManager.LNG("pnlVariableRule_lblVarRule", "Variable Rule");
            toolTip1.SetToolTip(btnHelp, CommonStrings.Help);

            lblSource.Text = GardeFen.Managers.LanguageManager.LNG("pnlVariableRule_lblSource", "Source Model");
            lblDriven.Text = GardeFen.Managers.LanguageManager.LNG("pnlVariableRule_lblDriven", "Driven Variable");
            lblExpression.Text = CommonStrings.Expression;
            lng_noDrivedVariables = GardeFen.Managers.LanguageManager.LNG("pnlVariableRule_noDrivedVariables", "No drived variable(s) defined for model [{0}].");
            lng_selVar = GardeFen.Managers.LanguageManager.LNG("pnlVariableRule_selVar", "Select variable from: [{0}]");
            toolStripLabel1.Text = GardeFen.Managers.LanguageManager.LNG("pnlVariableRule_selVarLabel", "Select a driven variable to expose");
        }

        public pnlVariableRule()
        {
            InitializeComponent();

            // Committed names are normalized by RuleUtil.Variabilize before the uniqueness check.
            // A name found on this same rule is not a duplicate.
            UIUtil.TextBoxEditCommit(tbRuleName, tb =>
            {
                // SetRuleName writes tbRuleName.Text itself; the flag stops that write from being
                // handled as a new user edit.
                if (lockEvents) return;
                var name = RuleUtil.Variabilize(tb.Text);
                var found = Main.Data.GetRuleByName(name);
                if (found != null && found != thisRule)
                {
                    UIUtil.ShowWarningDialog(this, string.Format(CommonStrings.DuplicatedRule, name));
                    // On a duplicate the box reverts to the name stored on the rule, not to the
                    // rejected text.
                    SetRuleName(thisRule.Name);
                }
                else
                    SetRuleName(name);
            });
            // The driven variable box is read-only, so its value can only come from the selector
            // opened by its button or from LoadRule.
            tbDrivenVar.ButtonClick += TbDrivenVar_ButtonClick;
            cbSourceModel.SelectedIndexChanged += CbSourceModel_SelectedIndexChanged;
            tbDrivenVar.ReadOnly = true;

        }

        #region IRulePanel interface implementation
        /// <summary>
        /// Every later call goes through Main for data, highlighting, licensing and the compiler,
        /// so it must be set here before a rule is edited.
        /// </summary>
        public void OnInit(MyEdgeBarControl state)
        {
            Main = state;
            Translate();
        }

        public void OnTranslatePage()
        {
            Translate();
        }

        /// <summary>
        /// Writes any pending control values into the rule so they are part of what gets saved.
        /// </summary>
        public void OnBeforeSave()
        {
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
        {
            // The rule is saved before the highlight is cleared when leaving the page.
            SaveRule();
            Main.ClearHighlight();
        }

        public void OnReloadPage()
        {
        }

        public void OnSearchNext(string text)
        {
        }

        public void OnHelp()
        {
            HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2012");
        }

        public void OnLicenseChange()
        {
        }

        public void OnNotifyPage(string eventName, object eventArg)
        {
        }

        /// <summary>
        /// The page can be saved, translated and shown with help, but it offers no search or
        /// reload.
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

        public void OnStartEditRule(RuleItem rule)
        {
            thisRule = rule;
            // Cloned before any edit so OnRestoreEditRule can revert; the combo is filled before
            // LoadRule so the stored model can be selected.
            _ruleBackup = rule.Clone();
            UIUtil.FillComboWithObjectList(cbSourceModel, Main.Data.SelectedModels(), "Name", false);
            LoadRule();
        }

        public void OnEndEditRule()
        {
            //Save Variable rule
            SaveRule();
        }

        /// <summary>
        /// CopyFrom writes the backup's values into the same rule object rather than replacing it,
        /// so anything else holding thisRule sees the restored values; LoadRule then shows them
        /// again.
        /// </summary>
        public void OnRestoreEditRule()
        {
            //Restore backuped Variable rule
            thisRule.CopyFrom(_ruleBackup);
            LoadRule();
        }

        /// <summary>
        /// Only a hit on the rule name is shown in this panel; hits on any other target are
        /// ignored.
        /// </summary>
        public void OnSelectText(ucPageRules.RuleSearchItemFound found, string textSearch)
        {
            switch (found.eTarget)
            {
                case ucPageRules.RuleSearchItemFound.E_RuleSearchTarget.Name:
                    UIUtil.SelectInTextBox(tbRuleName, ref _lastTextBoxFound, textSearch);
                    break;
                default:
                    break;
            }
        }
        #endregion

        /// <summary>
        /// Does nothing before OnStartEditRule has supplied a rule.
        /// </summary>
        private void LoadRule()
        {
            if (thisRule == null)
                return;
            SetRuleName(thisRule.Name);
            SetModelRef(thisRule.ModelRef);
            // Set after SetModelRef: selecting the model can raise SelectedIndexChanged, whose
            // handler clears tbDrivenVar, so an earlier value would be wiped.
            tbDrivenVar.Text = thisRule.VarRef;
            tbVarRuleExp.Text = thisRule.SimpleExp;
            UpdatePageUI();
        }

        //Save UI to rule
        private void SaveRule()
        {
            // Does nothing before OnStartEditRule has supplied a rule.
            if (thisRule == null)
                return;

            //check if variable is renamed, then update any occurrance in rules
            var oldVarName = thisRule.Name;
            var newVarName = tbRuleName.Text;
            if (SafeUtil.IsStringRenamed(oldVarName, newVarName))
            {
               
                // References in other rules are rewritten only when the old name is actually used
                // somewhere, and before thisRule takes the new name.
                if (Main.Data.IsVariableInUse(oldVarName, out var rulesInUse))
                {
                    var renameHandler = new DataModelExt.ReplaceVariableCallBackDelegate(Main.Compiler.VariableRename);
                    Main.Data.ReplaceVariable(oldVarName, newVarName, renameHandler);
                }
            }
            
            // The name is taken from the box as shown; the commit handler is the step that
            // normalizes typed text and rejects duplicates.
            thisRule.Name = tbRuleName.Text;
            var selModel = UIUtil.GetComboSelectedValue<ModelInfo>(cbSourceModel);
            // The model's Refkey is stored as it is; when no model is selected the reference
            // becomes null.
            thisRule.ModelRef = selModel != null ? selModel.Refkey : null;

            // SelectVar stores the system name for system variables, so VarRef holds whichever
            // form the box shows.
            thisRule.VarRef = tbDrivenVar.Text;
            thisRule.SimpleExp = tbVarRuleExp.Text;

            UpdatePageUI();

            // Sent after every save so the rules page shows the saved values.
            Main.SignalToRulesPage("REFRESH", "");

        }

        //Set UI dependent by rule name
        private void SetRuleName(string ruleName)
        {
            // The finally block makes sure lockEvents is reset even if setting the text throws.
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

        /// <summary>
        /// The lookup reads thisRule.ModelRef rather than the argument; the two are equal when
        /// LoadRule calls it. No lockEvents is set, so the combo's change handler runs on this
        /// selection.
        /// </summary>
        private void SetModelRef(string modelRef)
        {
            // An empty reference leaves the current combo selection unchanged.
            if (string.IsNullOrEmpty(modelRef)) return;
            try
            {
                var model = Main.Data.GetModelByKey(thisRule.ModelRef);
                UIUtil.SelectComboValue(cbSourceModel, model);
            }
            finally
            {
            }
        }

        /// <summary>
        /// Any exception from the lookup or the highlight is ignored, so a failed highlight never
        /// stops the caller.
        /// </summary>
        private void HighLightSelectedModel()
        {
            try
            {
                var model = UIUtil.GetComboSelectedValue<ModelInfo>(cbSourceModel);
                Main.Highlight(model, true);
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Exceptions are swallowed, so a failure while clearing or highlighting does not reach the
        /// combo.
        /// </summary>
        private void CbSourceModel_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (lockEvents) return;
                // A driven variable belongs to the previously chosen model, so it is cleared
                // whenever the model changes.
                tbDrivenVar.Text = null;
                UpdatePageUI();
                HighLightSelectedModel();
            }
            catch (Exception)
            {

            }
        }

        private void TbDrivenVar_ButtonClick(object sender, EventArgs e)
        {
            SelectVar();
        }

        /// <summary>
        /// Resolves the selected model's document from its key, lists its variables and opens the
        /// selector. The current box text is passed in so the selector can preselect it, and the
        /// selector's choice is written back.
        /// </summary>
        private void SelectVar()
        {
            try
            {
                var model = UIUtil.GetComboSelectedValue<ModelInfo>(cbSourceModel);

                if (model == null)
                {
                    UIUtil.ShowWarningDialog(this, CommonStrings.SelectModel);
                    return;
                }

                var doc = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);
                // Both is passed as the selector type, which decides which kinds of variable are
                // offered.
                var variables = SolidEdgeUtil.GetVariables(doc, SolidEdgeUtil.E_VarSelectorType.Both);
                if (variables == null || !variables.Any())
                {
                    UIUtil.ShowWarningDialog(this, string.Format(lng_noDrivedVariables, model.Name));
                    return;
                }

                var previousDrivenVar = tbDrivenVar.Text;
                // Called as the user moves through the selector, so the matching variable or
                // dimension is highlighted live.
                Action<VariableItem, VariableItem> callBack = _VarSelected;
                // The selector fills this list through ref; it stays empty when nothing is chosen.
                var previousVar = new List<VariableItem>();
                var dlg = Forms.FormVariableSelector.ShowVariableSelector(tbDrivenVar, Main?.Settings.UserSettings
                    , string.Format(lng_selVar, model.Name), false, true, Forms.FormVariableSelector.E_VarFilterType.Both, true
                    , variables, previousDrivenVar, callBack, ref previousVar);

                if ((dlg == DialogResult.OK) && previousVar.Any())
                {
                    // Only the first selected variable is used; system variables are stored by
                    // their system name.
                    var Var = previousVar.FirstOrDefault();
                    tbDrivenVar.Text = Var.IsSystem ? Var.SystemName : Var.Name;
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
            finally
            {
                // Runs on every exit path, including the warnings and errors above, so the model
                // highlight is restored after the dialog.
                HighLightSelectedModel();
            }
        }

        /// <summary>
        /// The model is read again from the combo on every call, and previousVar is not used. Any
        /// failure is swallowed, so a variable that cannot be resolved does not disturb the open
        /// selector.
        /// </summary>
        private void _VarSelected(VariableItem previousVar, VariableItem currentVar)
        {
            try
            {
                object varDef = null;
                var model = UIUtil.GetComboSelectedValue<ModelInfo>(cbSourceModel);
                // With no current variable, varDef stays null and is passed as such to
                // Main.Highlight.
                if (currentVar != null)
                {
                    var doc = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);
                    varDef = SolidEdgeUtil.GetVarOrDimObject(doc, currentVar);
                }
                Main.Highlight(model, varDef);
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// The &amp; operator evaluates both sides. For example, SelectedIndex -1 with a standard
        /// license gives false &amp; true, which is false, so the picker stays disabled while the
        /// expression box is enabled.
        /// </summary>
        private void UpdatePageUI()
        {
            var hasLicense = Main.LicenseGreaterOrEqualTo(AILicenseManager.ELicenseType.standard);
            // The variable picker needs both a selected model and at least a standard license; the
            // expression box needs only the license.
            tbDrivenVar.Enabled = (cbSourceModel.SelectedIndex >= 0) & hasLicense;
            tbVarRuleExp.Enabled = hasLicense;
        }

        /// <summary>
        /// Opens the expression editor on the clicked box with result type "double".
        /// </summary>
        private void TbVarRuleExp_ButtonClick(object sender, EventArgs e)
        {
            // Nothing is refreshed when the expression editor is not confirmed.
            if (!Main.EditExpression(sender as Control, null, "double", "Variable value")) return;
            UpdatePageUI();
        }

        private void ButtonHelp_Click(object sender, EventArgs e)
        {
            OnHelp();
        }

        /// <summary>
        /// Disposing components also disposes toolTip1, which was created with that container.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates and places the controls. tbDrivenVar starts disabled and read-only, and only
        /// UpdatePageUI enables it. Layout is suspended until every control has been added to the
        /// panel.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.lblDriven = new System.Windows.Forms.Label();
            this.lblVarRule = new System.Windows.Forms.Label();
            this.tbRuleName = new System.Windows.Forms.TextBox();
            this.lblExpression = new System.Windows.Forms.Label();
            this.cbSourceModel = new System.Windows.Forms.ComboBox();
            this.lblSource = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.btnHelp = new System.Windows.Forms.Label();
            this.toolStripConditions = new System.Windows.Forms.ToolStrip();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.tbVarRuleExp = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.tbDrivenVar = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.toolStripConditions.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblDriven
            // 
            this.lblDriven.Location = new System.Drawing.Point(0, 92);
            this.lblDriven.Name = "lblDriven";
            this.lblDriven.Size = new System.Drawing.Size(84, 23);
            this.lblDriven.TabIndex = 1;
            this.lblDriven.Text = "Driven Variable";
            this.lblDriven.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lblVarRule
            // 
            this.lblVarRule.Location = new System.Drawing.Point(3, 6);
            this.lblVarRule.Name = "lblVarRule";
            this.lblVarRule.Size = new System.Drawing.Size(126, 19);
            this.lblVarRule.TabIndex = 2;
            this.lblVarRule.Text = "Variable Rule";
            this.lblVarRule.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // tbRuleName
            // 
            this.tbRuleName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbRuleName.Location = new System.Drawing.Point(135, 5);
            this.tbRuleName.Name = "tbRuleName";
            this.tbRuleName.Size = new System.Drawing.Size(140, 20);
            this.tbRuleName.TabIndex = 3;
            // 
            // lblExpression
            // 
            this.lblExpression.Location = new System.Drawing.Point(0, 121);
            this.lblExpression.Name = "lblExpression";
            this.lblExpression.Size = new System.Drawing.Size(84, 17);
            this.lblExpression.TabIndex = 4;
            this.lblExpression.Text = "Expression";
            this.lblExpression.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // cbSourceModel
            // 
            this.cbSourceModel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cbSourceModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSourceModel.FormattingEnabled = true;
            this.cbSourceModel.Location = new System.Drawing.Point(88, 67);
            this.cbSourceModel.Name = "cbSourceModel";
            this.cbSourceModel.Size = new System.Drawing.Size(209, 21);
            this.cbSourceModel.TabIndex = 11;
            // 
            // lblSource
            // 
            this.lblSource.Location = new System.Drawing.Point(0, 65);
            this.lblSource.Name = "lblSource";
            this.lblSource.Size = new System.Drawing.Size(84, 23);
            this.lblSource.TabIndex = 12;
            this.lblSource.Text = "Source Model";
            this.lblSource.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnHelp.BackColor = System.Drawing.Color.Transparent;
            this.btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
            this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnHelp.Image = GardeFen.DesignConfigAddin.Properties.Resources.about;
            this.btnHelp.Location = new System.Drawing.Point(275, 3);
            this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(22, 22);
            this.btnHelp.TabIndex = 99;
            this.toolTip1.SetToolTip(this.btnHelp, "Expose a SolidEdge driven variable from specific model as a named rule that will be evaluated whenever the rule value is used in other formulas");
            this.btnHelp.Click += new System.EventHandler(this.ButtonHelp_Click);
            // 
            // toolStripConditions
            // 
            this.toolStripConditions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.toolStripConditions.AutoSize = false;
            this.toolStripConditions.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(225)))), ((int)(((byte)(225)))), ((int)(((byte)(225)))));
            this.toolStripConditions.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStripConditions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripConditions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripLabel1});
            this.toolStripConditions.Location = new System.Drawing.Point(1, 32);
            this.toolStripConditions.Name = "toolStripConditions";
            this.toolStripConditions.Padding = new System.Windows.Forms.Padding(0);
            this.toolStripConditions.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.toolStripConditions.Size = new System.Drawing.Size(299, 25);
            this.toolStripConditions.TabIndex = 100;
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.Name = "toolStripLabel1";
            this.toolStripLabel1.Size = new System.Drawing.Size(181, 22);
            this.toolStripLabel1.Text = "Select a driven variable to expose";
            // 
            // tbVarRuleExp
            // 
            this.tbVarRuleExp.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbVarRuleExp.ButtonEnabled = true;
            this.tbVarRuleExp.ButtonImage = GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbVarRuleExp.ButtonTooltip = "";
            this.tbVarRuleExp.ButtonVisible = true;
            this.tbVarRuleExp.Location = new System.Drawing.Point(88, 120);
            this.tbVarRuleExp.Name = "tbVarRuleExp";
            this.tbVarRuleExp.Size = new System.Drawing.Size(209, 20);
            this.tbVarRuleExp.TabIndex = 5;
            this.tbVarRuleExp.UseImageTooltip = false;
            this.tbVarRuleExp.ButtonClick += new System.EventHandler<System.EventArgs>(this.TbVarRuleExp_ButtonClick);
            // 
            // tbDrivenVar
            // 
            this.tbDrivenVar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbDrivenVar.ButtonEnabled = true;
            this.tbDrivenVar.ButtonImage = GardeFen.DesignConfigAddin.Properties.Resources.Var_Table_16;
            this.tbDrivenVar.ButtonTooltip = "";
            this.tbDrivenVar.ButtonVisible = true;
            this.tbDrivenVar.Enabled = false;
            this.tbDrivenVar.Location = new System.Drawing.Point(88, 94);
            this.tbDrivenVar.Name = "tbDrivenVar";
            this.tbDrivenVar.ReadOnly = true;
            this.tbDrivenVar.Size = new System.Drawing.Size(209, 20);
            this.tbDrivenVar.TabIndex = 0;
            this.tbDrivenVar.UseImageTooltip = false;
            // 
            // pnlVariableRule
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.Controls.Add(this.toolStripConditions);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.lblSource);
            this.Controls.Add(this.cbSourceModel);
            this.Controls.Add(this.tbVarRuleExp);
            this.Controls.Add(this.lblExpression);
            this.Controls.Add(this.tbRuleName);
            this.Controls.Add(this.lblVarRule);
            this.Controls.Add(this.lblDriven);
            this.Controls.Add(this.tbDrivenVar);
            this.Name = "pnlVariableRule";
            this.Size = new System.Drawing.Size(300, 300);
            this.toolStripConditions.ResumeLayout(false);
            this.toolStripConditions.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}

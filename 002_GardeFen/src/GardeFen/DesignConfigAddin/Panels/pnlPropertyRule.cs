/*
 * Edits one property rule: a rule name, a source model taken from the selected models, a property
 * reference and an optional expression. The host calls OnInit first to set Main, then
 * OnStartEditRule binds a RuleItem, keeps a clone for restore, fills the model combo and loads the
 * rule's fields into the controls. SaveRule writes the controls back into the same RuleItem when
 * the page is left, the edit ends or the host saves, and then signals the rules page to refresh.
 * The lockEvents flag is raised while the rule name and property text are set in code, so the
 * commit handler ignores those changes. A property is picked through a selector filled from the
 * Solid Edge document behind the chosen model, and its category is kept in tbPropName.Tag.
 */
using GardeFen.DesignConfigAddin.Properties;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Forms;
using static GardeFen.DesignConfigAddin.WizardPages.ucPageRules;
using GardeFen.DesignConfigAddin.Panels.Interfaces;
using GardeFen.Managers;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Panels
{
    public partial class pnlPropertyRule : UserControl, IRulePanel
    {
        /// <summary>
        /// Translate the panel
        /// </summary>
        private void Translate()
        {
            lblPropRule.Text = LanguageManager.LNG("pnlPropertyRule_lblPropRule", "Property Rule");
            lblSource.Text = LanguageManager.LNG("pnlPropertyRule_lblSource", "Source Model");
            lblPropName.Text = LanguageManager.LNG("pnlPropertyRule_lblPropName", "Property Name");
            lblExpression.Text = CommonStrings.Expression;
            tsLabelDesc.Text = LanguageManager.LNG("pnlPropertyRule_tsLabelDesc", "Select a property to expose");
            // Format string whose {0} is the model name; SelectProp fills it when the chosen model
            // yields no properties.
            lng_noProperties = LanguageManager.LNG("pnlPropertyRule_noProperties", "No properties defined for model [{0}].");
        }

        /// <summary>
        /// English default so SelectProp has a message even if Translate has not run yet.
        /// </summary>
        string lng_noProperties = "No properties defined for model [{0}].";

        public pnlPropertyRule()
        {
            lng_noProperties = @"No properties defined for model [{0}].";
            InitializeComponent();
            // RuleNameCommit runs when an edit of the name box is committed, not on every
            // keystroke.
            UIUtil.TextBoxEditCommit(tbRuleName, RuleNameCommit);
            tbPropName.ButtonClick += TbPropName_ButtonClick;
            cbSourceModel.SelectedIndexChanged += CbSourceModel_SelectedIndexChanged;
            // The property name can only change through the selector button, so the stored
            // reference always comes from a listed property or from a loaded rule.
            this.tbPropName.ReadOnly = true;
        }

        /// <summary>
        /// Setup component at start after constructor
        /// </summary>
        public void OnInit(MyEdgeBarControl state)
        {
            // Main must be set here before any other call, because loading, saving, highlighting
            // and property lookup all go through it.
            this.Main = state;
            Translate();
            UIUtil.ThemeControlFix(this);
            UIUtil.MakeToolTipOwnerDraw(this.toolStripConditions);
            UIUtil.MakeToolTipOwnerDraw(this.toolTip1);
        }

        /// <summary>
        /// Translate UI for the panel
        /// </summary>
        public void OnTranslatePage()
        {
            Translate();
        }

        /// <summary>
        /// UI theme has changed
        /// </summary>
        public void OnThemeChange()
        {
        }

        /// <summary>
        /// Save the rule
        /// </summary>
        public void OnBeforeSave()
        {
            this.SaveRule();
        }

        /// <summary>
        /// User login/logout event
        /// </summary>
        public void OnLockPage(bool value)
        {
        }

        /// <summary>
        /// User entered the panel
        /// </summary>
        public void OnEnterPage(string options)
        {
        }

        /// <summary>
        ///  User leaved the panel
        /// </summary>
        public void OnLeavePage()
        {
            // Saving comes first so the rule holds the current control values before the highlight
            // and the last search selection (passed as null) are cleared.
            this.SaveRule();
            Main.ClearHighlight();
            UIUtil.SelectInTextBox(null, ref _lastTextBoxFound, "");
        }

        /// <summary>
        /// Display help for current panel
        /// </summary>
        public void OnHelp()
        {
            HelpManager.ShowHelp(this, @"Help\sedc_help.chm", "2011");
        }

        /// <summary>
        /// License has changed
        /// </summary>
        public void OnLicenseChange()
        {
        }

        /// <summary>
        /// Notify page about specific event/signal received
        /// </summary>
        public void OnNotifyPage(string eventName, object eventArg)
        {
        }

        /// <summary>
        /// GetPage information
        /// </summary>
        public void OnPageInfo(ref PageInfo info)
        {
            // The panel can save, translate and show help but offers no search or reload of its
            // own.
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
            this.thisRule = rule;
            // The clone is taken before any edit, so OnRestoreEditRule can roll back everything
            // typed in this session.
            _ruleBackup = rule.Clone();
            // The combo must be filled before LoadRule, otherwise SetModelRef would find no item
            // to select.
            UIUtil.FillComboWithObjectList(cbSourceModel, Main.Data.SelectedModels(), "Name", false);
            LoadRule();
        }

        public void OnEndEditRule()
        {
            SaveRule();
        }

        public void OnRestoreEditRule()
        {
            // Copies the backup into the same object rather than replacing it, so every holder of
            // this RuleItem sees the restored values.
            thisRule.CopyFrom(_ruleBackup);
            LoadRule();
        }

        public List<string> CheckRule()
        {
            // This panel reports no problems; the list is always empty.
            return new List<string>();
        }

        public void OnSelectText(RuleSearchItemFound found, string textSearch)
        {
            // Each search target maps to the box that shows it; targets not listed here leave the
            // selection unchanged.
            switch (found.eTarget)
            {
                case RuleSearchItemFound.E_RuleSearchTarget.Name:
                    UIUtil.SelectInTextBox(tbRuleName, ref _lastTextBoxFound, textSearch);
                    break;
                case RuleSearchItemFound.E_RuleSearchTarget.PropName:
                    UIUtil.SelectInTextBox(tbPropName.TextBox, ref _lastTextBoxFound, textSearch);
                    break;
                case RuleSearchItemFound.E_RuleSearchTarget.SimpleExp:
                    UIUtil.SelectInTextBox(tbPropRuleExp.TextBox, ref _lastTextBoxFound, textSearch);
                    break;
            }
        }

        #region private

        /// <summary>
        /// Load rule into UI
        /// </summary>
        private void LoadRule()
        {
            // Nothing is loaded until OnStartEditRule has bound a rule.
            if (this.thisRule == null)
                return;

            SetRuleName(thisRule.Name);
            SetModelRef(thisRule.ModelRef);
            SetPropRef(thisRule.PropRef);
            tbPropRuleExp.Text = thisRule.SimpleExp;

            UpdatePageUI();
        }

        /// <summary>
        /// Save rule from UI
        /// </summary>
        private void SaveRule()
        {

            if (thisRule == null)
                return;

            // The old name must be read before thisRule.Name is overwritten below, since the
            // rename check compares it with the box text.
            string oldName = thisRule.Name;
            string newName = tbRuleName.Text;

            // Variable references are renamed from the last saved name, and only when that old
            // name is in use. This runs before
            // thisRule.Name changes.
            if (SafeUtil.IsStringRenamed(oldName, newName))
            {
                List<string> list;
                if (Main.Data.IsVariableInUse(oldName, out list))
                {
                    // The compiler's rename routine is handed to ReplaceVariable as the callback
                    // that rewrites each occurrence.
                    DataModelExt.ReplaceVariableCallBackDelegate modflt = Main.Compiler.VariableRename;
                    Main.Data.ReplaceVariable(oldName, newName, modflt);
                }
            }

            thisRule.Name = tbRuleName.Text;
            var model = UIUtil.GetComboSelectedValue<ModelInfo>(cbSourceModel);
            // No selected model stores a null reference rather than an empty key.
            thisRule.ModelRef = model != null ? model.ExtendedRefKey() : null;
            // Tag holds the property category. For example Tag "Summary" and text "Title" store
            // "Summary/Title"; an empty Tag stores just "Title".
            if (!string.IsNullOrEmpty((string)tbPropName.Tag))
            {
                thisRule.PropRef = ((string)tbPropName.Tag) + "/" + tbPropName.Text;
            }
            else
            {
                thisRule.PropRef = tbPropName.Text;
            }
            thisRule.SimpleExp = tbPropRuleExp.Text;

            UpdatePageUI();

            // Sent after every save so the rules page shows the new name and values.
            Main.SignalToRulesPage("REFRESH", "");
        }

        /// <summary>
        /// Set the rule name shown in UI (prevents signal)
        /// </summary>
        private void SetRuleName(string ruleName)
        {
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
        /// Set model reference
        /// </summary>
        private void SetModelRef(string modelRef)
        {
            // An empty reference returns early and leaves the combo's selection as it is.
            if (string.IsNullOrEmpty(modelRef))
                return;
            try
            {
                // Reads thisRule.ModelRef, which is the same value LoadRule passes in as the
                // argument.
                ModelInfo model = Main.Data.GetModelByKey(thisRule.ModelRef);
                UIUtil.SelectComboValue(cbSourceModel, model);
            }
            finally
            {
            }
        }

        /// <summary>
        /// Set property reference
        /// </summary>
        private void SetPropRef(string propref)
        {
            try
            {
                lockEvents = true;
                // An empty reference clears both the name and the category, so SaveRule will store
                // an empty PropRef.
                if (string.IsNullOrEmpty(propref))
                {
                    tbPropName.Text = "";
                    tbPropName.Tag = "";
                    return;
                }

                // "Summary/Title" splits into text "Title" and Tag "Summary"; without a slash the
                // whole string is the name and the category is empty.
                if (propref.Contains('/'))
                {
                    tbPropName.Text = propref.Split('/')[1];
                    tbPropName.Tag = propref.Split('/')[0];
                }
                else
                {
                    tbPropName.Text = propref;
                    tbPropName.Tag = "";
                }
            }
            finally
            {
                lockEvents = false;
            }
        }

        /// <summary>
        /// Highligh current selected model
        /// </summary>
        private void HighLightSelectedModel()
        {
            // A failed highlight is swallowed so changing the model never raises an error to the
            // user.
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
        /// Source model has changed
        /// </summary>
        private void CbSourceModel_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Skips the refresh and highlight while a field is being set in code.
                if (lockEvents)
                    return;

                UpdatePageUI();

                HighLightSelectedModel();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// User select property
        /// </summary>
        private void TbPropName_ButtonClick(object sender, EventArgs e)
        {
            // Opening the selector from the button always uses the read-side exclusion list.
            SelectProp(true);
        }

        private void SelectProp(bool ReadIntent)
        {
            try
            {
                // With nothing chosen in the combo the button does nothing, with no warning shown.
                if (cbSourceModel.SelectedItem == null)
                    return;

                var model = UIUtil.GetComboSelectedValue<ModelInfo>(cbSourceModel);
                if (model == null)
                {
                    UIUtil.ShowWarningDialog(this, CommonStrings.SelectModel);
                    return;
                }

                var ignored_props = ReadIntent ? Const.Def_ExcludedPropProperties_Read : Const.Def_ExcludedPropProperties_Write;

                List<PropertyItem> properties = null;
                // Drawing models read properties from the model's file through the application
                // object; other models first resolve the document or occurrence from the base64
                // reference key.
                if (model.IsDrawingModel())
                {
                    var modelfile = model.File;
                    properties = SolidEdgeUtil.GetProperties(Main.SEApp, modelfile, Const.Def_ExcludedPropCategories,
                        ignored_props, false, true);

                }
                else
                {
                    object document = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);
                    properties = SolidEdgeUtil.GetProperties(document, Const.Def_ExcludedPropCategories, ignored_props,
                        false, true);
                }

                if (properties == null || properties.Count == 0)
                {
                    UIUtil.ShowWarningDialog(this, string.Format(lng_noProperties, model.Name));
                    return;
                }

                var propNameRef = tbPropName.Text;
                var catname = (string)tbPropName.Tag;
                // Builds the name to preselect in the dialog. Tag "Summary" with "Title" gives
                // "Summary/Title", while Tag "Custom" (any case) or an empty Tag gives just
                // "Title".
                if (!string.IsNullOrEmpty(catname) && catname.ToLower() != "custom")
                {
                    propNameRef = catname + "/" + propNameRef;
                }

                var selProperty = new List<PropertyItem>();
                DialogResult dlgRes = FormPropertySelector.ShowPropertySelector(Main.Window, Main.Settings?.UserSettings, model.Name, false,  properties, propNameRef, ref selProperty);
                // Only the first selected property is used; its category goes into Tag so SaveRule
                // can rebuild the category/name reference.
                if (dlgRes == DialogResult.OK &&  selProperty.Any())
                {
                    var resultProperty = selProperty.FirstOrDefault();
                    tbPropName.Text = resultProperty.Name;
                    tbPropName.Tag = resultProperty.Category;
                }
            }
            catch (Exception ex)
            {
                // Any failure while reading properties or showing the dialog is shown to the user
                // instead of escaping the click handler.
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Update the page UI from the selected values
        /// </summary>
        private void UpdatePageUI()
        {
            // Below a standard license both inputs are disabled, and the property box also needs a
            // model chosen in the combo.
            bool validLicense = Main.LicenseGreaterOrEqualTo(AILicenseManager.ELicenseType.standard);
            tbPropName.Enabled = cbSourceModel.SelectedIndex >= 0 && validLicense;
            tbPropRuleExp.Enabled = validLicense;
        }

        #endregion


        /// <summary>
        /// User advanced editing
        /// </summary>
        private void TbPropRuleExp_ButtonClick(object sender, EventArgs e)
        {
            // A false return, meaning the editor made no change, skips the UI refresh; the
            // expression is edited as a string typed value.
            if (!Main.EditExpression(sender as TextBoxWithButton, null, "string", "Property value", false))
                return;

            UpdatePageUI();
        }

        /// <summary>
        /// Help button
        /// </summary>
        private void ButtonHelp_Click(object sender, EventArgs e)
        {
            OnHelp();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Frees the designer's component container, which owns the tooltip.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.lblSource = new System.Windows.Forms.Label();
            this.cbSourceModel = new System.Windows.Forms.ComboBox();
            this.lblExpression = new System.Windows.Forms.Label();
            this.tbRuleName = new System.Windows.Forms.TextBox();
            this.lblPropRule = new System.Windows.Forms.Label();
            this.lblPropName = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.btnHelp = new System.Windows.Forms.Label();
            this.tbPropRuleExp = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.toolStripConditions = new System.Windows.Forms.ToolStrip();
            this.tsLabelDesc = new System.Windows.Forms.ToolStripLabel();
            this.tbPropName = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.toolStripConditions.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblSource
            // 
            this.lblSource.Location = new System.Drawing.Point(0, 79);
            this.lblSource.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblSource.Name = "lblSource";
            this.lblSource.Size = new System.Drawing.Size(112, 28);
            this.lblSource.TabIndex = 21;
            this.lblSource.Text = "Source Model";
            this.lblSource.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // cbSourceModel
            // 
            this.cbSourceModel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.cbSourceModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSourceModel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.cbSourceModel.FormattingEnabled = true;
            this.cbSourceModel.Location = new System.Drawing.Point(117, 81);
            this.cbSourceModel.Margin = new System.Windows.Forms.Padding(4);
            this.cbSourceModel.Name = "cbSourceModel";
            this.cbSourceModel.Size = new System.Drawing.Size(277, 24);
            this.cbSourceModel.TabIndex = 20;
            // 
            // lblExpression
            // 
            this.lblExpression.Location = new System.Drawing.Point(0, 148);
            this.lblExpression.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblExpression.Name = "lblExpression";
            this.lblExpression.Size = new System.Drawing.Size(112, 21);
            this.lblExpression.TabIndex = 18;
            this.lblExpression.Text = "Expression";
            this.lblExpression.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // tbRuleName
            // 
            this.tbRuleName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbRuleName.Location = new System.Drawing.Point(180, 6);
            this.tbRuleName.Margin = new System.Windows.Forms.Padding(4);
            this.tbRuleName.Name = "tbRuleName";
            this.tbRuleName.Size = new System.Drawing.Size(185, 22);
            this.tbRuleName.TabIndex = 17;
            // 
            // lblPropRule
            // 
            this.lblPropRule.Location = new System.Drawing.Point(4, 6);
            this.lblPropRule.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblPropRule.Name = "lblPropRule";
            this.lblPropRule.Size = new System.Drawing.Size(168, 23);
            this.lblPropRule.TabIndex = 16;
            this.lblPropRule.Text = "Property Rule";
            this.lblPropRule.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lblPropName
            // 
            this.lblPropName.Location = new System.Drawing.Point(0, 112);
            this.lblPropName.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblPropName.Name = "lblPropName";
            this.lblPropName.Size = new System.Drawing.Size(112, 28);
            this.lblPropName.TabIndex = 15;
            this.lblPropName.Text = "Property Name";
            this.lblPropName.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnHelp.BackColor = System.Drawing.Color.Transparent;
            this.btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
            this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
            this.btnHelp.Location = new System.Drawing.Point(367, 4);
            this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(29, 27);
            this.btnHelp.TabIndex = 97;
            this.toolTip1.SetToolTip(this.btnHelp, "Expose a SolidEdge property from specific model as a named rule that will be eval" +
        "uated whenever the rule value is used in other formulas");
            this.btnHelp.Click += new System.EventHandler(this.ButtonHelp_Click);
            // 
            // tbPropRuleExp
            // 
            this.tbPropRuleExp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.tbPropRuleExp.ButtonEnabled = true;
            this.tbPropRuleExp.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbPropRuleExp.ButtonTooltip = "";
            this.tbPropRuleExp.ButtonVisible = true;
            this.tbPropRuleExp.Location = new System.Drawing.Point(117, 146);
            this.tbPropRuleExp.Margin = new System.Windows.Forms.Padding(4);
            this.tbPropRuleExp.Name = "tbPropRuleExp";
            this.tbPropRuleExp.Size = new System.Drawing.Size(277, 22);
            this.tbPropRuleExp.TabIndex = 19;
            this.toolTip1.SetToolTip(this.tbPropRuleExp, "Optional expression to transform the property value, use \'Me\' auto-variable to ac" +
        "cess the current source property value");
            this.tbPropRuleExp.UseImageTooltip = false;
            this.tbPropRuleExp.ButtonClick += new System.EventHandler<System.EventArgs>(this.TbPropRuleExp_ButtonClick);
            // 
            // toolStripConditions
            // 
            this.toolStripConditions.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.toolStripConditions.AutoSize = false;
            this.toolStripConditions.BackColor = System.Drawing.SystemColors.Control;
            this.toolStripConditions.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStripConditions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripConditions.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.toolStripConditions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsLabelDesc});
            this.toolStripConditions.Location = new System.Drawing.Point(1, 39);
            this.toolStripConditions.Name = "toolStripConditions";
            this.toolStripConditions.Padding = new System.Windows.Forms.Padding(0);
            this.toolStripConditions.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.toolStripConditions.Size = new System.Drawing.Size(399, 31);
            this.toolStripConditions.TabIndex = 98;
            // 
            // tsLabelDesc
            // 
            this.tsLabelDesc.Name = "tsLabelDesc";
            this.tsLabelDesc.Size = new System.Drawing.Size(191, 28);
            this.tsLabelDesc.Text = "Select a property to expose";
            // 
            // tbPropName
            // 
            this.tbPropName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.tbPropName.ButtonEnabled = true;
            this.tbPropName.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.Properties_16;
            this.tbPropName.ButtonTooltip = "";
            this.tbPropName.ButtonVisible = true;
            this.tbPropName.Location = new System.Drawing.Point(117, 114);
            this.tbPropName.Margin = new System.Windows.Forms.Padding(4);
            this.tbPropName.Name = "tbPropName";
            this.tbPropName.ReadOnly = true;
            this.tbPropName.Size = new System.Drawing.Size(277, 22);
            this.tbPropName.TabIndex = 14;
            this.tbPropName.UseImageTooltip = false;
            // 
            // pnlPropertyRule
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.Controls.Add(this.toolStripConditions);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.lblSource);
            this.Controls.Add(this.cbSourceModel);
            this.Controls.Add(this.tbPropRuleExp);
            this.Controls.Add(this.lblExpression);
            this.Controls.Add(this.tbRuleName);
            this.Controls.Add(this.lblPropRule);
            this.Controls.Add(this.lblPropName);
            this.Controls.Add(this.tbPropName);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "pnlPropertyRule";
            this.Size = new System.Drawing.Size(400, 369);
            this.toolStripConditions.ResumeLayout(false);
            this.toolStripConditions.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        void RuleNameCommit(TextBox tb)
        {
            if (lockEvents)
                return;

            // The typed text is turned into a variable-style name before the duplicate check, and
            // that converted form is what the box ends up showing.
            var ass = RuleUtil.Variabilize(tb.Text);


            RuleItem existingRule = Main.Data.GetRuleByName(ass);
            // Compared by reference, so finding this same rule under its own name is not a
            // duplicate.
            if (existingRule != null && existingRule != thisRule)
            {
                UIUtil.ShowWarningDialog(this, string.Format(CommonStrings.DuplicatedRule, ass));
                // On a clash the box reverts to the rule's saved name; SetRuleName raises
                // lockEvents, so a commit fired by that assignment returns early.
                SetRuleName(thisRule.Name);
            }
            else
                SetRuleName(ass);
        }
    }
}

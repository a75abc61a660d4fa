/*
 * A WinForms panel that edits one property rule: its name, source model, property reference and
 * value expression. The host calls OnInit with the shared state first, then OnStartEditRule to
 * bind a rule, which is backed up and loaded into the controls. OnEndEditRule, OnBeforeSave and
 * OnLeavePage write the controls back through SaveRule, and OnRestoreEditRule copies the backup in
 * and reloads. The lockEvents flag keeps handlers quiet while code itself writes to the controls.
 * Picking a property reads the properties of the chosen model's Solid Edge document and shows a
 * selector dialog.
 */
using System;
using System.CodeDom;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.DesignConfigAddin.Panels.Interfaces;
using GardeFen.DesignConfigAddin.WizardPages.ucPageRules;
using GardeFen.Managers;
using SolidEdgeFramework;

namespace GardeFen.DesignConfigAddin.Panels
{
    public partial class pnlPropertyRule : UserControl, IRulePanel
    {
        /// <summary>
        /// Runs from OnInit and OnTranslatePage; besides the labels it also replaces
        /// lng_noProperties, whose {0} placeholder SelectProp later fills with the model name.
        /// </summary>
        private void Translate()
        {
            lblPropRule.Text = LanguageManager.LNG("pnlPropertyRule_lblPropRule", "Property Rule");
            lblSource.Text = LanguageManager.LNG("pnlPropertyRule_lblSource", "Source Model");
            lblPropName.Text = LanguageManager.LNG("pnlPropertyRule_lblPropName", "Property Name");
            lblExpression.Text = CommonStrings.Expression;
            tsLabelDesc.Text = LanguageManager.LNG("pnlPropertyRule_tsLabelDesc", "Select a property to expose");
            lng_noProperties = LanguageManager.LNG("pnlPropertyRule_noProperties", "No properties defined for model [{0}].");
        }

        /// <summary>
        /// Default message kept until Translate runs.
        /// </summary>
        string lng_noProperties = "No properties defined for model [{0}].";

        public pnlPropertyRule()
        {
            InitializeComponent();

            // On commit the typed name is normalized by RuleUtil.Variabilize and looked up among
            // all rules; a match that is a different rule object triggers a warning and reverts
            // the box to the rule's current name, otherwise the normalized name is written back.
            // The lockEvents test ignores any commit raised while SetRuleName is writing the box.
            UIUtil.TextBoxEditCommit(tbRuleName, tb =>
            {
                if (lockEvents) return;
                var name = RuleUtil.Variabilize(tb.Text);
                var rule = Main.Data.GetRuleByName(name);
                bool isDuplicated = rule != null && rule != thisRule;
                if (isDuplicated)
                {
                    UIUtil.ShowWarningDialog(this, string.Format(CommonStrings.DuplicatedRule, name));
                    SetRuleName(thisRule.Name);
                }
                else
                    SetRuleName(name);
            });

            tbPropName.ButtonClick += TbPropName_ButtonClick;
            cbSourceModel.SelectedIndexChanged += CbSourceModel_SelectedIndexChanged;
            // The property name can then change only through the selector dialog opened by the
            // box's button.
            tbPropName.ReadOnly = true;
        }

        /// <summary>
        /// Must run before any other callback, since almost every method reads Main.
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

        public void OnBeforeSave()
        {
            SaveRule();
        }

        public void OnLockPage(bool value)
        {

        }

        public void OnEnterPage(string options)
        {
        }

        /// <summary>
        /// Saves, removes the highlight set by HighLightSelectedModel and clears any search
        /// selection by passing a null text box.
        /// </summary>
        public void OnLeavePage()
        {
            SaveRule();
            Main.ClearHighlight();
            UIUtil.SelectInTextBox(null, ref _lastTextBoxFound, "");
        }

        public void OnHelp()
        {
            HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2011");
        }

        public void OnLicenseChange()
        {
        }

        public void OnNotifyPage(string eventName, object eventArg)
        {

        }

        /// <summary>
        /// The panel can be activated, saved, translated and can show help, but offers no search or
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
            // This clone lets OnRestoreEditRule undo the edits.
            _ruleBackup = rule.Clone();
            // The combo is filled before LoadRule so that SetModelRef can find and select the
            // rule's model in it.
            UIUtil.FillComboWithObjectList(cbSourceModel, Main.Data.SelectedModels(), "Name", false);
            LoadRule();
        }

        public void OnEndEditRule()
        {
            SaveRule();
        }

        /// <summary>
        /// The backup is copied into the same rule object, so anything else holding thisRule sees
        /// the restored values.
        /// </summary>
        public void OnRestoreEditRule()
        {
            thisRule.CopyFrom(_ruleBackup);
            LoadRule();
        }

        /// <summary>
        /// Maps each search hit to the text box holding that field; other targets are ignored.
        /// </summary>
        public void OnSelectText(RuleSearchItemFound found, string textSearch)
        {
            switch (found.eTarget)
            {
                case RuleSearchItemFound.E_RuleSearchTarget.Name: UIUtil.SelectInTextBox(tbRuleName, ref _lastTextBoxFound, textSearch); break;

                case RuleSearchItemFound.E_RuleSearchTarget.PropName: UIUtil.SelectInTextBox(tbPropName, ref _lastTextBoxFound, textSearch); break;
                case RuleSearchItemFound.E_RuleSearchTarget.SimpleExp: UIUtil.SelectInTextBox(tbPropRuleExp, ref _lastTextBoxFound, textSearch); break;
            }
        }

        /// <summary>
        /// Name, model, property and expression are loaded in turn, then UpdatePageUI sets which
        /// boxes are enabled for the loaded model.
        /// </summary>
        private void LoadRule()
        {
            if (thisRule == null) return;

            SetRuleName(thisRule.Name);
            SetModelRef(thisRule.ModelRef);
            SetPropRef(thisRule.PropRef);
            tbPropRuleExp.Text = thisRule.SimpleExp;

            UpdatePageUI();
        }

        private void SaveRule()
        {
            if (thisRule == null) return;

            // The old name comes from the rule as last saved, so a rename is detected
            // against the name its references currently use.
            string oldname = thisRule.Name;
            string newname = tbRuleName.Text;

            // References are rewritten only when the name changed and the old name is in use
            // elsewhere, with Main.Compiler.VariableRename as the callback for each replacement.
            if ((oldname.IsStringRenamed(newname)))
            {
                if (Main.Data.IsVariableInUse(oldname, out List<string> varList))
                {
                    DataModelExt.ReplaceVariableCallBackDelegate callatd = new DataModelExt.ReplaceVariableCallBackDelegate(Main.Compiler.VariableRename);
                    Main.Data.ReplaceVariable(oldname, newname, callatd);
                }
            }
            thisRule.Name = tbRuleName.Text;
            var model = UIUtil.GetComboSelectedValue<ModelInfo>(cbSourceModel);
            // Stored as the key from DataModelExt.ExtendedRefKey, which SetModelRef reads back
            // through GetModelByKey; null when no model is selected.
            thisRule.ModelRef = model != null ? DataModelExt.ExtendedRefKey(model) : null;

            // The Tag holds the property category, so Tag "Summary" with Text "Title" gives
            // PropRef "Summary/Title", while an empty Tag stores just "Title".
            if (!string.IsNullOrEmpty((string)tbPropName.Tag))
            {
                thisRule.PropRef = (string)tbPropName.Tag + "/" + tbPropName.Text;
            }
            else
            {
                thisRule.PropRef = tbPropName.Text;
            }
            thisRule.SimpleExp = tbPropRuleExp.Text;



            UpdatePageUI();
            // Asks the rules page to refresh so it shows the saved values.
            Main.SignalToRulesPage("REFRESH", "");
        }

        /// <summary>
        /// The finally block resets lockEvents even if setting the text throws, so later commits
        /// are not ignored for good.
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

        private void SetModelRef(string modelRef)
        {
            // A null or empty reference leaves the combo selection as it is.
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
        /// Reverses the format written by SaveRule: "Summary/Title" gives Text "Title" and Tag
        /// "Summary", and a value without a slash gives an empty Tag.
        /// </summary>
        private void SetPropRef(string propref)
        {


            try
            {
                lockEvents = true;

                if (string.IsNullOrEmpty(propref))
                {
                    tbPropName.Text = "";
                    tbPropName.Tag = ""; //catgory
                    return;
                }

                if (propref.Contains("/"))
                {
                    tbPropName.Text = propref.Split('/')[1];
                    tbPropName.Tag = propref.Split('/')[0]; //catgory
                }
                else
                {
                    tbPropName.Text = propref;
                    tbPropName.Tag = ""; //catgory
                }
            }
            finally
            {
                lockEvents = false;
            }
        }

        /// <summary>
        /// Highlighting failures are swallowed so that a model change never shows an error.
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
        /// Ignored while lockEvents is set; otherwise it re-enables the property box for the new
        /// selection and highlights the model.
        /// </summary>
        private void CbSourceModel_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (lockEvents) return;

                UpdatePageUI();
                HighLightSelectedModel();
            }
            catch (Exception)
            {
            }
        }

        private void TbPropName_ButtonClick(object sender, EventArgs e)
        {
            SelectProp(true);
        }

        /// <summary>
        /// ReadIntent chooses which property list is excluded. Drawing models are read by file name
        /// through Main.SEApp; other models are resolved to their document or occurrence from the
        /// model's base64 key.
        /// </summary>
        private void SelectProp(bool ReadIntent)
        {
            try
            {
                // With nothing selected it returns silently; a selection without a ModelInfo value
                // gets a warning instead.
                if (cbSourceModel.SelectedItem == null) return;

                var model = UIUtil.GetComboSelectedValue<ModelInfo>(cbSourceModel);

                if (model == null)
                {
                    UIUtil.ShowWarningDialog(this, CommonStrings.SelectModel);
                    return;
                }

                var excluded_props = ReadIntent ? Const.Def_ExcludedPropProperties_Read : Const.Def_ExcludedPropProperties_Write;
                List<PropertyItem> props = null;

                if (model.IsDrawingModel())
                {
                    string filename = model.File;
                    props = SolidEdgeUtil.GetProperties(Main.SEApp, filename, Const.Def_ExcludedPropCategories, excluded_props);
                }
                else
                {
                    var doc = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);
                    props = SolidEdgeUtil.GetProperties(doc, Const.Def_ExcludedPropCategories, excluded_props);
                }

                if (props == null || props.Count == 0)
                {
                    UIUtil.ShowWarningDialog(this, string.Format(lng_noProperties, model.Name));
                    return;
                }

                string selected = tbPropName.Text;
                string selected_category = (string)tbPropName.Tag;
                // The preselection is prefixed with its category except for the custom category,
                // compared case-insensitively: Tag "Summary", Text "Title" preselects
                // "Summary/Title", while Tag "Custom" preselects just "Title".
                if (!string.IsNullOrEmpty(selected_category) && selected_category.ToLower() != "custom")
                {
                    selected = selected_category + "/" + selected;
                }

                var selectedProperties = new List<PropertyItem>();

                DialogResult r = FormPropertySelector.ShowPropertySelector(tbPropName, Main?.Settings.UserSettings, model.Name, false, props, selected, ref selectedProperties);
                // Only the first chosen property is used, and the box keeps its value if the
                // dialog is cancelled or nothing is chosen.
                if (r == DialogResult.OK && selectedProperties.Any())
                {
                    var p = selectedProperties.FirstOrDefault();
                    tbPropName.Text = p.Name;
                    tbPropName.Tag = p.Category;
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// onlyStandard is true when the licence is standard or higher; the property box also needs
        /// a selected model, so both boxes stay disabled below that licence.
        /// </summary>
        private void UpdatePageUI()
        {
            bool onlyStandard = Main.LicenseGreaterOrEqualTo(AILicenseManager.ELicenseType.standard);
            tbPropName.Enabled = cbSourceModel.SelectedIndex >= 0 & onlyStandard;
            tbPropRuleExp.Enabled = onlyStandard;
        }

        private void TbPropRuleExp_ButtonClick(object sender, EventArgs e)
        {
            // The page UI is refreshed only when EditExpression returns true.
            if (!Main.EditExpression((Control)sender, null, "string", "Property value"))
                return;

            UpdatePageUI();
        }

        private void ButtonHelp_Click(object sender, EventArgs e)
        {
            OnHelp();
        }
    }
}

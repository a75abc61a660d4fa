/*
 * Edits one rule that is a named expression with a result data type. OnStartEditRule stores the
 * rule and a cloned backup, and LoadRule copies the rule's name, expression and data type into the
 * controls. Edits reach the rule in two ways: a data-type change is written to it at once, while
 * the name and expression are written only by SaveRule. SaveRule runs on OnBeforeSave, OnLeavePage
 * and OnEndEditRule. The lockEvents flag, set by SetRuleName, keeps the name-commit and combo
 * handlers from reacting to text or selections the code sets itself.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.WizardPages;
using GardeFen.Managers;
using GardeFen.DesignConfigAddin.Panels.Interfaces;
using GardeFen.DesignConfigAddin.Properties;

namespace GardeFen.DesignConfigAddin.Panels
{
    /// <summary>
    /// User Control for Simple Expression Rule
    /// </summary>
    public partial class pnlExpressionRule : UserControl, IRulePanel
    {
        #region Constructors
        public pnlExpressionRule()
        {
            InitializeComponent();

            // The combo is filled before its handler is attached, so filling it cannot write a
            // data type to a rule.
            UIUtil.FillComboWithEnum(cbResultType, typeof(InputField.EFieldDataType), false, true, true);
            cbResultType.SelectedIndexChanged += CbResultType_SelectedIndexChanged;

            // On commit the typed text is turned into a variable name with RuleUtil.Variabilize.
            // If a different rule already has that name, a warning is shown and the box is reset
            // to thisRule.Name. Because thisRule.Name changes only in SaveRule, the reset goes
            // back to the last saved name.
            UIUtil.TextBoxEditCommit(tbRuleName, new Action<TextBox>(tb =>
            {
                // This is true while SetRuleName is writing the box, so the code's own text
                // changes are not checked again.
                if (lockEvents) return;
                string name = RuleUtil.Variabilize(tb.Text);
                RuleItem ruleExist = Main.Data.GetRuleByName(name);
                if (ruleExist != null && ruleExist != thisRule)
                {
                    UIUtil.ShowWarningDialog(this, string.Format(CommonStrings.DuplicatedRule, name));
                    SetRuleName(thisRule.Name);  // restore previous name
                }
                else
                    SetRuleName(name);
            }));
        }
        #endregion

        private void Translate()
        {
            toolTip1.SetToolTip(btnHelp, CommonStrings.Help);
            lblSimpleRule.Text = LanguageManager.LNG("pnlExpressionRule_lblSimpleRule", "Simple Expression Rule");
            tsLabelDesc.Text = LanguageManager.LNG("pnlExpressionRule_tsLabelDesc", "Select a generic expression to expose");
            lblVarType.Text = LanguageManager.LNG("pnlExpressionRule_lblVarType", "Variable Type");
            lblExpression.Text = CommonStrings.Expression;
        }

        #region Events from IRulePanel to implement
        public void OnInit(MyEdgeBarControl state)
        {
            Main = state;
            // Translate replaces the texts set in the designer with localized ones, so it must run
            // after InitializeComponent.
            Translate();
            UIUtil.ThemeControlFix(this);
            UIUtil.MakeToolTipOwnerDraw(toolTip1);
        }

        public void OnTranslatePage()
        {
            Translate();
        }

        public void OnThemeChange()
        {
        }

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
            SaveRule();
            UIUtil.SelectInTextBox(null, ref _lastTextBoxFound, "");    // clear highlight controls
        }

        public void OnReloadPage()
        {
        }

        public void OnSearchNext(string text)
        {
        }

        public void OnHelp()
        {
            HelpManager.ShowHelp(this, @"Help\sedc_help.chm", "2013");
        }

        public void OnLicenseChange()
        {
        }

        public void OnNotifyPage(string eventName, object eventArg)
        {
        }

        public void OnPageInfo(ref PageInfo info)
        {
            // The page can be saved, translated and opened for help, but it cannot be searched or
            // reloaded.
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
            // The backup has two uses: OnRestoreEditRule restores from it, and SaveRule uses its
            // name to detect a rename.
            _ruleBackup = rule.Clone();
            LoadRule();
        }

        public void OnEndEditRule()
        {
            SaveRule();
        }

        public void OnRestoreEditRule()
        {
            // SaveRule replaces the backup on each save, so a restore returns the rule to its last
            // saved state, not to its state when editing began.
            thisRule.CopyFrom(_ruleBackup);
            LoadRule();
        }

        public List<string> CheckRule()
        {
            // This panel does no validation, so the list of problems it returns is always empty.
            return new List<string>();
        }

        /// <summary>
        /// Select and scroll to the first visible instance found of <paramref name="textSearch"/> if exist in <paramref name="found"/>
        /// </summary>
        public void OnSelectText(ucPageRules.RuleSearchItemFound found, string textSearch)
        {
            // Search targets other than the name and the expression are ignored.
            switch (found.eTarget)
            {
                case ucPageRules.RuleSearchItemFound.E_RuleSearchTarget.Name:
                    UIUtil.SelectInTextBox(tbRuleName, ref _lastTextBoxFound, textSearch);
                    break;
                case ucPageRules.RuleSearchItemFound.E_RuleSearchTarget.SimpleExp:
                    UIUtil.SelectInTextBox(tbSimpleRuleExp.TextBox, ref _lastTextBoxFound, textSearch);
                    break;
            }
        }
        #endregion

        #region Support methods
        /// <summary>
        /// Copy all controls from current VisibleRule
        /// </summary>
        private void LoadRule()
        {
            if (thisRule== null) return;

            SetRuleName(thisRule.Name);
            tbSimpleRuleExp.Text = thisRule.SimpleExp;
            UIUtil.SelectComboValue<Enum>(cbResultType, thisRule.DataType);
        }

        /// <summary>
        /// Copy all controls to current Rule and refresh RuleList
        /// </summary>
        private void SaveRule()
        {
            if (thisRule== null) return;

            // if Rule name is renamed, collect all the interested members to rename
            string oldName = _ruleBackup?.Name;
            string newName = tbRuleName.Text;
            if (SafeUtil.IsStringRenamed(oldName, newName))
            {
                if (Main.Data.IsVariableInUse(oldName, out var _))
                {
                    DataModelExt.ReplaceVariableCallBackDelegate callBack = Main.Compiler.VariableRename;
                    Main.Data.ReplaceVariable(oldName, newName, callBack);
                }
            }
            // DataType is not copied here because CbResultType_SelectedIndexChanged has already
            // written it to the rule.
            thisRule.Name = tbRuleName.Text;
            thisRule.SimpleExp = tbSimpleRuleExp.Text;
            // The backup is refreshed so that the next save compares against this name. Without
            // this, a later save would try to rename the old name a second time.
            _ruleBackup = thisRule.Clone();

            Main.SignalToRulesPage("REFRESH", "");
        }

        /// <summary>
        /// Set <paramref name="ruleName"/> in the rule name box without raising the edit events.
        /// </summary>
        /// <param name="ruleName">name of rule to set</param>
        private void SetRuleName(string ruleName)
        {
            // The finally block clears lockEvents even if setting the text throws, so the edit
            // handlers are not left disabled.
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

        private void CbResultType_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (lockEvents) return;
            if (thisRule != null)
            {
                var cb = (ComboBox)sender;
                // SelectedIndex is -1 when nothing is selected, and in that case the rule's data
                // type is left as it is.
                if (cb.SelectedIndex >= 0)
                {
                    var enumRet = UIUtil.GetComboSelectedEnum(cb);
                    if (enumRet != null) thisRule.DataType = (InputField.EFieldDataType)enumRet;
                }
            }
        }

        private void TbSimpleRuleExp_ButtonClick(object sender, EventArgs e)
        {
            // show text editor
            Main.EditExpression((Control)sender, null, null, null, false);
        }

        private void ButtonHelp_Click(object sender, EventArgs e)
        {
            OnHelp();
        }
        #endregion
    }
}

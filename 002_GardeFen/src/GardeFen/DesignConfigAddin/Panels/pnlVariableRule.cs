/*
 * Edits one "Value by Variable" rule in a WinForms task panel. The rule has a name, a source model
 * taken from the selected models, a driven variable read from that model, and an expression. The
 * host calls OnInit first to store the MyEdgeBarControl, then OnStartEditRule, which clones the
 * rule for OnRestoreEditRule, fills the model combo and loads the rule into the controls. Edits
 * stay in the controls until SaveRule writes them back, on leaving the page, before saving and at
 * the end of editing. The lockEvents flag stops programmatic name changes from re-entering the
 * name-commit handler.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Panels.Interfaces;
using GardeFen.Managers;
using static GardeFen.DesignConfigAddin.WizardPages.ucPageRules;
using GardeFen.DesignConfigAddin.Forms;

namespace GardeFen.DesignConfigAddin.Panels
{
  /// <summary>
  /// This User Control is hosted in the Main Window. 
  /// Task panel to edit a Rule of type 'Value by Variable'
  /// </summary>
  public class pnlVariableRule : System.Windows.Forms.UserControl, IRulePanel
  {
    #region Fields

    /// <summary>
    /// Host state set by OnInit; every other handler dereferences it, so OnInit must run before
    /// them.
    /// </summary>
    MyEdgeBarControl Main;
    RuleItem thisRule;
    /// <summary>
    /// Snapshot taken when editing starts, copied back into the live rule by OnRestoreEditRule.
    /// </summary>
    RuleItem _ruleBackup;
    /// <summary>
    /// True only while SetRuleName writes the text box, so the commit handler ignores that write.
    /// </summary>
    bool lockEvents;
    /// <summary>
    /// Passed by ref to UIUtil.SelectInTextBox so the search keeps its state between calls.
    /// </summary>
    TextBox _lastTextBoxFound;

    /// <summary>
    /// Default texts, replaced by Translate; {0} takes the model name when SelectVar formats them.
    /// </summary>
    string lng_noDrivedVariables = "No drived variable(s) defined for model [{0}].";
    string lng_selVar = "Select variable from: [{0}]";

    private System.ComponentModel.IContainer components = null;
    private Label lblDriven;
    private Label lblVarRule;
    private TextBox tbRuleName;
    private Label lblExpression;
    private ComboBox cbSourceModel;
    private Label lblSource;
    private ToolTip toolTip1;
    private Label btnHelp;
    private ToolStrip toolStripConditions;
    private ToolStripLabel toolStripLabel1;
    private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbVarRuleExp;
    private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbDrivenVar;

    #endregion

    #region Constructors
    public pnlVariableRule()
    {
      // This call is required by the Windows.Forms Designer.
      InitializeComponent();

      // Register events
      UIUtil.TextBoxEditCommit(this.tbRuleName, TbRuleName_EditCommit);

      // The driven variable is read-only, so it changes only through the selector or by being
      // cleared on a model change.
      tbDrivenVar.ButtonClick += TbDrivenVar_ButtonClick;
      this.cbSourceModel.SelectedIndexChanged += CbSourceModel_SelectedIndexChanged;
      tbDrivenVar.ReadOnly = true;
    }

    #endregion

    #region Public properties and methods

    // Init the user control
    public void OnInit(MyEdgeBarControl state)
    {
      this.Main = state;

      this.Translate();
      UIUtil.ThemeControlFix(this);
      UIUtil.MakeToolTipOwnerDraw(toolStripConditions);
      UIUtil.MakeToolTipOwnerDraw(toolTip1);
    }
    public void OnTranslatePage() { this.Translate(); }
    public void OnThemeChange() { ; }
    public void OnBeforeSave() { SaveRule(); }
    public void OnClearPage() { ; }
    public void OnLockPage(bool value) { ; }
    public void OnEnterPage(string options) { ; }
    public void OnLeavePage()
    {
      // Saves before clearing, so nothing typed is lost, then removes any highlight left by model
      // or variable selection.
      SaveRule();
      Main.ClearHighlight();
    }
    public void OnReloadPage() { ; }
    public void OnSearchNext(string text) { ; }
    public void OnHelp() { HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2012"); }
    public void OnLicenseChange() { ; }
    public void OnNotifyPage(string eventName, object eventArg) { ; }

    // Reports information about the Rules tab
    public void OnPageInfo(ref GardeFen.Managers.PageInfo info)
    {
      info.CanActivate = true;
      info.CanSave = true;
      info.CanSearch = false;
      info.CanTranslate = true;
      info.CanReload = false;
      info.CanHelp = true;
      info.PageDesc = "";
    }

    // Edits the properties of a Rule
    public void OnStartEditRule(RuleItem rule)
    {
      this.thisRule = rule;
      // The clone serves OnRestoreEditRule.
      _ruleBackup = rule.Clone() as RuleItem;

      // Fill the model combo
      UIUtil.FillComboWithObjectList(cbSourceModel, Main.Data.SelectedModels(), "Name", false);

      LoadRule();
    }

    public void OnEndEditRule() { SaveRule(); }

    public void OnRestoreEditRule()
    {
      // Copies values into the same instance rather than replacing it, so anything else holding
      // thisRule sees the restored values.
      thisRule.CopyFrom(_ruleBackup);
      LoadRule();
    }

    public List<string> CheckRule()
    {
      // Reports no problems: the list is always empty.
      return new List<string>();
    }

    public void OnSelectText(RuleSearchItemFound found, string textSearch)
    {
      switch (found.eTarget)
      {
        // Only matches in the rule name are selected; other targets fall through and do nothing.
        case RuleSearchItemFound.E_RuleSearchTarget.Name: { UIUtil.SelectInTextBox(tbRuleName, ref _lastTextBoxFound, textSearch); } break;
      }
    }

    #endregion

    #region Private methods & properties

    void TbRuleName_EditCommit(TextBox tb)
    {
      if (lockEvents) return;

      // The duplicate check uses the normalized name, so two raw spellings that normalize alike
      // collide.
      string ruleName = RuleUtil.Variabilize(tb.Text);
      RuleItem existingRule = Main.Data.GetRuleByName(ruleName);
      // Compares references through object so the rule being edited is not counted as its own
      // duplicate.
      if (existingRule != null && (object)existingRule != (object)thisRule)
      {
        UIUtil.ShowWarningDialog(this, string.Format(CommonStrings.DuplicatedRule, ruleName));
        // Rejected names revert the box to the stored name, leaving the rule unchanged.
        SetRuleName(thisRule.Name);
      }
      else
      {
        SetRuleName(ruleName);
      }
    }

    void LoadRule()
    {
      if (thisRule == null) return;

      SetRuleName(thisRule.Name);
      SetModelRef(thisRule.ModelRef);
      // Must follow SetModelRef: selecting the model raises SelectedIndexChanged, which clears
      // this box because lockEvents is false there.
      tbDrivenVar.Text = thisRule.VarRef;
      tbVarRuleExp.Text = thisRule.SimpleExp;

      UpdatePageUI();
    }

    void SaveRule()
    {
      if (thisRule == null) return;

      // The old name is the rule's name as last saved, the name its references currently use.
      string prevRuleName = thisRule.Name;
      string nextRuleName = tbRuleName.Text;
      // Reads the old name before thisRule.Name is overwritten below; references are rewritten
      // only when the name really changed and is in use.
      if (SafeUtil.IsStringRenamed(prevRuleName, nextRuleName))
      {
        List<string> refactorName;
        if (Main.Data.IsVariableInUse(prevRuleName, out refactorName))
        {
          Main.Data.ReplaceVariable(prevRuleName, nextRuleName, Main.Compiler.VariableRename);
        }
      }
      thisRule.Name = tbRuleName.Text;

      ModelInfo m = UIUtil.GetComboSelectedValue<ModelInfo>(cbSourceModel);
      // With no model selected the reference is stored as null.
      thisRule.ModelRef = m != null ? m.Refkey : null;
      thisRule.VarRef = tbDrivenVar.Text;
      thisRule.SimpleExp = tbVarRuleExp.Text;

      UpdatePageUI();
      // Tells the rules page to refresh so the list shows the saved values.
      Main.SignalToRulesPage("REFRESH", "");
    }

    void SetRuleName(string ruleName)
    {
      try
      {
        // The finally block resets the flag even if setting Text throws, so later commits are not
        // ignored forever.
        lockEvents = true;
        tbRuleName.Text = ruleName;
      }
      finally { lockEvents = false; }
    }

    void SetModelRef(string modelRef)
    {
      // A null or empty reference leaves the combo on whatever it showed before. The lookup below
      // reads thisRule.ModelRef, which LoadRule passes in as modelRef.
      if (String.IsNullOrEmpty(modelRef)) return;

      try
      {
        ModelInfo mi = Main.Data.GetModelByKey(thisRule.ModelRef);
        UIUtil.SelectComboValue(cbSourceModel, mi);
      }
      finally { }
    }

    void HighLightSelectedModel()
    {
      try
      {
        ModelInfo m = UIUtil.GetComboSelectedValue<ModelInfo>(cbSourceModel);
        Main.Highlight(m, true);
      }
      catch (Exception) { }
    }

    void CbSourceModel_SelectedIndexChanged(object sender, EventArgs e)
    {
      try
      {
        if (lockEvents) return;
        // A variable from the old model cannot apply to the new one, so it is cleared before the
        // new model is highlighted.
        tbDrivenVar.Text = null;
        UpdatePageUI();
        HighLightSelectedModel();
      }
      catch (Exception) { ; }
    }

    private void TbDrivenVar_ButtonClick(object sender, EventArgs e) { SelectVar(); }

    /// <summary>
    /// Needs a selected model. The model's document is resolved from Main.KeyContext and its
    /// Refkey, and its variables of both kinds are listed.
    /// </summary>
    void SelectVar()
    {
      try
      {
        ModelInfo m = UIUtil.GetComboSelectedValue<ModelInfo>(cbSourceModel);
        if (m == null)
        {
          UIUtil.ShowWarningDialog(this, CommonStrings.SelectModel);
          return;
        }

        object sedcDoc = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, m.Refkey, m.Name);
        List<VariableItem> drivenList = SolidEdgeUtil.GetVariables(sedcDoc, SolidEdgeUtil.E_VarSelectorType.Both);
        if (drivenList == null || drivenList.Count == 0)
        {
          UIUtil.ShowWarningDialog(this, string.Format(lng_noDrivedVariables, m.Name));
          return;
        }

        var varName = tbDrivenVar.Text;

        var _VarSelecteForHighlight = new Action<VariableItem, VariableItem>(_VarSelected);
        var selVars = new List<VariableItem>(); ;
        // The current name is preselected, and _VarSelected is called as the user browses, so each
        // candidate is highlighted live.
        var dlgRes = FormVariableSelector.ShowVariableSelector(this.Main.Window, Main.Settings?.UserSettings, string.Format(this.lng_selVar, m.Name),
                                                    false, true, FormVariableSelector.E_VarFilterType.Both, true,
                                                    drivenList, varName, _VarSelecteForHighlight, ref selVars);

        if (dlgRes == DialogResult.OK && selVars.Any())
        {
          var driverVar = selVars.FirstOrDefault();
          // Only the first chosen variable is used; system variables are stored by SystemName
          // instead of Name.
          tbDrivenVar.Text = driverVar.IsSystem ? driverVar.SystemName : driverVar.Name;
        }
      }
      catch (Exception ex)
      {
        UIUtil.ShowExceptionDialog(this, ex);
      }
      finally
      {
        // Runs after OK, cancel or error, replacing any variable highlight with the whole model.
        HighLightSelectedModel();
      }
    }

    /// <summary>
    /// Called by the selector with the previous and current variable. With no current variable it
    /// passes a null object to Main.Highlight. Exceptions are swallowed so browsing is never
    /// interrupted.
    /// </summary>
    void _VarSelected(VariableItem previousVar, VariableItem currentVar)
    {
      try
      {
        object draggableObj = null;
        ModelInfo m = UIUtil.GetComboSelectedValue<ModelInfo>(cbSourceModel);
        if (currentVar != null)
        {
          object sedcDoc = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, m.Refkey, m.Name);
          draggableObj = SolidEdgeUtil.GetVarOrDimObject(sedcDoc, currentVar);
        }
        Main.Highlight(m, draggableObj);
      }
      catch (Exception) { ; }
    }

    void UpdatePageUI()
    {
      // Below the standard license both editors are disabled. The driven variable also needs a
      // model, so SelectedIndex -1 disables it at any license.
      bool enableAll = this.Main.LicenseGreaterOrEqualTo(AILicenseManager.ELicenseType.standard);
      tbDrivenVar.Enabled = cbSourceModel.SelectedIndex >= 0 && enableAll;
      tbVarRuleExp.Enabled = enableAll;
    }

    private void TbVarRuleExp_ButtonClick(object sender, EventArgs e)
    {
      // Edits the sender's text as a "double" expression; the UI is refreshed only if the editor
      // reports a change.
      bool hasChanged = Main.EditExpression((Control)sender, null, "double", "Variable value", false);
      if (!hasChanged) return;
      UpdatePageUI();
    }

    /// <summary>
    /// Also replaces the two format strings used by SelectVar, so messages follow the current
    /// language.
    /// </summary>
    private void Translate()
    {
      this.lblVarRule.Text = LanguageManager.LNG("pnlVariableRule_lblVarRule", "Variable Rule");
      this.toolTip1.SetToolTip(btnHelp, CommonStrings.Help);

      this.lblSource.Text = LanguageManager.LNG("pnlVariableRule_lblSource", "Source Model");
      this.lblDriven.Text = LanguageManager.LNG("pnlVariableRule_lblDriven", "Driven Variable");
      this.lblExpression.Text = CommonStrings.Expression;

      lng_noDrivedVariables = LanguageManager.LNG("pnlVariableRule_noDrivedVariables", "No drived variable(s) defined for model [{0}].");
      lng_selVar = LanguageManager.LNG("pnlVariableRule_selVar", "Select variable from: [{0}]");

      this.toolStripLabel1.Text = LanguageManager.LNG("pnlVariableRule_selVarLabel", "Select a driven variable to expose");
    }

    private void ButtonHelp_Click(object sender, EventArgs e) { OnHelp(); }

    #endregion

    #region Component Designer generated code

    /// <summary>
    /// components owns toolTip1, so disposing it releases the tooltip too.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// tbDrivenVar starts disabled here, and UpdatePageUI enables it once a model is selected.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      this.lblDriven = new Label();
      this.lblVarRule = new Label();
      this.tbRuleName = new TextBox();
      this.lblExpression = new Label();
      this.cbSourceModel = new ComboBox();
      this.lblSource = new Label();
      this.toolTip1 = new ToolTip(this.components);
      this.btnHelp = new Label();
      this.toolStripConditions = new ToolStrip();
      this.toolStripLabel1 = new ToolStripLabel();
      this.tbVarRuleExp = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
      this.tbDrivenVar = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
      this.toolStripConditions.SuspendLayout();
      this.SuspendLayout();
      // 
      // lblDriven
      // 
      this.lblDriven.Location = new Point(0, 113);
      this.lblDriven.Margin = new Padding(4, 0, 4, 0);
      this.lblDriven.Name = "lblDriven";
      this.lblDriven.Size = new Size(112, 28);
      this.lblDriven.TabIndex = 1;
      this.lblDriven.Text = "Driven Variable";
      this.lblDriven.TextAlign = ContentAlignment.MiddleRight;
      // 
      // lblVarRule
      // 
      this.lblVarRule.Location = new Point(4, 7);
      this.lblVarRule.Margin = new Padding(4, 0, 4, 0);
      this.lblVarRule.Name = "lblVarRule";
      this.lblVarRule.Size = new Size(168, 23);
      this.lblVarRule.TabIndex = 2;
      this.lblVarRule.Text = "Variable Rule";
      this.lblVarRule.TextAlign = ContentAlignment.MiddleRight;
      // 
      // tbRuleName
      // 
      this.tbRuleName.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      this.tbRuleName.Location = new Point(180, 6);
      this.tbRuleName.Margin = new Padding(4);
      this.tbRuleName.Name = "tbRuleName";
      this.tbRuleName.Size = new Size(185, 22);
      this.tbRuleName.TabIndex = 3;
      // 
      // lblExpression
      // 
      this.lblExpression.Location = new Point(0, 149);
      this.lblExpression.Margin = new Padding(4, 0, 4, 0);
      this.lblExpression.Name = "lblExpression";
      this.lblExpression.Size = new Size(112, 21);
      this.lblExpression.TabIndex = 4;
      this.lblExpression.Text = "Expression";
      this.lblExpression.TextAlign = ContentAlignment.MiddleRight;
      // 
      // cbSourceModel
      // 
      this.cbSourceModel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      this.cbSourceModel.DropDownStyle = ComboBoxStyle.DropDownList;
      this.cbSourceModel.FlatStyle = FlatStyle.System;
      this.cbSourceModel.FormattingEnabled = true;
      this.cbSourceModel.Location = new Point(117, 82);
      this.cbSourceModel.Margin = new Padding(4);
      this.cbSourceModel.Name = "cbSourceModel";
      this.cbSourceModel.Size = new Size(277, 24);
      this.cbSourceModel.TabIndex = 11;
      // 
      // lblSource
      // 
      this.lblSource.Location = new Point(0, 80);
      this.lblSource.Margin = new Padding(4, 0, 4, 0);
      this.lblSource.Name = "lblSource";
      this.lblSource.Size = new Size(112, 28);
      this.lblSource.TabIndex = 12;
      this.lblSource.Text = "Source Model";
      this.lblSource.TextAlign = ContentAlignment.MiddleRight;
      // 
      // btnHelp
      // 
      this.btnHelp.Anchor = AnchorStyles.Top | AnchorStyles.Right;
      this.btnHelp.BackColor = Color.Transparent;
      this.btnHelp.Cursor = Cursors.Help;
      this.btnHelp.FlatStyle = FlatStyle.Flat;
      this.btnHelp.Image = GardeFen.DesignConfigAddin.Properties.Resources.about;
      this.btnHelp.Location = new Point(367, 4);
      this.btnHelp.Margin = new Padding(0);
      this.btnHelp.Name = "btnHelp";
      this.btnHelp.Size = new Size(29, 27);
      this.btnHelp.TabIndex = 99;
      this.toolTip1.SetToolTip(this.btnHelp, "Expose a SolidEdge driven variable from specific model as a named rule that will be evaluated whenever the rule value is used in other formulas");
      this.btnHelp.Click += new EventHandler(this.ButtonHelp_Click);
      // 
      // toolStripConditions
      // 
      this.toolStripConditions.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      this.toolStripConditions.AutoSize = false;
      this.toolStripConditions.BackColor = SystemColors.Control;
      this.toolStripConditions.Dock = DockStyle.None;
      this.toolStripConditions.GripStyle = ToolStripGripStyle.Hidden;
      this.toolStripConditions.ImageScalingSize = new Size(20, 20);
      this.toolStripConditions.Items.AddRange(new ToolStripItem[] { this.toolStripLabel1 });
      this.toolStripConditions.Location = new Point(1, 39);
      this.toolStripConditions.Name = "toolStripConditions";
      this.toolStripConditions.Padding = new Padding(0);
      this.toolStripConditions.RightToLeft = RightToLeft.No;
      this.toolStripConditions.Size = new Size(399, 31);
      this.toolStripConditions.TabIndex = 100;
      // 
      // toolStripLabel1
      // 
      this.toolStripLabel1.Name = "toolStripLabel1";
      this.toolStripLabel1.Size = new Size(232, 28);
      this.toolStripLabel1.Text = "Select a driven variable to expose";
      // 
      // tbVarRuleExp
      // 
      this.tbVarRuleExp.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      this.tbVarRuleExp.ButtonEnabled = true;
      this.tbVarRuleExp.ButtonImage = GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
      this.tbVarRuleExp.ButtonTooltip = "";
      this.tbVarRuleExp.ButtonVisible = true;
      this.tbVarRuleExp.Location = new Point(117, 148);
      this.tbVarRuleExp.Margin = new Padding(4);
      this.tbVarRuleExp.Name = "tbVarRuleExp";
      this.tbVarRuleExp.Size = new Size(277, 22);
      this.tbVarRuleExp.TabIndex = 5;
      this.tbVarRuleExp.UseImageTooltip = false;
      this.tbVarRuleExp.ButtonClick += this.TbVarRuleExp_ButtonClick;
      // 
      // tbDrivenVar
      // 
      this.tbDrivenVar.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      this.tbDrivenVar.ButtonEnabled = true;
      this.tbDrivenVar.ButtonImage = GardeFen.DesignConfigAddin.Properties.Resources.Var_Table_16;
      this.tbDrivenVar.ButtonTooltip = "";
      this.tbDrivenVar.ButtonVisible = true;
      this.tbDrivenVar.Enabled = false;
      this.tbDrivenVar.Location = new Point(117, 116);
      this.tbDrivenVar.Margin = new Padding(4);
      this.tbDrivenVar.Name = "tbDrivenVar";
      this.tbDrivenVar.ReadOnly = true;
      this.tbDrivenVar.Size = new Size(277, 22);
      this.tbDrivenVar.TabIndex = 0;
      this.tbDrivenVar.UseImageTooltip = false;
      // 
      // pnlVariableRule
      // 
      this.AutoScaleDimensions = new SizeF(8F, 16F);
      this.AutoScaleMode = AutoScaleMode.Font;
      this.BackColor = SystemColors.Window;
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
      this.Margin = new Padding(4);
      this.Name = "pnlVariableRule";
      this.Size = new Size(400, 369);
      this.toolStripConditions.ResumeLayout(false);
      this.toolStripConditions.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion
  }
}

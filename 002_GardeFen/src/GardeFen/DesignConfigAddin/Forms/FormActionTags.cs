/*
 * Shows a modal dialog for editing the extended properties of one model action and writes accepted
 * values back to that action. EditModelActionProperties builds the form and calls Initialize,
 * which copies the action's fields into the controls and adjusts them by action type and license
 * level. It then restores the saved window placement and shows the dialog. Only on OK are the
 * control values copied back into the action, and the placement is saved. UpdateUI keeps control
 * visibility and enabled state in step with the Suppressed, Run Condition and Override check
 * boxes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Models;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Forms
{
	public partial class FormActionTags : Form
	{
        /// <summary>
        /// Host control, set by Initialize; the expression-button handlers call its EditExpression,
        /// so Initialize must run before the dialog is shown.
        /// </summary>
        private MyEdgeBarControl _main;
		#region Fields
		/// <summary>
		/// English default passed to LanguageManager.LNG as the fallback; Translate replaces it
		/// with the localized text that the expression editors receive.
		/// </summary>
		private string lng_compiler_selected_model = "Selected model for rule action";

		private ModelInfo _model;
		private ModelAction _action;
		private IRuleAction _ruleaction;

		/// <summary>
		/// Hides the Form member so the designer code and Dispose work with this form's own
		/// container.
		/// </summary>
		new private IContainer components = null;
		private TextBox textBoxName;
		private CheckBox cbSuppressed;
		private Panel panel1;
		private Button btnCancel;
		private Button btnOk;
		private TextBox textBoxModel;
		private Label lblAppliedTo;
		private GroupBox gbAction;
		private TextBoxWithButton tbExpression;
		private Label lblRuleExp;
		private Label lblModelRef;
		private TextBox tbModelReference;
		private CheckedListBoxDisabledItems clbTags;
		private Label lblExtraParams;
		private TextBoxWithButton tbRunCondition;
		private CheckBox cbRunCondition;
		private Label lblActionName;
		private CheckBox cbDeferred;
		private CheckBox cbErrorProtected;
		private CheckBox cbModelOverride;
		private TextBoxWithButton tbModelOverride;
		#endregion

		#region "Languige"
		private void Translate()
		{
			btnOk.Text = CommonStrings.OK;
			btnCancel.Text = CommonStrings.Cancel;

			// Passes the current field value as the fallback, so the default text stays if no
			// translation is found.
			lng_compiler_selected_model = LanguageManager.LNG("compiler_selected_model", lng_compiler_selected_model);

			Text = LanguageManager.LNG("formActionTags_text", "Action Properties");
			lblActionName.Text = LanguageManager.LNG("formActionTags_lblActionName", "Action name");
			lblAppliedTo.Text = LanguageManager.LNG("formActionTags_lblAppliedTo", "Applied to model");
			cbRunCondition.Text = LanguageManager.LNG("formActionTags_cbRunCondition", "Run Condition");
			gbAction.Text = LanguageManager.LNG("formActionTags_gbAction", "Action Parameters");
			cbSuppressed.Text = LanguageManager.LNG("formActionTags_cbSuppressed", "Suppressed");
			cbDeferred.Text = LanguageManager.LNG("formActionTags_cbDeferred", "Deferred Execution");
			lblModelRef.Text = LanguageManager.LNG("formActionTags_lblModelRef", "Model reference");
			lblRuleExp.Text = LanguageManager.LNG("formActionTags_lblRuleExp", "Rule expression");
			lblExtraParams.Text = LanguageManager.LNG("formActionTags_lblExtraParams", "Extra parameters");
			cbErrorProtected.Text = LanguageManager.LNG("formActionTags_cbErrorProtected", "Error Protected");
			cbModelOverride.Text = LanguageManager.LNG("formActionTags_chkModelOverride", "Override");
		}
		#endregion

		#region Initialize
		/// <summary>
		/// Order matters here: Translate runs first, and the title it sets is then replaced below
		/// with the action's short name.
		/// </summary>
		public void Initialize(MyEdgeBarControl main, ModelInfo model, ModelAction action)
		{
			_main = main;
			_model = model;
			_action = action;
			Translate();

			UIUtil.ThemeControlFix(this);
			if (GraphicUtil.IsHighDPI(this))
			{   // Fix the bad font scale
				UIUtil.ChangeFontSize(this, 1F);
			}

			// May be null for an unknown action type; the branches below treat null as a plain
			// action whose expression is edited as text.
			_ruleaction = main.Actions.Get(action.Type);
			Bitmap bmp = (Bitmap)main.ImageList.Images[ActionInfoUtil.GetActionIconKey(main.ImageList, main.Actions, action.Type, false)];
			Icon = Icon.FromHandle(bmp.GetHicon());

			this.Text = ActionInfoUtil.GetActionShortName(main.Actions, action.Type) + " Extended action properties";
			textBoxName.Text = ActionInfoUtil.GetActionMenuName(main.Actions, action.Type);
			textBoxModel.Text = model.Name + " (" + model.ShortFileName() + ")";
			cbSuppressed.Checked = action.Suppressed;
			cbDeferred.Checked = action.Deferred;
			cbRunCondition.Checked = action.Conditioned;
			tbRunCondition.Text = action.RunCondition;
			// Shows the user entity in parentheses only when it is set and differs from the
			// reference, for example RefEntity "Part1" and UserEntity "Alias" give "Part1
			// (Alias)"; EditModelActionProperties splits this text back apart.
			if (!string.IsNullOrEmpty(action.UserEntity) && action.UserEntity != action.RefEntity)
				tbModelReference.Text = action.RefEntity + " (" + action.UserEntity + ")";
			else
				tbModelReference.Text = action.RefEntity;
			cbErrorProtected.Checked = action.ErrorProtected;
			cbModelOverride.Checked = action.UseModelOverride;
			tbModelOverride.Text = action.ModelOverrideExp;

			if (_ruleaction != null)
			{
				// With a custom editor the box shows text produced by the action and is locked, so
				// the stored Expression is not overwritten on OK.
				if (_ruleaction.HasCustomExprEditor)
				{
					tbExpression.Text = _ruleaction.ExpressionAspectGetter(_action);
					tbExpression.Enabled = false;
				}
				else
				{
					tbExpression.Text = action.Expression;
				}
				// Indented actions (Indent > 0) cannot be deferred, whatever the action type
				// allows.
				if (!_ruleaction.CanBeDeferred || action.Indent > 0)
				{
					cbDeferred.Enabled = false;
					cbDeferred.Checked = false;
				}
				if (!_ruleaction.CanBeConditioned)
				{
					tbExpression.Text = "";
					tbExpression.Enabled = false;
				}
			}
			else
			{
				tbExpression.Text = action.Expression;
			}

			// Override and run-condition editing need at least the standard license. UpdateUI at
			// the end sets the run-condition box again from the check box state.
			cbModelOverride.Enabled = main.LicenseGreaterOrEqualTo(AILicenseManager.ELicenseType.standard);
			cbRunCondition.Enabled = main.LicenseGreaterOrEqualTo(AILicenseManager.ELicenseType.standard);
			tbRunCondition.Enabled = cbRunCondition.Enabled;


			List<ActionInfoUtil.TagDescriptor> tags = ActionInfoUtil.GetActionExtraTags(main.Actions, model, action, main.TierLevel0Based);
			clbTags.Items.Clear();
			foreach (ActionInfoUtil.TagDescriptor tag in tags)
			{
				string tagname = tag.TagName;
				string tagcontains = action.Tag;
				// A tag counts as set when its name appears as a substring of action.Tag; on OK
				// the checked tag names are concatenated back into that string.
				bool state = tagcontains.SafeContains(tagname);
				string desc = tag.Description;
				int n = clbTags.Items.Add(new UIUtil.ComboItem<string>(desc, tagname), state);
				// The item is added with its saved state first and then disabled, so a disabled
				// tag can still show as checked.
				if (!tag.Enabled) clbTags.DisableItem(n);

			}

			UpdateUI();
		}
		#endregion

		#region "Some dialog specific"
		/// <summary>
		/// Wires the three expression buttons to their editors; the other handlers are wired in
		/// InitializeComponent.
		/// </summary>
		public FormActionTags()
		{
			InitializeComponent();

			tbModelOverride.ButtonClick += ModelOverride_ButtonClick;
			tbRunCondition.ButtonClick += RunCondition_ButtonClick;
			tbExpression.ButtonClick += Expression_ButtonClick;

			if (GraphicUtil.IsHighDPI(this))
			{   // Fix the bad font scale
				UIUtil.ChangeFontSize(this, 1F);
			}
		}

		public static DialogResult EditModelActionProperties(IWin32Window owner, UserSettings settings, MyEdgeBarControl main, ModelInfo model, ref ModelAction action)
		{
			FormActionTags form = new FormActionTags();
			form.Initialize(main, model, action);
			// Saved placement is applied only when settings are given, and it is saved again only
			// on OK.
			if (settings != null) UIUtil.RestoreSizeAndLocation(form, settings.FormActionTags_Location, settings.FormActionTags_Size, settings.FormActionTags_Max);
			DialogResult res = form.ShowDialog(owner);
			if (settings != null && res == DialogResult.OK) UIUtil.SaveSizeAndLocation(form, ref settings.FormActionTags_Location, ref settings.FormActionTags_Size, ref settings.FormActionTags_Max);
			if (res == DialogResult.OK)
			{
				action.Suppressed = form.cbSuppressed.Checked;
				action.Deferred = form.cbDeferred.Checked;
				action.Conditioned = form.cbRunCondition.Checked;
				action.RunCondition = form.tbRunCondition.Text;
				string temp = form.tbModelReference.Text;
				// Reverses the display format built in Initialize: "Part1 (Alias)" splits at the
				// first " (" into RefEntity "Part1", while the rest, "(Alias)", has its
				// parentheses trimmed to give UserEntity "Alias". Text without both markers
				// becomes RefEntity with an empty UserEntity.
				if (temp.Contains(" (") && temp.Contains(")"))
				{

					action.RefEntity = temp.Substring(0, temp.IndexOf(" (")).Trim();
					action.UserEntity = temp.Substring(temp.IndexOf(" (") + 1).Trim("()".ToCharArray());
				}
				else
				{
					action.RefEntity = temp;
					action.UserEntity = "";
				}
				action.ErrorProtected = form.cbErrorProtected.Checked;
				action.UseModelOverride = form.cbModelOverride.Checked;
				action.ModelOverrideExp = form.tbModelOverride.Text;
				IRuleAction ra = main.Actions.Get(action.Type);
				if (ra != null)
				{
					// Matches Initialize, which showed read-only text from ExpressionAspectGetter
					// for custom editors; that text is not written back.
					if (!ra.HasCustomExprEditor)
					{
						action.Expression = form.tbExpression.Text;
					}
				}
				else
				{
					action.Expression = form.tbExpression.Text;
				}
				// Rebuilds the tag string from checked items in list order, with no separator:
				// checked tags "A" and "B" give "AB".
				action.Tag = "";
				foreach (UIUtil.ComboItem<string> ci in form.clbTags.CheckedItems)
				{
					action.Tag += ci.Value;
				}
			}
			// The action has already been updated through the ref parameter; the result tells the
			// caller whether anything changed.
			form.Dispose();
			return res;
		}


		/// <summary>
		/// The override expression box takes textBoxModel's place, at the same location and size,
		/// only while Override is checked. Suppressing the action disables every control inside the
		/// parameters group and greys the tag list.
		/// </summary>
		private void UpdateUI()
		{
			tbModelOverride.Visible = !cbModelOverride.Checked;
			tbModelOverride.Visible = cbModelOverride.Checked;

			gbAction.Enabled = !cbSuppressed.Checked;
			clbTags.BackColor = cbSuppressed.Checked ? SystemColors.Control : SystemColors.Window;
			tbRunCondition.Enabled = cbRunCondition.Checked;
		}

		private void checkBoxSuppressed_CheckedChanged(object sender, EventArgs e)
		{
			UpdateUI();
		}

		private void checkBoxConditioned_CheckedChanged(object sender, EventArgs e)
		{
			UpdateUI();
		}

		/// <summary>
		/// Demand for button at condition text box to edit it
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void RunCondition_ButtonClick(object sender, EventArgs e)
		{
			try
			{
				// A false result means the edit was abandoned, so nothing changes; otherwise the
				// run condition is switched on exactly when the edited text is non-empty.
				bool result = _main.EditExpression(tbRunCondition, _model, "ModelType", lng_compiler_selected_model, false);
				if (!result) return;
				cbRunCondition.Checked = tbRunCondition.Text.Length > 0;
			}
			catch (Exception ex)
			{
				UIUtil.ShowExceptionDialog(this, ex);
			}
		}

		private void Expression_ButtonClick(object sender, EventArgs e)
		{
			try
			{
				bool result = _main.EditExpression(tbExpression, _model, "ModelType", lng_compiler_selected_model, false);
				if (!result) return;
			}
			catch (Exception ex)
			{
				UIUtil.ShowExceptionDialog(this, ex);
			}
		}
		private void ModelOverride_ButtonClick(object sender, EventArgs e)
		{
			try
			{
				bool result = _main.EditExpression(tbModelOverride, _model, "ModelType", lng_compiler_selected_model, false);
				if (!result) return;
			}
			catch (Exception ex)
			{
				UIUtil.ShowExceptionDialog(this, ex);
			}
		}
		private void FormActionTags_HelpButtonClicked(object sender, CancelEventArgs e)
		{
			// Opens the help file at the topic for this dialog; the event comes from the title-bar
			// help button enabled in InitializeComponent.
			HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2028");
		}

		private void btnOk_Click(object sender, EventArgs e)
		{
			// Setting DialogResult gives ShowDialog in EditModelActionProperties its return value.
			DialogResult = DialogResult.OK;
			Close();
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			Close();
		}

		private void cbModelOverride_CheckedChanged(object sender, EventArgs e)
		{
			UpdateUI();
		}
		#endregion

		#region Designer
		/// <summary>
		/// Releases designer-created components before the base form disposes its controls.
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
		/// Designer layout: the parameters group and tag list are anchored on all sides so they
		/// grow with the form, and tbModelOverride starts hidden on top of textBoxModel.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormActionTags));
			this.textBoxName = new System.Windows.Forms.TextBox();
			this.cbSuppressed = new System.Windows.Forms.CheckBox();
			this.panel1 = new System.Windows.Forms.Panel();
			this.cbErrorProtected = new System.Windows.Forms.CheckBox();
			this.cbDeferred = new System.Windows.Forms.CheckBox();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOk = new System.Windows.Forms.Button();
			this.textBoxModel = new System.Windows.Forms.TextBox();
			this.lblAppliedTo = new System.Windows.Forms.Label();
			this.gbAction = new System.Windows.Forms.GroupBox();
			this.tbExpression = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
			this.lblRuleExp = new System.Windows.Forms.Label();
			this.lblModelRef = new System.Windows.Forms.Label();
			this.tbModelReference = new System.Windows.Forms.TextBox();
			this.clbTags = new GardeFen.DesignConfigAddin.Controls.CheckedListBoxDisabledItems();
			this.lblExtraParams = new System.Windows.Forms.Label();
			this.cbRunCondition = new System.Windows.Forms.CheckBox();
			this.lblActionName = new System.Windows.Forms.Label();
			this.cbModelOverride = new System.Windows.Forms.CheckBox();
			this.tbRunCondition = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
			this.tbModelOverride = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
			this.panel1.SuspendLayout();
			this.gbAction.SuspendLayout();
			this.SuspendLayout();
			// 
			// textBoxName
			// 
			this.textBoxName.Location = new System.Drawing.Point(27, 36);
			this.textBoxName.Margin = new System.Windows.Forms.Padding(4);
			this.textBoxName.Name = "textBoxName";
			this.textBoxName.ReadOnly = true;
			this.textBoxName.Size = new System.Drawing.Size(188, 22);
			this.textBoxName.TabIndex = 2;
			// 
			// cbSuppressed
			// 
			this.cbSuppressed.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cbSuppressed.AutoSize = true;
			this.cbSuppressed.Location = new System.Drawing.Point(362, 132);
			this.cbSuppressed.Margin = new System.Windows.Forms.Padding(4);
			this.cbSuppressed.Name = "cbSuppressed";
			this.cbSuppressed.Size = new System.Drawing.Size(103, 20);
			this.cbSuppressed.TabIndex = 4;
			this.cbSuppressed.Text = "Suppressed";
			this.cbSuppressed.UseVisualStyleBackColor = true;
			this.cbSuppressed.CheckedChanged += new System.EventHandler(this.checkBoxSuppressed_CheckedChanged);
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.cbErrorProtected);
			this.panel1.Controls.Add(this.cbDeferred);
			this.panel1.Controls.Add(this.btnCancel);
			this.panel1.Controls.Add(this.btnOk);
			this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panel1.Location = new System.Drawing.Point(13, 455);
			this.panel1.Margin = new System.Windows.Forms.Padding(4);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(491, 49);
			this.panel1.TabIndex = 102;
			// 
			// cbErrorProtected
			// 
			this.cbErrorProtected.AutoSize = true;
			this.cbErrorProtected.Location = new System.Drawing.Point(12, 2);
			this.cbErrorProtected.Margin = new System.Windows.Forms.Padding(4);
			this.cbErrorProtected.Name = "cbErrorProtected";
			this.cbErrorProtected.Size = new System.Drawing.Size(119, 20);
			this.cbErrorProtected.TabIndex = 4;
			this.cbErrorProtected.Text = "Error Protected";
			this.cbErrorProtected.UseVisualStyleBackColor = true;
			// 
			// cbDeferred
			// 
			this.cbDeferred.AutoSize = true;
			this.cbDeferred.Location = new System.Drawing.Point(12, 26);
			this.cbDeferred.Margin = new System.Windows.Forms.Padding(4);
			this.cbDeferred.Name = "cbDeferred";
			this.cbDeferred.Size = new System.Drawing.Size(143, 20);
			this.cbDeferred.TabIndex = 114;
			this.cbDeferred.Text = "Deferred Execution";
			this.cbDeferred.UseVisualStyleBackColor = true;
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnCancel.Location = new System.Drawing.Point(373, 10);
			this.btnCancel.Margin = new System.Windows.Forms.Padding(4);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(100, 28);
			this.btnCancel.TabIndex = 3;
			this.btnCancel.Text = "&Cancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnOk
			// 
			this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnOk.Location = new System.Drawing.Point(267, 10);
			this.btnOk.Margin = new System.Windows.Forms.Padding(4);
			this.btnOk.Name = "btnOk";
			this.btnOk.Size = new System.Drawing.Size(100, 28);
			this.btnOk.TabIndex = 2;
			this.btnOk.Text = "&OK";
			this.btnOk.UseVisualStyleBackColor = true;
			this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
			// 
			// textBoxModel
			// 
			this.textBoxModel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxModel.Location = new System.Drawing.Point(224, 37);
			this.textBoxModel.Margin = new System.Windows.Forms.Padding(4);
			this.textBoxModel.Name = "textBoxModel";
			this.textBoxModel.ReadOnly = true;
			this.textBoxModel.Size = new System.Drawing.Size(276, 22);
			this.textBoxModel.TabIndex = 109;
			// 
			// lblAppliedTo
			// 
			this.lblAppliedTo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.lblAppliedTo.BackColor = System.Drawing.SystemColors.ControlLight;
			this.lblAppliedTo.Location = new System.Drawing.Point(223, 14);
			this.lblAppliedTo.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.lblAppliedTo.Name = "lblAppliedTo";
			this.lblAppliedTo.Size = new System.Drawing.Size(279, 20);
			this.lblAppliedTo.TabIndex = 110;
			this.lblAppliedTo.Text = "Applied to model";
			this.lblAppliedTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// gbAction
			// 
			this.gbAction.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.gbAction.Controls.Add(this.tbExpression);
			this.gbAction.Controls.Add(this.lblRuleExp);
			this.gbAction.Controls.Add(this.lblModelRef);
			this.gbAction.Controls.Add(this.tbModelReference);
			this.gbAction.Controls.Add(this.clbTags);
			this.gbAction.Controls.Add(this.lblExtraParams);
			this.gbAction.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.gbAction.Location = new System.Drawing.Point(13, 134);
			this.gbAction.Margin = new System.Windows.Forms.Padding(4);
			this.gbAction.Name = "gbAction";
			this.gbAction.Padding = new System.Windows.Forms.Padding(4);
			this.gbAction.Size = new System.Drawing.Size(492, 315);
			this.gbAction.TabIndex = 112;
			this.gbAction.TabStop = false;
			this.gbAction.Text = "Action Parameters";
			// 
			// tbExpression
			// 
			this.tbExpression.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.tbExpression.ButtonEnabled = true;
			this.tbExpression.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
			this.tbExpression.ButtonTooltip = "";
			this.tbExpression.ButtonVisible = true;
			this.tbExpression.Location = new System.Drawing.Point(8, 102);
			this.tbExpression.Margin = new System.Windows.Forms.Padding(4);
			this.tbExpression.Name = "tbExpression";
			this.tbExpression.Size = new System.Drawing.Size(475, 22);
			this.tbExpression.TabIndex = 114;
			this.tbExpression.UseImageTooltip = false;
			// 
			// lblRuleExp
			// 
			this.lblRuleExp.AutoSize = true;
			this.lblRuleExp.Location = new System.Drawing.Point(8, 82);
			this.lblRuleExp.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.lblRuleExp.Name = "lblRuleExp";
			this.lblRuleExp.Size = new System.Drawing.Size(104, 16);
			this.lblRuleExp.TabIndex = 113;
			this.lblRuleExp.Text = "Rule expression";
			// 
			// lblModelRef
			// 
			this.lblModelRef.AutoSize = true;
			this.lblModelRef.Location = new System.Drawing.Point(8, 33);
			this.lblModelRef.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.lblModelRef.Name = "lblModelRef";
			this.lblModelRef.Size = new System.Drawing.Size(105, 16);
			this.lblModelRef.TabIndex = 112;
			this.lblModelRef.Text = "Model reference";
			// 
			// tbModelReference
			// 
			this.tbModelReference.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.tbModelReference.Location = new System.Drawing.Point(8, 54);
			this.tbModelReference.Margin = new System.Windows.Forms.Padding(4);
			this.tbModelReference.Name = "tbModelReference";
			this.tbModelReference.Size = new System.Drawing.Size(475, 22);
			this.tbModelReference.TabIndex = 111;
			// 
			// clbTags
			// 
			this.clbTags.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.clbTags.BackColor = System.Drawing.SystemColors.Window;
			this.clbTags.CheckOnClick = true;
			this.clbTags.FormattingEnabled = true;
			this.clbTags.IntegralHeight = false;
			this.clbTags.Location = new System.Drawing.Point(8, 150);
			this.clbTags.Margin = new System.Windows.Forms.Padding(4);
			this.clbTags.Name = "clbTags";
			this.clbTags.Size = new System.Drawing.Size(475, 147);
			this.clbTags.TabIndex = 110;
			// 
			// lblExtraParams
			// 
			this.lblExtraParams.AutoSize = true;
			this.lblExtraParams.Location = new System.Drawing.Point(9, 130);
			this.lblExtraParams.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.lblExtraParams.Name = "lblExtraParams";
			this.lblExtraParams.Size = new System.Drawing.Size(109, 16);
			this.lblExtraParams.TabIndex = 109;
			this.lblExtraParams.Text = "Extra parameters";
			// 
			// cbRunCondition
			// 
			this.cbRunCondition.AutoSize = true;
			this.cbRunCondition.Location = new System.Drawing.Point(25, 66);
			this.cbRunCondition.Margin = new System.Windows.Forms.Padding(4);
			this.cbRunCondition.Name = "cbRunCondition";
			this.cbRunCondition.Size = new System.Drawing.Size(112, 20);
			this.cbRunCondition.TabIndex = 102;
			this.cbRunCondition.Text = "Run Condition";
			this.cbRunCondition.UseVisualStyleBackColor = true;
			this.cbRunCondition.CheckedChanged += new System.EventHandler(this.checkBoxConditioned_CheckedChanged);
			// 
			// lblActionName
			// 
			this.lblActionName.BackColor = System.Drawing.SystemColors.ControlLight;
			this.lblActionName.Location = new System.Drawing.Point(27, 14);
			this.lblActionName.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.lblActionName.Name = "lblActionName";
			this.lblActionName.Size = new System.Drawing.Size(189, 20);
			this.lblActionName.TabIndex = 113;
			this.lblActionName.Text = "Action name";
			this.lblActionName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// cbModelOverride
			// 
			this.cbModelOverride.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cbModelOverride.AutoSize = true;
			this.cbModelOverride.BackColor = System.Drawing.SystemColors.ControlLight;
			this.cbModelOverride.Location = new System.Drawing.Point(420, 14);
			this.cbModelOverride.Margin = new System.Windows.Forms.Padding(3, 2, 3, 2);
			this.cbModelOverride.Name = "cbModelOverride";
			this.cbModelOverride.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.cbModelOverride.Size = new System.Drawing.Size(81, 20);
			this.cbModelOverride.TabIndex = 115;
			this.cbModelOverride.Text = "&Override";
			this.cbModelOverride.UseVisualStyleBackColor = false;
			this.cbModelOverride.CheckedChanged += new System.EventHandler(this.cbModelOverride_CheckedChanged);
			// 
			// tbRunCondition
			// 
			this.tbRunCondition.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.tbRunCondition.ButtonEnabled = true;
			this.tbRunCondition.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
			this.tbRunCondition.ButtonTooltip = "";
			this.tbRunCondition.ButtonVisible = true;
			this.tbRunCondition.Location = new System.Drawing.Point(25, 89);
			this.tbRunCondition.Margin = new System.Windows.Forms.Padding(4);
			this.tbRunCondition.Name = "tbRunCondition";
			this.tbRunCondition.Size = new System.Drawing.Size(480, 22);
			this.tbRunCondition.TabIndex = 103;
			this.tbRunCondition.UseImageTooltip = false;
			// 
			// tbModelOverride
			// 
			this.tbModelOverride.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.tbModelOverride.ButtonEnabled = true;
			this.tbModelOverride.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
			this.tbModelOverride.ButtonTooltip = "";
			this.tbModelOverride.ButtonVisible = true;
			this.tbModelOverride.Location = new System.Drawing.Point(224, 37);
			this.tbModelOverride.Margin = new System.Windows.Forms.Padding(4);
			this.tbModelOverride.Name = "tbModelOverride";
			this.tbModelOverride.Size = new System.Drawing.Size(276, 22);
			this.tbModelOverride.TabIndex = 116;
			this.tbModelOverride.UseImageTooltip = false;
			this.tbModelOverride.Visible = false;
			// 
			// FormActionTags
			// 
			this.AcceptButton = this.btnOk;
			this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(517, 516);
			this.Controls.Add(this.cbSuppressed);
			this.Controls.Add(this.tbRunCondition);
			this.Controls.Add(this.gbAction);
			this.Controls.Add(this.tbModelOverride);
			this.Controls.Add(this.cbModelOverride);
			this.Controls.Add(this.lblAppliedTo);
			this.Controls.Add(this.lblActionName);
			this.Controls.Add(this.cbRunCondition);
			this.Controls.Add(this.textBoxModel);
			this.Controls.Add(this.textBoxName);
			this.Controls.Add(this.panel1);
			this.HelpButton = true;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Margin = new System.Windows.Forms.Padding(4);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(258, 225);
			this.Name = "FormActionTags";
			this.Padding = new System.Windows.Forms.Padding(13, 12, 13, 12);
			this.ShowInTaskbar = false;
			this.Text = "Action Properties";
			this.HelpButtonClicked += new System.ComponentModel.CancelEventHandler(this.FormActionTags_HelpButtonClicked);
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			this.gbAction.ResumeLayout(false);
			this.gbAction.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}

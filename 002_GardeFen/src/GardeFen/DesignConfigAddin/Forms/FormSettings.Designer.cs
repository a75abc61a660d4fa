namespace GardeFen.DesignConfigAddin.Forms
{
	partial class FormSettings
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSettings));
			this.btnOK = new System.Windows.Forms.Button();
			this.gbLanguage = new System.Windows.Forms.GroupBox();
			this.chkLangToken = new System.Windows.Forms.CheckBox();
			this.chkLangDebug = new System.Windows.Forms.CheckBox();
			this.cbLanguage = new System.Windows.Forms.ComboBox();
			this.rbLangOverride = new System.Windows.Forms.RadioButton();
			this.rbLangAutomatic = new System.Windows.Forms.RadioButton();
			this.btnCANCEL = new System.Windows.Forms.Button();
			this.gbLicense = new System.Windows.Forms.GroupBox();
			this.btnHelp = new System.Windows.Forms.Button();
			this.rbLicAdvanced = new System.Windows.Forms.RadioButton();
			this.rbLicStandard = new System.Windows.Forms.RadioButton();
			this.rbLicBasic = new System.Windows.Forms.RadioButton();
			this.gbUom = new System.Windows.Forms.GroupBox();
			this.tbUOMAngle = new System.Windows.Forms.TextBox();
			this.lblAngle = new System.Windows.Forms.Label();
			this.tbUOMLength = new System.Windows.Forms.TextBox();
			this.lblLength = new System.Windows.Forms.Label();
			this.gbGeneral = new System.Windows.Forms.GroupBox();
			this.chkLockUserInteraction = new System.Windows.Forms.CheckBox();
			this.chkStartWithPlayer = new System.Windows.Forms.CheckBox();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.chkDarkThemeOverride = new System.Windows.Forms.CheckBox();
			this.gbLanguage.SuspendLayout();
			this.gbLicense.SuspendLayout();
			this.gbUom.SuspendLayout();
			this.gbGeneral.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnOK
			// 
			this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnOK.Location = new System.Drawing.Point(225, 369);
			this.btnOK.Margin = new System.Windows.Forms.Padding(4);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(100, 28);
			this.btnOK.TabIndex = 2;
			this.btnOK.Text = "OK";
			this.btnOK.UseVisualStyleBackColor = true;
			this.btnOK.Click += new System.EventHandler(this.ButtonOK_Click);
			// 
			// gbLanguage
			// 
			this.gbLanguage.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
			this.gbLanguage.Controls.Add(this.chkLangToken);
			this.gbLanguage.Controls.Add(this.chkLangDebug);
			this.gbLanguage.Controls.Add(this.cbLanguage);
			this.gbLanguage.Controls.Add(this.rbLangOverride);
			this.gbLanguage.Controls.Add(this.rbLangAutomatic);
			this.gbLanguage.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.gbLanguage.Location = new System.Drawing.Point(16, 258);
			this.gbLanguage.Margin = new System.Windows.Forms.Padding(4);
			this.gbLanguage.Name = "gbLanguage";
			this.gbLanguage.Padding = new System.Windows.Forms.Padding(4);
			this.gbLanguage.Size = new System.Drawing.Size(427, 96);
			this.gbLanguage.TabIndex = 4;
			this.gbLanguage.TabStop = false;
			this.gbLanguage.Text = "Language";
			// 
			// chkLangToken
			// 
			this.chkLangToken.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.chkLangToken.AutoSize = true;
			this.chkLangToken.ForeColor = System.Drawing.Color.Maroon;
			this.chkLangToken.Location = new System.Drawing.Point(310, 0);
			this.chkLangToken.Margin = new System.Windows.Forms.Padding(4);
			this.chkLangToken.Name = "chkLangToken";
			this.chkLangToken.Size = new System.Drawing.Size(111, 20);
			this.chkLangToken.TabIndex = 3;
			this.chkLangToken.Text = "Show Tokens";
			this.toolTip1.SetToolTip(this.chkLangToken, "This allow debugging all translations, will be removed on release candidate");
			this.chkLangToken.UseVisualStyleBackColor = true;
			// 
			// chkLangDebug
			// 
			this.chkLangDebug.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.chkLangDebug.AutoSize = true;
			this.chkLangDebug.ForeColor = System.Drawing.Color.Maroon;
			this.chkLangDebug.Location = new System.Drawing.Point(230, 0);
			this.chkLangDebug.Margin = new System.Windows.Forms.Padding(4);
			this.chkLangDebug.Name = "chkLangDebug";
			this.chkLangDebug.Size = new System.Drawing.Size(70, 20);
			this.chkLangDebug.TabIndex = 1;
			this.chkLangDebug.Text = "Debug";
			this.toolTip1.SetToolTip(this.chkLangDebug, "This allow debugging all translations, will be removed on release candidate");
			this.chkLangDebug.UseVisualStyleBackColor = true;
			// 
			// cbLanguage
			// 
			this.cbLanguage.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
			this.cbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbLanguage.FormattingEnabled = true;
			this.cbLanguage.Location = new System.Drawing.Point(188, 50);
			this.cbLanguage.Margin = new System.Windows.Forms.Padding(4);
			this.cbLanguage.Name = "cbLanguage";
			this.cbLanguage.Size = new System.Drawing.Size(227, 24);
			this.cbLanguage.TabIndex = 2;
			// 
			// rbLangOverride
			// 
			this.rbLangOverride.AutoSize = true;
			this.rbLangOverride.Location = new System.Drawing.Point(16, 52);
			this.rbLangOverride.Margin = new System.Windows.Forms.Padding(4);
			this.rbLangOverride.Name = "rbLangOverride";
			this.rbLangOverride.Size = new System.Drawing.Size(105, 20);
			this.rbLangOverride.TabIndex = 1;
			this.rbLangOverride.TabStop = true;
			this.rbLangOverride.Text = "Use specific:";
			this.rbLangOverride.UseVisualStyleBackColor = true;
			// 
			// rbLangAutomatic
			// 
			this.rbLangAutomatic.AutoSize = true;
			this.rbLangAutomatic.Location = new System.Drawing.Point(16, 23);
			this.rbLangAutomatic.Margin = new System.Windows.Forms.Padding(4);
			this.rbLangAutomatic.Name = "rbLangAutomatic";
			this.rbLangAutomatic.Size = new System.Drawing.Size(246, 20);
			this.rbLangAutomatic.TabIndex = 0;
			this.rbLangAutomatic.TabStop = true;
			this.rbLangAutomatic.Text = "Automatically select from Solid Edge";
			this.rbLangAutomatic.UseVisualStyleBackColor = true;
			// 
			// btnCANCEL
			// 
			this.btnCANCEL.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnCANCEL.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCANCEL.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnCANCEL.Location = new System.Drawing.Point(332, 369);
			this.btnCANCEL.Margin = new System.Windows.Forms.Padding(4);
			this.btnCANCEL.Name = "btnCANCEL";
			this.btnCANCEL.Size = new System.Drawing.Size(100, 28);
			this.btnCANCEL.TabIndex = 5;
			this.btnCANCEL.Text = "Cancel";
			this.btnCANCEL.UseVisualStyleBackColor = true;
			this.btnCANCEL.Click += new System.EventHandler(this.ButtonCANCEL_Click);
			// 
			// gbLicense
			// 
			this.gbLicense.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
			this.gbLicense.Controls.Add(this.btnHelp);
			this.gbLicense.Controls.Add(this.rbLicAdvanced);
			this.gbLicense.Controls.Add(this.rbLicStandard);
			this.gbLicense.Controls.Add(this.rbLicBasic);
			this.gbLicense.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.gbLicense.Location = new System.Drawing.Point(16, 15);
			this.gbLicense.Margin = new System.Windows.Forms.Padding(4);
			this.gbLicense.Name = "gbLicense";
			this.gbLicense.Padding = new System.Windows.Forms.Padding(4);
			this.gbLicense.Size = new System.Drawing.Size(427, 74);
			this.gbLicense.TabIndex = 6;
			this.gbLicense.TabStop = false;
			this.gbLicense.Text = "Licensing";
			// 
			// btnHelp
			// 
			this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnHelp.BackColor = System.Drawing.Color.Transparent;
			this.btnHelp.FlatAppearance.BorderSize = 0;
			this.btnHelp.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Highlight;
			this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
			this.btnHelp.Location = new System.Drawing.Point(387, 23);
			this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
			this.btnHelp.Name = "btnHelp";
			this.btnHelp.Size = new System.Drawing.Size(29, 27);
			this.btnHelp.TabIndex = 92;
			this.toolTip1.SetToolTip(this.btnHelp, "Help");
			this.btnHelp.UseVisualStyleBackColor = false;
			this.btnHelp.Click += new System.EventHandler(this.BtnHelp_Click);
			// 
			// rbLicAdvanced
			// 
			this.rbLicAdvanced.AutoSize = true;
			this.rbLicAdvanced.Location = new System.Drawing.Point(223, 30);
			this.rbLicAdvanced.Margin = new System.Windows.Forms.Padding(4);
			this.rbLicAdvanced.Name = "rbLicAdvanced";
			this.rbLicAdvanced.Size = new System.Drawing.Size(90, 20);
			this.rbLicAdvanced.TabIndex = 5;
			this.rbLicAdvanced.TabStop = true;
			this.rbLicAdvanced.Text = "Advanced";
			this.rbLicAdvanced.UseVisualStyleBackColor = true;
			// 
			// rbLicStandard
			// 
			this.rbLicStandard.AutoSize = true;
			this.rbLicStandard.Location = new System.Drawing.Point(108, 30);
			this.rbLicStandard.Margin = new System.Windows.Forms.Padding(4);
			this.rbLicStandard.Name = "rbLicStandard";
			this.rbLicStandard.Size = new System.Drawing.Size(83, 20);
			this.rbLicStandard.TabIndex = 4;
			this.rbLicStandard.TabStop = true;
			this.rbLicStandard.Text = "Standard";
			this.rbLicStandard.UseVisualStyleBackColor = true;
			// 
			// rbLicBasic
			// 
			this.rbLicBasic.AutoSize = true;
			this.rbLicBasic.Location = new System.Drawing.Point(13, 30);
			this.rbLicBasic.Margin = new System.Windows.Forms.Padding(4);
			this.rbLicBasic.Name = "rbLicBasic";
			this.rbLicBasic.Size = new System.Drawing.Size(62, 20);
			this.rbLicBasic.TabIndex = 3;
			this.rbLicBasic.TabStop = true;
			this.rbLicBasic.Text = "Basic";
			this.rbLicBasic.UseVisualStyleBackColor = true;
			// 
			// gbUom
			// 
			this.gbUom.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
			this.gbUom.Controls.Add(this.tbUOMAngle);
			this.gbUom.Controls.Add(this.lblAngle);
			this.gbUom.Controls.Add(this.tbUOMLength);
			this.gbUom.Controls.Add(this.lblLength);
			this.gbUom.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.gbUom.Location = new System.Drawing.Point(16, 96);
			this.gbUom.Margin = new System.Windows.Forms.Padding(4);
			this.gbUom.Name = "gbUom";
			this.gbUom.Padding = new System.Windows.Forms.Padding(4);
			this.gbUom.Size = new System.Drawing.Size(427, 65);
			this.gbUom.TabIndex = 7;
			this.gbUom.TabStop = false;
			this.gbUom.Text = "Assembly UOM";
			// 
			// tbUOMAngle
			// 
			this.tbUOMAngle.BackColor = System.Drawing.SystemColors.ControlLight;
			this.tbUOMAngle.Location = new System.Drawing.Point(280, 23);
			this.tbUOMAngle.Margin = new System.Windows.Forms.Padding(4);
			this.tbUOMAngle.Name = "tbUOMAngle";
			this.tbUOMAngle.ReadOnly = true;
			this.tbUOMAngle.Size = new System.Drawing.Size(92, 22);
			this.tbUOMAngle.TabIndex = 4;
			this.tbUOMAngle.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// lblAngle
			// 
			this.lblAngle.Location = new System.Drawing.Point(201, 27);
			this.lblAngle.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.lblAngle.Name = "lblAngle";
			this.lblAngle.Size = new System.Drawing.Size(76, 16);
			this.lblAngle.TabIndex = 3;
			this.lblAngle.Text = "Angle:";
			this.lblAngle.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tbUOMLength
			// 
			this.tbUOMLength.BackColor = System.Drawing.SystemColors.ControlLight;
			this.tbUOMLength.Location = new System.Drawing.Point(104, 23);
			this.tbUOMLength.Margin = new System.Windows.Forms.Padding(4);
			this.tbUOMLength.Name = "tbUOMLength";
			this.tbUOMLength.ReadOnly = true;
			this.tbUOMLength.Size = new System.Drawing.Size(92, 22);
			this.tbUOMLength.TabIndex = 2;
			this.tbUOMLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// lblLength
			// 
			this.lblLength.Location = new System.Drawing.Point(11, 27);
			this.lblLength.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.lblLength.Name = "lblLength";
			this.lblLength.Size = new System.Drawing.Size(92, 16);
			this.lblLength.TabIndex = 1;
			this.lblLength.Text = "Length: ";
			this.lblLength.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// gbGeneral
			// 
			this.gbGeneral.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
			this.gbGeneral.Controls.Add(this.chkLockUserInteraction);
			this.gbGeneral.Controls.Add(this.chkStartWithPlayer);
			this.gbGeneral.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.gbGeneral.Location = new System.Drawing.Point(16, 169);
			this.gbGeneral.Margin = new System.Windows.Forms.Padding(4);
			this.gbGeneral.Name = "gbGeneral";
			this.gbGeneral.Padding = new System.Windows.Forms.Padding(4);
			this.gbGeneral.Size = new System.Drawing.Size(427, 73);
			this.gbGeneral.TabIndex = 9;
			this.gbGeneral.TabStop = false;
			this.gbGeneral.Text = "General options";
			// 
			// chkLockUserInteraction
			// 
			this.chkLockUserInteraction.AutoSize = true;
			this.chkLockUserInteraction.Location = new System.Drawing.Point(16, 46);
			this.chkLockUserInteraction.Margin = new System.Windows.Forms.Padding(4);
			this.chkLockUserInteraction.Name = "chkLockUserInteraction";
			this.chkLockUserInteraction.Size = new System.Drawing.Size(322, 20);
			this.chkLockUserInteraction.TabIndex = 1;
			this.chkLockUserInteraction.Text = "Lock user interaction while configuration is running";
			this.chkLockUserInteraction.UseVisualStyleBackColor = true;
			// 
			// chkStartWithPlayer
			// 
			this.chkStartWithPlayer.AutoSize = true;
			this.chkStartWithPlayer.Location = new System.Drawing.Point(16, 22);
			this.chkStartWithPlayer.Margin = new System.Windows.Forms.Padding(4);
			this.chkStartWithPlayer.Name = "chkStartWithPlayer";
			this.chkStartWithPlayer.Size = new System.Drawing.Size(315, 20);
			this.chkStartWithPlayer.TabIndex = 0;
			this.chkStartWithPlayer.Text = "Start with play configure page if rules are defined";
			this.chkStartWithPlayer.UseVisualStyleBackColor = true;
			// 
			// chkDarkThemeOverride
			// 
			this.chkDarkThemeOverride.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.chkDarkThemeOverride.AutoSize = true;
			this.chkDarkThemeOverride.Location = new System.Drawing.Point(31, 373);
			this.chkDarkThemeOverride.Margin = new System.Windows.Forms.Padding(4);
			this.chkDarkThemeOverride.Name = "chkDarkThemeOverride";
			this.chkDarkThemeOverride.Size = new System.Drawing.Size(159, 20);
			this.chkDarkThemeOverride.TabIndex = 10;
			this.chkDarkThemeOverride.Text = "Dark Theme Override";
			this.chkDarkThemeOverride.UseVisualStyleBackColor = true;
			// 
			// FormSettings
			// 
			this.AcceptButton = this.btnOK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCANCEL;
			this.ClientSize = new System.Drawing.Size(453, 412);
			this.Controls.Add(this.chkDarkThemeOverride);
			this.Controls.Add(this.gbGeneral);
			this.Controls.Add(this.gbUom);
			this.Controls.Add(this.gbLicense);
			this.Controls.Add(this.btnCANCEL);
			this.Controls.Add(this.gbLanguage);
			this.Controls.Add(this.btnOK);
			this.HelpButton = true;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Margin = new System.Windows.Forms.Padding(4);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(258, 228);
			this.Name = "FormSettings";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Design Configurator Settings";
			this.HelpButtonClicked += new System.ComponentModel.CancelEventHandler(this.FormSettings_HelpButtonClicked);
			this.gbLanguage.ResumeLayout(false);
			this.gbLanguage.PerformLayout();
			this.gbLicense.ResumeLayout(false);
			this.gbLicense.PerformLayout();
			this.gbUom.ResumeLayout(false);
			this.gbUom.PerformLayout();
			this.gbGeneral.ResumeLayout(false);
			this.gbGeneral.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.GroupBox gbLanguage;
		private System.Windows.Forms.ComboBox cbLanguage;
		private System.Windows.Forms.RadioButton rbLangOverride;
		private System.Windows.Forms.RadioButton rbLangAutomatic;
		private System.Windows.Forms.Button btnCANCEL;
		private System.Windows.Forms.GroupBox gbLicense;
		private System.Windows.Forms.GroupBox gbUom;
		private System.Windows.Forms.TextBox tbUOMAngle;
		private System.Windows.Forms.Label lblAngle;
		private System.Windows.Forms.TextBox tbUOMLength;
		private System.Windows.Forms.Label lblLength;
		private System.Windows.Forms.GroupBox gbGeneral;
		private System.Windows.Forms.CheckBox chkStartWithPlayer;
		private System.Windows.Forms.RadioButton rbLicStandard;
		private System.Windows.Forms.RadioButton rbLicBasic;
		private System.Windows.Forms.RadioButton rbLicAdvanced;
		private System.Windows.Forms.Button btnHelp;
		private System.Windows.Forms.CheckBox chkLangDebug;
		private System.Windows.Forms.ToolTip toolTip1;
		private System.Windows.Forms.CheckBox chkLangToken;
		private System.Windows.Forms.CheckBox chkLockUserInteraction;
		private System.Windows.Forms.CheckBox chkDarkThemeOverride;
	}
}

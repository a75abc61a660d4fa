namespace GardeFen.DesignConfigAddin
{
	partial class MyEdgeBarControl
	{
		private System.ComponentModel.IContainer components;

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				EdgeBarDispose();
			}
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MyEdgeBarControl));
			this.toolStrip1 = new System.Windows.Forms.ToolStrip();
			this.tslSteps = new System.Windows.Forms.ToolStripLabel();
			this.tsbStep1 = new System.Windows.Forms.ToolStripButton();
			this.tslStep1 = new System.Windows.Forms.ToolStripLabel();
			this.tsbStep2 = new System.Windows.Forms.ToolStripButton();
			this.tslStep2 = new System.Windows.Forms.ToolStripLabel();
			this.tsbStep3 = new System.Windows.Forms.ToolStripButton();
			this.tslStep3 = new System.Windows.Forms.ToolStripLabel();
			this.tsbStep4 = new System.Windows.Forms.ToolStripButton();
			this.tslStep4 = new System.Windows.Forms.ToolStripLabel();
			this.tsbStep5 = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.tsbSettings = new System.Windows.Forms.ToolStripSplitButton();
			this.tsiSearch = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripTextBoxSearch = new System.Windows.Forms.ToolStripTextBox();
			this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
			this.tsiSettings = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem2 = new System.Windows.Forms.ToolStripSeparator();
			this.tsiSwitchLicense = new System.Windows.Forms.ToolStripMenuItem();
			this.tsiLicenseBasic = new System.Windows.Forms.ToolStripMenuItem();
			this.tsiLicenseStandard = new System.Windows.Forms.ToolStripMenuItem();
			this.tsiLicenseAdvanced = new System.Windows.Forms.ToolStripMenuItem();
			this.tsiReleaseLicense = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem3 = new System.Windows.Forms.ToolStripSeparator();
			this.tsiHelp = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem4 = new System.Windows.Forms.ToolStripSeparator();
			this.tsiAbout = new System.Windows.Forms.ToolStripMenuItem();
			this.tsbSubConfig = new System.Windows.Forms.ToolStripDropDownButton();
			this.tsbPackAndGo = new System.Windows.Forms.ToolStripButton();
			this.MainImageList = new System.Windows.Forms.ImageList(this.components);
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.HeaderPanel = new System.Windows.Forms.Panel();
			this.WizardPageContainer = new System.Windows.Forms.Panel();
			this.imageListSteps = new System.Windows.Forms.ImageList(this.components);
			this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
			this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
			this.toolStrip1.SuspendLayout();
			this.HeaderPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// toolStrip1
			// 
			this.toolStrip1.AllowMerge = false;
			this.toolStrip1.BackColor = System.Drawing.SystemColors.Control;
			this.toolStrip1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.toolStrip1.GripMargin = new System.Windows.Forms.Padding(0);
			this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.toolStrip1.ImageScalingSize = new System.Drawing.Size(24, 24);
			this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.tslSteps,
			this.tsbStep1,
			this.tslStep1,
			this.tsbStep2,
			this.tslStep2,
			this.tsbStep3,
			this.tslStep3,
			this.tsbStep4,
			this.tslStep4,
			this.tsbStep5,
			this.toolStripSeparator1,
			this.tsbSettings,
			this.tsbSubConfig,
			this.tsbPackAndGo});
			this.toolStrip1.Location = new System.Drawing.Point(0, 0);
			this.toolStrip1.Name = "toolStrip1";
			this.toolStrip1.Padding = new System.Windows.Forms.Padding(0);
			this.toolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
			this.toolStrip1.Size = new System.Drawing.Size(327, 32);
			this.toolStrip1.Stretch = true;
			this.toolStrip1.TabIndex = 1;
			this.toolStrip1.Text = "toolStrip1";
			// 
			// tslSteps
			// 
			this.tslSteps.Name = "tslSteps";
			this.tslSteps.Size = new System.Drawing.Size(35, 29);
			this.tslSteps.Text = "Steps";
			// 
			// tsbStep1
			// 
			this.tsbStep1.BackColor = System.Drawing.SystemColors.Control;
			this.tsbStep1.CheckOnClick = true;
			this.tsbStep1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.tsbStep1.ForeColor = System.Drawing.Color.Transparent;
			this.tsbStep1.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Step1Icon_INACTIVE;
			this.tsbStep1.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.tsbStep1.Margin = new System.Windows.Forms.Padding(2, 0, 0, 0);
			this.tsbStep1.Name = "tsbStep1";
			this.tsbStep1.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never;
			this.tsbStep1.Size = new System.Drawing.Size(28, 32);
			this.tsbStep1.Tag = "PAGE_ASM";
			// 
			// tslStep1
			// 
			this.tslStep1.AutoSize = false;
			this.tslStep1.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SpacerGray;
			this.tslStep1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.tslStep1.Margin = new System.Windows.Forms.Padding(-4, 0, 0, 0);
			this.tslStep1.Name = "tslStep1";
			this.tslStep1.Size = new System.Drawing.Size(15, 23);
			this.tslStep1.Tag = "SPACER";
			// 
			// tsbStep2
			// 
			this.tsbStep2.BackColor = System.Drawing.SystemColors.Control;
			this.tsbStep2.CheckOnClick = true;
			this.tsbStep2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.tsbStep2.ForeColor = System.Drawing.Color.Transparent;
			this.tsbStep2.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Step2Icon_INACTIVE;
			this.tsbStep2.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.tsbStep2.Margin = new System.Windows.Forms.Padding(-6, 0, 0, 0);
			this.tsbStep2.Name = "tsbStep2";
			this.tsbStep2.Size = new System.Drawing.Size(28, 32);
			this.tsbStep2.Tag = "PAGE_INPUTS";
			// 
			// tslStep2
			// 
			this.tslStep2.AutoSize = false;
			this.tslStep2.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SpacerGray;
			this.tslStep2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.tslStep2.Margin = new System.Windows.Forms.Padding(-4, 0, 0, 0);
			this.tslStep2.Name = "tslStep2";
			this.tslStep2.Size = new System.Drawing.Size(16, 24);
			this.tslStep2.Tag = "SPACER";
			// 
			// tsbStep3
			// 
			this.tsbStep3.BackColor = System.Drawing.SystemColors.Control;
			this.tsbStep3.CheckOnClick = true;
			this.tsbStep3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.tsbStep3.ForeColor = System.Drawing.Color.Transparent;
			this.tsbStep3.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Step3Icon_INACTIVE;
			this.tsbStep3.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.tsbStep3.Margin = new System.Windows.Forms.Padding(-6, 0, 0, 0);
			this.tsbStep3.Name = "tsbStep3";
			this.tsbStep3.Size = new System.Drawing.Size(28, 32);
			this.tsbStep3.Tag = "PAGE_RULES";
			// 
			// tslStep3
			// 
			this.tslStep3.AutoSize = false;
			this.tslStep3.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SpacerGray;
			this.tslStep3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.tslStep3.Margin = new System.Windows.Forms.Padding(-4, 0, 0, 0);
			this.tslStep3.Name = "tslStep3";
			this.tslStep3.Size = new System.Drawing.Size(16, 24);
			this.tslStep3.Tag = "SPACER";
			// 
			// tsbStep4
			// 
			this.tsbStep4.BackColor = System.Drawing.SystemColors.Control;
			this.tsbStep4.CheckOnClick = true;
			this.tsbStep4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.tsbStep4.ForeColor = System.Drawing.Color.Transparent;
			this.tsbStep4.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Step4Icon_INACTIVE;
			this.tsbStep4.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.tsbStep4.Margin = new System.Windows.Forms.Padding(-6, 0, 0, 0);
			this.tsbStep4.Name = "tsbStep4";
			this.tsbStep4.Size = new System.Drawing.Size(28, 32);
			this.tsbStep4.Tag = "PAGE_MODELS";
			// 
			// tslStep4
			// 
			this.tslStep4.AutoSize = false;
			this.tslStep4.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SpacerGray;
			this.tslStep4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.tslStep4.Margin = new System.Windows.Forms.Padding(-4, 0, 0, 0);
			this.tslStep4.Name = "tslStep4";
			this.tslStep4.Size = new System.Drawing.Size(16, 24);
			this.tslStep4.Tag = "SPACER";
			// 
			// tsbStep5
			// 
			this.tsbStep5.BackColor = System.Drawing.SystemColors.Control;
			this.tsbStep5.CheckOnClick = true;
			this.tsbStep5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.tsbStep5.ForeColor = System.Drawing.Color.Transparent;
			this.tsbStep5.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Run_INACTIVE;
			this.tsbStep5.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.tsbStep5.Margin = new System.Windows.Forms.Padding(-6, 0, 0, 0);
			this.tsbStep5.Name = "tsbStep5";
			this.tsbStep5.Size = new System.Drawing.Size(28, 32);
			this.tsbStep5.Tag = "PAGE_PLAYER";
			// 
			// toolStripSeparator1
			// 
			this.toolStripSeparator1.AutoSize = false;
			this.toolStripSeparator1.Name = "toolStripSeparator1";
			this.toolStripSeparator1.Size = new System.Drawing.Size(6, 32);
			// 
			// tsbSettings
			// 
			this.tsbSettings.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
			this.tsbSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.tsbSettings.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.tsiSearch,
			this.toolStripTextBoxSearch,
			this.toolStripMenuItem1,
			this.tsiSettings,
			this.toolStripMenuItem2,
			this.tsiSwitchLicense,
			this.tsiReleaseLicense,
			this.toolStripMenuItem3,
			this.tsiHelp,
			this.toolStripMenuItem4,
			this.tsiAbout});
			this.tsbSettings.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Tools;
			this.tsbSettings.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.tsbSettings.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.tsbSettings.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
			this.tsbSettings.Name = "tsbSettings";
			this.tsbSettings.Size = new System.Drawing.Size(32, 31);
			this.tsbSettings.Text = "tsbSettings";
			this.tsbSettings.ToolTipText = "Tools and Settings";
			this.tsbSettings.ButtonClick += new System.EventHandler(this.TsbSettings_ButtonClick);
			this.tsbSettings.DropDownOpening += new System.EventHandler(this.TsbSettings_DropDownOpening);
			// 
			// tsiSearch
			// 
			this.tsiSearch.Image = ((System.Drawing.Image)(resources.GetObject("tsiSearch.Image")));
			this.tsiSearch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.tsiSearch.Name = "tsiSearch";
			this.tsiSearch.ShortcutKeys = System.Windows.Forms.Keys.F2;
			this.tsiSearch.Size = new System.Drawing.Size(214, 22);
			this.tsiSearch.Text = "Search in current panel";
			// 
			// toolStripTextBoxSearch
			// 
			this.toolStripTextBoxSearch.BackColor = System.Drawing.SystemColors.Info;
			this.toolStripTextBoxSearch.Name = "toolStripTextBoxSearch";
			this.toolStripTextBoxSearch.Size = new System.Drawing.Size(140, 23);
			this.toolStripTextBoxSearch.ToolTipText = "Press ENTER or F3 to search next";
			// 
			// toolStripMenuItem1
			// 
			this.toolStripMenuItem1.Name = "toolStripMenuItem1";
			this.toolStripMenuItem1.Size = new System.Drawing.Size(211, 6);
			// 
			// tsiSettings
			// 
			this.tsiSettings.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Tools;
			this.tsiSettings.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.tsiSettings.Name = "tsiSettings";
			this.tsiSettings.Size = new System.Drawing.Size(214, 22);
			this.tsiSettings.Text = "Settings";
			this.tsiSettings.Click += new System.EventHandler(this.SettingsToolStripMenuItem_Click);
			// 
			// toolStripMenuItem2
			// 
			this.toolStripMenuItem2.Name = "toolStripMenuItem2";
			this.toolStripMenuItem2.Size = new System.Drawing.Size(211, 6);
			// 
			// tsiSwitchLicense
			// 
			this.tsiSwitchLicense.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.tsiLicenseBasic,
			this.tsiLicenseStandard,
			this.tsiLicenseAdvanced});
			this.tsiSwitchLicense.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SwitchLicense;
			this.tsiSwitchLicense.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.tsiSwitchLicense.Name = "tsiSwitchLicense";
			this.tsiSwitchLicense.Size = new System.Drawing.Size(214, 22);
			this.tsiSwitchLicense.Text = "Switch License";
			// 
			// tsiLicenseBasic
			// 
			this.tsiLicenseBasic.Name = "tsiLicenseBasic";
			this.tsiLicenseBasic.Size = new System.Drawing.Size(127, 22);
			this.tsiLicenseBasic.Text = "Basic";
			this.tsiLicenseBasic.Click += new System.EventHandler(this.TsiLicenseBasic_Click);
			// 
			// tsiLicenseStandard
			// 
			this.tsiLicenseStandard.Name = "tsiLicenseStandard";
			this.tsiLicenseStandard.Size = new System.Drawing.Size(127, 22);
			this.tsiLicenseStandard.Text = "Standard";
			this.tsiLicenseStandard.Click += new System.EventHandler(this.TsiLicenseStandard_Click);
			// 
			// tsiLicenseAdvanced
			// 
			this.tsiLicenseAdvanced.Name = "tsiLicenseAdvanced";
			this.tsiLicenseAdvanced.Size = new System.Drawing.Size(127, 22);
			this.tsiLicenseAdvanced.Text = "Advanced";
			this.tsiLicenseAdvanced.Click += new System.EventHandler(this.TsiLicenseAdvanced_Click);
			// 
			// tsiReleaseLicense
			// 
			this.tsiReleaseLicense.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.LicenseRemove;
			this.tsiReleaseLicense.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.tsiReleaseLicense.Name = "tsiReleaseLicense";
			this.tsiReleaseLicense.Size = new System.Drawing.Size(214, 22);
			this.tsiReleaseLicense.Text = "Release License";
			this.tsiReleaseLicense.Click += new System.EventHandler(this.TsiReleaseLicense_Click);
			// 
			// toolStripMenuItem3
			// 
			this.toolStripMenuItem3.Name = "toolStripMenuItem3";
			this.toolStripMenuItem3.Size = new System.Drawing.Size(211, 6);
			// 
			// tsiHelp
			// 
			this.tsiHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
			this.tsiHelp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.tsiHelp.Name = "tsiHelp";
			this.tsiHelp.Size = new System.Drawing.Size(214, 22);
			this.tsiHelp.Text = "Help";
			this.tsiHelp.Click += new System.EventHandler(this.TsiHelp_Click);
			// 
			// toolStripMenuItem4
			// 
			this.toolStripMenuItem4.Name = "toolStripMenuItem4";
			this.toolStripMenuItem4.Size = new System.Drawing.Size(211, 6);
			// 
			// tsiAbout
			// 
			this.tsiAbout.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about2;
			this.tsiAbout.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.tsiAbout.Name = "tsiAbout";
			this.tsiAbout.Size = new System.Drawing.Size(214, 22);
			this.tsiAbout.Text = "About...";
			this.tsiAbout.Click += new System.EventHandler(this.AboutToolStripMenuItem_Click);
			// 
			// tsbSubConfig
			// 
			this.tsbSubConfig.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
			this.tsbSubConfig.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.tsbSubConfig.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SubConfigPlay_16;
			this.tsbSubConfig.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.tsbSubConfig.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.tsbSubConfig.Name = "tsbSubConfig";
			this.tsbSubConfig.Size = new System.Drawing.Size(29, 29);
			this.tsbSubConfig.Text = "toolStripDropDownButton1";
			this.tsbSubConfig.ToolTipText = "Switch to configurable subassembly";
			this.tsbSubConfig.DropDownClosed += new System.EventHandler(this.tsbSubConfig_DropDownClosed);
			this.tsbSubConfig.DropDownOpening += new System.EventHandler(this.tsbSubConfig_DropDownOpening);
			// 
			// tsbPackAndGo
			// 
			this.tsbPackAndGo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
			this.tsbPackAndGo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.tsbPackAndGo.Image = ((System.Drawing.Image)(resources.GetObject("tsbPackAndGo.Image")));
			this.tsbPackAndGo.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.tsbPackAndGo.Name = "tsbPackAndGo";
			this.tsbPackAndGo.Size = new System.Drawing.Size(28, 29);
			this.tsbPackAndGo.Text = "Pack & Go";
			this.tsbPackAndGo.ToolTipText = "Pack and Go";
			this.tsbPackAndGo.Click += new System.EventHandler(this.tsbPackAndGo_Click);
			// 
			// MainImageList
			// 
			this.MainImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("MainImageList.ImageStream")));
			this.MainImageList.TransparentColor = System.Drawing.Color.Transparent;
			this.MainImageList.Images.SetKeyName(0, "ASM");
			this.MainImageList.Images.SetKeyName(1, "ASMALT");
			this.MainImageList.Images.SetKeyName(2, "ASMFAM");
			this.MainImageList.Images.SetKeyName(3, "PART");
			this.MainImageList.Images.SetKeyName(4, "PARTALT");
			this.MainImageList.Images.SetKeyName(5, "PARFAM");
			this.MainImageList.Images.SetKeyName(6, "PATITEM");
			this.MainImageList.Images.SetKeyName(7, "COPYPART");
			this.MainImageList.Images.SetKeyName(8, "DRAFT");
			this.MainImageList.Images.SetKeyName(9, "ASMINT");
			this.MainImageList.Images.SetKeyName(10, "PARTINT");
			this.MainImageList.Images.SetKeyName(11, "STAR");
			this.MainImageList.Images.SetKeyName(12, "FILE");
			this.MainImageList.Images.SetKeyName(13, "INPUT");
			this.MainImageList.Images.SetKeyName(14, "DELETE");
			this.MainImageList.Images.SetKeyName(15, "CANCEL");
			this.MainImageList.Images.SetKeyName(16, "CHECK");
			this.MainImageList.Images.SetKeyName(17, "THREEDOT");
			this.MainImageList.Images.SetKeyName(18, "CONST");
			this.MainImageList.Images.SetKeyName(19, "TAG");
			this.MainImageList.Images.SetKeyName(20, "EDIT");
			this.MainImageList.Images.SetKeyName(21, "FIELD");
			this.MainImageList.Images.SetKeyName(22, "FIELDHID");
			this.MainImageList.Images.SetKeyName(23, "FIELDVIS");
			this.MainImageList.Images.SetKeyName(24, "FUNCTION");
			this.MainImageList.Images.SetKeyName(25, "OPTIONS");
			this.MainImageList.Images.SetKeyName(26, "VARBIND");
			this.MainImageList.Images.SetKeyName(27, "PROPBIND");
			this.MainImageList.Images.SetKeyName(28, "TRUTHTABLE");
			this.MainImageList.Images.SetKeyName(29, "CONDTABLE");
			this.MainImageList.Images.SetKeyName(30, "CADPROP");
			this.MainImageList.Images.SetKeyName(31, "CADVAR");
			this.MainImageList.Images.SetKeyName(32, "FUNCRULE");
			this.MainImageList.Images.SetKeyName(33, "SAVE");
			this.MainImageList.Images.SetKeyName(34, "OPEN");
			this.MainImageList.Images.SetKeyName(35, "MISSINGFILE");
			this.MainImageList.Images.SetKeyName(36, "FEATURE");
			this.MainImageList.Images.SetKeyName(37, "CAT-DRAFTING");
			this.MainImageList.Images.SetKeyName(38, "CAT-WORKFLOW");
			this.MainImageList.Images.SetKeyName(39, "CAT-MODELING");
			this.MainImageList.Images.SetKeyName(40, "CAT-PARAMETERS");
			this.MainImageList.Images.SetKeyName(41, "FEATURE-SUPPRESS");
			this.MainImageList.Images.SetKeyName(42, "COMP-REMOVE");
			this.MainImageList.Images.SetKeyName(43, "COMP-REPLACE");
			this.MainImageList.Images.SetKeyName(44, "COMP-RENAME");
			this.MainImageList.Images.SetKeyName(45, "MATERIAL-SET");
			this.MainImageList.Images.SetKeyName(46, "FACESTYLE-SET");
			this.MainImageList.Images.SetKeyName(47, "CAD-COMMAND");
			this.MainImageList.Images.SetKeyName(48, "PLACE-PART");
			this.MainImageList.Images.SetKeyName(49, "DRAFT-UPDATE");
			this.MainImageList.Images.SetKeyName(50, "CODE-REMARKS");
			this.MainImageList.Images.SetKeyName(51, "CODE-GROUP");
			this.MainImageList.Images.SetKeyName(52, "CODE-GROUPEND");
			this.MainImageList.Images.SetKeyName(53, "CODE-LOOP");
			this.MainImageList.Images.SetKeyName(54, "CODE-LOOPNEXT");
			this.MainImageList.Images.SetKeyName(55, "CODE-COMMAND");
			this.MainImageList.Images.SetKeyName(56, "CODE-EVAL");
			this.MainImageList.Images.SetKeyName(57, "CALL-CONFIG");
			this.MainImageList.Images.SetKeyName(58, "COMP-CONFIG");
			this.MainImageList.Images.SetKeyName(59, "QUICK-SHEET");
			// 
			// HeaderPanel
			// 
			this.HeaderPanel.AutoSize = true;
			this.HeaderPanel.BackColor = System.Drawing.SystemColors.Control;
			this.HeaderPanel.Controls.Add(this.toolStrip1);
			this.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top;
			this.HeaderPanel.Location = new System.Drawing.Point(0, 0);
			this.HeaderPanel.Margin = new System.Windows.Forms.Padding(0);
			this.HeaderPanel.Name = "HeaderPanel";
			this.HeaderPanel.Size = new System.Drawing.Size(327, 32);
			this.HeaderPanel.TabIndex = 4;
			// 
			// WizardPageContainer
			// 
			this.WizardPageContainer.Dock = System.Windows.Forms.DockStyle.Fill;
			this.WizardPageContainer.Location = new System.Drawing.Point(0, 32);
			this.WizardPageContainer.Margin = new System.Windows.Forms.Padding(0);
			this.WizardPageContainer.Name = "WizardPageContainer";
			this.WizardPageContainer.Size = new System.Drawing.Size(327, 483);
			this.WizardPageContainer.TabIndex = 0;
			// 
			// imageListSteps
			// 
			this.imageListSteps.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListSteps.ImageStream")));
			this.imageListSteps.TransparentColor = System.Drawing.Color.Transparent;
			this.imageListSteps.Images.SetKeyName(0, "Step1Icon-INACTIVE");
			this.imageListSteps.Images.SetKeyName(1, "Step1Icon-CURRENT");
			this.imageListSteps.Images.SetKeyName(2, "Step1Icon-DONE");
			this.imageListSteps.Images.SetKeyName(3, "Step2Icon-INACTIVE");
			this.imageListSteps.Images.SetKeyName(4, "Step2Icon-CURRENT");
			this.imageListSteps.Images.SetKeyName(5, "Step2Icon-DONE");
			this.imageListSteps.Images.SetKeyName(6, "Step3Icon-INACTIVE");
			this.imageListSteps.Images.SetKeyName(7, "Step3Icon-CURRENT");
			this.imageListSteps.Images.SetKeyName(8, "Step3Icon-DONE");
			this.imageListSteps.Images.SetKeyName(9, "Step4Icon-INACTIVE");
			this.imageListSteps.Images.SetKeyName(10, "Step4Icon-CURRENT");
			this.imageListSteps.Images.SetKeyName(11, "Step4Icon-DONE");
			this.imageListSteps.Images.SetKeyName(12, "Run-INACTIVE");
			this.imageListSteps.Images.SetKeyName(13, "Run-CURRENT");
			this.imageListSteps.Images.SetKeyName(14, "SpacerGray");
			this.imageListSteps.Images.SetKeyName(15, "SpacerBlu");
			// 
			// openFileDialog1
			// 
			this.openFileDialog1.FileName = "openFileDialog1";
			// 
			// MyEdgeBarControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.AutoSize = true;
			this.BackColor = System.Drawing.SystemColors.Window;
			this.Controls.Add(this.WizardPageContainer);
			this.Controls.Add(this.HeaderPanel);
			this.Name = "MyEdgeBarControl";
			this.Size = new System.Drawing.Size(327, 515);
			this.ToolTip = "Design Configurator";
			this.AfterInitialize += new System.EventHandler(this.MyEdgeBarControl_AfterInitialize);
			this.Load += new System.EventHandler(this.MyEdgeBarControl_Load);
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.MyEdgeBarControl_KeyDown);
			this.toolStrip1.ResumeLayout(false);
			this.toolStrip1.PerformLayout();
			this.HeaderPanel.ResumeLayout(false);
			this.HeaderPanel.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private System.Windows.Forms.ToolStrip toolStrip1;
		private System.Windows.Forms.ToolStripLabel tslSteps;
		private System.Windows.Forms.ToolStripButton tsbStep1;
		private System.Windows.Forms.ToolStripLabel tslStep1;
		private System.Windows.Forms.ToolStripButton tsbStep2;
		private System.Windows.Forms.ToolStripLabel tslStep2;
		private System.Windows.Forms.ToolStripButton tsbStep3;
		private System.Windows.Forms.ToolStripLabel tslStep3;
		private System.Windows.Forms.ToolStripButton tsbStep4;
		private System.Windows.Forms.ToolStripLabel tslStep4;
		private System.Windows.Forms.ToolStripButton tsbStep5;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
		private System.Windows.Forms.ToolStripSplitButton tsbSettings;
		private System.Windows.Forms.ToolStripMenuItem tsiSearch;
		private System.Windows.Forms.ToolStripTextBox toolStripTextBoxSearch;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem tsiSettings;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem2;
		private System.Windows.Forms.ToolStripMenuItem tsiSwitchLicense;
		private System.Windows.Forms.ToolStripMenuItem tsiLicenseBasic;
		private System.Windows.Forms.ToolStripMenuItem tsiLicenseStandard;
		private System.Windows.Forms.ToolStripMenuItem tsiLicenseAdvanced;
		private System.Windows.Forms.ToolStripMenuItem tsiReleaseLicense;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem3;
		private System.Windows.Forms.ToolStripMenuItem tsiHelp;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem4;
		private System.Windows.Forms.ToolStripMenuItem tsiAbout;
		private System.Windows.Forms.ToolStripDropDownButton tsbSubConfig;
		private System.Windows.Forms.ToolStripButton tsbPackAndGo;
		private System.Windows.Forms.ImageList MainImageList;
		private System.Windows.Forms.ToolTip toolTip1;
		private System.Windows.Forms.Panel HeaderPanel;
		private System.Windows.Forms.Panel WizardPageContainer;
		private System.Windows.Forms.ImageList imageListSteps;
		private System.Windows.Forms.SaveFileDialog saveFileDialog1;
		private System.Windows.Forms.OpenFileDialog openFileDialog1;
	}
}

namespace DrawingCompare
{
    partial class DrawingCompareForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DrawingCompareForm));
            this.grpBox_ExComparison = new System.Windows.Forms.GroupBox();
            this.btn_OpenExistingComparison = new System.Windows.Forms.Button();
            this.edt_ExFileOpenPath = new System.Windows.Forms.TextBox();
            this.lbl_ExFileOpen = new System.Windows.Forms.Label();
            this.lbl_firstFileSheet = new System.Windows.Forms.Label();
            this.cmb_firstFileSheets = new System.Windows.Forms.ComboBox();
            this.grpBox_NewComparison = new System.Windows.Forms.GroupBox();
            this.label1 = new System.Windows.Forms.Label();
            this.ResolutionTrackBar = new System.Windows.Forms.TrackBar();
            this.btn_Save = new System.Windows.Forms.Button();
            this.btn_Compare = new System.Windows.Forms.Button();
            this.cmb_secondFileSheets = new System.Windows.Forms.ComboBox();
            this.lbl_secondFileSheet = new System.Windows.Forms.Label();
            this.btn_secondFileOpenBrowse = new System.Windows.Forms.Button();
            this.edt_SecondFileOpenPath = new System.Windows.Forms.TextBox();
            this.lbl_secondFileOpen = new System.Windows.Forms.Label();
            this.btn_firstFileOpenBrowse = new System.Windows.Forms.Button();
            this.edt_FirstFileOpenPath = new System.Windows.Forms.TextBox();
            this.lbl_firstFileOpen = new System.Windows.Forms.Label();
            this.grpBox_Display = new System.Windows.Forms.GroupBox();
            this.lbl_Background = new System.Windows.Forms.Label();
            this.chkBox_ShowSecondFileElements = new System.Windows.Forms.CheckBox();
            this.chkBox_ShowFirstFileElements = new System.Windows.Forms.CheckBox();
            this.lbl_Colors = new System.Windows.Forms.Label();
            this.cmb_ViewMode = new System.Windows.Forms.ComboBox();
            this.lbl_ViewMode = new System.Windows.Forms.Label();
            this.pnl_PreviewLayout = new System.Windows.Forms.Panel();
            this.tablePnl_MultipleImagesLayout = new System.Windows.Forms.TableLayoutPanel();
            this.tablePnl_SecondFilePreviewLayout = new System.Windows.Forms.TableLayoutPanel();
            this.lbl_SecondFilePreview = new System.Windows.Forms.Label();
            this.tablePnl_DiffPreviewImageLayout = new System.Windows.Forms.TableLayoutPanel();
            this.lbl_DifferencePreview = new System.Windows.Forms.Label();
            this.tablePnl_FirstFilePreviewLayout = new System.Windows.Forms.TableLayoutPanel();
            this.lbl_FirstFilePreview = new System.Windows.Forms.Label();
            this.tablePnl_InfoPreviewLayout = new System.Windows.Forms.TableLayoutPanel();
            this.lbl_InfoPreview = new System.Windows.Forms.Label();
            this.infoPanel = new System.Windows.Forms.Panel();
            this.lbl_DifferentPixels = new System.Windows.Forms.Label();
            this.lbl_File2LastSaved = new System.Windows.Forms.Label();
            this.lbl_File1LastSaved = new System.Windows.Forms.Label();
            this.lbl_File2Size = new System.Windows.Forms.Label();
            this.lbl_File1Size = new System.Windows.Forms.Label();
            this.lbl_File2Version = new System.Windows.Forms.Label();
            this.lbl_File1Version = new System.Windows.Forms.Label();
            this.tablePnl_ViewPortsHost = new System.Windows.Forms.TableLayoutPanel();
            this.saveFileDialog = new System.Windows.Forms.SaveFileDialog();
            this.colorDialog = new System.Windows.Forms.ColorDialog();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.btn_ZoomArea = new System.Windows.Forms.CheckBox();
            this.btn_Pan = new System.Windows.Forms.CheckBox();
            this.btn_Zoom = new System.Windows.Forms.CheckBox();
            this.btn_Fit = new System.Windows.Forms.Button();
            this.openFileDialogExComparison = new System.Windows.Forms.OpenFileDialog();
            this.imageBox_SecondFilePreview = new DrawingCompare.ImageBox();
            this.imageBox_DifferencePreview = new DrawingCompare.ImageBox();
            this.imageBox_FirstFilePreview = new DrawingCompare.ImageBox();
            this.imageBox_Information = new DrawingCompare.ImageBox();
            this.cmb_Background = new DrawingCompare.ColorBox();
            this.cmb_SecondFileDisplayColor = new DrawingCompare.ColorBox();
            this.cmb_FirstFileDisplayColor = new DrawingCompare.ColorBox();
            this.grpBox_ExComparison.SuspendLayout();
            this.grpBox_NewComparison.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ResolutionTrackBar)).BeginInit();
            this.grpBox_Display.SuspendLayout();
            this.pnl_PreviewLayout.SuspendLayout();
            this.tablePnl_MultipleImagesLayout.SuspendLayout();
            this.tablePnl_SecondFilePreviewLayout.SuspendLayout();
            this.tablePnl_DiffPreviewImageLayout.SuspendLayout();
            this.tablePnl_FirstFilePreviewLayout.SuspendLayout();
            this.tablePnl_InfoPreviewLayout.SuspendLayout();
            this.infoPanel.SuspendLayout();
            this.tablePnl_ViewPortsHost.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.imageBox_SecondFilePreview)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imageBox_DifferencePreview)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imageBox_FirstFilePreview)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imageBox_Information)).BeginInit();
            this.SuspendLayout();
            // 
            // grpBox_ExComparison
            // 
            resources.ApplyResources(this.grpBox_ExComparison, "grpBox_ExComparison");
            this.grpBox_ExComparison.Controls.Add(this.btn_OpenExistingComparison);
            this.grpBox_ExComparison.Controls.Add(this.edt_ExFileOpenPath);
            this.grpBox_ExComparison.Controls.Add(this.lbl_ExFileOpen);
            this.grpBox_ExComparison.Name = "grpBox_ExComparison";
            this.grpBox_ExComparison.TabStop = false;
            this.toolTip.SetToolTip(this.grpBox_ExComparison, resources.GetString("grpBox_ExComparison.ToolTip"));
            // 
            // btn_OpenExistingComparison
            // 
            resources.ApplyResources(this.btn_OpenExistingComparison, "btn_OpenExistingComparison");
            this.btn_OpenExistingComparison.Name = "btn_OpenExistingComparison";
            this.toolTip.SetToolTip(this.btn_OpenExistingComparison, resources.GetString("btn_OpenExistingComparison.ToolTip"));
            this.btn_OpenExistingComparison.UseVisualStyleBackColor = true;
            this.btn_OpenExistingComparison.Click += new System.EventHandler(this.btn_OpenExistingComparison_Click);
            // 
            // edt_ExFileOpenPath
            // 
            resources.ApplyResources(this.edt_ExFileOpenPath, "edt_ExFileOpenPath");
            this.edt_ExFileOpenPath.Name = "edt_ExFileOpenPath";
            this.edt_ExFileOpenPath.ReadOnly = true;
            this.edt_ExFileOpenPath.TabStop = false;
            this.toolTip.SetToolTip(this.edt_ExFileOpenPath, resources.GetString("edt_ExFileOpenPath.ToolTip"));
            // 
            // lbl_ExFileOpen
            // 
            resources.ApplyResources(this.lbl_ExFileOpen, "lbl_ExFileOpen");
            this.lbl_ExFileOpen.Name = "lbl_ExFileOpen";
            this.toolTip.SetToolTip(this.lbl_ExFileOpen, resources.GetString("lbl_ExFileOpen.ToolTip"));
            // 
            // lbl_firstFileSheet
            // 
            resources.ApplyResources(this.lbl_firstFileSheet, "lbl_firstFileSheet");
            this.lbl_firstFileSheet.Name = "lbl_firstFileSheet";
            this.toolTip.SetToolTip(this.lbl_firstFileSheet, resources.GetString("lbl_firstFileSheet.ToolTip"));
            // 
            // cmb_firstFileSheets
            // 
            resources.ApplyResources(this.cmb_firstFileSheets, "cmb_firstFileSheets");
            this.cmb_firstFileSheets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_firstFileSheets.FormattingEnabled = true;
            this.cmb_firstFileSheets.Name = "cmb_firstFileSheets";
            this.toolTip.SetToolTip(this.cmb_firstFileSheets, resources.GetString("cmb_firstFileSheets.ToolTip"));
            this.cmb_firstFileSheets.SelectedValueChanged += new System.EventHandler(this.cmb_FileSheets_SelectedValueChanged);
            // 
            // grpBox_NewComparison
            // 
            resources.ApplyResources(this.grpBox_NewComparison, "grpBox_NewComparison");
            this.grpBox_NewComparison.Controls.Add(this.label1);
            this.grpBox_NewComparison.Controls.Add(this.ResolutionTrackBar);
            this.grpBox_NewComparison.Controls.Add(this.btn_Save);
            this.grpBox_NewComparison.Controls.Add(this.btn_Compare);
            this.grpBox_NewComparison.Controls.Add(this.cmb_secondFileSheets);
            this.grpBox_NewComparison.Controls.Add(this.lbl_secondFileSheet);
            this.grpBox_NewComparison.Controls.Add(this.btn_secondFileOpenBrowse);
            this.grpBox_NewComparison.Controls.Add(this.edt_SecondFileOpenPath);
            this.grpBox_NewComparison.Controls.Add(this.lbl_secondFileOpen);
            this.grpBox_NewComparison.Controls.Add(this.btn_firstFileOpenBrowse);
            this.grpBox_NewComparison.Controls.Add(this.edt_FirstFileOpenPath);
            this.grpBox_NewComparison.Controls.Add(this.lbl_firstFileOpen);
            this.grpBox_NewComparison.Controls.Add(this.cmb_firstFileSheets);
            this.grpBox_NewComparison.Controls.Add(this.lbl_firstFileSheet);
            this.grpBox_NewComparison.Name = "grpBox_NewComparison";
            this.grpBox_NewComparison.TabStop = false;
            this.toolTip.SetToolTip(this.grpBox_NewComparison, resources.GetString("grpBox_NewComparison.ToolTip"));
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            this.toolTip.SetToolTip(this.label1, resources.GetString("label1.ToolTip"));
            // 
            // ResolutionTrackBar
            // 
            resources.ApplyResources(this.ResolutionTrackBar, "ResolutionTrackBar");
            this.ResolutionTrackBar.LargeChange = 1;
            this.ResolutionTrackBar.Maximum = 3;
            this.ResolutionTrackBar.Name = "ResolutionTrackBar";
            this.toolTip.SetToolTip(this.ResolutionTrackBar, resources.GetString("ResolutionTrackBar.ToolTip"));
            this.ResolutionTrackBar.Value = 1;
            // 
            // btn_Save
            // 
            resources.ApplyResources(this.btn_Save, "btn_Save");
            this.btn_Save.Image = global::DrawingCompare.Properties.Resources.CompDV_Save;
            this.btn_Save.Name = "btn_Save";
            this.toolTip.SetToolTip(this.btn_Save, resources.GetString("btn_Save.ToolTip"));
            this.btn_Save.UseVisualStyleBackColor = true;
            this.btn_Save.Click += new System.EventHandler(this.btn_Save_Click);
            // 
            // btn_Compare
            // 
            resources.ApplyResources(this.btn_Compare, "btn_Compare");
            this.btn_Compare.Image = global::DrawingCompare.Properties.Resources.CompDV_Compare;
            this.btn_Compare.Name = "btn_Compare";
            this.toolTip.SetToolTip(this.btn_Compare, resources.GetString("btn_Compare.ToolTip"));
            this.btn_Compare.UseVisualStyleBackColor = true;
            this.btn_Compare.Click += new System.EventHandler(this.btn_Compare_Click);
            // 
            // cmb_secondFileSheets
            // 
            resources.ApplyResources(this.cmb_secondFileSheets, "cmb_secondFileSheets");
            this.cmb_secondFileSheets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_secondFileSheets.FormattingEnabled = true;
            this.cmb_secondFileSheets.Name = "cmb_secondFileSheets";
            this.toolTip.SetToolTip(this.cmb_secondFileSheets, resources.GetString("cmb_secondFileSheets.ToolTip"));
            this.cmb_secondFileSheets.SelectedValueChanged += new System.EventHandler(this.cmb_FileSheets_SelectedValueChanged);
            // 
            // lbl_secondFileSheet
            // 
            resources.ApplyResources(this.lbl_secondFileSheet, "lbl_secondFileSheet");
            this.lbl_secondFileSheet.Name = "lbl_secondFileSheet";
            this.toolTip.SetToolTip(this.lbl_secondFileSheet, resources.GetString("lbl_secondFileSheet.ToolTip"));
            // 
            // btn_secondFileOpenBrowse
            // 
            resources.ApplyResources(this.btn_secondFileOpenBrowse, "btn_secondFileOpenBrowse");
            this.btn_secondFileOpenBrowse.Name = "btn_secondFileOpenBrowse";
            this.toolTip.SetToolTip(this.btn_secondFileOpenBrowse, resources.GetString("btn_secondFileOpenBrowse.ToolTip"));
            this.btn_secondFileOpenBrowse.UseVisualStyleBackColor = true;
            this.btn_secondFileOpenBrowse.Click += new System.EventHandler(this.btn_FileOpenBrowse_Click);
            // 
            // edt_SecondFileOpenPath
            // 
            resources.ApplyResources(this.edt_SecondFileOpenPath, "edt_SecondFileOpenPath");
            this.edt_SecondFileOpenPath.Name = "edt_SecondFileOpenPath";
            this.edt_SecondFileOpenPath.ReadOnly = true;
            this.edt_SecondFileOpenPath.TabStop = false;
            this.toolTip.SetToolTip(this.edt_SecondFileOpenPath, resources.GetString("edt_SecondFileOpenPath.ToolTip"));
            // 
            // lbl_secondFileOpen
            // 
            resources.ApplyResources(this.lbl_secondFileOpen, "lbl_secondFileOpen");
            this.lbl_secondFileOpen.Name = "lbl_secondFileOpen";
            this.toolTip.SetToolTip(this.lbl_secondFileOpen, resources.GetString("lbl_secondFileOpen.ToolTip"));
            // 
            // btn_firstFileOpenBrowse
            // 
            resources.ApplyResources(this.btn_firstFileOpenBrowse, "btn_firstFileOpenBrowse");
            this.btn_firstFileOpenBrowse.Name = "btn_firstFileOpenBrowse";
            this.toolTip.SetToolTip(this.btn_firstFileOpenBrowse, resources.GetString("btn_firstFileOpenBrowse.ToolTip"));
            this.btn_firstFileOpenBrowse.UseVisualStyleBackColor = true;
            this.btn_firstFileOpenBrowse.Click += new System.EventHandler(this.btn_FileOpenBrowse_Click);
            // 
            // edt_FirstFileOpenPath
            // 
            resources.ApplyResources(this.edt_FirstFileOpenPath, "edt_FirstFileOpenPath");
            this.edt_FirstFileOpenPath.Name = "edt_FirstFileOpenPath";
            this.edt_FirstFileOpenPath.ReadOnly = true;
            this.edt_FirstFileOpenPath.TabStop = false;
            this.toolTip.SetToolTip(this.edt_FirstFileOpenPath, resources.GetString("edt_FirstFileOpenPath.ToolTip"));
            // 
            // lbl_firstFileOpen
            // 
            resources.ApplyResources(this.lbl_firstFileOpen, "lbl_firstFileOpen");
            this.lbl_firstFileOpen.Name = "lbl_firstFileOpen";
            this.toolTip.SetToolTip(this.lbl_firstFileOpen, resources.GetString("lbl_firstFileOpen.ToolTip"));
            // 
            // grpBox_Display
            // 
            resources.ApplyResources(this.grpBox_Display, "grpBox_Display");
            this.grpBox_Display.Controls.Add(this.lbl_Background);
            this.grpBox_Display.Controls.Add(this.cmb_Background);
            this.grpBox_Display.Controls.Add(this.cmb_SecondFileDisplayColor);
            this.grpBox_Display.Controls.Add(this.chkBox_ShowSecondFileElements);
            this.grpBox_Display.Controls.Add(this.cmb_FirstFileDisplayColor);
            this.grpBox_Display.Controls.Add(this.chkBox_ShowFirstFileElements);
            this.grpBox_Display.Controls.Add(this.lbl_Colors);
            this.grpBox_Display.Controls.Add(this.cmb_ViewMode);
            this.grpBox_Display.Controls.Add(this.lbl_ViewMode);
            this.grpBox_Display.Name = "grpBox_Display";
            this.grpBox_Display.TabStop = false;
            this.toolTip.SetToolTip(this.grpBox_Display, resources.GetString("grpBox_Display.ToolTip"));
            // 
            // lbl_Background
            // 
            resources.ApplyResources(this.lbl_Background, "lbl_Background");
            this.lbl_Background.Name = "lbl_Background";
            this.toolTip.SetToolTip(this.lbl_Background, resources.GetString("lbl_Background.ToolTip"));
            // 
            // chkBox_ShowSecondFileElements
            // 
            resources.ApplyResources(this.chkBox_ShowSecondFileElements, "chkBox_ShowSecondFileElements");
            this.chkBox_ShowSecondFileElements.Checked = true;
            this.chkBox_ShowSecondFileElements.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkBox_ShowSecondFileElements.Name = "chkBox_ShowSecondFileElements";
            this.toolTip.SetToolTip(this.chkBox_ShowSecondFileElements, resources.GetString("chkBox_ShowSecondFileElements.ToolTip"));
            this.chkBox_ShowSecondFileElements.UseVisualStyleBackColor = true;
            this.chkBox_ShowSecondFileElements.CheckedChanged += new System.EventHandler(this.chkBox_ShowSecondFileElements_CheckedChanged);
            // 
            // chkBox_ShowFirstFileElements
            // 
            resources.ApplyResources(this.chkBox_ShowFirstFileElements, "chkBox_ShowFirstFileElements");
            this.chkBox_ShowFirstFileElements.Checked = true;
            this.chkBox_ShowFirstFileElements.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkBox_ShowFirstFileElements.Name = "chkBox_ShowFirstFileElements";
            this.toolTip.SetToolTip(this.chkBox_ShowFirstFileElements, resources.GetString("chkBox_ShowFirstFileElements.ToolTip"));
            this.chkBox_ShowFirstFileElements.UseVisualStyleBackColor = true;
            this.chkBox_ShowFirstFileElements.CheckedChanged += new System.EventHandler(this.chkBox_ShowFirstFileElements_CheckedChanged);
            // 
            // lbl_Colors
            // 
            resources.ApplyResources(this.lbl_Colors, "lbl_Colors");
            this.lbl_Colors.Name = "lbl_Colors";
            this.toolTip.SetToolTip(this.lbl_Colors, resources.GetString("lbl_Colors.ToolTip"));
            // 
            // cmb_ViewMode
            // 
            resources.ApplyResources(this.cmb_ViewMode, "cmb_ViewMode");
            this.cmb_ViewMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_ViewMode.FormattingEnabled = true;
            this.cmb_ViewMode.Name = "cmb_ViewMode";
            this.toolTip.SetToolTip(this.cmb_ViewMode, resources.GetString("cmb_ViewMode.ToolTip"));
            this.cmb_ViewMode.SelectedIndexChanged += new System.EventHandler(this.cmb_ViewMode_SelectedIndexChanged);
            // 
            // lbl_ViewMode
            // 
            resources.ApplyResources(this.lbl_ViewMode, "lbl_ViewMode");
            this.lbl_ViewMode.Name = "lbl_ViewMode";
            this.toolTip.SetToolTip(this.lbl_ViewMode, resources.GetString("lbl_ViewMode.ToolTip"));
            // 
            // pnl_PreviewLayout
            // 
            resources.ApplyResources(this.pnl_PreviewLayout, "pnl_PreviewLayout");
            this.pnl_PreviewLayout.Controls.Add(this.tablePnl_MultipleImagesLayout);
            this.pnl_PreviewLayout.Name = "pnl_PreviewLayout";
            this.toolTip.SetToolTip(this.pnl_PreviewLayout, resources.GetString("pnl_PreviewLayout.ToolTip"));
            // 
            // tablePnl_MultipleImagesLayout
            // 
            resources.ApplyResources(this.tablePnl_MultipleImagesLayout, "tablePnl_MultipleImagesLayout");
            this.tablePnl_MultipleImagesLayout.Controls.Add(this.tablePnl_SecondFilePreviewLayout, 1, 1);
            this.tablePnl_MultipleImagesLayout.Controls.Add(this.tablePnl_DiffPreviewImageLayout, 0, 0);
            this.tablePnl_MultipleImagesLayout.Controls.Add(this.tablePnl_FirstFilePreviewLayout, 0, 1);
            this.tablePnl_MultipleImagesLayout.Controls.Add(this.tablePnl_InfoPreviewLayout, 1, 0);
            this.tablePnl_MultipleImagesLayout.Name = "tablePnl_MultipleImagesLayout";
            this.toolTip.SetToolTip(this.tablePnl_MultipleImagesLayout, resources.GetString("tablePnl_MultipleImagesLayout.ToolTip"));
            // 
            // tablePnl_SecondFilePreviewLayout
            // 
            resources.ApplyResources(this.tablePnl_SecondFilePreviewLayout, "tablePnl_SecondFilePreviewLayout");
            this.tablePnl_SecondFilePreviewLayout.Controls.Add(this.lbl_SecondFilePreview, 0, 0);
            this.tablePnl_SecondFilePreviewLayout.Controls.Add(this.imageBox_SecondFilePreview, 0, 1);
            this.tablePnl_SecondFilePreviewLayout.Name = "tablePnl_SecondFilePreviewLayout";
            this.toolTip.SetToolTip(this.tablePnl_SecondFilePreviewLayout, resources.GetString("tablePnl_SecondFilePreviewLayout.ToolTip"));
            // 
            // lbl_SecondFilePreview
            // 
            resources.ApplyResources(this.lbl_SecondFilePreview, "lbl_SecondFilePreview");
            this.lbl_SecondFilePreview.Name = "lbl_SecondFilePreview";
            this.toolTip.SetToolTip(this.lbl_SecondFilePreview, resources.GetString("lbl_SecondFilePreview.ToolTip"));
            // 
            // tablePnl_DiffPreviewImageLayout
            // 
            resources.ApplyResources(this.tablePnl_DiffPreviewImageLayout, "tablePnl_DiffPreviewImageLayout");
            this.tablePnl_DiffPreviewImageLayout.Controls.Add(this.lbl_DifferencePreview, 0, 0);
            this.tablePnl_DiffPreviewImageLayout.Controls.Add(this.imageBox_DifferencePreview, 0, 1);
            this.tablePnl_DiffPreviewImageLayout.Name = "tablePnl_DiffPreviewImageLayout";
            this.toolTip.SetToolTip(this.tablePnl_DiffPreviewImageLayout, resources.GetString("tablePnl_DiffPreviewImageLayout.ToolTip"));
            // 
            // lbl_DifferencePreview
            // 
            resources.ApplyResources(this.lbl_DifferencePreview, "lbl_DifferencePreview");
            this.lbl_DifferencePreview.Name = "lbl_DifferencePreview";
            this.toolTip.SetToolTip(this.lbl_DifferencePreview, resources.GetString("lbl_DifferencePreview.ToolTip"));
            // 
            // tablePnl_FirstFilePreviewLayout
            // 
            resources.ApplyResources(this.tablePnl_FirstFilePreviewLayout, "tablePnl_FirstFilePreviewLayout");
            this.tablePnl_FirstFilePreviewLayout.Controls.Add(this.lbl_FirstFilePreview, 0, 0);
            this.tablePnl_FirstFilePreviewLayout.Controls.Add(this.imageBox_FirstFilePreview, 0, 1);
            this.tablePnl_FirstFilePreviewLayout.Name = "tablePnl_FirstFilePreviewLayout";
            this.toolTip.SetToolTip(this.tablePnl_FirstFilePreviewLayout, resources.GetString("tablePnl_FirstFilePreviewLayout.ToolTip"));
            // 
            // lbl_FirstFilePreview
            // 
            resources.ApplyResources(this.lbl_FirstFilePreview, "lbl_FirstFilePreview");
            this.lbl_FirstFilePreview.Name = "lbl_FirstFilePreview";
            this.toolTip.SetToolTip(this.lbl_FirstFilePreview, resources.GetString("lbl_FirstFilePreview.ToolTip"));
            // 
            // tablePnl_InfoPreviewLayout
            // 
            resources.ApplyResources(this.tablePnl_InfoPreviewLayout, "tablePnl_InfoPreviewLayout");
            this.tablePnl_InfoPreviewLayout.Controls.Add(this.lbl_InfoPreview, 0, 0);
            this.tablePnl_InfoPreviewLayout.Controls.Add(this.infoPanel, 0, 1);
            this.tablePnl_InfoPreviewLayout.Name = "tablePnl_InfoPreviewLayout";
            this.toolTip.SetToolTip(this.tablePnl_InfoPreviewLayout, resources.GetString("tablePnl_InfoPreviewLayout.ToolTip"));
            // 
            // lbl_InfoPreview
            // 
            resources.ApplyResources(this.lbl_InfoPreview, "lbl_InfoPreview");
            this.lbl_InfoPreview.Name = "lbl_InfoPreview";
            this.toolTip.SetToolTip(this.lbl_InfoPreview, resources.GetString("lbl_InfoPreview.ToolTip"));
            // 
            // infoPanel
            // 
            resources.ApplyResources(this.infoPanel, "infoPanel");
            this.infoPanel.BackColor = System.Drawing.SystemColors.Control;
            this.infoPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.infoPanel.Controls.Add(this.imageBox_Information);
            this.infoPanel.Controls.Add(this.lbl_DifferentPixels);
            this.infoPanel.Controls.Add(this.lbl_File2LastSaved);
            this.infoPanel.Controls.Add(this.lbl_File1LastSaved);
            this.infoPanel.Controls.Add(this.lbl_File2Size);
            this.infoPanel.Controls.Add(this.lbl_File1Size);
            this.infoPanel.Controls.Add(this.lbl_File2Version);
            this.infoPanel.Controls.Add(this.lbl_File1Version);
            this.infoPanel.Name = "infoPanel";
            this.toolTip.SetToolTip(this.infoPanel, resources.GetString("infoPanel.ToolTip"));
            // 
            // lbl_DifferentPixels
            // 
            resources.ApplyResources(this.lbl_DifferentPixels, "lbl_DifferentPixels");
            this.lbl_DifferentPixels.Name = "lbl_DifferentPixels";
            this.toolTip.SetToolTip(this.lbl_DifferentPixels, resources.GetString("lbl_DifferentPixels.ToolTip"));
            // 
            // lbl_File2LastSaved
            // 
            resources.ApplyResources(this.lbl_File2LastSaved, "lbl_File2LastSaved");
            this.lbl_File2LastSaved.Name = "lbl_File2LastSaved";
            this.toolTip.SetToolTip(this.lbl_File2LastSaved, resources.GetString("lbl_File2LastSaved.ToolTip"));
            // 
            // lbl_File1LastSaved
            // 
            resources.ApplyResources(this.lbl_File1LastSaved, "lbl_File1LastSaved");
            this.lbl_File1LastSaved.Name = "lbl_File1LastSaved";
            this.toolTip.SetToolTip(this.lbl_File1LastSaved, resources.GetString("lbl_File1LastSaved.ToolTip"));
            // 
            // lbl_File2Size
            // 
            resources.ApplyResources(this.lbl_File2Size, "lbl_File2Size");
            this.lbl_File2Size.Name = "lbl_File2Size";
            this.toolTip.SetToolTip(this.lbl_File2Size, resources.GetString("lbl_File2Size.ToolTip"));
            // 
            // lbl_File1Size
            // 
            resources.ApplyResources(this.lbl_File1Size, "lbl_File1Size");
            this.lbl_File1Size.Name = "lbl_File1Size";
            this.toolTip.SetToolTip(this.lbl_File1Size, resources.GetString("lbl_File1Size.ToolTip"));
            // 
            // lbl_File2Version
            // 
            resources.ApplyResources(this.lbl_File2Version, "lbl_File2Version");
            this.lbl_File2Version.Name = "lbl_File2Version";
            this.toolTip.SetToolTip(this.lbl_File2Version, resources.GetString("lbl_File2Version.ToolTip"));
            // 
            // lbl_File1Version
            // 
            resources.ApplyResources(this.lbl_File1Version, "lbl_File1Version");
            this.lbl_File1Version.Name = "lbl_File1Version";
            this.toolTip.SetToolTip(this.lbl_File1Version, resources.GetString("lbl_File1Version.ToolTip"));
            // 
            // tablePnl_ViewPortsHost
            // 
            resources.ApplyResources(this.tablePnl_ViewPortsHost, "tablePnl_ViewPortsHost");
            this.tablePnl_ViewPortsHost.Controls.Add(this.pnl_PreviewLayout, 0, 0);
            this.tablePnl_ViewPortsHost.Name = "tablePnl_ViewPortsHost";
            this.toolTip.SetToolTip(this.tablePnl_ViewPortsHost, resources.GetString("tablePnl_ViewPortsHost.ToolTip"));
            // 
            // saveFileDialog
            // 
            resources.ApplyResources(this.saveFileDialog, "saveFileDialog");
            // 
            // toolTip
            // 
            this.toolTip.BackColor = System.Drawing.SystemColors.GradientInactiveCaption;
            this.toolTip.OwnerDraw = true;
            this.toolTip.Draw += new System.Windows.Forms.DrawToolTipEventHandler(this.toolTip_Draw);
            this.toolTip.Popup += new System.Windows.Forms.PopupEventHandler(this.toolTip_Popup);
            // 
            // btn_ZoomArea
            // 
            resources.ApplyResources(this.btn_ZoomArea, "btn_ZoomArea");
            this.btn_ZoomArea.Image = global::DrawingCompare.Properties.Resources.CompDV_Area;
            this.btn_ZoomArea.Name = "btn_ZoomArea";
            this.toolTip.SetToolTip(this.btn_ZoomArea, resources.GetString("btn_ZoomArea.ToolTip"));
            this.btn_ZoomArea.UseVisualStyleBackColor = true;
            this.btn_ZoomArea.Click += new System.EventHandler(this.btn_ZoomArea_Click);
            // 
            // btn_Pan
            // 
            resources.ApplyResources(this.btn_Pan, "btn_Pan");
            this.btn_Pan.Image = global::DrawingCompare.Properties.Resources.CompDV_Pan;
            this.btn_Pan.Name = "btn_Pan";
            this.toolTip.SetToolTip(this.btn_Pan, resources.GetString("btn_Pan.ToolTip"));
            this.btn_Pan.UseVisualStyleBackColor = true;
            this.btn_Pan.Click += new System.EventHandler(this.btn_Pan_Click);
            // 
            // btn_Zoom
            // 
            resources.ApplyResources(this.btn_Zoom, "btn_Zoom");
            this.btn_Zoom.Image = global::DrawingCompare.Properties.Resources.CompDV_Zoom;
            this.btn_Zoom.Name = "btn_Zoom";
            this.toolTip.SetToolTip(this.btn_Zoom, resources.GetString("btn_Zoom.ToolTip"));
            this.btn_Zoom.UseVisualStyleBackColor = true;
            this.btn_Zoom.Click += new System.EventHandler(this.btn_Zoom_Click);
            // 
            // btn_Fit
            // 
            resources.ApplyResources(this.btn_Fit, "btn_Fit");
            this.btn_Fit.Image = global::DrawingCompare.Properties.Resources.CompDV_Fit;
            this.btn_Fit.Name = "btn_Fit";
            this.toolTip.SetToolTip(this.btn_Fit, resources.GetString("btn_Fit.ToolTip"));
            this.btn_Fit.UseVisualStyleBackColor = true;
            this.btn_Fit.Click += new System.EventHandler(this.btn_Fit_Click);
            // 
            // openFileDialogExComparison
            // 
            resources.ApplyResources(this.openFileDialogExComparison, "openFileDialogExComparison");
            // 
            // imageBox_SecondFilePreview
            // 
            resources.ApplyResources(this.imageBox_SecondFilePreview, "imageBox_SecondFilePreview");
            this.imageBox_SecondFilePreview.BackColor = System.Drawing.SystemColors.Control;
            this.imageBox_SecondFilePreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.imageBox_SecondFilePreview.IsMouseDown = false;
            this.imageBox_SecondFilePreview.IsPanEnabled = false;
            this.imageBox_SecondFilePreview.IsZoomAreaEnabled = false;
            this.imageBox_SecondFilePreview.IsZoomAreaInvoker = false;
            this.imageBox_SecondFilePreview.IsZoomEnabled = false;
            this.imageBox_SecondFilePreview.Name = "imageBox_SecondFilePreview";
            this.imageBox_SecondFilePreview.PressedKey = System.Windows.Forms.Keys.None;
            this.imageBox_SecondFilePreview.TabStop = false;
            this.toolTip.SetToolTip(this.imageBox_SecondFilePreview, resources.GetString("imageBox_SecondFilePreview.ToolTip"));
            this.imageBox_SecondFilePreview.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.imageBox_MouseDoubleClick);
            this.imageBox_SecondFilePreview.MouseLeave += new System.EventHandler(this.pictureBox_Preview_MouseLeave);
            // 
            // imageBox_DifferencePreview
            // 
            resources.ApplyResources(this.imageBox_DifferencePreview, "imageBox_DifferencePreview");
            this.imageBox_DifferencePreview.BackColor = System.Drawing.SystemColors.Control;
            this.imageBox_DifferencePreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.imageBox_DifferencePreview.IsMouseDown = false;
            this.imageBox_DifferencePreview.IsPanEnabled = false;
            this.imageBox_DifferencePreview.IsZoomAreaEnabled = false;
            this.imageBox_DifferencePreview.IsZoomAreaInvoker = false;
            this.imageBox_DifferencePreview.IsZoomEnabled = false;
            this.imageBox_DifferencePreview.Name = "imageBox_DifferencePreview";
            this.imageBox_DifferencePreview.PressedKey = System.Windows.Forms.Keys.None;
            this.imageBox_DifferencePreview.TabStop = false;
            this.toolTip.SetToolTip(this.imageBox_DifferencePreview, resources.GetString("imageBox_DifferencePreview.ToolTip"));
            this.imageBox_DifferencePreview.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.imageBox_MouseDoubleClick);
            this.imageBox_DifferencePreview.MouseLeave += new System.EventHandler(this.pictureBox_Preview_MouseLeave);
            // 
            // imageBox_FirstFilePreview
            // 
            resources.ApplyResources(this.imageBox_FirstFilePreview, "imageBox_FirstFilePreview");
            this.imageBox_FirstFilePreview.BackColor = System.Drawing.SystemColors.Control;
            this.imageBox_FirstFilePreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.imageBox_FirstFilePreview.IsMouseDown = false;
            this.imageBox_FirstFilePreview.IsPanEnabled = false;
            this.imageBox_FirstFilePreview.IsZoomAreaEnabled = false;
            this.imageBox_FirstFilePreview.IsZoomAreaInvoker = false;
            this.imageBox_FirstFilePreview.IsZoomEnabled = false;
            this.imageBox_FirstFilePreview.Name = "imageBox_FirstFilePreview";
            this.imageBox_FirstFilePreview.PressedKey = System.Windows.Forms.Keys.None;
            this.imageBox_FirstFilePreview.TabStop = false;
            this.toolTip.SetToolTip(this.imageBox_FirstFilePreview, resources.GetString("imageBox_FirstFilePreview.ToolTip"));
            this.imageBox_FirstFilePreview.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.imageBox_MouseDoubleClick);
            this.imageBox_FirstFilePreview.MouseLeave += new System.EventHandler(this.pictureBox_Preview_MouseLeave);
            // 
            // imageBox_Information
            // 
            resources.ApplyResources(this.imageBox_Information, "imageBox_Information");
            this.imageBox_Information.IsMouseDown = false;
            this.imageBox_Information.IsPanEnabled = false;
            this.imageBox_Information.IsZoomAreaEnabled = false;
            this.imageBox_Information.IsZoomAreaInvoker = false;
            this.imageBox_Information.IsZoomEnabled = false;
            this.imageBox_Information.Name = "imageBox_Information";
            this.imageBox_Information.PressedKey = System.Windows.Forms.Keys.None;
            this.imageBox_Information.TabStop = false;
            this.toolTip.SetToolTip(this.imageBox_Information, resources.GetString("imageBox_Information.ToolTip"));
            // 
            // cmb_Background
            // 
            resources.ApplyResources(this.cmb_Background, "cmb_Background");
            this.cmb_Background.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cmb_Background.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_Background.FormattingEnabled = true;
            this.cmb_Background.Name = "cmb_Background";
            this.toolTip.SetToolTip(this.cmb_Background, resources.GetString("cmb_Background.ToolTip"));
            this.cmb_Background.SelectedIndexChanged += new System.EventHandler(this.cmb_Background_SelectedIndexChanged);
            // 
            // cmb_SecondFileDisplayColor
            // 
            resources.ApplyResources(this.cmb_SecondFileDisplayColor, "cmb_SecondFileDisplayColor");
            this.cmb_SecondFileDisplayColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cmb_SecondFileDisplayColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_SecondFileDisplayColor.FormattingEnabled = true;
            this.cmb_SecondFileDisplayColor.Name = "cmb_SecondFileDisplayColor";
            this.toolTip.SetToolTip(this.cmb_SecondFileDisplayColor, resources.GetString("cmb_SecondFileDisplayColor.ToolTip"));
            this.cmb_SecondFileDisplayColor.SelectedIndexChanged += new System.EventHandler(this.cmb_secondFileDisplayColor_SelectedIndexChanged);
            // 
            // cmb_FirstFileDisplayColor
            // 
            resources.ApplyResources(this.cmb_FirstFileDisplayColor, "cmb_FirstFileDisplayColor");
            this.cmb_FirstFileDisplayColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cmb_FirstFileDisplayColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_FirstFileDisplayColor.FormattingEnabled = true;
            this.cmb_FirstFileDisplayColor.Name = "cmb_FirstFileDisplayColor";
            this.toolTip.SetToolTip(this.cmb_FirstFileDisplayColor, resources.GetString("cmb_FirstFileDisplayColor.ToolTip"));
            this.cmb_FirstFileDisplayColor.SelectedIndexChanged += new System.EventHandler(this.cmb_firstFileDisplayColor_SelectedIndexChanged);
            // 
            // DrawingCompareForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.btn_Fit);
            this.Controls.Add(this.btn_Zoom);
            this.Controls.Add(this.btn_Pan);
            this.Controls.Add(this.btn_ZoomArea);
            this.Controls.Add(this.tablePnl_ViewPortsHost);
            this.Controls.Add(this.grpBox_Display);
            this.Controls.Add(this.grpBox_NewComparison);
            this.Controls.Add(this.grpBox_ExComparison);
            this.HelpButton = true;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DrawingCompareForm";
            this.toolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this.HelpButtonClicked += new System.ComponentModel.CancelEventHandler(this.DrawingCompareForm_HelpButtonClicked);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.DrawingCompareForm_FormClosing);
            this.Load += new System.EventHandler(this.DrawingCompareForm_Load);
            this.ResizeEnd += new System.EventHandler(this.DrawingCompareForm_ResizeEnd);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.DrawingCompareForm_KeyDown);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.DrawingCompareForm_KeyUp);
            this.grpBox_ExComparison.ResumeLayout(false);
            this.grpBox_ExComparison.PerformLayout();
            this.grpBox_NewComparison.ResumeLayout(false);
            this.grpBox_NewComparison.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ResolutionTrackBar)).EndInit();
            this.grpBox_Display.ResumeLayout(false);
            this.grpBox_Display.PerformLayout();
            this.pnl_PreviewLayout.ResumeLayout(false);
            this.tablePnl_MultipleImagesLayout.ResumeLayout(false);
            this.tablePnl_SecondFilePreviewLayout.ResumeLayout(false);
            this.tablePnl_DiffPreviewImageLayout.ResumeLayout(false);
            this.tablePnl_DiffPreviewImageLayout.PerformLayout();
            this.tablePnl_FirstFilePreviewLayout.ResumeLayout(false);
            this.tablePnl_InfoPreviewLayout.ResumeLayout(false);
            this.tablePnl_InfoPreviewLayout.PerformLayout();
            this.infoPanel.ResumeLayout(false);
            this.infoPanel.PerformLayout();
            this.tablePnl_ViewPortsHost.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.imageBox_SecondFilePreview)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imageBox_DifferencePreview)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imageBox_FirstFilePreview)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imageBox_Information)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox grpBox_ExComparison;
        private System.Windows.Forms.Label lbl_ExFileOpen;
        private System.Windows.Forms.Button btn_OpenExistingComparison;
        private System.Windows.Forms.TextBox edt_ExFileOpenPath;
        private System.Windows.Forms.Label lbl_firstFileSheet;
        private System.Windows.Forms.ComboBox cmb_firstFileSheets;
        private System.Windows.Forms.GroupBox grpBox_NewComparison;
        private System.Windows.Forms.Label lbl_firstFileOpen;
        private System.Windows.Forms.TextBox edt_FirstFileOpenPath;
        private System.Windows.Forms.Button btn_firstFileOpenBrowse;
        private System.Windows.Forms.Button btn_secondFileOpenBrowse;
        private System.Windows.Forms.TextBox edt_SecondFileOpenPath;
        private System.Windows.Forms.Label lbl_secondFileOpen;
        private System.Windows.Forms.ComboBox cmb_secondFileSheets;
        private System.Windows.Forms.Label lbl_secondFileSheet;
        private System.Windows.Forms.Button btn_Compare;
        private System.Windows.Forms.Button btn_Save;
        private System.Windows.Forms.GroupBox grpBox_Display;
        private System.Windows.Forms.Label lbl_ViewMode;
        private System.Windows.Forms.Label lbl_Colors;
        private System.Windows.Forms.ComboBox cmb_ViewMode;
        private System.Windows.Forms.CheckBox chkBox_ShowFirstFileElements;
        private ColorBox cmb_SecondFileDisplayColor;
        private System.Windows.Forms.CheckBox chkBox_ShowSecondFileElements;
        private ColorBox cmb_FirstFileDisplayColor;
        private System.Windows.Forms.Label lbl_Background;
        private ColorBox cmb_Background;
        private System.Windows.Forms.Panel pnl_PreviewLayout;
        private System.Windows.Forms.TableLayoutPanel tablePnl_MultipleImagesLayout;
        private System.Windows.Forms.TableLayoutPanel tablePnl_SecondFilePreviewLayout;
        private System.Windows.Forms.Label lbl_SecondFilePreview;
        private ImageBox imageBox_SecondFilePreview;
        private System.Windows.Forms.TableLayoutPanel tablePnl_DiffPreviewImageLayout;
        private System.Windows.Forms.Label lbl_DifferencePreview;
        private ImageBox imageBox_DifferencePreview;
        private System.Windows.Forms.TableLayoutPanel tablePnl_FirstFilePreviewLayout;
        private System.Windows.Forms.Label lbl_FirstFilePreview;
        private ImageBox imageBox_FirstFilePreview;
        private System.Windows.Forms.TableLayoutPanel tablePnl_InfoPreviewLayout;
        private System.Windows.Forms.Label lbl_InfoPreview;
        private System.Windows.Forms.TableLayoutPanel tablePnl_ViewPortsHost;
        private System.Windows.Forms.SaveFileDialog saveFileDialog;
        private System.Windows.Forms.ColorDialog colorDialog;
        private System.Windows.Forms.ToolTip toolTip;
        private System.Windows.Forms.CheckBox btn_ZoomArea;
        private System.Windows.Forms.CheckBox btn_Pan;
        private System.Windows.Forms.CheckBox btn_Zoom;
        private System.Windows.Forms.Button btn_Fit;
        private System.Windows.Forms.Panel infoPanel;
        private System.Windows.Forms.Label lbl_DifferentPixels;
        private System.Windows.Forms.Label lbl_File2LastSaved;
        private System.Windows.Forms.Label lbl_File1LastSaved;
        private System.Windows.Forms.Label lbl_File2Size;
        private System.Windows.Forms.Label lbl_File1Size;
        private System.Windows.Forms.Label lbl_File2Version;
        private System.Windows.Forms.Label lbl_File1Version;
        private ImageBox imageBox_Information;
        private System.Windows.Forms.OpenFileDialog openFileDialogExComparison;
        private System.Windows.Forms.TrackBar ResolutionTrackBar;
        private System.Windows.Forms.Label label1;
    }
}

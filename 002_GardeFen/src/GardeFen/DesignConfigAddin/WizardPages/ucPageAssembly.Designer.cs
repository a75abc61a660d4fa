namespace GardeFen.DesignConfigAddin.WizardPages
{
    partial class ucPageAssembly
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.treeViewAsm = new System.Windows.Forms.TreeView();
            this.ctxMenuModels = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsiQuickActions = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddVariable = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddProperty = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddMaterial = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddFacestyle = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddFamily = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddExport = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem2 = new System.Windows.Forms.ToolStripSeparator();
            this.tsiLocateFile = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiOpenDrawing = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripComponents = new System.Windows.Forms.ToolStrip();
            this.tsbSelectAll = new System.Windows.Forms.ToolStripButton();
            this.tsbUnselectAll = new System.Windows.Forms.ToolStripButton();
            this.tsbToggleSel = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.tsbMode = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.tsbAddSelected = new System.Windows.Forms.ToolStripButton();
            this.tsbMousePick = new System.Windows.Forms.ToolStripButton();
            this.listViewFiles = new System.Windows.Forms.ListView();
            this.ctxMenuResources = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsiAddResources = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddSolidEdgeFiles = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddImageFiles = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
            this.tsiAddCssNoLogo = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddCssAndLogo = new System.Windows.Forms.ToolStripMenuItem();
            this.panelHeaderRes = new System.Windows.Forms.Panel();
            this.btnAddResource = new System.Windows.Forms.Button();
            this.btnResPanel = new System.Windows.Forms.Button();
            this.lblEmbedFileRes = new System.Windows.Forms.Label();
            this.panelHeaderTree = new System.Windows.Forms.Panel();
            this.btnReloadAsm = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.lblTreeHeader = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.tsiAddDrawing = new System.Windows.Forms.ToolStripMenuItem();
            this.customizedToolTip1 = new GardeFen.DesignConfigAddin.Controls.CustomizedToolTip();
            this.tsiRenameDrawing = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.ctxMenuModels.SuspendLayout();
            this.toolStripComponents.SuspendLayout();
            this.ctxMenuResources.SuspendLayout();
            this.panelHeaderRes.SuspendLayout();
            this.panelHeaderTree.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            this.splitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 22);
            this.splitContainer1.Margin = new System.Windows.Forms.Padding(0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.treeViewAsm);
            this.splitContainer1.Panel1.Controls.Add(this.toolStripComponents);
            this.splitContainer1.Panel1MinSize = 300;
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.listViewFiles);
            this.splitContainer1.Panel2.Controls.Add(this.panelHeaderRes);
            this.splitContainer1.Panel2MinSize = 26;
            this.splitContainer1.Size = new System.Drawing.Size(316, 488);
            this.splitContainer1.SplitterDistance = 300;
            this.splitContainer1.TabIndex = 92;
            // 
            // treeViewAsm
            // 
            this.treeViewAsm.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.treeViewAsm.CheckBoxes = true;
            this.treeViewAsm.ContextMenuStrip = this.ctxMenuModels;
            this.treeViewAsm.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeViewAsm.FullRowSelect = true;
            this.treeViewAsm.HideSelection = false;
            this.treeViewAsm.Indent = 18;
            this.treeViewAsm.Location = new System.Drawing.Point(0, 27);
            this.treeViewAsm.Margin = new System.Windows.Forms.Padding(0);
            this.treeViewAsm.Name = "treeViewAsm";
            this.treeViewAsm.ShowNodeToolTips = true;
            this.treeViewAsm.Size = new System.Drawing.Size(314, 271);
            this.treeViewAsm.TabIndex = 91;
            this.treeViewAsm.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeView1_BeforeCheck);
            this.treeViewAsm.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.treeView1_AfterCheck);
            this.treeViewAsm.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeView1_AfterSelect);
            this.treeViewAsm.KeyDown += new System.Windows.Forms.KeyEventHandler(this.treeView1_KeyDown);
            this.treeViewAsm.MouseDown += new System.Windows.Forms.MouseEventHandler(this.treeView1_MouseDown);
            // 
            // ctxMenuModels
            // 
            this.ctxMenuModels.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.ctxMenuModels.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsiQuickActions,
            this.tsiAddDrawing,
            this.tsiRenameDrawing,
            this.tsiOpenDrawing,
            this.toolStripMenuItem2,
            this.tsiLocateFile});
            this.ctxMenuModels.Name = "ctxMenuModels";
            this.ctxMenuModels.Size = new System.Drawing.Size(185, 162);
            this.ctxMenuModels.Opening += new System.ComponentModel.CancelEventHandler(this.CtxMenuModels_Opening);
            // 
            // tsiQuickActions
            // 
            this.tsiQuickActions.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsiAddVariable,
            this.tsiAddProperty,
            this.tsiAddMaterial,
            this.tsiAddFacestyle,
            this.tsiAddFamily,
            this.tsiAddExport});
            this.tsiQuickActions.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Multiple_Values_16;
            this.tsiQuickActions.Name = "tsiQuickActions";
            this.tsiQuickActions.Size = new System.Drawing.Size(184, 26);
            this.tsiQuickActions.Text = "Quick Actions";
            // 
            // tsiAddVariable
            // 
            this.tsiAddVariable.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.CADvar_16;
            this.tsiAddVariable.Name = "tsiAddVariable";
            this.tsiAddVariable.Size = new System.Drawing.Size(152, 22);
            this.tsiAddVariable.Text = "Add Variables";
            this.tsiAddVariable.Click += new System.EventHandler(this.tsiAddVariable_Click);
            // 
            // tsiAddProperty
            // 
            this.tsiAddProperty.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.CADProp_16;
            this.tsiAddProperty.Name = "tsiAddProperty";
            this.tsiAddProperty.Size = new System.Drawing.Size(152, 22);
            this.tsiAddProperty.Text = "Add Properties";
            this.tsiAddProperty.Click += new System.EventHandler(this.tsiAddProperty_Click);
            // 
            // tsiAddMaterial
            // 
            this.tsiAddMaterial.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.material_set;
            this.tsiAddMaterial.Name = "tsiAddMaterial";
            this.tsiAddMaterial.Size = new System.Drawing.Size(152, 22);
            this.tsiAddMaterial.Text = "Add Materials";
            this.tsiAddMaterial.Click += new System.EventHandler(this.tsiAddMaterial_Click);
            // 
            // tsiAddFacestyle
            // 
            this.tsiAddFacestyle.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.FaceStyle;
            this.tsiAddFacestyle.Name = "tsiAddFacestyle";
            this.tsiAddFacestyle.Size = new System.Drawing.Size(152, 22);
            this.tsiAddFacestyle.Text = "Add Facestyles";
            this.tsiAddFacestyle.Click += new System.EventHandler(this.tsiAddFacestyle_Click);
            // 
            // tsiAddFamily
            // 
            this.tsiAddFamily.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.ReplaceComponent_16;
            this.tsiAddFamily.Name = "tsiAddFamily";
            this.tsiAddFamily.Size = new System.Drawing.Size(152, 22);
            this.tsiAddFamily.Text = "Add Families";
            this.tsiAddFamily.Click += new System.EventHandler(this.tsiAddFamily_Click);
            // 
            // tsiAddExport
            // 
            this.tsiAddExport.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.ModelSave;
            this.tsiAddExport.Name = "tsiAddExport";
            this.tsiAddExport.Size = new System.Drawing.Size(152, 22);
            this.tsiAddExport.Text = "Add Exports";
            this.tsiAddExport.Click += new System.EventHandler(this.tsiAddExport_Click);
            // 
            // toolStripMenuItem2
            // 
            this.toolStripMenuItem2.Name = "toolStripMenuItem2";
            this.toolStripMenuItem2.Size = new System.Drawing.Size(181, 6);
            // 
            // tsiLocateFile
            // 
            this.tsiLocateFile.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.BrowsedDocuments_16;
            this.tsiLocateFile.Name = "tsiLocateFile";
            this.tsiLocateFile.Size = new System.Drawing.Size(184, 26);
            this.tsiLocateFile.Text = "Locate File";
            this.tsiLocateFile.Click += new System.EventHandler(this.LocateFileToolStripMenuItem_Click);
            // 
            // tsiOpenDrawing
            // 
            this.tsiOpenDrawing.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Open;
            this.tsiOpenDrawing.Name = "tsiOpenDrawing";
            this.tsiOpenDrawing.Size = new System.Drawing.Size(184, 26);
            this.tsiOpenDrawing.Text = "Open Drawing";
            this.tsiOpenDrawing.Click += new System.EventHandler(this.TsiOpenDrawing_Click);
            // 
            // toolStripComponents
            // 
            this.toolStripComponents.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripComponents.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.toolStripComponents.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbSelectAll,
            this.tsbUnselectAll,
            this.tsbToggleSel,
            this.toolStripSeparator1,
            this.tsbMode,
            this.toolStripSeparator2,
            this.tsbAddSelected,
            this.tsbMousePick});
            this.toolStripComponents.Location = new System.Drawing.Point(0, 0);
            this.toolStripComponents.Name = "toolStripComponents";
            this.toolStripComponents.Padding = new System.Windows.Forms.Padding(0);
            this.toolStripComponents.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.toolStripComponents.Size = new System.Drawing.Size(314, 27);
            this.toolStripComponents.TabIndex = 97;
            // 
            // tsbSelectAll
            // 
            this.tsbSelectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbSelectAll.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SelectAll_16;
            this.tsbSelectAll.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbSelectAll.Name = "tsbSelectAll";
            this.tsbSelectAll.Size = new System.Drawing.Size(24, 24);
            this.tsbSelectAll.ToolTipText = "Select Children";
            this.tsbSelectAll.Click += new System.EventHandler(this.ToolStripButtonSelectAll_Click);
            // 
            // tsbUnselectAll
            // 
            this.tsbUnselectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbUnselectAll.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.UnselectAll_16;
            this.tsbUnselectAll.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbUnselectAll.Name = "tsbUnselectAll";
            this.tsbUnselectAll.Size = new System.Drawing.Size(24, 24);
            this.tsbUnselectAll.ToolTipText = "Unselect Children";
            this.tsbUnselectAll.Click += new System.EventHandler(this.ToolStripButtonUnselectAll_Click);
            // 
            // tsbToggleSel
            // 
            this.tsbToggleSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbToggleSel.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SelectInverse_16;
            this.tsbToggleSel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbToggleSel.Name = "tsbToggleSel";
            this.tsbToggleSel.Size = new System.Drawing.Size(24, 24);
            this.tsbToggleSel.ToolTipText = "Toggle Children Selection";
            this.tsbToggleSel.Click += new System.EventHandler(this.ToolStripButtonToggleSel_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 27);
            // 
            // tsbMode
            // 
            this.tsbMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbMode.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Expand;
            this.tsbMode.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbMode.Name = "tsbMode";
            this.tsbMode.Size = new System.Drawing.Size(24, 24);
            this.tsbMode.ToolTipText = "Tree Mode / List Mode";
            this.tsbMode.Click += new System.EventHandler(this.toolStripTreeMode_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 27);
            // 
            // tsbAddSelected
            // 
            this.tsbAddSelected.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Selected;
            this.tsbAddSelected.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbAddSelected.Name = "tsbAddSelected";
            this.tsbAddSelected.Size = new System.Drawing.Size(100, 24);
            this.tsbAddSelected.Text = "Add Selected";
            this.tsbAddSelected.ToolTipText = "Add pathfinder selected models";
            this.tsbAddSelected.Click += new System.EventHandler(this.toolStripAddSelected_Click);
            // 
            // tsbMousePick
            // 
            this.tsbMousePick.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Model_Picker_16;
            this.tsbMousePick.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbMousePick.Name = "tsbMousePick";
            this.tsbMousePick.Size = new System.Drawing.Size(100, 24);
            this.tsbMousePick.Text = "Model Picker";
            this.tsbMousePick.ToolTipText = "Pick model to check from assembly";
            this.tsbMousePick.Click += new System.EventHandler(this.TsbMousePick_Click);
            // 
            // listViewFiles
            // 
            this.listViewFiles.AllowDrop = true;
            this.listViewFiles.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.listViewFiles.ContextMenuStrip = this.ctxMenuResources;
            this.listViewFiles.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.listViewFiles.HideSelection = false;
            this.listViewFiles.Location = new System.Drawing.Point(0, 22);
            this.listViewFiles.Name = "listViewFiles";
            this.listViewFiles.ShowGroups = false;
            this.listViewFiles.ShowItemToolTips = true;
            this.listViewFiles.Size = new System.Drawing.Size(314, 160);
            this.listViewFiles.TabIndex = 1;
            ((System.Windows.Forms.ToolTip)this.customizedToolTip1).SetToolTip(this.listViewFiles, "Resources");
            this.listViewFiles.UseCompatibleStateImageBehavior = false;
            this.listViewFiles.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listViewFiles_MouseDoubleClick);
            // 
            // ctxMenuResources
            // 
            this.ctxMenuResources.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.ctxMenuResources.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsiAddResources});
            this.ctxMenuResources.Name = "ctxMenuResources";
            this.ctxMenuResources.Size = new System.Drawing.Size(154, 30);
            this.ctxMenuResources.Opening += new System.ComponentModel.CancelEventHandler(this.ctxMenuResources_Opening);
            // 
            // tsiAddResources
            // 
            this.tsiAddResources.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsiAddSolidEdgeFiles,
            this.tsiAddImageFiles,
            this.toolStripMenuItem1,
            this.tsiAddCssNoLogo,
            this.tsiAddCssAndLogo});
            this.tsiAddResources.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.AddModel_16;
            this.tsiAddResources.Name = "tsiAddResources";
            this.tsiAddResources.Size = new System.Drawing.Size(153, 26);
            this.tsiAddResources.Text = "Add resources";
            // 
            // tsiAddSolidEdgeFiles
            // 
            this.tsiAddSolidEdgeFiles.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Model_Picker_16;
            this.tsiAddSolidEdgeFiles.Name = "tsiAddSolidEdgeFiles";
            this.tsiAddSolidEdgeFiles.Size = new System.Drawing.Size(211, 22);
            this.tsiAddSolidEdgeFiles.Text = "Embed Solid Edge Files";
            this.tsiAddSolidEdgeFiles.Click += new System.EventHandler(this.tsiAddSolidEdgeFiles_Click);
            // 
            // tsiAddImageFiles
            // 
            this.tsiAddImageFiles.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.BrowsedDocuments_16;
            this.tsiAddImageFiles.Name = "tsiAddImageFiles";
            this.tsiAddImageFiles.Size = new System.Drawing.Size(211, 22);
            this.tsiAddImageFiles.Text = "Browse Image Files";
            this.tsiAddImageFiles.Click += new System.EventHandler(this.tsiAddImageFiles_Click);
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(208, 6);
            // 
            // tsiAddCssNoLogo
            // 
            this.tsiAddCssNoLogo.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Properties_16;
            this.tsiAddCssNoLogo.Name = "tsiAddCssNoLogo";
            this.tsiAddCssNoLogo.Size = new System.Drawing.Size(211, 22);
            this.tsiAddCssNoLogo.Text = "Add CSS Template";
            this.tsiAddCssNoLogo.Click += new System.EventHandler(this.tsiAddCssNoLogo_Click);
            // 
            // tsiAddCssAndLogo
            // 
            this.tsiAddCssAndLogo.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.RuleAdd_16;
            this.tsiAddCssAndLogo.Name = "tsiAddCssAndLogo";
            this.tsiAddCssAndLogo.Size = new System.Drawing.Size(211, 22);
            this.tsiAddCssAndLogo.Text = "Add CSS Template + Logo";
            this.tsiAddCssAndLogo.Click += new System.EventHandler(this.tsiAddCssAndLogo_Click);
            // 
            // panelHeaderRes
            // 
            this.panelHeaderRes.BackColor = System.Drawing.SystemColors.Control;
            this.panelHeaderRes.Controls.Add(this.btnAddResource);
            this.panelHeaderRes.Controls.Add(this.btnResPanel);
            this.panelHeaderRes.Controls.Add(this.lblEmbedFileRes);
            this.panelHeaderRes.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelHeaderRes.Location = new System.Drawing.Point(0, 0);
            this.panelHeaderRes.Name = "panelHeaderRes";
            this.panelHeaderRes.Padding = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.panelHeaderRes.Size = new System.Drawing.Size(314, 22);
            this.panelHeaderRes.TabIndex = 0;
            // 
            // btnAddResource
            // 
            this.btnAddResource.BackColor = System.Drawing.Color.Transparent;
            this.btnAddResource.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnAddResource.FlatAppearance.BorderSize = 0;
            this.btnAddResource.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Highlight;
            this.btnAddResource.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnAddResource.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.AddModel_16;
            this.btnAddResource.Location = new System.Drawing.Point(270, 0);
            this.btnAddResource.Margin = new System.Windows.Forms.Padding(0);
            this.btnAddResource.Name = "btnAddResource";
            this.btnAddResource.Size = new System.Drawing.Size(20, 22);
            this.btnAddResource.TabIndex = 95;
            this.toolTip1.SetToolTip(this.btnAddResource, "Add Resource");
            this.btnAddResource.UseVisualStyleBackColor = false;
            this.btnAddResource.Click += new System.EventHandler(this.BtnAddResource_Click);
            // 
            // btnResPanel
            // 
            this.btnResPanel.BackColor = System.Drawing.Color.Transparent;
            this.btnResPanel.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnResPanel.FlatAppearance.BorderSize = 0;
            this.btnResPanel.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Highlight;
            this.btnResPanel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnResPanel.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.ArrowUp_16;
            this.btnResPanel.Location = new System.Drawing.Point(290, 0);
            this.btnResPanel.Margin = new System.Windows.Forms.Padding(0);
            this.btnResPanel.Name = "btnResPanel";
            this.btnResPanel.Size = new System.Drawing.Size(22, 22);
            this.btnResPanel.TabIndex = 91;
            this.toolTip1.SetToolTip(this.btnResPanel, "Show/Hide file resource panel");
            this.btnResPanel.UseVisualStyleBackColor = false;
            this.btnResPanel.Click += new System.EventHandler(this.ButtonResPanel_Click);
            // 
            // lblEmbedFileRes
            // 
            this.lblEmbedFileRes.BackColor = System.Drawing.Color.Transparent;
            this.lblEmbedFileRes.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblEmbedFileRes.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblEmbedFileRes.ForeColor = System.Drawing.Color.Black;
            this.lblEmbedFileRes.Location = new System.Drawing.Point(2, 0);
            this.lblEmbedFileRes.Name = "lblEmbedFileRes";
            this.lblEmbedFileRes.Size = new System.Drawing.Size(310, 22);
            this.lblEmbedFileRes.TabIndex = 90;
            this.lblEmbedFileRes.Text = "Embedded File Resources ";
            this.lblEmbedFileRes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // panelHeaderTree
            // 
            this.panelHeaderTree.BackColor = System.Drawing.SystemColors.Control;
            this.panelHeaderTree.Controls.Add(this.btnReloadAsm);
            this.panelHeaderTree.Controls.Add(this.btnHelp);
            this.panelHeaderTree.Controls.Add(this.lblTreeHeader);
            this.panelHeaderTree.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelHeaderTree.Location = new System.Drawing.Point(0, 0);
            this.panelHeaderTree.Margin = new System.Windows.Forms.Padding(0);
            this.panelHeaderTree.Name = "panelHeaderTree";
            this.panelHeaderTree.Padding = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.panelHeaderTree.Size = new System.Drawing.Size(316, 22);
            this.panelHeaderTree.TabIndex = 90;
            // 
            // btnReloadAsm
            // 
            this.btnReloadAsm.BackColor = System.Drawing.Color.Transparent;
            this.btnReloadAsm.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btnReloadAsm.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnReloadAsm.FlatAppearance.BorderSize = 0;
            this.btnReloadAsm.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Highlight;
            this.btnReloadAsm.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnReloadAsm.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Reload_16;
            this.btnReloadAsm.Location = new System.Drawing.Point(274, 0);
            this.btnReloadAsm.Margin = new System.Windows.Forms.Padding(0);
            this.btnReloadAsm.Name = "btnReloadAsm";
            this.btnReloadAsm.Size = new System.Drawing.Size(20, 22);
            this.btnReloadAsm.TabIndex = 88;
            this.toolTip1.SetToolTip(this.btnReloadAsm, "Reload");
            this.btnReloadAsm.UseVisualStyleBackColor = false;
            this.btnReloadAsm.Click += new System.EventHandler(this.BtnReloadAsm_Click);
            // 
            // btnHelp
            // 
            this.btnHelp.BackColor = System.Drawing.Color.Transparent;
            this.btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
            this.btnHelp.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnHelp.FlatAppearance.BorderSize = 0;
            this.btnHelp.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Highlight;
            this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
            this.btnHelp.Location = new System.Drawing.Point(294, 0);
            this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(20, 22);
            this.btnHelp.TabIndex = 90;
            this.toolTip1.SetToolTip(this.btnHelp, "Help");
            this.btnHelp.UseVisualStyleBackColor = false;
            this.btnHelp.Click += new System.EventHandler(this.btnLeft_Click);
            // 
            // lblTreeHeader
            // 
            this.lblTreeHeader.BackColor = System.Drawing.Color.Transparent;
            this.lblTreeHeader.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblTreeHeader.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTreeHeader.ForeColor = System.Drawing.Color.Black;
            this.lblTreeHeader.Location = new System.Drawing.Point(2, 0);
            this.lblTreeHeader.Name = "lblTreeHeader";
            this.lblTreeHeader.Size = new System.Drawing.Size(312, 22);
            this.lblTreeHeader.TabIndex = 89;
            this.lblTreeHeader.Text = "Select Components To Configure";
            this.lblTreeHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            // 
            // tsiAddDrawing
            // 
            this.tsiAddDrawing.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.RuleAdd_16;
            this.tsiAddDrawing.Name = "tsiAddDrawing";
            this.tsiAddDrawing.Size = new System.Drawing.Size(184, 26);
            this.tsiAddDrawing.Text = "Add Drawing";
            this.tsiAddDrawing.Click += new System.EventHandler(this.tsiAddDrawing_Click);
            // 
            // customizedToolTip1
            // 
            ((System.Windows.Forms.ToolTip)this.customizedToolTip1).AutomaticDelay = 1000;
            this.customizedToolTip1.AutoSize = true;
            this.customizedToolTip1.BorderColor = System.Drawing.Color.Gray;
            this.customizedToolTip1.OwnerDraw = true;
            ((System.Windows.Forms.ToolTip)this.customizedToolTip1).ShowAlways = true;
            this.customizedToolTip1.Size = new System.Drawing.Size(200, 60);
            // 
            // tsiRenameDrawing
            // 
            this.tsiRenameDrawing.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Rename_Rule_16;
            this.tsiRenameDrawing.Name = "tsiRenameDrawing";
            this.tsiRenameDrawing.Size = new System.Drawing.Size(184, 26);
            this.tsiRenameDrawing.Text = "Rename Drawing";
            this.tsiRenameDrawing.Click += new System.EventHandler(this.tsiRenameDrawing_Click);
            // 
            // ucPageAssembly
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.panelHeaderTree);
            this.Margin = new System.Windows.Forms.Padding(0);
            this.Name = "ucPageAssembly";
            this.Size = new System.Drawing.Size(316, 510);
            this.EnabledChanged += new System.EventHandler(this.ucPageAssembly_EnabledChanged);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.ctxMenuModels.ResumeLayout(false);
            this.toolStripComponents.ResumeLayout(false);
            this.toolStripComponents.PerformLayout();
            this.ctxMenuResources.ResumeLayout(false);
            this.panelHeaderRes.ResumeLayout(false);
            this.panelHeaderTree.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.TreeView treeViewAsm;
        private System.Windows.Forms.ContextMenuStrip ctxMenuModels;
        private System.Windows.Forms.ToolStripMenuItem tsiQuickActions;
        private System.Windows.Forms.ToolStripMenuItem tsiAddVariable;
        private System.Windows.Forms.ToolStripMenuItem tsiAddProperty;
        private System.Windows.Forms.ToolStripMenuItem tsiAddMaterial;
        private System.Windows.Forms.ToolStripMenuItem tsiAddFacestyle;
        private System.Windows.Forms.ToolStripMenuItem tsiAddFamily;
        private System.Windows.Forms.ToolStripMenuItem tsiAddExport;
        private System.Windows.Forms.ToolStripSeparator toolStripMenuItem2;
        private System.Windows.Forms.ToolStripMenuItem tsiLocateFile;
        private System.Windows.Forms.ToolStripMenuItem tsiOpenDrawing;
        private System.Windows.Forms.ToolStrip toolStripComponents;
        private System.Windows.Forms.ToolStripButton tsbSelectAll;
        private System.Windows.Forms.ToolStripButton tsbUnselectAll;
        private System.Windows.Forms.ToolStripButton tsbToggleSel;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton tsbMode;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton tsbAddSelected;
        private System.Windows.Forms.ToolStripButton tsbMousePick;
        private System.Windows.Forms.ListView listViewFiles;
        private System.Windows.Forms.ContextMenuStrip ctxMenuResources;
        private System.Windows.Forms.ToolStripMenuItem tsiAddResources;
        private System.Windows.Forms.ToolStripMenuItem tsiAddSolidEdgeFiles;
        private System.Windows.Forms.ToolStripMenuItem tsiAddImageFiles;
        private System.Windows.Forms.ToolStripSeparator toolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem tsiAddCssNoLogo;
        private System.Windows.Forms.ToolStripMenuItem tsiAddCssAndLogo;
        private System.Windows.Forms.Panel panelHeaderRes;
        private System.Windows.Forms.Button btnAddResource;
        private System.Windows.Forms.Button btnResPanel;
        private System.Windows.Forms.Label lblEmbedFileRes;
        private System.Windows.Forms.Panel panelHeaderTree;
        private System.Windows.Forms.Button btnReloadAsm;
        private System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.Label lblTreeHeader;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.ToolStripMenuItem tsiAddDrawing;
        private GardeFen.DesignConfigAddin.Controls.CustomizedToolTip customizedToolTip1;
        private System.Windows.Forms.ToolStripMenuItem tsiRenameDrawing;
    }
}

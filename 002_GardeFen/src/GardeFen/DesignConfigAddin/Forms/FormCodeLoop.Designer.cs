namespace GardeFen.DesignConfigAddin.Forms
{
    partial class FormCodeLoop
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCodeLoop));
            this.lblActionName = new System.Windows.Forms.Label();
            this.txtItemVarName = new System.Windows.Forms.TextBox();
            this.tbfxExpression = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.lblListExpression = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPageRange = new System.Windows.Forms.TabPage();
            this.tbfxStepRng = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.tbfxToRng = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.tbfxFromRng = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.lblRangeDef = new System.Windows.Forms.Label();
            this.btnCreateRangeExp = new System.Windows.Forms.Button();
            this.lblRangeStep = new System.Windows.Forms.Label();
            this.lblRangeTo = new System.Windows.Forms.Label();
            this.lblRangeFrom = new System.Windows.Forms.Label();
            this.tabPageValues = new System.Windows.Forms.TabPage();
            this.btnGridClear = new System.Windows.Forms.Button();
            this.btnEditExcel = new System.Windows.Forms.Button();
            this.btnColDel = new System.Windows.Forms.Button();
            this.btnColAdd = new System.Windows.Forms.Button();
            this.gridValues = new C1.Win.C1FlexGrid.C1FlexGrid();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiAddRow = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiDelRow = new System.Windows.Forms.ToolStripMenuItem();
            this.btnCreateValuesExp = new System.Windows.Forms.Button();
            this.lblValDef = new System.Windows.Forms.Label();
            this.tabPageDatasource = new System.Windows.Forms.TabPage();
            this.pnlExternalValues1 = new GardeFen.DesignConfigAddin.Panels.Values.pnlExternalValues();
            this.btnCreateDataSourceExp = new System.Windows.Forms.Button();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.cbItemType = new GardeFen.DesignConfigAddin.Controls.ComboBoxClean();
            this.lblItemType = new System.Windows.Forms.Label();
            this.btnStructureType = new System.Windows.Forms.Button();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.panel1.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tabPageRange.SuspendLayout();
            this.tabPageValues.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridValues)).BeginInit();
            this.contextMenuStrip1.SuspendLayout();
            this.tabPageDatasource.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblActionName
            // 
            this.lblActionName.Location = new System.Drawing.Point(2, 18);
            this.lblActionName.Name = "lblActionName";
            this.lblActionName.Size = new System.Drawing.Size(88, 25);
            this.lblActionName.TabIndex = 162;
            this.lblActionName.Text = "Item Variable";
            this.lblActionName.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // txtItemVarName
            // 
            this.txtItemVarName.Location = new System.Drawing.Point(90, 16);
            this.txtItemVarName.Name = "txtItemVarName";
            this.txtItemVarName.Size = new System.Drawing.Size(99, 20);
            this.txtItemVarName.TabIndex = 163;
            // 
            // tbfxExpression
            // 
            this.tbfxExpression.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbfxExpression.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxExpression.ButtonEnabled = true;
            this.tbfxExpression.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxExpression.ButtonTooltip = "";
            this.tbfxExpression.ButtonVisible = true;
            this.tbfxExpression.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxExpression.Location = new System.Drawing.Point(14, 61);
            this.tbfxExpression.Multiline = true;
            this.tbfxExpression.Name = "tbfxExpression";
            this.tbfxExpression.Size = new System.Drawing.Size(359, 50);
            this.tbfxExpression.TabIndex = 168;
            this.tbfxExpression.Tag = "MX";
            this.tbfxExpression.UseImageTooltip = false;
            // 
            // lblListExpression
            // 
            this.lblListExpression.AutoSize = true;
            this.lblListExpression.Location = new System.Drawing.Point(13, 44);
            this.lblListExpression.Name = "lblListExpression";
            this.lblListExpression.Size = new System.Drawing.Size(77, 13);
            this.lblListExpression.TabIndex = 170;
            this.lblListExpression.Text = "List Expression";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnCancel);
            this.panel1.Controls.Add(this.btnOk);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 369);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(389, 34);
            this.panel1.TabIndex = 174;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(302, 6);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.BtnCancel_Click);
            // 
            // btnOk
            // 
            this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOk.Location = new System.Drawing.Point(222, 6);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.TabIndex = 2;
            this.btnOk.Text = "&OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.BtnOk_Click);
            // 
            // tabControl1
            // 
            this.tabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tabControl1.Controls.Add(this.tabPageRange);
            this.tabControl1.Controls.Add(this.tabPageValues);
            this.tabControl1.Controls.Add(this.tabPageDatasource);
            this.tabControl1.ImageList = this.imageList1;
            this.tabControl1.Location = new System.Drawing.Point(14, 117);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(363, 239);
            this.tabControl1.TabIndex = 175;
            // 
            // tabPageRange
            // 
            this.tabPageRange.BackColor = System.Drawing.SystemColors.Window;
            this.tabPageRange.Controls.Add(this.tbfxStepRng);
            this.tabPageRange.Controls.Add(this.tbfxToRng);
            this.tabPageRange.Controls.Add(this.tbfxFromRng);
            this.tabPageRange.Controls.Add(this.lblRangeDef);
            this.tabPageRange.Controls.Add(this.btnCreateRangeExp);
            this.tabPageRange.Controls.Add(this.lblRangeStep);
            this.tabPageRange.Controls.Add(this.lblRangeTo);
            this.tabPageRange.Controls.Add(this.lblRangeFrom);
            this.tabPageRange.ImageKey = "RANGE";
            this.tabPageRange.Location = new System.Drawing.Point(4, 23);
            this.tabPageRange.Name = "tabPageRange";
            this.tabPageRange.Size = new System.Drawing.Size(355, 212);
            this.tabPageRange.TabIndex = 2;
            this.tabPageRange.Tag = "RANGE";
            this.tabPageRange.Text = "Range";
            // 
            // tbfxStepRng
            // 
            this.tbfxStepRng.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbfxStepRng.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxStepRng.ButtonEnabled = true;
            this.tbfxStepRng.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxStepRng.ButtonTooltip = "";
            this.tbfxStepRng.ButtonVisible = true;
            this.tbfxStepRng.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxStepRng.Location = new System.Drawing.Point(47, 88);
            this.tbfxStepRng.Name = "tbfxStepRng";
            this.tbfxStepRng.Size = new System.Drawing.Size(273, 20);
            this.tbfxStepRng.TabIndex = 167;
            this.tbfxStepRng.Tag = "MX";
            this.tbfxStepRng.UseImageTooltip = false;
            // 
            // tbfxToRng
            // 
            this.tbfxToRng.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbfxToRng.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxToRng.ButtonEnabled = true;
            this.tbfxToRng.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxToRng.ButtonTooltip = "";
            this.tbfxToRng.ButtonVisible = true;
            this.tbfxToRng.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxToRng.Location = new System.Drawing.Point(47, 62);
            this.tbfxToRng.Name = "tbfxToRng";
            this.tbfxToRng.Size = new System.Drawing.Size(273, 20);
            this.tbfxToRng.TabIndex = 166;
            this.tbfxToRng.Tag = "MX";
            this.tbfxToRng.UseImageTooltip = false;
            // 
            // tbfxFromRng
            // 
            this.tbfxFromRng.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbfxFromRng.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxFromRng.ButtonEnabled = true;
            this.tbfxFromRng.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxFromRng.ButtonTooltip = "";
            this.tbfxFromRng.ButtonVisible = true;
            this.tbfxFromRng.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxFromRng.Location = new System.Drawing.Point(47, 36);
            this.tbfxFromRng.Name = "tbfxFromRng";
            this.tbfxFromRng.Size = new System.Drawing.Size(273, 20);
            this.tbfxFromRng.TabIndex = 165;
            this.tbfxFromRng.Tag = "MX";
            this.tbfxFromRng.UseImageTooltip = false;
            // 
            // lblRangeDef
            // 
            this.lblRangeDef.AutoSize = true;
            this.lblRangeDef.BackColor = System.Drawing.SystemColors.Window;
            this.lblRangeDef.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblRangeDef.Location = new System.Drawing.Point(6, 9);
            this.lblRangeDef.Name = "lblRangeDef";
            this.lblRangeDef.Size = new System.Drawing.Size(100, 13);
            this.lblRangeDef.TabIndex = 163;
            this.lblRangeDef.Text = "Range definition";
            // 
            // btnCreateRangeExp
            // 
            this.btnCreateRangeExp.BackColor = System.Drawing.SystemColors.Control;
            this.btnCreateRangeExp.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.btnCreateRangeExp.FlatAppearance.BorderSize = 0;
            this.btnCreateRangeExp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnCreateRangeExp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Expression_16;
            this.btnCreateRangeExp.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCreateRangeExp.Location = new System.Drawing.Point(0, 182);
            this.btnCreateRangeExp.Name = "btnCreateRangeExp";
            this.btnCreateRangeExp.Size = new System.Drawing.Size(355, 30);
            this.btnCreateRangeExp.TabIndex = 20;
            this.btnCreateRangeExp.Text = "Update Expression";
            this.btnCreateRangeExp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCreateRangeExp.UseVisualStyleBackColor = false;
            this.btnCreateRangeExp.Click += new System.EventHandler(this.btnCreateRangeExp_Click);
            // 
            // lblRangeStep
            // 
            this.lblRangeStep.AutoSize = true;
            this.lblRangeStep.Location = new System.Drawing.Point(12, 91);
            this.lblRangeStep.Name = "lblRangeStep";
            this.lblRangeStep.Size = new System.Drawing.Size(29, 13);
            this.lblRangeStep.TabIndex = 18;
            this.lblRangeStep.Text = "Step";
            // 
            // lblRangeTo
            // 
            this.lblRangeTo.AutoSize = true;
            this.lblRangeTo.Location = new System.Drawing.Point(17, 65);
            this.lblRangeTo.Name = "lblRangeTo";
            this.lblRangeTo.Size = new System.Drawing.Size(20, 13);
            this.lblRangeTo.TabIndex = 16;
            this.lblRangeTo.Text = "To";
            // 
            // lblRangeFrom
            // 
            this.lblRangeFrom.AutoSize = true;
            this.lblRangeFrom.BackColor = System.Drawing.SystemColors.Window;
            this.lblRangeFrom.Location = new System.Drawing.Point(11, 39);
            this.lblRangeFrom.Name = "lblRangeFrom";
            this.lblRangeFrom.Size = new System.Drawing.Size(30, 13);
            this.lblRangeFrom.TabIndex = 14;
            this.lblRangeFrom.Text = "From";
            // 
            // tabPageValues
            // 
            this.tabPageValues.Controls.Add(this.btnGridClear);
            this.tabPageValues.Controls.Add(this.btnEditExcel);
            this.tabPageValues.Controls.Add(this.btnColDel);
            this.tabPageValues.Controls.Add(this.btnColAdd);
            this.tabPageValues.Controls.Add(this.gridValues);
            this.tabPageValues.Controls.Add(this.btnCreateValuesExp);
            this.tabPageValues.Controls.Add(this.lblValDef);
            this.tabPageValues.ImageKey = "VALUES";
            this.tabPageValues.Location = new System.Drawing.Point(4, 23);
            this.tabPageValues.Name = "tabPageValues";
            this.tabPageValues.Size = new System.Drawing.Size(355, 212);
            this.tabPageValues.TabIndex = 0;
            this.tabPageValues.Tag = "VALUES";
            this.tabPageValues.Text = "Values";
            this.tabPageValues.UseVisualStyleBackColor = true;
            // 
            // btnGridClear
            // 
            this.btnGridClear.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnGridClear.FlatAppearance.BorderSize = 0;
            this.btnGridClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnGridClear.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Delete_16;
            this.btnGridClear.Location = new System.Drawing.Point(258, 0);
            this.btnGridClear.Name = "btnGridClear";
            this.btnGridClear.Size = new System.Drawing.Size(25, 23);
            this.btnGridClear.TabIndex = 182;
            this.toolTip1.SetToolTip(this.btnGridClear, "Cancella valori");
            this.btnGridClear.UseVisualStyleBackColor = true;
            this.btnGridClear.Click += new System.EventHandler(this.btnExcelClear_Click);
            // 
            // btnEditExcel
            // 
            this.btnEditExcel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnEditExcel.FlatAppearance.BorderSize = 0;
            this.btnEditExcel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnEditExcel.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.ExcelEdit_16;
            this.btnEditExcel.Location = new System.Drawing.Point(282, 0);
            this.btnEditExcel.Name = "btnEditExcel";
            this.btnEditExcel.Size = new System.Drawing.Size(25, 23);
            this.btnEditExcel.TabIndex = 181;
            this.toolTip1.SetToolTip(this.btnEditExcel, "Edit Values with Excel");
            this.btnEditExcel.UseVisualStyleBackColor = true;
            this.btnEditExcel.Click += new System.EventHandler(this.btnEditExcel_Click);
            // 
            // btnColDel
            // 
            this.btnColDel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnColDel.FlatAppearance.BorderSize = 0;
            this.btnColDel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnColDel.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Column_Remove_16;
            this.btnColDel.Location = new System.Drawing.Point(307, 0);
            this.btnColDel.Name = "btnColDel";
            this.btnColDel.Size = new System.Drawing.Size(25, 23);
            this.btnColDel.TabIndex = 180;
            this.toolTip1.SetToolTip(this.btnColDel, "Remove Value Column");
            this.btnColDel.UseVisualStyleBackColor = true;
            this.btnColDel.Click += new System.EventHandler(this.btnColDel_Click);
            // 
            // btnColAdd
            // 
            this.btnColAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnColAdd.FlatAppearance.BorderSize = 0;
            this.btnColAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnColAdd.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.ColumnAdd_16;
            this.btnColAdd.Location = new System.Drawing.Point(331, 0);
            this.btnColAdd.Name = "btnColAdd";
            this.btnColAdd.Size = new System.Drawing.Size(25, 23);
            this.btnColAdd.TabIndex = 179;
            this.toolTip1.SetToolTip(this.btnColAdd, "Add Value Column");
            this.btnColAdd.UseVisualStyleBackColor = true;
            this.btnColAdd.Click += new System.EventHandler(this.btnColAdd_Click);
            // 
            // gridValues
            // 
            this.gridValues.AllowAddNew = true;
            this.gridValues.AllowDelete = true;
            this.gridValues.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None;
            this.gridValues.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None;
            this.gridValues.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gridValues.AutoClipboard = true;
            this.gridValues.AutoResize = true;
            this.gridValues.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromTop;
            this.gridValues.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle;
            this.gridValues.ColumnInfo = "2,1,0,0,0,95,Columns:0{Width:22;}\t1{AllowSorting:False;AllowDragging:False;}\t";
            this.gridValues.ContextMenuStrip = this.contextMenuStrip1;
            this.gridValues.Location = new System.Drawing.Point(3, 26);
            this.gridValues.Name = "gridValues";
            this.gridValues.Rows.Count = 2;
            this.gridValues.Rows.DefaultSize = 19;
            this.gridValues.Size = new System.Drawing.Size(353, 150);
            this.gridValues.TabIndex = 167;
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.ImageScalingSize = new System.Drawing.Size(24, 24);
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiAddRow,
            this.tsmiDelRow});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(179, 64);
            this.contextMenuStrip1.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip1_Opening);
            // 
            // tsmiAddRow
            // 
            this.tsmiAddRow.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.RowAdd_16;
            this.tsmiAddRow.Name = "tsmiAddRow";
            this.tsmiAddRow.ShortcutKeys = System.Windows.Forms.Keys.Insert;
            this.tsmiAddRow.Size = new System.Drawing.Size(178, 30);
            this.tsmiAddRow.Text = "Insert row";
            this.tsmiAddRow.Click += new System.EventHandler(this.tsmiAddRow_Click);
            // 
            // tsmiDelRow
            // 
            this.tsmiDelRow.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.RowRemove_16;
            this.tsmiDelRow.Name = "tsmiDelRow";
            this.tsmiDelRow.ShortcutKeys = System.Windows.Forms.Keys.Delete;
            this.tsmiDelRow.Size = new System.Drawing.Size(178, 30);
            this.tsmiDelRow.Text = "Delete row";
            this.tsmiDelRow.Click += new System.EventHandler(this.tsmiDelRow_Click);
            // 
            // btnCreateValuesExp
            // 
            this.btnCreateValuesExp.BackColor = System.Drawing.SystemColors.Control;
            this.btnCreateValuesExp.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.btnCreateValuesExp.FlatAppearance.BorderSize = 0;
            this.btnCreateValuesExp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnCreateValuesExp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Expression_16;
            this.btnCreateValuesExp.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCreateValuesExp.Location = new System.Drawing.Point(0, 182);
            this.btnCreateValuesExp.Name = "btnCreateValuesExp";
            this.btnCreateValuesExp.Size = new System.Drawing.Size(355, 30);
            this.btnCreateValuesExp.TabIndex = 166;
            this.btnCreateValuesExp.Text = "Update Expression";
            this.btnCreateValuesExp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCreateValuesExp.UseVisualStyleBackColor = false;
            this.btnCreateValuesExp.Click += new System.EventHandler(this.btnCreateValuesExp_Click);
            // 
            // lblValDef
            // 
            this.lblValDef.AutoSize = true;
            this.lblValDef.BackColor = System.Drawing.SystemColors.Window;
            this.lblValDef.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblValDef.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblValDef.Location = new System.Drawing.Point(5, 9);
            this.lblValDef.Name = "lblValDef";
            this.lblValDef.Size = new System.Drawing.Size(101, 13);
            this.lblValDef.TabIndex = 162;
            this.lblValDef.Text = "Values definition";
            // 
            // tabPageDatasource
            // 
            this.tabPageDatasource.Controls.Add(this.pnlExternalValues1);
            this.tabPageDatasource.Controls.Add(this.btnCreateDataSourceExp);
            this.tabPageDatasource.ImageKey = "DATASOURCE";
            this.tabPageDatasource.Location = new System.Drawing.Point(4, 23);
            this.tabPageDatasource.Name = "tabPageDatasource";
            this.tabPageDatasource.Size = new System.Drawing.Size(355, 212);
            this.tabPageDatasource.TabIndex = 1;
            this.tabPageDatasource.Tag = "DATASOURCE";
            this.tabPageDatasource.Text = "DataSource";
            this.tabPageDatasource.UseVisualStyleBackColor = true;
            // 
            // pnlExternalValues1
            // 
            this.pnlExternalValues1.BackColor = System.Drawing.SystemColors.Window;
            this.pnlExternalValues1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlExternalValues1.Location = new System.Drawing.Point(0, 0);
            this.pnlExternalValues1.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            this.pnlExternalValues1.Name = "pnlExternalValues1";
            this.pnlExternalValues1.Size = new System.Drawing.Size(355, 182);
            this.pnlExternalValues1.TabIndex = 168;
            // 
            // btnCreateDataSourceExp
            // 
            this.btnCreateDataSourceExp.BackColor = System.Drawing.SystemColors.Control;
            this.btnCreateDataSourceExp.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.btnCreateDataSourceExp.FlatAppearance.BorderSize = 0;
            this.btnCreateDataSourceExp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnCreateDataSourceExp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Expression_16;
            this.btnCreateDataSourceExp.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCreateDataSourceExp.Location = new System.Drawing.Point(0, 182);
            this.btnCreateDataSourceExp.Name = "btnCreateDataSourceExp";
            this.btnCreateDataSourceExp.Size = new System.Drawing.Size(355, 30);
            this.btnCreateDataSourceExp.TabIndex = 169;
            this.btnCreateDataSourceExp.Text = "Update Expression";
            this.btnCreateDataSourceExp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCreateDataSourceExp.UseVisualStyleBackColor = false;
            this.btnCreateDataSourceExp.Click += new System.EventHandler(this.btnCreateDataSourceExp_Click);
            // 
            // imageList1
            // 
            for (int i = 0; i < 3; i++) this.imageList1.Images.Add((System.Drawing.Image)resources.GetObject("imageList1.Placeholder"));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "RANGE");
            this.imageList1.Images.SetKeyName(1, "VALUES");
            this.imageList1.Images.SetKeyName(2, "DATASOURCE");
            // 
            // cbItemType
            // 
            this.cbItemType.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cbItemType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cbItemType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbItemType.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.cbItemType.FormattingEnabled = true;
            this.cbItemType.Location = new System.Drawing.Point(258, 16);
            this.cbItemType.Name = "cbItemType";
            this.cbItemType.Size = new System.Drawing.Size(89, 21);
            this.cbItemType.TabIndex = 177;
            // 
            // lblItemType
            // 
            this.lblItemType.Location = new System.Drawing.Point(188, 18);
            this.lblItemType.Name = "lblItemType";
            this.lblItemType.Size = new System.Drawing.Size(70, 25);
            this.lblItemType.TabIndex = 176;
            this.lblItemType.Text = "Item Type";
            this.lblItemType.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // btnStructureType
            // 
            this.btnStructureType.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnStructureType.FlatAppearance.BorderSize = 0;
            this.btnStructureType.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnStructureType.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Type;
            this.btnStructureType.Location = new System.Drawing.Point(348, 15);
            this.btnStructureType.Name = "btnStructureType";
            this.btnStructureType.Size = new System.Drawing.Size(25, 23);
            this.btnStructureType.TabIndex = 178;
            this.toolTip1.SetToolTip(this.btnStructureType, "Define structure layout");
            this.btnStructureType.UseVisualStyleBackColor = true;
            this.btnStructureType.Click += new System.EventHandler(this.btnStructureType_Click);
            // 
            // FormCodeLoop
            // 
            this.AcceptButton = this.btnOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(389, 403);
            this.Controls.Add(this.txtItemVarName);
            this.Controls.Add(this.btnStructureType);
            this.Controls.Add(this.cbItemType);
            this.Controls.Add(this.lblItemType);
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.lblListExpression);
            this.Controls.Add(this.tbfxExpression);
            this.Controls.Add(this.lblActionName);
            this.HelpButton = true;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormCodeLoop";
            this.ShowInTaskbar = false;
            this.Text = "ForEach Loop Settings";
            this.HelpButtonClicked += new System.ComponentModel.CancelEventHandler(this.FormCodeLoop_HelpButtonClicked);
            this.panel1.ResumeLayout(false);
            this.tabControl1.ResumeLayout(false);
            this.tabPageRange.ResumeLayout(false);
            this.tabPageRange.PerformLayout();
            this.tabPageValues.ResumeLayout(false);
            this.tabPageValues.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridValues)).EndInit();
            this.contextMenuStrip1.ResumeLayout(false);
            this.tabPageDatasource.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblActionName;
        private System.Windows.Forms.TextBox txtItemVarName;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxExpression;
        private System.Windows.Forms.Label lblListExpression;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPageRange;
        private System.Windows.Forms.Label lblRangeDef;
        private System.Windows.Forms.Button btnCreateRangeExp;
        private System.Windows.Forms.Label lblRangeStep;
        private System.Windows.Forms.Label lblRangeTo;
        private System.Windows.Forms.Label lblRangeFrom;
        private System.Windows.Forms.TabPage tabPageValues;
        private System.Windows.Forms.Button btnCreateValuesExp;
        private System.Windows.Forms.Label lblValDef;
        private System.Windows.Forms.TabPage tabPageDatasource;
        private GardeFen.DesignConfigAddin.Panels.Values.pnlExternalValues pnlExternalValues1;
        private System.Windows.Forms.Button btnCreateDataSourceExp;
        private System.Windows.Forms.ImageList imageList1;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxStepRng;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxToRng;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxFromRng;
        private GardeFen.DesignConfigAddin.Controls.ComboBoxClean cbItemType;
        private System.Windows.Forms.Label lblItemType;
        private System.Windows.Forms.Button btnStructureType;
        private System.Windows.Forms.ToolTip toolTip1;
        private C1.Win.C1FlexGrid.C1FlexGrid gridValues;
        private System.Windows.Forms.Button btnEditExcel;
        private System.Windows.Forms.Button btnColDel;
        private System.Windows.Forms.Button btnColAdd;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem tsmiAddRow;
        private System.Windows.Forms.ToolStripMenuItem tsmiDelRow;
        private System.Windows.Forms.Button btnGridClear;
    }
}

namespace GardeFen.DesignConfigAddin.Panels.Values
{
    partial class pnlExternalValues
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(pnlExternalValues));
            this.labelHelp = new System.Windows.Forms.Label();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPageDatabase = new System.Windows.Forms.TabPage();
            this.chkDbHasHeader = new System.Windows.Forms.CheckBox();
            this.btnSqlImport = new System.Windows.Forms.Button();
            this.btnSqlQuery = new System.Windows.Forms.Button();
            this.tbSqlQuery = new System.Windows.Forms.TextBox();
            this.lblSqlSelectQuery = new System.Windows.Forms.Label();
            this.lblDBConnStr = new System.Windows.Forms.Label();
            this.btnConnString = new System.Windows.Forms.Button();
            this.tbConnString = new System.Windows.Forms.TextBox();
            this.tabPageExcel = new System.Windows.Forms.TabPage();
            this.chkExcelHasHeader = new System.Windows.Forms.CheckBox();
            this.btnExcelImport = new System.Windows.Forms.Button();
            this.btnExcelRange = new System.Windows.Forms.Button();
            this.tbExcelRange = new System.Windows.Forms.TextBox();
            this.lblExcelRange = new System.Windows.Forms.Label();
            this.lblExcelFile = new System.Windows.Forms.Label();
            this.tbExcelFile = new System.Windows.Forms.TextBox();
            this.btnExcelFile = new System.Windows.Forms.Button();
            this.tabPageDatafile = new System.Windows.Forms.TabPage();
            this.chkDatafileHasHeader = new System.Windows.Forms.CheckBox();
            this.lblFieldSeparator = new System.Windows.Forms.Label();
            this.lblTextFile = new System.Windows.Forms.Label();
            this.tbDataFile = new System.Windows.Forms.TextBox();
            this.btnTextfileImport = new System.Windows.Forms.Button();
            this.btnDataFile = new System.Windows.Forms.Button();
            this.cbDatafileSep = new GardeFen.DesignConfigAddin.Controls.ComboBoxClean();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.btnHelp = new System.Windows.Forms.Label();
            this.panelHeader = new System.Windows.Forms.Panel();
            this.tabControl1.SuspendLayout();
            this.tabPageDatabase.SuspendLayout();
            this.tabPageExcel.SuspendLayout();
            this.tabPageDatafile.SuspendLayout();
            this.panelHeader.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelHelp
            // 
            this.labelHelp.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelHelp.Location = new System.Drawing.Point(0, 0);
            this.labelHelp.Margin = new System.Windows.Forms.Padding(0);
            this.labelHelp.Name = "labelHelp";
            this.labelHelp.Padding = new System.Windows.Forms.Padding(4, 4, 20, 4);
            this.labelHelp.Size = new System.Drawing.Size(287, 22);
            this.labelHelp.TabIndex = 107;
            this.labelHelp.Text = "Select a source for bound values";
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPageDatabase);
            this.tabControl1.Controls.Add(this.tabPageExcel);
            this.tabControl1.Controls.Add(this.tabPageDatafile);
            this.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl1.ImageList = this.imageList1;
            this.tabControl1.Location = new System.Drawing.Point(0, 20);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(309, 292);
            this.tabControl1.TabIndex = 114;
            // 
            // tabPageDatabase
            // 
            this.tabPageDatabase.BackColor = System.Drawing.SystemColors.Window;
            this.tabPageDatabase.Controls.Add(this.chkDbHasHeader);
            this.tabPageDatabase.Controls.Add(this.btnSqlImport);
            this.tabPageDatabase.Controls.Add(this.btnSqlQuery);
            this.tabPageDatabase.Controls.Add(this.tbSqlQuery);
            this.tabPageDatabase.Controls.Add(this.lblSqlSelectQuery);
            this.tabPageDatabase.Controls.Add(this.lblDBConnStr);
            this.tabPageDatabase.Controls.Add(this.btnConnString);
            this.tabPageDatabase.Controls.Add(this.tbConnString);
            this.tabPageDatabase.ImageKey = "DATABASE";
            this.tabPageDatabase.Location = new System.Drawing.Point(4, 23);
            this.tabPageDatabase.Name = "tabPageDatabase";
            this.tabPageDatabase.Padding = new System.Windows.Forms.Padding(3, 3, 3, 3);
            this.tabPageDatabase.Size = new System.Drawing.Size(301, 265);
            this.tabPageDatabase.TabIndex = 0;
            this.tabPageDatabase.Tag = "DATABASE";
            this.tabPageDatabase.Text = "Database";
            // 
            // chkDbHasHeader
            // 
            this.chkDbHasHeader.AutoSize = true;
            this.chkDbHasHeader.BackColor = System.Drawing.SystemColors.Window;
            this.chkDbHasHeader.Location = new System.Drawing.Point(112, 108);
            this.chkDbHasHeader.Name = "chkDbHasHeader";
            this.chkDbHasHeader.Size = new System.Drawing.Size(86, 17);
            this.chkDbHasHeader.TabIndex = 125;
            this.chkDbHasHeader.Text = "With Header";
            this.chkDbHasHeader.UseVisualStyleBackColor = false;
            // 
            // btnSqlImport
            // 
            this.btnSqlImport.BackColor = System.Drawing.SystemColors.Control;
            this.btnSqlImport.FlatAppearance.BorderSize = 0;
            this.btnSqlImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnSqlImport.Image = GardeFen.DesignConfigAddin.Properties.Resources.ImportValues;
            this.btnSqlImport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSqlImport.Location = new System.Drawing.Point(6, 104);
            this.btnSqlImport.Name = "btnSqlImport";
            this.btnSqlImport.Size = new System.Drawing.Size(100, 23);
            this.btnSqlImport.TabIndex = 120;
            this.btnSqlImport.Text = "Import Values";
            this.btnSqlImport.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.toolTip1.SetToolTip(this.btnSqlImport, "Import as static values");
            this.btnSqlImport.UseVisualStyleBackColor = false;
            this.btnSqlImport.Click += new System.EventHandler(this.btnSqlImport_Click);
            // 
            // btnSqlQuery
            // 
            this.btnSqlQuery.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.btnSqlQuery.BackColor = System.Drawing.SystemColors.Control;
            this.btnSqlQuery.FlatAppearance.BorderSize = 0;
            this.btnSqlQuery.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnSqlQuery.Image = GardeFen.DesignConfigAddin.Properties.Resources.GetRange;
            this.btnSqlQuery.Location = new System.Drawing.Point(270, 67);
            this.btnSqlQuery.Name = "btnSqlQuery";
            this.btnSqlQuery.Size = new System.Drawing.Size(25, 23);
            this.btnSqlQuery.TabIndex = 119;
            this.toolTip1.SetToolTip(this.btnSqlQuery, "Query Wizard");
            this.btnSqlQuery.UseVisualStyleBackColor = false;
            this.btnSqlQuery.Click += new System.EventHandler(this.btnSqlQuery_Click);
            // 
            // tbSqlQuery
            // 
            this.tbSqlQuery.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.tbSqlQuery.BackColor = System.Drawing.SystemColors.Window;
            this.tbSqlQuery.Location = new System.Drawing.Point(6, 68);
            this.tbSqlQuery.Name = "tbSqlQuery";
            this.tbSqlQuery.Size = new System.Drawing.Size(264, 20);
            this.tbSqlQuery.TabIndex = 118;
            this.tbSqlQuery.TextChanged += new System.EventHandler(this.tbSqlQuery_TextChanged);
            // 
            // lblSqlSelectQuery
            // 
            this.lblSqlSelectQuery.AutoSize = true;
            this.lblSqlSelectQuery.BackColor = System.Drawing.SystemColors.Window;
            this.lblSqlSelectQuery.Location = new System.Drawing.Point(6, 51);
            this.lblSqlSelectQuery.Name = "lblSqlSelectQuery";
            this.lblSqlSelectQuery.Size = new System.Drawing.Size(103, 13);
            this.lblSqlSelectQuery.TabIndex = 117;
            this.lblSqlSelectQuery.Text = "SQL SELECT Query";
            // 
            // lblDBConnStr
            // 
            this.lblDBConnStr.AutoSize = true;
            this.lblDBConnStr.BackColor = System.Drawing.SystemColors.Window;
            this.lblDBConnStr.Location = new System.Drawing.Point(6, 8);
            this.lblDBConnStr.Name = "lblDBConnStr";
            this.lblDBConnStr.Size = new System.Drawing.Size(109, 13);
            this.lblDBConnStr.TabIndex = 116;
            this.lblDBConnStr.Text = "DB Connection String";
            // 
            // btnConnString
            // 
            this.btnConnString.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.btnConnString.BackColor = System.Drawing.SystemColors.Control;
            this.btnConnString.FlatAppearance.BorderSize = 0;
            this.btnConnString.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnConnString.ForeColor = System.Drawing.SystemColors.WindowText;
            this.btnConnString.Image = GardeFen.DesignConfigAddin.Properties.Resources.BrowsedDocuments_16;
            this.btnConnString.Location = new System.Drawing.Point(270, 22);
            this.btnConnString.Name = "btnConnString";
            this.btnConnString.Size = new System.Drawing.Size(25, 23);
            this.btnConnString.TabIndex = 115;
            this.toolTip1.SetToolTip(this.btnConnString, "Connection Wizard");
            this.btnConnString.UseVisualStyleBackColor = false;
            this.btnConnString.Click += new System.EventHandler(this.btnConnString_Click);
            // 
            // tbConnString
            // 
            this.tbConnString.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.tbConnString.BackColor = System.Drawing.SystemColors.Window;
            this.tbConnString.Font = new System.Drawing.Font("Microsoft Sans Serif", 7.8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbConnString.Location = new System.Drawing.Point(6, 25);
            this.tbConnString.Name = "tbConnString";
            this.tbConnString.Size = new System.Drawing.Size(264, 19);
            this.tbConnString.TabIndex = 114;
            this.tbConnString.TextChanged += new System.EventHandler(this.tbConnString_TextChanged);
            // 
            // tabPageExcel
            // 
            this.tabPageExcel.BackColor = System.Drawing.SystemColors.Window;
            this.tabPageExcel.Controls.Add(this.chkExcelHasHeader);
            this.tabPageExcel.Controls.Add(this.btnExcelImport);
            this.tabPageExcel.Controls.Add(this.btnExcelRange);
            this.tabPageExcel.Controls.Add(this.tbExcelRange);
            this.tabPageExcel.Controls.Add(this.lblExcelRange);
            this.tabPageExcel.Controls.Add(this.lblExcelFile);
            this.tabPageExcel.Controls.Add(this.tbExcelFile);
            this.tabPageExcel.Controls.Add(this.btnExcelFile);
            this.tabPageExcel.ImageKey = "EXCEL";
            this.tabPageExcel.Location = new System.Drawing.Point(4, 23);
            this.tabPageExcel.Name = "tabPageExcel";
            this.tabPageExcel.Padding = new System.Windows.Forms.Padding(3, 3, 3, 3);
            this.tabPageExcel.Size = new System.Drawing.Size(301, 265);
            this.tabPageExcel.TabIndex = 1;
            this.tabPageExcel.Tag = "EXCEL";
            this.tabPageExcel.Text = "Excel";
            // 
            // chkExcelHasHeader
            // 
            this.chkExcelHasHeader.AutoSize = true;
            this.chkExcelHasHeader.BackColor = System.Drawing.SystemColors.Window;
            this.chkExcelHasHeader.Location = new System.Drawing.Point(112, 108);
            this.chkExcelHasHeader.Name = "chkExcelHasHeader";
            this.chkExcelHasHeader.Size = new System.Drawing.Size(86, 17);
            this.chkExcelHasHeader.TabIndex = 124;
            this.chkExcelHasHeader.Text = "With Header";
            this.chkExcelHasHeader.UseVisualStyleBackColor = false;
            // 
            // btnExcelImport
            // 
            this.btnExcelImport.BackColor = System.Drawing.SystemColors.Control;
            this.btnExcelImport.FlatAppearance.BorderSize = 0;
            this.btnExcelImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnExcelImport.Image = GardeFen.DesignConfigAddin.Properties.Resources.ImportValues;
            this.btnExcelImport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnExcelImport.Location = new System.Drawing.Point(6, 104);
            this.btnExcelImport.Name = "btnExcelImport";
            this.btnExcelImport.Size = new System.Drawing.Size(100, 23);
            this.btnExcelImport.TabIndex = 123;
            this.btnExcelImport.Text = "Import Values";
            this.btnExcelImport.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.toolTip1.SetToolTip(this.btnExcelImport, "Import as static values");
            this.btnExcelImport.UseVisualStyleBackColor = false;
            this.btnExcelImport.Click += new System.EventHandler(this.btnExcelImport_Click);
            // 
            // btnExcelRange
            // 
            this.btnExcelRange.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.btnExcelRange.BackColor = System.Drawing.SystemColors.Control;
            this.btnExcelRange.FlatAppearance.BorderSize = 0;
            this.btnExcelRange.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnExcelRange.Image = GardeFen.DesignConfigAddin.Properties.Resources.GetRange;
            this.btnExcelRange.Location = new System.Drawing.Point(270, 67);
            this.btnExcelRange.Name = "btnExcelRange";
            this.btnExcelRange.Size = new System.Drawing.Size(25, 23);
            this.btnExcelRange.TabIndex = 122;
            this.toolTip1.SetToolTip(this.btnExcelRange, "Autodetect Range");
            this.btnExcelRange.UseVisualStyleBackColor = false;
            this.btnExcelRange.Click += new System.EventHandler(this.btnExcelRange_Click);
            // 
            // tbExcelRange
            // 
            this.tbExcelRange.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.tbExcelRange.BackColor = System.Drawing.SystemColors.Window;
            this.tbExcelRange.Location = new System.Drawing.Point(6, 68);
            this.tbExcelRange.Name = "tbExcelRange";
            this.tbExcelRange.Size = new System.Drawing.Size(264, 20);
            this.tbExcelRange.TabIndex = 121;
            this.tbExcelRange.TextChanged += new System.EventHandler(this.tbExcelRange_TextChanged);
            // 
            // lblExcelRange
            // 
            this.lblExcelRange.AutoSize = true;
            this.lblExcelRange.BackColor = System.Drawing.SystemColors.Window;
            this.lblExcelRange.Location = new System.Drawing.Point(6, 51);
            this.lblExcelRange.Name = "lblExcelRange";
            this.lblExcelRange.Size = new System.Drawing.Size(183, 13);
            this.lblExcelRange.TabIndex = 120;
            this.lblExcelRange.Text = "Range Cell (A1:R5 or Sheet1!A1:R5 )";
            // 
            // lblExcelFile
            // 
            this.lblExcelFile.AutoSize = true;
            this.lblExcelFile.BackColor = System.Drawing.SystemColors.Window;
            this.lblExcelFile.Location = new System.Drawing.Point(6, 8);
            this.lblExcelFile.Name = "lblExcelFile";
            this.lblExcelFile.Size = new System.Drawing.Size(264, 13);
            this.lblExcelFile.TabIndex = 119;
            this.lblExcelFile.Text = "Excel file ( .xls/.xlsx file or {F:xxx} embedded resource )";
            // 
            // tbExcelFile
            // 
            this.tbExcelFile.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.tbExcelFile.BackColor = System.Drawing.SystemColors.Window;
            this.tbExcelFile.Location = new System.Drawing.Point(6, 25);
            this.tbExcelFile.Name = "tbExcelFile";
            this.tbExcelFile.Size = new System.Drawing.Size(264, 20);
            this.tbExcelFile.TabIndex = 117;
            this.tbExcelFile.TextChanged += new System.EventHandler(this.tbExcelFile_TextChanged);
            // 
            // btnExcelFile
            // 
            this.btnExcelFile.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.btnExcelFile.BackColor = System.Drawing.SystemColors.Control;
            this.btnExcelFile.FlatAppearance.BorderSize = 0;
            this.btnExcelFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnExcelFile.Image = GardeFen.DesignConfigAddin.Properties.Resources.BrowsedDocuments_16;
            this.btnExcelFile.Location = new System.Drawing.Point(270, 22);
            this.btnExcelFile.Name = "btnExcelFile";
            this.btnExcelFile.Size = new System.Drawing.Size(25, 23);
            this.btnExcelFile.TabIndex = 118;
            this.toolTip1.SetToolTip(this.btnExcelFile, "Excel File");
            this.btnExcelFile.UseVisualStyleBackColor = false;
            this.btnExcelFile.Click += new System.EventHandler(this.btnExcelFile_Click);
            // 
            // tabPageDatafile
            // 
            this.tabPageDatafile.BackColor = System.Drawing.SystemColors.Window;
            this.tabPageDatafile.Controls.Add(this.chkDatafileHasHeader);
            this.tabPageDatafile.Controls.Add(this.lblFieldSeparator);
            this.tabPageDatafile.Controls.Add(this.lblTextFile);
            this.tabPageDatafile.Controls.Add(this.tbDataFile);
            this.tabPageDatafile.Controls.Add(this.btnTextfileImport);
            this.tabPageDatafile.Controls.Add(this.btnDataFile);
            this.tabPageDatafile.Controls.Add(this.cbDatafileSep);
            this.tabPageDatafile.ImageKey = "TEXTFILE";
            this.tabPageDatafile.Location = new System.Drawing.Point(4, 23);
            this.tabPageDatafile.Name = "tabPageDatafile";
            this.tabPageDatafile.Padding = new System.Windows.Forms.Padding(3, 3, 3, 3);
            this.tabPageDatafile.Size = new System.Drawing.Size(301, 265);
            this.tabPageDatafile.TabIndex = 2;
            this.tabPageDatafile.Tag = "DATAFILE";
            this.tabPageDatafile.Text = "Datafile";
            // 
            // chkDatafileHasHeader
            // 
            this.chkDatafileHasHeader.AutoSize = true;
            this.chkDatafileHasHeader.BackColor = System.Drawing.SystemColors.Window;
            this.chkDatafileHasHeader.Location = new System.Drawing.Point(112, 108);
            this.chkDatafileHasHeader.Name = "chkDatafileHasHeader";
            this.chkDatafileHasHeader.Size = new System.Drawing.Size(86, 17);
            this.chkDatafileHasHeader.TabIndex = 127;
            this.chkDatafileHasHeader.Text = "With Header";
            this.chkDatafileHasHeader.UseVisualStyleBackColor = false;
            // 
            // lblFieldSeparator
            // 
            this.lblFieldSeparator.AutoSize = true;
            this.lblFieldSeparator.BackColor = System.Drawing.SystemColors.Window;
            this.lblFieldSeparator.Location = new System.Drawing.Point(6, 50);
            this.lblFieldSeparator.Name = "lblFieldSeparator";
            this.lblFieldSeparator.Size = new System.Drawing.Size(254, 13);
            this.lblFieldSeparator.TabIndex = 125;
            this.lblFieldSeparator.Text = "Field Separator ( only if importing Labels, Images, ... )";
            // 
            // lblTextFile
            // 
            this.lblTextFile.AutoSize = true;
            this.lblTextFile.BackColor = System.Drawing.SystemColors.Window;
            this.lblTextFile.Location = new System.Drawing.Point(6, 8);
            this.lblTextFile.Name = "lblTextFile";
            this.lblTextFile.Size = new System.Drawing.Size(167, 13);
            this.lblTextFile.TabIndex = 122;
            this.lblTextFile.Text = "Text file ( one value for each line )";
            // 
            // tbDataFile
            // 
            this.tbDataFile.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.tbDataFile.BackColor = System.Drawing.SystemColors.Window;
            this.tbDataFile.Location = new System.Drawing.Point(6, 25);
            this.tbDataFile.Name = "tbDataFile";
            this.tbDataFile.Size = new System.Drawing.Size(264, 20);
            this.tbDataFile.TabIndex = 120;
            this.tbDataFile.TextChanged += new System.EventHandler(this.tbDataFile_TextChanged);
            // 
            // btnTextfileImport
            // 
            this.btnTextfileImport.BackColor = System.Drawing.SystemColors.Control;
            this.btnTextfileImport.FlatAppearance.BorderSize = 0;
            this.btnTextfileImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnTextfileImport.Image = GardeFen.DesignConfigAddin.Properties.Resources.ImportValues;
            this.btnTextfileImport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnTextfileImport.Location = new System.Drawing.Point(6, 104);
            this.btnTextfileImport.Name = "btnTextfileImport";
            this.btnTextfileImport.Size = new System.Drawing.Size(100, 23);
            this.btnTextfileImport.TabIndex = 124;
            this.btnTextfileImport.Text = "Import Values";
            this.btnTextfileImport.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.toolTip1.SetToolTip(this.btnTextfileImport, "Import as static values");
            this.btnTextfileImport.UseVisualStyleBackColor = false;
            this.btnTextfileImport.Click += new System.EventHandler(this.btnTextfileImport_Click);
            // 
            // btnDataFile
            // 
            this.btnDataFile.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.btnDataFile.BackColor = System.Drawing.SystemColors.Control;
            this.btnDataFile.FlatAppearance.BorderSize = 0;
            this.btnDataFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnDataFile.Image = GardeFen.DesignConfigAddin.Properties.Resources.BrowsedDocuments_16;
            this.btnDataFile.Location = new System.Drawing.Point(270, 22);
            this.btnDataFile.Name = "btnDataFile";
            this.btnDataFile.Size = new System.Drawing.Size(25, 23);
            this.btnDataFile.TabIndex = 121;
            this.toolTip1.SetToolTip(this.btnDataFile, "Text File");
            this.btnDataFile.UseVisualStyleBackColor = false;
            this.btnDataFile.Click += new System.EventHandler(this.btnDataFile_Click);
            // 
            // cbDatafileSep
            // 
            this.cbDatafileSep.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.cbDatafileSep.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cbDatafileSep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbDatafileSep.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.cbDatafileSep.FormattingEnabled = true;
            this.cbDatafileSep.Items.AddRange(new object[] {
            "SEMICOLON ( ; )",
            "COMMA ( , )",
            "SPACES (  )",
            "TABS (->)",
            "PIPES ( | )"});
            this.cbDatafileSep.Location = new System.Drawing.Point(6, 67);
            this.cbDatafileSep.Name = "cbDatafileSep";
            this.cbDatafileSep.Size = new System.Drawing.Size(289, 21);
            this.cbDatafileSep.TabIndex = 126;
            this.cbDatafileSep.SelectedIndexChanged += new System.EventHandler(this.cbDatafileSep_SelectedIndexChanged);
            // 
            // imageList1
            // 
            this.imageList1.Images.Add((System.Drawing.Image)(resources.GetObject("imageList1.DATABASE")));
            this.imageList1.Images.Add((System.Drawing.Image)(resources.GetObject("imageList1.EXCEL")));
            this.imageList1.Images.Add((System.Drawing.Image)(resources.GetObject("imageList1.TEXTFILE")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "DATABASE");
            this.imageList1.Images.SetKeyName(1, "EXCEL");
            this.imageList1.Images.SetKeyName(2, "TEXTFILE");
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            // 
            // btnHelp
            // 
            this.btnHelp.BackColor = System.Drawing.Color.Transparent;
            this.btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
            this.btnHelp.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnHelp.Image = GardeFen.DesignConfigAddin.Properties.Resources.about;
            this.btnHelp.Location = new System.Drawing.Point(287, 0);
            this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(22, 20);
            this.btnHelp.TabIndex = 106;
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // panelHeader
            // 
            this.panelHeader.Controls.Add(this.labelHelp);
            this.panelHeader.Controls.Add(this.btnHelp);
            this.panelHeader.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelHeader.Location = new System.Drawing.Point(0, 0);
            this.panelHeader.Margin = new System.Windows.Forms.Padding(0);
            this.panelHeader.Name = "panelHeader";
            this.panelHeader.Size = new System.Drawing.Size(309, 20);
            this.panelHeader.TabIndex = 115;
            // 
            // pnlExternalValues
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.panelHeader);
            this.Name = "pnlExternalValues";
            this.Size = new System.Drawing.Size(309, 312);
            this.tabControl1.ResumeLayout(false);
            this.tabPageDatabase.ResumeLayout(false);
            this.tabPageDatabase.PerformLayout();
            this.tabPageExcel.ResumeLayout(false);
            this.tabPageExcel.PerformLayout();
            this.tabPageDatafile.ResumeLayout(false);
            this.tabPageDatafile.PerformLayout();
            this.panelHeader.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Label btnHelp;
        private System.Windows.Forms.Label labelHelp;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPageDatabase;
        private System.Windows.Forms.Button btnSqlQuery;
        private System.Windows.Forms.TextBox tbSqlQuery;
        private System.Windows.Forms.Label lblSqlSelectQuery;
        private System.Windows.Forms.Label lblDBConnStr;
        private System.Windows.Forms.Button btnConnString;
        private System.Windows.Forms.TextBox tbConnString;
        private System.Windows.Forms.TabPage tabPageExcel;
        private System.Windows.Forms.Button btnExcelRange;
        private System.Windows.Forms.TextBox tbExcelRange;
        private System.Windows.Forms.Label lblExcelRange;
        private System.Windows.Forms.Label lblExcelFile;
        private System.Windows.Forms.Button btnExcelFile;
        private System.Windows.Forms.TextBox tbExcelFile;
        private System.Windows.Forms.TabPage tabPageDatafile;
        private System.Windows.Forms.Label lblTextFile;
        private System.Windows.Forms.Button btnDataFile;
        private System.Windows.Forms.TextBox tbDataFile;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.Button btnSqlImport;
        private System.Windows.Forms.Button btnExcelImport;
        private System.Windows.Forms.Button btnTextfileImport;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private GardeFen.DesignConfigAddin.Controls.ComboBoxClean cbDatafileSep;
        private System.Windows.Forms.Label lblFieldSeparator;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.CheckBox chkExcelHasHeader;
        private System.Windows.Forms.CheckBox chkDatafileHasHeader;
        private System.Windows.Forms.CheckBox chkDbHasHeader;
        private System.Windows.Forms.Panel panelHeader;
    }
}

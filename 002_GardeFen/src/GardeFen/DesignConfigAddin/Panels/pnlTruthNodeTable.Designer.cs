namespace GardeFen.DesignConfigAddin.Panels
{
  partial class pnlTruthNodeTable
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

    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(pnlTruthNodeTable));
      this.tbRuleName = new System.Windows.Forms.TextBox();
      this.lblTruthTable = new System.Windows.Forms.Label();
      this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
      this.btnHelp = new System.Windows.Forms.Label();
      this.toolStripConditions = new System.Windows.Forms.ToolStrip();
      this.tsbAddRow = new System.Windows.Forms.ToolStripButton();
      this.tsbDelRow = new System.Windows.Forms.ToolStripButton();
      this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
      this.tsbAddColumn = new System.Windows.Forms.ToolStripButton();
      this.tsbDelColumn = new System.Windows.Forms.ToolStripButton();
      this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
      this.tsbEditExcel = new System.Windows.Forms.ToolStripButton();
      this.listViewConditions = new BrightIdeasSoftware.ObjectListView();
      this.olvColName = new BrightIdeasSoftware.OLVColumn();
      this.olvColExp = new BrightIdeasSoftware.OLVColumn();
      this.imageList1 = new System.Windows.Forms.ImageList(this.components);
      this.toolStripConditions.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.listViewConditions)).BeginInit();
      this.SuspendLayout();
      // 
      // tbRuleName
      // 
      this.tbRuleName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.tbRuleName.Location = new System.Drawing.Point(137, 31);
      this.tbRuleName.Name = "tbRuleName";
      this.tbRuleName.Size = new System.Drawing.Size(160, 20);
      this.tbRuleName.TabIndex = 22;
      // 
      // lblTruthTable
      // 
      this.lblTruthTable.Location = new System.Drawing.Point(8, 32);
      this.lblTruthTable.Name = "lblTruthTable";
      this.lblTruthTable.Size = new System.Drawing.Size(127, 19);
      this.lblTruthTable.TabIndex = 21;
      this.lblTruthTable.Text = "Truth Table Rule";
      this.lblTruthTable.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
      // 
      // btnHelp
      // 
      this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
      this.btnHelp.BackColor = System.Drawing.SystemColors.Control;
      this.btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
      this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
      this.btnHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
      this.btnHelp.Location = new System.Drawing.Point(275, 3);
      this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
      this.btnHelp.Name = "btnHelp";
      this.btnHelp.Size = new System.Drawing.Size(22, 22);
      this.btnHelp.TabIndex = 98;
      this.toolTip1.SetToolTip(this.btnHelp, "Expose a global boolean as variable from a condition table containing multiple expressions and logical operators");
      this.btnHelp.Click += new System.EventHandler(this.ButtonHelp_Click);
      // 
      // toolStripConditions
      // 
      this.toolStripConditions.AutoSize = false;
      this.toolStripConditions.BackColor = System.Drawing.SystemColors.Control;
      this.toolStripConditions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripConditions.ImageScalingSize = new System.Drawing.Size(20, 20);
      this.toolStripConditions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbAddRow,
            this.tsbDelRow,
            this.toolStripSeparator1,
            this.tsbAddColumn,
            this.tsbDelColumn,
            this.toolStripSeparator2,
            this.tsbEditExcel});
      this.toolStripConditions.Location = new System.Drawing.Point(0, 0);
      this.toolStripConditions.Name = "toolStripConditions";
      this.toolStripConditions.Padding = new System.Windows.Forms.Padding(0);
      this.toolStripConditions.RightToLeft = System.Windows.Forms.RightToLeft.No;
      this.toolStripConditions.Size = new System.Drawing.Size(300, 25);
      this.toolStripConditions.TabIndex = 99;
      // 
      // tsbAddRow
      // 
      this.tsbAddRow.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.RowAdd_16;
      this.tsbAddRow.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.tsbAddRow.Name = "tsbAddRow";
      this.tsbAddRow.Size = new System.Drawing.Size(79, 22);
      this.tsbAddRow.Text = "Add Row";
      // 
      // tsbDelRow
      // 
      this.tsbDelRow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.tsbDelRow.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.RowRemove_16;
      this.tsbDelRow.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.tsbDelRow.Name = "tsbDelRow";
      this.tsbDelRow.Size = new System.Drawing.Size(24, 22);
      // 
      // toolStripSeparator1
      // 
      this.toolStripSeparator1.Name = "toolStripSeparator1";
      this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
      // 
      // tsbAddColumn
      // 
      this.tsbAddColumn.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.ColumnAdd_16;
      this.tsbAddColumn.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.tsbAddColumn.Name = "tsbAddColumn";
      this.tsbAddColumn.Size = new System.Drawing.Size(74, 22);
      this.tsbAddColumn.Text = "Add Col";
      // 
      // tsbDelColumn
      // 
      this.tsbDelColumn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.tsbDelColumn.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Column_Remove_16;
      this.tsbDelColumn.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.tsbDelColumn.Name = "tsbDelColumn";
      this.tsbDelColumn.Size = new System.Drawing.Size(24, 22);
      this.tsbDelColumn.Text = "Delete Column";
      // 
      // toolStripSeparator2
      // 
      this.toolStripSeparator2.Name = "toolStripSeparator2";
      this.toolStripSeparator2.Size = new System.Drawing.Size(6, 25);
      // 
      // tsbEditExcel
      // 
      this.tsbEditExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.tsbEditExcel.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.ExcelEdit_16;
      this.tsbEditExcel.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.tsbEditExcel.Name = "tsbEditExcel";
      this.tsbEditExcel.Size = new System.Drawing.Size(24, 22);
      this.tsbEditExcel.Text = "Edit in Excel";
      // 
      // listViewConditions
      // 
      this.listViewConditions.Activation = System.Windows.Forms.ItemActivation.OneClick;
      this.listViewConditions.AllColumns.Add(this.olvColName);
      this.listViewConditions.AllColumns.Add(this.olvColExp);
      this.listViewConditions.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.listViewConditions.BorderStyle = System.Windows.Forms.BorderStyle.None;
      this.listViewConditions.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.DoubleClick;
      this.listViewConditions.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.olvColName,
            this.olvColExp});
      this.listViewConditions.Cursor = System.Windows.Forms.Cursors.Default;
      this.listViewConditions.FullRowSelect = true;
      this.listViewConditions.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
      this.listViewConditions.HideSelection = false;
      this.listViewConditions.Location = new System.Drawing.Point(0, 57);
      this.listViewConditions.MultiSelect = false;
      this.listViewConditions.Name = "listViewConditions";
      this.listViewConditions.OwnerDraw = false;
      this.listViewConditions.ShowGroups = false;
      this.listViewConditions.Size = new System.Drawing.Size(297, 240);
      this.listViewConditions.SmallImageList = this.imageList1;
      this.listViewConditions.TabIndex = 100;
      this.listViewConditions.UseCompatibleStateImageBehavior = false;
      this.listViewConditions.UseHotControls = false;
      this.listViewConditions.View = System.Windows.Forms.View.Details;
      // 
      // olvColName
      // 
      this.olvColName.CellEditUseWholeCell = true;
      this.olvColName.Groupable = false;
      this.olvColName.Text = "Variable";
      this.olvColName.UseFiltering = false;
      this.olvColName.Width = 85;
      // 
      // olvColExp
      // 
      this.olvColExp.Text = "Expression";
      this.olvColExp.Width = 91;
      // 
      // imageList1
      // 
      this.imageList1.Images.Add((System.Drawing.Image)(resources.GetObject("imageList1.IN")));
      this.imageList1.Images.Add((System.Drawing.Image)(resources.GetObject("imageList1.OUT")));
      this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
      this.imageList1.Images.SetKeyName(0, "IN");
      this.imageList1.Images.SetKeyName(1, "OUT");
      // 
      // pnlTruthNodeTable
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.BackColor = System.Drawing.SystemColors.Window;
      this.Controls.Add(this.btnHelp);
      this.Controls.Add(this.listViewConditions);
      this.Controls.Add(this.toolStripConditions);
      this.Controls.Add(this.tbRuleName);
      this.Controls.Add(this.lblTruthTable);
      this.Name = "pnlTruthNodeTable";
      this.Size = new System.Drawing.Size(300, 300);
      this.toolStripConditions.ResumeLayout(false);
      this.toolStripConditions.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.listViewConditions)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    private System.Windows.Forms.TextBox tbRuleName;
    private System.Windows.Forms.Label lblTruthTable;
    private System.Windows.Forms.ToolTip toolTip1;
    private System.Windows.Forms.Label btnHelp;
    private System.Windows.Forms.ToolStrip toolStripConditions;
    private System.Windows.Forms.ToolStripButton tsbAddRow;
    private System.Windows.Forms.ToolStripButton tsbDelRow;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
    private System.Windows.Forms.ToolStripButton tsbAddColumn;
    private System.Windows.Forms.ToolStripButton tsbDelColumn;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
    private System.Windows.Forms.ToolStripButton tsbEditExcel;
    private BrightIdeasSoftware.ObjectListView listViewConditions;
    private BrightIdeasSoftware.OLVColumn olvColName;
    private BrightIdeasSoftware.OLVColumn olvColExp;
    private System.Windows.Forms.ImageList imageList1;
  }
}

namespace GardeFen.DesignConfigAddin.Panels
{
    partial class pnlRenameRule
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

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tbRuleName = new System.Windows.Forms.TextBox();
            this.lblSimpleRule = new System.Windows.Forms.Label();
            this.btnHelp = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.toolStripSegments = new System.Windows.Forms.ToolStrip();
            this.tsbAddRow = new System.Windows.Forms.ToolStripButton();
            this.tsbDelRow = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.tbRuleTest = new System.Windows.Forms.ToolStripButton();
            this.cbSourceModel = new System.Windows.Forms.ToolStripComboBox();
            this.listViewSegments = new BrightIdeasSoftware.ObjectListView();
            this.olvColSegment = new BrightIdeasSoftware.OLVColumn();
            this.olvColExpression = new BrightIdeasSoftware.OLVColumn();
            this.toolStripSegments.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.listViewSegments)).BeginInit();
            this.SuspendLayout();
            // 
            // tbRuleName
            // 
            this.tbRuleName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbRuleName.Location = new System.Drawing.Point(142, 32);
            this.tbRuleName.Multiline = true;
            this.tbRuleName.Name = "tbRuleName";
            this.tbRuleName.Size = new System.Drawing.Size(196, 17);
            this.tbRuleName.TabIndex = 12;
            // 
            // lblSimpleRule
            // 
            this.lblSimpleRule.Location = new System.Drawing.Point(6, 31);
            this.lblSimpleRule.Name = "lblSimpleRule";
            this.lblSimpleRule.Size = new System.Drawing.Size(130, 19);
            this.lblSimpleRule.TabIndex = 11;
            this.lblSimpleRule.Text = "Naming Rule";
            this.lblSimpleRule.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnHelp.BackColor = System.Drawing.SystemColors.Control;
            this.btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
            this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
            this.btnHelp.Location = new System.Drawing.Point(318, 3);
            this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(22, 22);
            this.btnHelp.TabIndex = 96;
            this.toolTip1.SetToolTip(this.btnHelp, "Expose a global formula as variable to combine user input and other model specific data");
            this.btnHelp.Click += new System.EventHandler(this.ButtonHelp_Click);
            // 
            // toolStripSegments
            // 
            this.toolStripSegments.BackColor = System.Drawing.SystemColors.Control;
            this.toolStripSegments.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripSegments.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbAddRow,
            this.tsbDelRow,
            this.toolStripSeparator1,
            this.tbRuleTest,
            this.cbSourceModel});
            this.toolStripSegments.Location = new System.Drawing.Point(0, 0);
            this.toolStripSegments.Name = "toolStripSegments";
            this.toolStripSegments.Padding = new System.Windows.Forms.Padding(0);
            this.toolStripSegments.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.toolStripSegments.Size = new System.Drawing.Size(343, 25);
            this.toolStripSegments.TabIndex = 102;
            // 
            // tsbAddRow
            // 
            this.tsbAddRow.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.RowAdd_16;
            this.tsbAddRow.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbAddRow.Name = "tsbAddRow";
            this.tsbAddRow.Size = new System.Drawing.Size(79, 22);
            this.tsbAddRow.Text = "Add Row";
            this.tsbAddRow.Click += new System.EventHandler(this.tsbAddRow_Click);
            // 
            // tsbDelRow
            // 
            this.tsbDelRow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbDelRow.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.RowRemove_16;
            this.tsbDelRow.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbDelRow.Name = "tsbDelRow";
            this.tsbDelRow.Size = new System.Drawing.Size(24, 22);
            this.tsbDelRow.Click += new System.EventHandler(this.tsbDelRow_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
            // 
            // tbRuleTest
            // 
            this.tbRuleTest.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Condition_16;
            this.tbRuleTest.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tbRuleTest.Name = "tbRuleTest";
            this.tbRuleTest.Size = new System.Drawing.Size(106, 22);
            this.tbRuleTest.Text = "Test for Model";
            this.tbRuleTest.Click += new System.EventHandler(this.tbRuleTest_Click);
            // 
            // cbSourceModel
            // 
            this.cbSourceModel.BackColor = System.Drawing.SystemColors.Control;
            this.cbSourceModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSourceModel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cbSourceModel.Name = "cbSourceModel";
            this.cbSourceModel.Size = new System.Drawing.Size(100, 25);
            this.cbSourceModel.SelectedIndexChanged += new System.EventHandler(this.cbSourceModel_SelectedIndexChanged);
            // 
            // listViewSegments
            // 
            this.listViewSegments.Activation = System.Windows.Forms.ItemActivation.OneClick;
            this.listViewSegments.AllColumns.Add(this.olvColSegment);
            this.listViewSegments.AllColumns.Add(this.olvColExpression);
            this.listViewSegments.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.listViewSegments.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.listViewSegments.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.DoubleClick;
            this.listViewSegments.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.olvColSegment,
            this.olvColExpression});
            this.listViewSegments.Cursor = System.Windows.Forms.Cursors.Default;
            this.listViewSegments.FullRowSelect = true;
            this.listViewSegments.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewSegments.HideSelection = false;
            this.listViewSegments.Location = new System.Drawing.Point(0, 61);
            this.listViewSegments.MultiSelect = false;
            this.listViewSegments.Name = "listViewSegments";
            this.listViewSegments.OwnerDraw = false;
            this.listViewSegments.ShowGroups = false;
            this.listViewSegments.Size = new System.Drawing.Size(340, 236);
            this.listViewSegments.TabIndex = 103;
            this.listViewSegments.UseCompatibleStateImageBehavior = false;
            this.listViewSegments.UseHotControls = false;
            this.listViewSegments.View = System.Windows.Forms.View.Details;
            this.listViewSegments.SelectedIndexChanged += new System.EventHandler(this.listViewSegments_SelectedIndexChanged);
            // 
            // olvColSegment
            // 
            this.olvColSegment.CellEditUseWholeCell = true;
            this.olvColSegment.Groupable = false;
            this.olvColSegment.Text = "Segment";
            this.olvColSegment.UseFiltering = false;
            this.olvColSegment.Width = 85;
            // 
            // olvColExpression
            // 
            this.olvColExpression.Text = "Expression";
            this.olvColExpression.Width = 195;
            // 
            // pnlRenameRule
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.Controls.Add(this.listViewSegments);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.toolStripSegments);
            this.Controls.Add(this.tbRuleName);
            this.Controls.Add(this.lblSimpleRule);
            this.Name = "pnlRenameRule";
            this.Size = new System.Drawing.Size(343, 300);
            this.toolStripSegments.ResumeLayout(false);
            this.toolStripSegments.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.listViewSegments)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TextBox tbRuleName;
        private System.Windows.Forms.Label lblSimpleRule;
        private System.Windows.Forms.Label btnHelp;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.ToolStrip toolStripSegments;
        private System.Windows.Forms.ToolStripButton tsbAddRow;
        private System.Windows.Forms.ToolStripButton tsbDelRow;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton tbRuleTest;
        private System.Windows.Forms.ToolStripComboBox cbSourceModel;
        private BrightIdeasSoftware.ObjectListView listViewSegments;
        private BrightIdeasSoftware.OLVColumn olvColSegment;
        private BrightIdeasSoftware.OLVColumn olvColExpression;
    }
}

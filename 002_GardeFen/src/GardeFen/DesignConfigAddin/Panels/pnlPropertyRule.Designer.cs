namespace GardeFen.DesignConfigAddin.Panels
{
    partial class pnlPropertyRule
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
            this.lblSource = new System.Windows.Forms.Label();
            this.cbSourceModel = new System.Windows.Forms.ComboBox();
            this.lblExpression = new System.Windows.Forms.Label();
            this.tbRuleName = new System.Windows.Forms.TextBox();
            this.lblPropRule = new System.Windows.Forms.Label();
            this.lblPropName = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.btnHelp = new System.Windows.Forms.Label();
            this.tbPropRuleExp = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.toolStripConditions = new System.Windows.Forms.ToolStrip();
            this.tsLabelDesc = new System.Windows.Forms.ToolStripLabel();
            this.tbPropName = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.toolStripConditions.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblSource
            // 
            this.lblSource.Location = new System.Drawing.Point(0, 64);
            this.lblSource.Name = "lblSource";
            this.lblSource.Size = new System.Drawing.Size(84, 23);
            this.lblSource.TabIndex = 21;
            this.lblSource.Text = "Source Model";
            this.lblSource.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // cbSourceModel
            // 
            this.cbSourceModel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cbSourceModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSourceModel.FormattingEnabled = true;
            this.cbSourceModel.Location = new System.Drawing.Point(88, 66);
            this.cbSourceModel.Name = "cbSourceModel";
            this.cbSourceModel.Size = new System.Drawing.Size(209, 21);
            this.cbSourceModel.TabIndex = 20;
            // 
            // lblExpression
            // 
            this.lblExpression.Location = new System.Drawing.Point(0, 120);
            this.lblExpression.Name = "lblExpression";
            this.lblExpression.Size = new System.Drawing.Size(84, 17);
            this.lblExpression.TabIndex = 18;
            this.lblExpression.Text = "Expression";
            this.lblExpression.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // tbRuleName
            // 
            this.tbRuleName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbRuleName.Location = new System.Drawing.Point(135, 5);
            this.tbRuleName.Name = "tbRuleName";
            this.tbRuleName.Size = new System.Drawing.Size(140, 20);
            this.tbRuleName.TabIndex = 17;
            // 
            // lblPropRule
            // 
            this.lblPropRule.Location = new System.Drawing.Point(3, 5);
            this.lblPropRule.Name = "lblPropRule";
            this.lblPropRule.Size = new System.Drawing.Size(126, 19);
            this.lblPropRule.TabIndex = 16;
            this.lblPropRule.Text = "Property Rule";
            this.lblPropRule.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lblPropName
            // 
            this.lblPropName.Location = new System.Drawing.Point(0, 91);
            this.lblPropName.Name = "lblPropName";
            this.lblPropName.Size = new System.Drawing.Size(84, 23);
            this.lblPropName.TabIndex = 15;
            this.lblPropName.Text = "Property Name";
            this.lblPropName.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnHelp.BackColor = System.Drawing.Color.Transparent;
            this.btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
            this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
            this.btnHelp.Location = new System.Drawing.Point(275, 3);
            this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(22, 22);
            this.btnHelp.TabIndex = 97;
            this.toolTip1.SetToolTip(this.btnHelp, "Expose a SolidEdge property from specific model as a named rule that will be evaluated whenever the rule value is used in other formulas");
            this.btnHelp.Click += new System.EventHandler(this.ButtonHelp_Click);
            // 
            // tbPropRuleExp
            // 
            this.tbPropRuleExp.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbPropRuleExp.ButtonEnabled = true;
            this.tbPropRuleExp.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbPropRuleExp.ButtonTooltip = "";
            this.tbPropRuleExp.ButtonVisible = true;
            this.tbPropRuleExp.Location = new System.Drawing.Point(88, 119);
            this.tbPropRuleExp.Name = "tbPropRuleExp";
            this.tbPropRuleExp.Size = new System.Drawing.Size(209, 20);
            this.tbPropRuleExp.TabIndex = 19;
            this.toolTip1.SetToolTip(this.tbPropRuleExp, "Optional expression to transform the property value, use 'Me' auto-variable to access the current source property value");
            this.tbPropRuleExp.UseImageTooltip = false;
            this.tbPropRuleExp.ButtonClick += new System.EventHandler<System.EventArgs>(this.TbPropRuleExp_ButtonClick);
            // 
            // toolStripConditions
            // 
            this.toolStripConditions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.toolStripConditions.AutoSize = false;
            this.toolStripConditions.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(225)))), ((int)(((byte)(225)))), ((int)(((byte)(225)))));
            this.toolStripConditions.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStripConditions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripConditions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsLabelDesc});
            this.toolStripConditions.Location = new System.Drawing.Point(1, 32);
            this.toolStripConditions.Name = "toolStripConditions";
            this.toolStripConditions.Padding = new System.Windows.Forms.Padding(0);
            this.toolStripConditions.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.toolStripConditions.Size = new System.Drawing.Size(299, 25);
            this.toolStripConditions.TabIndex = 98;
            // 
            // tsLabelDesc
            // 
            this.tsLabelDesc.Name = "tsLabelDesc";
            this.tsLabelDesc.Size = new System.Drawing.Size(149, 22);
            this.tsLabelDesc.Text = "Select a property to expose";
            // 
            // tbPropName
            // 
            this.tbPropName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbPropName.ButtonEnabled = true;
            this.tbPropName.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.Properties_16;
            this.tbPropName.ButtonTooltip = "";
            this.tbPropName.ButtonVisible = true;
            this.tbPropName.Location = new System.Drawing.Point(88, 93);
            this.tbPropName.Name = "tbPropName";
            this.tbPropName.ReadOnly = true;
            this.tbPropName.Size = new System.Drawing.Size(209, 20);
            this.tbPropName.TabIndex = 14;
            this.tbPropName.UseImageTooltip = false;
            // 
            // pnlPropertyRule
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.Controls.Add(this.toolStripConditions);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.lblSource);
            this.Controls.Add(this.cbSourceModel);
            this.Controls.Add(this.tbPropRuleExp);
            this.Controls.Add(this.lblExpression);
            this.Controls.Add(this.tbRuleName);
            this.Controls.Add(this.lblPropRule);
            this.Controls.Add(this.lblPropName);
            this.Controls.Add(this.tbPropName);
            this.Name = "pnlPropertyRule";
            this.Size = new System.Drawing.Size(300, 300);
            this.toolStripConditions.ResumeLayout(false);
            this.toolStripConditions.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.Windows.Forms.Label lblSource;
        private System.Windows.Forms.ComboBox cbSourceModel;
        private System.Windows.Forms.Label lblExpression;
        private System.Windows.Forms.TextBox tbRuleName;
        private System.Windows.Forms.Label lblPropRule;
        private System.Windows.Forms.Label lblPropName;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.Label btnHelp;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbPropRuleExp;
        private System.Windows.Forms.ToolStrip toolStripConditions;
        private System.Windows.Forms.ToolStripLabel tsLabelDesc;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbPropName;
    }
}

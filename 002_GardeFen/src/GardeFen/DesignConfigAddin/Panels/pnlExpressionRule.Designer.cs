namespace GardeFen.DesignConfigAddin.Panels {
    partial class pnlExpressionRule {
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
            this.tbRuleName = new System.Windows.Forms.TextBox();
            this.lblSimpleRule = new System.Windows.Forms.Label();
            this.lblVarType = new System.Windows.Forms.Label();
            this.cbResultType = new System.Windows.Forms.ComboBox();
            this.lblExpression = new System.Windows.Forms.Label();
            this.tbSimpleRuleExp = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.btnHelp = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.toolStripConditions = new System.Windows.Forms.ToolStrip();
            this.tsLabelDesc = new System.Windows.Forms.ToolStripLabel();
            this.toolStripConditions.SuspendLayout();
            this.SuspendLayout();
            // 
            // tbRuleName
            // 
            this.tbRuleName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbRuleName.Location = new System.Drawing.Point(180, 6);
            this.tbRuleName.Margin = new System.Windows.Forms.Padding(4);
            this.tbRuleName.Name = "tbRuleName";
            this.tbRuleName.Size = new System.Drawing.Size(185, 22);
            this.tbRuleName.TabIndex = 12;
            // 
            // lblSimpleRule
            // 
            this.lblSimpleRule.Location = new System.Drawing.Point(4, 6);
            this.lblSimpleRule.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblSimpleRule.Name = "lblSimpleRule";
            this.lblSimpleRule.Size = new System.Drawing.Size(173, 23);
            this.lblSimpleRule.TabIndex = 11;
            this.lblSimpleRule.Text = "Simple Expression Rule";
            this.lblSimpleRule.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lblVarType
            // 
            this.lblVarType.Location = new System.Drawing.Point(0, 76);
            this.lblVarType.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblVarType.Name = "lblVarType";
            this.lblVarType.Size = new System.Drawing.Size(117, 28);
            this.lblVarType.TabIndex = 16;
            this.lblVarType.Text = "Data Type";
            this.lblVarType.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // cbResultType
            // 
            this.cbResultType.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cbResultType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbResultType.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.cbResultType.FormattingEnabled = true;
            this.cbResultType.Location = new System.Drawing.Point(125, 79);
            this.cbResultType.Margin = new System.Windows.Forms.Padding(4);
            this.cbResultType.Name = "cbResultType";
            this.cbResultType.Size = new System.Drawing.Size(269, 24);
            this.cbResultType.TabIndex = 15;
            // 
            // lblExpression
            // 
            this.lblExpression.Location = new System.Drawing.Point(4, 113);
            this.lblExpression.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblExpression.Name = "lblExpression";
            this.lblExpression.Size = new System.Drawing.Size(113, 23);
            this.lblExpression.TabIndex = 17;
            this.lblExpression.Text = "Expression";
            this.lblExpression.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // tbSimpleRuleExp
            // 
            this.tbSimpleRuleExp.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbSimpleRuleExp.ButtonEnabled = true;
            this.tbSimpleRuleExp.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbSimpleRuleExp.ButtonTooltip = "";
            this.tbSimpleRuleExp.ButtonVisible = true;
            this.tbSimpleRuleExp.Location = new System.Drawing.Point(125, 112);
            this.tbSimpleRuleExp.Margin = new System.Windows.Forms.Padding(4);
            this.tbSimpleRuleExp.Multiline = true;
            this.tbSimpleRuleExp.Name = "tbSimpleRuleExp";
            this.tbSimpleRuleExp.Size = new System.Drawing.Size(269, 142);
            this.tbSimpleRuleExp.TabIndex = 18;
            this.tbSimpleRuleExp.UseImageTooltip = false;
            this.tbSimpleRuleExp.ButtonClick += new System.EventHandler<System.EventArgs>(this.TbSimpleRuleExp_ButtonClick);
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnHelp.BackColor = System.Drawing.Color.Transparent;
            this.btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
            this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
            this.btnHelp.Location = new System.Drawing.Point(367, 4);
            this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(29, 27);
            this.btnHelp.TabIndex = 96;
            this.toolTip1.SetToolTip(this.btnHelp, "Expose a global formula as variable to combine user input and other model specif" +
        "ic data");
            this.btnHelp.Click += new System.EventHandler(this.ButtonHelp_Click);
            // 
            // toolStripConditions
            // 
            this.toolStripConditions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.toolStripConditions.AutoSize = false;
            this.toolStripConditions.BackColor = System.Drawing.SystemColors.Control;
            this.toolStripConditions.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStripConditions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripConditions.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.toolStripConditions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsLabelDesc});
            this.toolStripConditions.Location = new System.Drawing.Point(1, 39);
            this.toolStripConditions.Name = "toolStripConditions";
            this.toolStripConditions.Padding = new System.Windows.Forms.Padding(0);
            this.toolStripConditions.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.toolStripConditions.Size = new System.Drawing.Size(399, 31);
            this.toolStripConditions.TabIndex = 97;
            // 
            // tsLabelDesc
            // 
            this.tsLabelDesc.Name = "tsLabelDesc";
            this.tsLabelDesc.Size = new System.Drawing.Size(257, 28);
            this.tsLabelDesc.Text = "Select a generic expression to expose";
            // 
            // pnlExpressionRule
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.Controls.Add(this.toolStripConditions);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.tbSimpleRuleExp);
            this.Controls.Add(this.lblExpression);
            this.Controls.Add(this.lblVarType);
            this.Controls.Add(this.cbResultType);
            this.Controls.Add(this.tbRuleName);
            this.Controls.Add(this.lblSimpleRule);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "pnlExpressionRule";
            this.Size = new System.Drawing.Size(400, 369);
            this.toolStripConditions.ResumeLayout(false);
            this.toolStripConditions.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TextBox tbRuleName;
        private System.Windows.Forms.Label lblSimpleRule;
        private System.Windows.Forms.Label lblVarType;
        private System.Windows.Forms.ComboBox cbResultType;
        private System.Windows.Forms.Label lblExpression;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbSimpleRuleExp;
        private System.Windows.Forms.Label btnHelp;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.ToolStrip toolStripConditions;
        private System.Windows.Forms.ToolStripLabel tsLabelDesc;
    }
}

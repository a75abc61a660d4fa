namespace GardeFen.DesignConfigAddin.Panels
{
    partial class pnlPropertyRule
    {
        private System.ComponentModel.IContainer components = null;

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

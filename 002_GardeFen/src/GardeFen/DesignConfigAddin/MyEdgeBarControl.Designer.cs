namespace GardeFen.DesignConfigAddin
{
	partial class MyEdgeBarControl
	{
		private System.ComponentModel.IContainer components;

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

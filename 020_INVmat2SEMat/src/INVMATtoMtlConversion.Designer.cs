namespace INVmat2SEMat
{
    partial class INVMATtoMtlConversion
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.Windows.Forms.TextBox txtboxInvFilePath;
        private System.Windows.Forms.OpenFileDialog INVOpenFileDialogBox;
        private System.Windows.Forms.Button btRunExecute;
        private System.Windows.Forms.Button btSEFilePathBrowse;
        private System.Windows.Forms.TextBox txtboxSEFilePath;
        private System.Windows.Forms.Button btINVFilePathBrowse;
        private System.Windows.Forms.ToolTip tooltipINVFilePath;
        private System.Windows.Forms.Button btResetToDefault;
        private System.Windows.Forms.FolderBrowserDialog SEFolderBrowserDialog;
        private System.Windows.Forms.ToolTip tooltipSEFilePath;
        private System.Windows.Forms.Label lbSWDatabaseFileName;
        private System.Windows.Forms.Label lbSEMigratedFileName;
        private static ErrorCode Status;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(INVMATtoMtlConversion));
            this.txtboxInvFilePath = new System.Windows.Forms.TextBox();
            this.INVOpenFileDialogBox = new System.Windows.Forms.OpenFileDialog();
            this.btRunExecute = new System.Windows.Forms.Button();
            this.btSEFilePathBrowse = new System.Windows.Forms.Button();
            this.txtboxSEFilePath = new System.Windows.Forms.TextBox();
            this.btINVFilePathBrowse = new System.Windows.Forms.Button();
            this.tooltipINVFilePath = new System.Windows.Forms.ToolTip(this.components);
            this.btResetToDefault = new System.Windows.Forms.Button();
            this.lbSWDatabaseFileName = new System.Windows.Forms.Label();
            this.lbSEMigratedFileName = new System.Windows.Forms.Label();
            this.SEFolderBrowserDialog = new System.Windows.Forms.FolderBrowserDialog();
            this.tooltipSEFilePath = new System.Windows.Forms.ToolTip(this.components);
            this.SuspendLayout();
            // 
            // txtboxInvFilePath
            // 
            resources.ApplyResources(this.txtboxInvFilePath, "txtboxInvFilePath");
            this.txtboxInvFilePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtboxInvFilePath.Name = "txtboxInvFilePath";
            this.txtboxInvFilePath.ReadOnly = true;
            this.tooltipSEFilePath.SetToolTip(this.txtboxInvFilePath, resources.GetString("txtboxInvFilePath.ToolTip"));
            this.tooltipINVFilePath.SetToolTip(this.txtboxInvFilePath, resources.GetString("txtboxInvFilePath.ToolTip1"));
            this.txtboxInvFilePath.TextChanged += new System.EventHandler(this.txtboxInvFilePath_TextChanged);
            this.txtboxInvFilePath.Leave += new System.EventHandler(this.TxtBoxINVFilePath_LeaveFocus);
            // 
            // INVOpenFileDialogBox
            // 
            resources.ApplyResources(this.INVOpenFileDialogBox, "INVOpenFileDialogBox");
            // 
            // btRunExecute
            // 
            resources.ApplyResources(this.btRunExecute, "btRunExecute");
            this.btRunExecute.BackColor = System.Drawing.SystemColors.Menu;
            this.btRunExecute.Name = "btRunExecute";
            this.tooltipINVFilePath.SetToolTip(this.btRunExecute, resources.GetString("btRunExecute.ToolTip"));
            this.tooltipSEFilePath.SetToolTip(this.btRunExecute, resources.GetString("btRunExecute.ToolTip1"));
            this.btRunExecute.UseVisualStyleBackColor = false;
            this.btRunExecute.Click += new System.EventHandler(this.btRunExecute_Click);
            // 
            // btSEFilePathBrowse
            // 
            resources.ApplyResources(this.btSEFilePathBrowse, "btSEFilePathBrowse");
            this.btSEFilePathBrowse.BackColor = System.Drawing.SystemColors.Menu;
            this.btSEFilePathBrowse.Name = "btSEFilePathBrowse";
            this.tooltipINVFilePath.SetToolTip(this.btSEFilePathBrowse, resources.GetString("btSEFilePathBrowse.ToolTip"));
            this.tooltipSEFilePath.SetToolTip(this.btSEFilePathBrowse, resources.GetString("btSEFilePathBrowse.ToolTip1"));
            this.btSEFilePathBrowse.UseVisualStyleBackColor = false;
            this.btSEFilePathBrowse.Click += new System.EventHandler(this.btSEFilePathBrowse_Click);
            // 
            // txtboxSEFilePath
            // 
            resources.ApplyResources(this.txtboxSEFilePath, "txtboxSEFilePath");
            this.txtboxSEFilePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtboxSEFilePath.Name = "txtboxSEFilePath";
            this.txtboxSEFilePath.ReadOnly = true;
            this.tooltipSEFilePath.SetToolTip(this.txtboxSEFilePath, resources.GetString("txtboxSEFilePath.ToolTip"));
            this.tooltipINVFilePath.SetToolTip(this.txtboxSEFilePath, resources.GetString("txtboxSEFilePath.ToolTip1"));
            this.txtboxSEFilePath.TextChanged += new System.EventHandler(this.txtboxSEFilePath_TextChanged);
            // 
            // btINVFilePathBrowse
            // 
            resources.ApplyResources(this.btINVFilePathBrowse, "btINVFilePathBrowse");
            this.btINVFilePathBrowse.BackColor = System.Drawing.SystemColors.Menu;
            this.btINVFilePathBrowse.Name = "btINVFilePathBrowse";
            this.tooltipINVFilePath.SetToolTip(this.btINVFilePathBrowse, resources.GetString("btINVFilePathBrowse.ToolTip"));
            this.tooltipSEFilePath.SetToolTip(this.btINVFilePathBrowse, resources.GetString("btINVFilePathBrowse.ToolTip1"));
            this.btINVFilePathBrowse.UseVisualStyleBackColor = false;
            this.btINVFilePathBrowse.Click += new System.EventHandler(this.btINVFilePathBrowse_Click);
            // 
            // btResetToDefault
            // 
            resources.ApplyResources(this.btResetToDefault, "btResetToDefault");
            this.btResetToDefault.Name = "btResetToDefault";
            this.tooltipINVFilePath.SetToolTip(this.btResetToDefault, resources.GetString("btResetToDefault.ToolTip"));
            this.tooltipSEFilePath.SetToolTip(this.btResetToDefault, resources.GetString("btResetToDefault.ToolTip1"));
            this.btResetToDefault.UseVisualStyleBackColor = true;
            this.btResetToDefault.Click += new System.EventHandler(this.btResetToDefault_Click);
            // 
            // lbSWDatabaseFileName
            // 
            resources.ApplyResources(this.lbSWDatabaseFileName, "lbSWDatabaseFileName");
            this.lbSWDatabaseFileName.Name = "lbSWDatabaseFileName";
            this.tooltipINVFilePath.SetToolTip(this.lbSWDatabaseFileName, resources.GetString("lbSWDatabaseFileName.ToolTip"));
            this.tooltipSEFilePath.SetToolTip(this.lbSWDatabaseFileName, resources.GetString("lbSWDatabaseFileName.ToolTip1"));
            // 
            // lbSEMigratedFileName
            // 
            resources.ApplyResources(this.lbSEMigratedFileName, "lbSEMigratedFileName");
            this.lbSEMigratedFileName.Name = "lbSEMigratedFileName";
            this.tooltipINVFilePath.SetToolTip(this.lbSEMigratedFileName, resources.GetString("lbSEMigratedFileName.ToolTip"));
            this.tooltipSEFilePath.SetToolTip(this.lbSEMigratedFileName, resources.GetString("lbSEMigratedFileName.ToolTip1"));
            // 
            // SEFolderBrowserDialog
            // 
            resources.ApplyResources(this.SEFolderBrowserDialog, "SEFolderBrowserDialog");
            this.SEFolderBrowserDialog.RootFolder = System.Environment.SpecialFolder.MyComputer;
            // 
            // INVMATtoMtlConversion
            // 
            resources.ApplyResources(this, "$this");
            this.BackColor = System.Drawing.SystemColors.Menu;
            this.Controls.Add(this.lbSEMigratedFileName);
            this.Controls.Add(this.lbSWDatabaseFileName);
            this.Controls.Add(this.txtboxInvFilePath);
            this.Controls.Add(this.btRunExecute);
            this.Controls.Add(this.btSEFilePathBrowse);
            this.Controls.Add(this.txtboxSEFilePath);
            this.Controls.Add(this.btINVFilePathBrowse);
            this.Controls.Add(this.btResetToDefault);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "INVMATtoMtlConversion";
            this.ShowIcon = false;
            this.tooltipSEFilePath.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this.tooltipINVFilePath.SetToolTip(this, resources.GetString("$this.ToolTip1"));
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.INVMATtoMtlConversion_FormClosing);
            this.Load += new System.EventHandler(this.INVMATtoMtlConversion_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.INVMATtoMtlConversion_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}

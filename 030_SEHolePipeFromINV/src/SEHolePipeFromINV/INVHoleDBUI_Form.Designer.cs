using System.ComponentModel;
using System.Windows.Forms;
using System;
using System.Drawing;

namespace SEHolePipeFromINV
{
    partial class INVHoleDBUI_Form
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.TextBox txt_INVHoleDBFile;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button btn_PopulateDefault;
        private System.Windows.Forms.Button btn_HoleMapping;
        private System.Windows.Forms.Button btn_Run;
        private System.Windows.Forms.Button btn_INVHoleDBMigFileLoc;
        private System.Windows.Forms.Button btn_INVHoleDBFile;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txt_INVHoleDBMigFileLoc;
        private System.Windows.Forms.TextBox txt_INVHoleMetricTemp;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Button btn_INVHoleMetricTemp;
        private System.Windows.Forms.Button btn_INVHoleInchTemp;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox txt_INVHoleInchTemp;
        private System.Windows.Forms.OpenFileDialog INVHoleDBDLG;
        private ToolTip toolTip_INVHoleDBLoc;
        private ToolTip toolTip_LocMigInvHOleDBFile;
        private OpenFileDialog InvInchTempDLG;
        private OpenFileDialog InvMetricTempDLG;
        private ToolTip toolTip_InvInchTemp;
        private ToolTip toolTip_InvMetricTemp;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(INVHoleDBUI_Form));
            this.txt_INVHoleDBFile = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.btn_PopulateDefault = new System.Windows.Forms.Button();
            this.btn_HoleMapping = new System.Windows.Forms.Button();
            this.btn_Run = new System.Windows.Forms.Button();
            this.btn_INVHoleDBMigFileLoc = new System.Windows.Forms.Button();
            this.btn_INVHoleDBFile = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.txt_INVHoleDBMigFileLoc = new System.Windows.Forms.TextBox();
            this.txt_INVHoleMetricTemp = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.btn_INVHoleMetricTemp = new System.Windows.Forms.Button();
            this.btn_INVHoleInchTemp = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.txt_INVHoleInchTemp = new System.Windows.Forms.TextBox();
            this.INVHoleDBDLG = new System.Windows.Forms.OpenFileDialog();
            this.toolTip_INVHoleDBLoc = new System.Windows.Forms.ToolTip(this.components);
            this.toolTip_LocMigInvHOleDBFile = new System.Windows.Forms.ToolTip(this.components);
            this.InvInchTempDLG = new System.Windows.Forms.OpenFileDialog();
            this.InvMetricTempDLG = new System.Windows.Forms.OpenFileDialog();
            this.toolTip_InvInchTemp = new System.Windows.Forms.ToolTip(this.components);
            this.toolTip_InvMetricTemp = new System.Windows.Forms.ToolTip(this.components);
            this.SuspendLayout();
            // 
            // txt_INVHoleDBFile
            // 
            resources.ApplyResources(this.txt_INVHoleDBFile, "txt_INVHoleDBFile");
            this.txt_INVHoleDBFile.Name = "txt_INVHoleDBFile";
            this.txt_INVHoleDBFile.ReadOnly = true;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // btn_PopulateDefault
            // 
            resources.ApplyResources(this.btn_PopulateDefault, "btn_PopulateDefault");
            this.btn_PopulateDefault.Name = "btn_PopulateDefault";
            this.btn_PopulateDefault.UseVisualStyleBackColor = true;
            this.btn_PopulateDefault.Click += new System.EventHandler(this.btn_PopulateDefault_Click);
            // 
            // btn_HoleMapping
            // 
            resources.ApplyResources(this.btn_HoleMapping, "btn_HoleMapping");
            this.btn_HoleMapping.Name = "btn_HoleMapping";
            this.btn_HoleMapping.UseVisualStyleBackColor = true;
            this.btn_HoleMapping.Click += new System.EventHandler(this.btn_HoleMapping_Click);
            // 
            // btn_Run
            // 
            resources.ApplyResources(this.btn_Run, "btn_Run");
            this.btn_Run.Name = "btn_Run";
            this.btn_Run.UseVisualStyleBackColor = true;
            this.btn_Run.Click += new System.EventHandler(this.btn_Run_Click);
            // 
            // btn_INVHoleDBMigFileLoc
            // 
            resources.ApplyResources(this.btn_INVHoleDBMigFileLoc, "btn_INVHoleDBMigFileLoc");
            this.btn_INVHoleDBMigFileLoc.Name = "btn_INVHoleDBMigFileLoc";
            this.btn_INVHoleDBMigFileLoc.UseVisualStyleBackColor = true;
            this.btn_INVHoleDBMigFileLoc.Click += new System.EventHandler(this.btn_INVHoleDBMigFileLoc_Click);
            // 
            // btn_INVHoleDBFile
            // 
            resources.ApplyResources(this.btn_INVHoleDBFile, "btn_INVHoleDBFile");
            this.btn_INVHoleDBFile.Name = "btn_INVHoleDBFile";
            this.btn_INVHoleDBFile.UseVisualStyleBackColor = true;
            this.btn_INVHoleDBFile.Click += new System.EventHandler(this.btn_INVHoleDBFile_Click);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // txt_INVHoleDBMigFileLoc
            // 
            resources.ApplyResources(this.txt_INVHoleDBMigFileLoc, "txt_INVHoleDBMigFileLoc");
            this.txt_INVHoleDBMigFileLoc.Name = "txt_INVHoleDBMigFileLoc";
            this.txt_INVHoleDBMigFileLoc.ReadOnly = true;
            // 
            // txt_INVHoleMetricTemp
            // 
            resources.ApplyResources(this.txt_INVHoleMetricTemp, "txt_INVHoleMetricTemp");
            this.txt_INVHoleMetricTemp.Name = "txt_INVHoleMetricTemp";
            this.txt_INVHoleMetricTemp.ReadOnly = true;
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // btn_INVHoleMetricTemp
            // 
            resources.ApplyResources(this.btn_INVHoleMetricTemp, "btn_INVHoleMetricTemp");
            this.btn_INVHoleMetricTemp.Name = "btn_INVHoleMetricTemp";
            this.btn_INVHoleMetricTemp.UseVisualStyleBackColor = true;
            this.btn_INVHoleMetricTemp.Click += new System.EventHandler(this.btn_INVHoleMetricTemp_Click);
            // 
            // btn_INVHoleInchTemp
            // 
            resources.ApplyResources(this.btn_INVHoleInchTemp, "btn_INVHoleInchTemp");
            this.btn_INVHoleInchTemp.Name = "btn_INVHoleInchTemp";
            this.btn_INVHoleInchTemp.UseVisualStyleBackColor = true;
            this.btn_INVHoleInchTemp.Click += new System.EventHandler(this.btn_INVHoleInchTemp_Click);
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // txt_INVHoleInchTemp
            // 
            resources.ApplyResources(this.txt_INVHoleInchTemp, "txt_INVHoleInchTemp");
            this.txt_INVHoleInchTemp.Name = "txt_INVHoleInchTemp";
            this.txt_INVHoleInchTemp.ReadOnly = true;
            // 
            // INVHoleDBUI_Form
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.txt_INVHoleMetricTemp);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.btn_INVHoleMetricTemp);
            this.Controls.Add(this.btn_INVHoleInchTemp);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.txt_INVHoleInchTemp);
            this.Controls.Add(this.txt_INVHoleDBMigFileLoc);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btn_PopulateDefault);
            this.Controls.Add(this.btn_HoleMapping);
            this.Controls.Add(this.btn_Run);
            this.Controls.Add(this.btn_INVHoleDBMigFileLoc);
            this.Controls.Add(this.btn_INVHoleDBFile);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.txt_INVHoleDBFile);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "INVHoleDBUI_Form";
            this.ShowIcon = false;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.INVHole_FormClosing);
            this.Load += new System.EventHandler(this.INVHoleDBUI_Form_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.INVHoleDBUI_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion


    }
}

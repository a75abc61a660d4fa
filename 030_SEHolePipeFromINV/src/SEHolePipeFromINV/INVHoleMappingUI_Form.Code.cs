/*
 * Builds the hole-mapping dialog. InitializeComponent creates one text box per thread standard or
 * hole database, each with a caption label, plus an OK button, and takes their captions and
 * positions from the form's resource file. The form's Load event goes to
 * INVHoleMappingUI_Form_Load, which fills the boxes, and the button's Click goes to
 * btn_OKINI_Click, which saves them. Dispose releases the component container before the base
 * form's own cleanup.
 */
using System;
using System.Windows.Forms;

namespace SEHolePipeFromINV
{
    public partial class INVHoleMappingUI_Form : Form
    {
        #region Windows Form Designer generated code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Managed objects are released only when disposing is true, meaning Dispose was called
            // explicitly rather than from a finalizer.
            if (disposing)
            {
                // The null check lets Dispose run even when no component container was ever
                // created.
                if (components != null)
                {
                    components.Dispose();
                }
            }

            // The base call still runs when disposing is false, so the form's own window and
            // controls are always cleaned up.
            base.Dispose(disposing);
        }
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(INVHoleMappingUI_Form));
            this.label18 = new System.Windows.Forms.Label();
            this.INIFileFolderBrw = new System.Windows.Forms.FolderBrowserDialog();
            this.btn_OKINI = new System.Windows.Forms.Button();
            this.txt_GBPipeThreadswithoutseal = new System.Windows.Forms.TextBox();
            this.label17 = new System.Windows.Forms.Label();
            this.txt_GBMetricprofile = new System.Windows.Forms.TextBox();
            this.label16 = new System.Windows.Forms.Label();
            this.txt_BSPTaperInternal = new System.Windows.Forms.TextBox();
            this.label15 = new System.Windows.Forms.Label();
            this.INIFileBrw = new System.Windows.Forms.OpenFileDialog();
            this.txt_BSPPipeThreads = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.txt_DINPipeThreads = new System.Windows.Forms.TextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.txt_DINPipeTaperInternal = new System.Windows.Forms.TextBox();
            this.label10 = new System.Windows.Forms.Label();
            this.txt_DINTaper = new System.Windows.Forms.TextBox();
            this.label11 = new System.Windows.Forms.Label();
            this.txt_JISTaperInternal = new System.Windows.Forms.TextBox();
            this.label12 = new System.Windows.Forms.Label();
            this.txt_JISPipeThreads = new System.Windows.Forms.TextBox();
            this.label13 = new System.Windows.Forms.Label();
            this.txt_ISOTaperInternal = new System.Windows.Forms.TextBox();
            this.label14 = new System.Windows.Forms.Label();
            this.txt_ISOPipeThreads = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.txt_NPT = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.txt_NPTforPVCPipeandFitting = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.txt_ISOMetricTrapezoidalThreads = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.txt_ISOMetricprofile = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.txt_ANSIMetricMProfile = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.txt_ANSIUnifiedScrewThreads = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.txt_AFBMAStandardLocknuts = new System.Windows.Forms.TextBox();
            this.label19 = new System.Windows.Forms.Label();
            this.txt_DIN = new System.Windows.Forms.TextBox();
            this.label21 = new System.Windows.Forms.Label();
            this.txt_JIS = new System.Windows.Forms.TextBox();
            this.label23 = new System.Windows.Forms.Label();
            this.txt_ISO = new System.Windows.Forms.TextBox();
            this.label24 = new System.Windows.Forms.Label();
            this.txt_GOST = new System.Windows.Forms.TextBox();
            this.label25 = new System.Windows.Forms.Label();
            this.label26 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // label18
            // 
            resources.ApplyResources(this.label18, "label18");
            this.label18.Name = "label18";
            // 
            // btn_OKINI
            // 
            resources.ApplyResources(this.btn_OKINI, "btn_OKINI");
            this.btn_OKINI.Name = "btn_OKINI";
            this.btn_OKINI.UseVisualStyleBackColor = true;
            this.btn_OKINI.Click += new System.EventHandler(this.btn_OKINI_Click);
            // 
            // txt_GBPipeThreadswithoutseal
            // 
            resources.ApplyResources(this.txt_GBPipeThreadswithoutseal, "txt_GBPipeThreadswithoutseal");
            this.txt_GBPipeThreadswithoutseal.Name = "txt_GBPipeThreadswithoutseal";
            // 
            // label17
            // 
            resources.ApplyResources(this.label17, "label17");
            this.label17.Name = "label17";
            // 
            // txt_GBMetricprofile
            // 
            resources.ApplyResources(this.txt_GBMetricprofile, "txt_GBMetricprofile");
            this.txt_GBMetricprofile.Name = "txt_GBMetricprofile";
            // 
            // label16
            // 
            resources.ApplyResources(this.label16, "label16");
            this.label16.Name = "label16";
            // 
            // txt_BSPTaperInternal
            // 
            resources.ApplyResources(this.txt_BSPTaperInternal, "txt_BSPTaperInternal");
            this.txt_BSPTaperInternal.Name = "txt_BSPTaperInternal";
            // 
            // label15
            // 
            resources.ApplyResources(this.label15, "label15");
            this.label15.Name = "label15";
            // 
            // INIFileBrw
            // 
            this.INIFileBrw.FileName = "openFileDialog1";
            // 
            // txt_BSPPipeThreads
            // 
            resources.ApplyResources(this.txt_BSPPipeThreads, "txt_BSPPipeThreads");
            this.txt_BSPPipeThreads.Name = "txt_BSPPipeThreads";
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // txt_DINPipeThreads
            // 
            resources.ApplyResources(this.txt_DINPipeThreads, "txt_DINPipeThreads");
            this.txt_DINPipeThreads.Name = "txt_DINPipeThreads";
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // txt_DINPipeTaperInternal
            // 
            resources.ApplyResources(this.txt_DINPipeTaperInternal, "txt_DINPipeTaperInternal");
            this.txt_DINPipeTaperInternal.Name = "txt_DINPipeTaperInternal";
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // txt_DINTaper
            // 
            resources.ApplyResources(this.txt_DINTaper, "txt_DINTaper");
            this.txt_DINTaper.Name = "txt_DINTaper";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // txt_JISTaperInternal
            // 
            resources.ApplyResources(this.txt_JISTaperInternal, "txt_JISTaperInternal");
            this.txt_JISTaperInternal.Name = "txt_JISTaperInternal";
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // txt_JISPipeThreads
            // 
            resources.ApplyResources(this.txt_JISPipeThreads, "txt_JISPipeThreads");
            this.txt_JISPipeThreads.Name = "txt_JISPipeThreads";
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // txt_ISOTaperInternal
            // 
            resources.ApplyResources(this.txt_ISOTaperInternal, "txt_ISOTaperInternal");
            this.txt_ISOTaperInternal.Name = "txt_ISOTaperInternal";
            // 
            // label14
            // 
            resources.ApplyResources(this.label14, "label14");
            this.label14.Name = "label14";
            // 
            // txt_ISOPipeThreads
            // 
            resources.ApplyResources(this.txt_ISOPipeThreads, "txt_ISOPipeThreads");
            this.txt_ISOPipeThreads.Name = "txt_ISOPipeThreads";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // txt_NPT
            // 
            resources.ApplyResources(this.txt_NPT, "txt_NPT");
            this.txt_NPT.Name = "txt_NPT";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // txt_NPTforPVCPipeandFitting
            // 
            resources.ApplyResources(this.txt_NPTforPVCPipeandFitting, "txt_NPTforPVCPipeandFitting");
            this.txt_NPTforPVCPipeandFitting.Name = "txt_NPTforPVCPipeandFitting";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // txt_ISOMetricTrapezoidalThreads
            // 
            resources.ApplyResources(this.txt_ISOMetricTrapezoidalThreads, "txt_ISOMetricTrapezoidalThreads");
            this.txt_ISOMetricTrapezoidalThreads.Name = "txt_ISOMetricTrapezoidalThreads";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // txt_ISOMetricprofile
            // 
            resources.ApplyResources(this.txt_ISOMetricprofile, "txt_ISOMetricprofile");
            this.txt_ISOMetricprofile.Name = "txt_ISOMetricprofile";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // txt_ANSIMetricMProfile
            // 
            resources.ApplyResources(this.txt_ANSIMetricMProfile, "txt_ANSIMetricMProfile");
            this.txt_ANSIMetricMProfile.Name = "txt_ANSIMetricMProfile";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // txt_ANSIUnifiedScrewThreads
            // 
            resources.ApplyResources(this.txt_ANSIUnifiedScrewThreads, "txt_ANSIUnifiedScrewThreads");
            this.txt_ANSIUnifiedScrewThreads.Name = "txt_ANSIUnifiedScrewThreads";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // txt_AFBMAStandardLocknuts
            // 
            resources.ApplyResources(this.txt_AFBMAStandardLocknuts, "txt_AFBMAStandardLocknuts");
            this.txt_AFBMAStandardLocknuts.Name = "txt_AFBMAStandardLocknuts";
            // 
            // label19
            // 
            resources.ApplyResources(this.label19, "label19");
            this.label19.Name = "label19";
            // 
            // txt_DIN
            // 
            resources.ApplyResources(this.txt_DIN, "txt_DIN");
            this.txt_DIN.Name = "txt_DIN";
            // 
            // label21
            // 
            resources.ApplyResources(this.label21, "label21");
            this.label21.Name = "label21";
            // 
            // txt_JIS
            // 
            resources.ApplyResources(this.txt_JIS, "txt_JIS");
            this.txt_JIS.Name = "txt_JIS";
            // 
            // label23
            // 
            resources.ApplyResources(this.label23, "label23");
            this.label23.Name = "label23";
            // 
            // txt_ISO
            // 
            resources.ApplyResources(this.txt_ISO, "txt_ISO");
            this.txt_ISO.Name = "txt_ISO";
            // 
            // label24
            // 
            resources.ApplyResources(this.label24, "label24");
            this.label24.Name = "label24";
            // 
            // txt_GOST
            // 
            resources.ApplyResources(this.txt_GOST, "txt_GOST");
            this.txt_GOST.Name = "txt_GOST";
            // 
            // label25
            // 
            resources.ApplyResources(this.label25, "label25");
            this.label25.Name = "label25";
            // 
            // label26
            // 
            resources.ApplyResources(this.label26, "label26");
            this.label26.Name = "label26";

            //
            // INVHoleMappingUI_Form
            //
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;

            this.Controls.Add(this.label26);
            this.Controls.Add(this.txt_GOST);
            this.Controls.Add(this.label25);
            this.Controls.Add(this.txt_JIS);
            this.Controls.Add(this.label23);
            this.Controls.Add(this.txt_ISO);
            this.Controls.Add(this.label24);
            this.Controls.Add(this.txt_DIN);
            this.Controls.Add(this.label21);            
            this.Controls.Add(this.txt_AFBMAStandardLocknuts);
            this.Controls.Add(this.label19);

            this.Controls.Add(this.label18);
            this.Controls.Add(this.btn_OKINI);
            this.Controls.Add(this.txt_GBPipeThreadswithoutseal);
            this.Controls.Add(this.label17);
            this.Controls.Add(this.txt_GBMetricprofile);
            this.Controls.Add(this.label16);
            this.Controls.Add(this.txt_BSPTaperInternal);
            this.Controls.Add(this.label15);
            this.Controls.Add(this.txt_BSPPipeThreads);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.txt_DINPipeThreads);
            this.Controls.Add(this.label9);
            this.Controls.Add(this.txt_DINPipeTaperInternal);
            this.Controls.Add(this.label10);
            this.Controls.Add(this.txt_DINTaper);
            this.Controls.Add(this.label11);
            this.Controls.Add(this.txt_JISTaperInternal);
            this.Controls.Add(this.label12);
            this.Controls.Add(this.txt_JISPipeThreads);
            this.Controls.Add(this.label13);
            this.Controls.Add(this.txt_ISOTaperInternal);
            this.Controls.Add(this.label14);
            this.Controls.Add(this.txt_ISOPipeThreads);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.txt_NPT);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.txt_NPTforPVCPipeandFitting);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.txt_ISOMetricTrapezoidalThreads);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.txt_ISOMetricprofile);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.txt_ANSIMetricMProfile);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.txt_ANSIUnifiedScrewThreads);
            this.Controls.Add(this.label1);

            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "INVHoleMappingUI_Form";
            this.ShowIcon = false;
            this.Load += new System.EventHandler(this.INVHoleMappingUI_Form_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
            

        }
        /// <summary>
        /// The container that Dispose releases.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// The labels only show captions from the resource file, and no code reads them.
        /// </summary>
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.FolderBrowserDialog INIFileFolderBrw;
        /// <summary>
        /// Clicking this saves every box to the INI file and the shared mapping, then closes the
        /// form.
        /// </summary>
        private System.Windows.Forms.Button btn_OKINI;
        /// <summary>
        /// Each text box holds the database name for one standard. On load it is filled from the
        /// "Hole Table mapping" section of the INI file, or from DBUtils.mapDataBaseNames when that
        /// map has entries. WriteDatabaseNamesToINI writes it back to the same INI key.
        /// </summary>
        private System.Windows.Forms.TextBox txt_GBPipeThreadswithoutseal;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.TextBox txt_GBMetricprofile;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.TextBox txt_BSPTaperInternal;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.OpenFileDialog INIFileBrw;
        private System.Windows.Forms.TextBox txt_BSPPipeThreads;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.TextBox txt_DINPipeThreads;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.TextBox txt_DINPipeTaperInternal;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.TextBox txt_DINTaper;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.TextBox txt_JISTaperInternal;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.TextBox txt_JISPipeThreads;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.TextBox txt_ISOTaperInternal;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.TextBox txt_ISOPipeThreads;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.TextBox txt_NPT;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.TextBox txt_NPTforPVCPipeandFitting;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox txt_ISOMetricTrapezoidalThreads;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox txt_ISOMetricprofile;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox txt_ANSIMetricMProfile;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox txt_ANSIUnifiedScrewThreads;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txt_AFBMAStandardLocknuts;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.TextBox txt_DIN;
        private System.Windows.Forms.Label label21;
        private System.Windows.Forms.TextBox txt_JIS;
        private System.Windows.Forms.Label label23;
        private System.Windows.Forms.TextBox txt_ISO;
        private System.Windows.Forms.Label label24;
        private System.Windows.Forms.TextBox txt_GOST;
        private System.Windows.Forms.Label label25;
        private System.Windows.Forms.Label label26;
        
        #endregion
    }
}

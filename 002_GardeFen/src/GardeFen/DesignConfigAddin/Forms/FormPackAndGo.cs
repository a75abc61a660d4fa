/*
 * Modal dialog where the user chooses between a Pack & Go mode and an export-to-folder mode, and
 * for export gives an assembly name, a target folder and whether to remove rules. Callers normally
 * go through ShowPackAndGo, which builds the form, seeds it with Initialize, shows it and copies
 * values back with GetResult only on OK. Initialize must run before showing, since it translates
 * captions, themes and scales the form and sets the first enabled state. After that, every text
 * edit or mode switch re-runs UpdateUI, which decides which fields are editable and whether OK is
 * allowed.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Forms
{
    public class FormPackAndGo : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Panel panel1;

        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Label lblTargetFolder;
        private System.Windows.Forms.TextBox tbTargetFolder;
        private System.Windows.Forms.Button btTargetFolder;
        private System.Windows.Forms.TextBox tbAssemblyName;
        private System.Windows.Forms.Label lblAssemblyName;
        private System.Windows.Forms.CheckBox chkRemoveRules;
        /// <summary>
        /// One dialog instance is reused by every folder-button click; each click resets its
        /// options before showing it.
        /// </summary>
        private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;
        private RadioButton rbSEPackAndGo;
        private RadioButton rbExportToFolder;
        /// <summary>
        /// Stays null because InitializeComponent never assigns it, so Dispose only runs the base
        /// disposal.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        public FormPackAndGo()
        {
            this.InitializeComponent();
        }

        private void Translate()
        {
            this.Text = LanguageManager.LNG("formPackAndGo_text", "Pack & Go");
            this.rbExportToFolder.Text = LanguageManager.LNG("formPackAndGo_rbExportToFolder", "Export to Folder");
            // The ampersand is doubled so the radio button shows it literally instead of treating
            // it as a mnemonic marker; the form caption above does not process mnemonics, so it is
            // left single.
            this.rbSEPackAndGo.Text = LanguageManager.LNG("formPackAndGo_rbSEPackAndGo", "SolidEdge Pack & Go").Replace("&", "&&");
            this.lblAssemblyName.Text = LanguageManager.LNG("formPackAndGo_lblAssemblyName", "Assembly Name");
            this.lblTargetFolder.Text = LanguageManager.LNG("formPackAndGo_lblTargetFolder", "Target Folder");
            this.chkRemoveRules.Text = LanguageManager.LNG("formPackAndGo_chkRemoveRules", "Remove SEDC rules on saved assembly");

            this.btnOk.Text = CommonStrings.OK;
            this.btnCancel.Text = CommonStrings.Cancel;
        }

        public void Initialize(bool seMode, string asmName, string targetFolder, bool removeRules)
        {
            this.Translate();
            UIUtil.ThemeControlFix(this);

            // On high-DPI displays, the mode button images are resized with 32 and the folder
            // button image with 24, after the font is adjusted.
            if (GraphicUtil.IsHighDPI(this))
            {
                UIUtil.ChangeFontSize(this, 1.0f);
                this.rbExportToFolder.Image = UIUtil.AdjustImageSize(this.rbExportToFolder.Image, 32);
                this.rbSEPackAndGo.Image = UIUtil.AdjustImageSize(this.rbSEPackAndGo.Image, 32);
                this.btTargetFolder.Image = UIUtil.AdjustImageSize(this.btTargetFolder.Image, 24);
            }

            rbSEPackAndGo.Checked = seMode;
            rbExportToFolder.Checked = !seMode;
            tbAssemblyName.Text = asmName;
            this.tbTargetFolder.Text = targetFolder;
            this.chkRemoveRules.Checked = removeRules;
            // Guarantees the enabled state matches the final values even when the assignments
            // above raised no change event, for example when the text is already empty.
            this.UpdateUI();
        }

        /// <summary>
        /// Overwrites all four references from the current control state, whatever the caller
        /// passed in.
        /// </summary>
        public void GetResult(ref bool seMode, ref string asmName, ref string targetFolder, ref bool removeRules)
        {
            seMode = rbSEPackAndGo.Checked;
            asmName = tbAssemblyName.Text;
            targetFolder = this.tbTargetFolder.Text;
            removeRules = this.chkRemoveRules.Checked;
        }

        public static DialogResult ShowPackAndGo(System.Windows.Forms.IWin32Window owner, ref bool seMode, ref string asmName, ref string targetFolder, ref bool removeRules)
        {
            FormPackAndGo frm = new FormPackAndGo();
            frm.Initialize(seMode, asmName, targetFolder, removeRules);
            frm.TopMost = true;
            frm.StartPosition = FormStartPosition.CenterParent;
            // On Cancel or any other non-OK result, the ref arguments keep the values the caller
            // passed, because GetResult is skipped.
            DialogResult res = frm.ShowDialog(owner);
            if (res == System.Windows.Forms.DialogResult.OK)
            {
                frm.GetResult(ref seMode, ref asmName, ref targetFolder, ref removeRules);
            }
            frm.Dispose();
            return res;
        }

        /// <summary>
        /// In Pack &amp; Go mode every export field is disabled and OK is always allowed. In export
        /// mode OK needs a name ending in ".asm" (case-sensitive) and a non-empty folder. For
        /// example, "frame.ASM" keeps OK disabled, and so does "frame.asm" with an empty folder.
        /// </summary>
        private void UpdateUI()
        {
            bool seMode = rbSEPackAndGo.Checked;
            if (seMode)
            {
                lblTargetFolder.Enabled = false;
                lblAssemblyName.Enabled = false;
                tbAssemblyName.Enabled = false;
                tbTargetFolder.Enabled = false;
                btTargetFolder.Enabled = false;
                chkRemoveRules.Enabled = false;
                btnOk.Enabled = true;
            }
            else
            {
                lblTargetFolder.Enabled = true;
                lblAssemblyName.Enabled = true;
                tbAssemblyName.Enabled = true;
                tbTargetFolder.Enabled = true;
                btTargetFolder.Enabled = true;
                chkRemoveRules.Enabled = true;
                btnOk.Enabled = true;

                if (rbSEPackAndGo.Checked)
                    return;

                // OK starts disabled here and is re-enabled only once both checks below pass.
                btnOk.Enabled = false;
                if( !tbAssemblyName.Text.EndsWith( ".asm" ))
                    return;

                if( String.IsNullOrEmpty( tbTargetFolder.Text ))
                    return;

                btnOk.Enabled = true;
            }
        }

        private void btTargetFolder_Click(object sender, EventArgs e)
        {
            this.folderBrowserDialog1.ShowNewFolderButton = true;
            folderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer;
            folderBrowserDialog1.Description = "Select a target path where to save the configured assembly";
            // The dialog opens at the folder already typed. On OK, writing the box's text raises
            // TextChanged, so UpdateUI re-checks OK without an explicit call.
            folderBrowserDialog1.SelectedPath = this.tbTargetFolder.Text;
            DialogResult theResult = folderBrowserDialog1.ShowDialog();
            if (theResult != DialogResult.OK)
                return;

            this.tbTargetFolder.Text = folderBrowserDialog1.SelectedPath;
        }

        /// <summary>
        /// All four change handlers only recompute the enabled state, so typing or switching modes
        /// revalidates immediately.
        /// </summary>
        private void tbAssemblyName_TextChanged(object sender, EventArgs e)
        {
            UpdateUI();
        }

        private void tbTargetFolder_TextChanged(object sender, EventArgs e)
        {
            UpdateUI();
        }

        private void rbExportToFolder_CheckedChanged(object sender, EventArgs e)
        {
            UpdateUI();
        }

        private void rbSEPackAndGo_CheckedChanged(object sender, EventArgs e)
        {
            UpdateUI();
        }

        private void BtnOk_Click(object sender, EventArgs e)
        {
            // ShowPackAndGo relies on this OK result to decide whether to copy values back.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void BtnCancel_Click(object sender, EventArgs e)
        {
            // The designer also gives this button DialogResult.Cancel and makes it the form's
            // CancelButton, so Escape closes the dialog with the same result.
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void FormPackAndGo_HelpButtonClicked(object sender, CancelEventArgs e)
        {
            // The help path is relative and the topic is passed as a string identifier.
            HelpManager.ShowHelp(this, @"Help\sedc_help.chm", "2031");
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPackAndGo));
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.lblTargetFolder = new System.Windows.Forms.Label();
            this.tbTargetFolder = new System.Windows.Forms.TextBox();
            this.btTargetFolder = new System.Windows.Forms.Button();
            this.tbAssemblyName = new System.Windows.Forms.TextBox();
            this.lblAssemblyName = new System.Windows.Forms.Label();
            this.chkRemoveRules = new System.Windows.Forms.CheckBox();
            this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            this.rbSEPackAndGo = new System.Windows.Forms.RadioButton();
            this.rbExportToFolder = new System.Windows.Forms.RadioButton();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnCancel);
            this.panel1.Controls.Add(this.btnOk);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 168);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(395, 34);
            this.panel1.TabIndex = 175;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(308, 6);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.BtnCancel_Click);
            // 
            // btnOk
            // 
            this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOk.Location = new System.Drawing.Point(228, 6);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.TabIndex = 2;
            this.btnOk.Text = "&OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.BtnOk_Click);
            // 
            // lblTargetFolder
            // 
            this.lblTargetFolder.Location = new System.Drawing.Point(0, 100);
            this.lblTargetFolder.Name = "lblTargetFolder";
            this.lblTargetFolder.Size = new System.Drawing.Size(96, 30);
            this.lblTargetFolder.TabIndex = 176;
            this.lblTargetFolder.Text = "Target Folder";
            this.lblTargetFolder.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // tbTargetFolder
            // 
            this.tbTargetFolder.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbTargetFolder.Location = new System.Drawing.Point(98, 97);
            this.tbTargetFolder.Name = "tbTargetFolder";
            this.tbTargetFolder.Size = new System.Drawing.Size(266, 20);
            this.tbTargetFolder.TabIndex = 177;
            this.tbTargetFolder.TextChanged += new System.EventHandler(this.tbTargetFolder_TextChanged);
            // 
            // btTargetFolder
            // 
            this.btTargetFolder.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btTargetFolder.FlatAppearance.BorderSize = 0;
            this.btTargetFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btTargetFolder.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Open;
            this.btTargetFolder.Location = new System.Drawing.Point(366, 97);
            this.btTargetFolder.Name = "btTargetFolder";
            this.btTargetFolder.Size = new System.Drawing.Size(20, 20);
            this.btTargetFolder.TabIndex = 178;
            this.btTargetFolder.UseVisualStyleBackColor = true;
            this.btTargetFolder.Click += new System.EventHandler(this.btTargetFolder_Click);
            // 
            // tbAssemblyName
            // 
            this.tbAssemblyName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tbAssemblyName.Location = new System.Drawing.Point(98, 68);
            this.tbAssemblyName.Name = "tbAssemblyName";
            this.tbAssemblyName.Size = new System.Drawing.Size(266, 20);
            this.tbAssemblyName.TabIndex = 180;
            this.tbAssemblyName.TextChanged += new System.EventHandler(this.tbAssemblyName_TextChanged);
            // 
            // lblAssemblyName
            // 
            this.lblAssemblyName.Location = new System.Drawing.Point(0, 70);
            this.lblAssemblyName.Name = "lblAssemblyName";
            this.lblAssemblyName.Size = new System.Drawing.Size(96, 30);
            this.lblAssemblyName.TabIndex = 179;
            this.lblAssemblyName.Text = "Assembly Name";
            this.lblAssemblyName.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // chkRemoveRules
            // 
            this.chkRemoveRules.AutoSize = true;
            this.chkRemoveRules.Location = new System.Drawing.Point(98, 128);
            this.chkRemoveRules.Name = "chkRemoveRules";
            this.chkRemoveRules.Size = new System.Drawing.Size(216, 17);
            this.chkRemoveRules.TabIndex = 182;
            this.chkRemoveRules.Text = "Remove SEDC rules on saved assembly";
            this.chkRemoveRules.UseVisualStyleBackColor = true;
            // 
            // rbSEPackAndGo
            // 
            this.rbSEPackAndGo.Appearance = System.Windows.Forms.Appearance.Button;
            this.rbSEPackAndGo.Image = ((System.Drawing.Image)(resources.GetObject("rbSEPackAndGo.Image")));
            this.rbSEPackAndGo.Location = new System.Drawing.Point(240, 5);
            this.rbSEPackAndGo.Name = "rbSEPackAndGo";
            this.rbSEPackAndGo.Size = new System.Drawing.Size(124, 55);
            this.rbSEPackAndGo.TabIndex = 183;
            this.rbSEPackAndGo.TabStop = true;
            this.rbSEPackAndGo.Text = "SolidEdge Pack && Go";
            this.rbSEPackAndGo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.rbSEPackAndGo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.rbSEPackAndGo.UseVisualStyleBackColor = true;
            this.rbSEPackAndGo.CheckedChanged += new System.EventHandler(this.rbSEPackAndGo_CheckedChanged);
            // 
            // rbExportToFolder
            // 
            this.rbExportToFolder.Appearance = System.Windows.Forms.Appearance.Button;
            this.rbExportToFolder.Image = ((System.Drawing.Image)(resources.GetObject("rbExportToFolder.Image")));
            this.rbExportToFolder.Location = new System.Drawing.Point(98, 5);
            this.rbExportToFolder.Name = "rbExportToFolder";
            this.rbExportToFolder.Size = new System.Drawing.Size(124, 55);
            this.rbExportToFolder.TabIndex = 184;
            this.rbExportToFolder.TabStop = true;
            this.rbExportToFolder.Text = "Export to Folder";
            this.rbExportToFolder.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.rbExportToFolder.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.rbExportToFolder.UseVisualStyleBackColor = true;
            this.rbExportToFolder.CheckedChanged += new System.EventHandler(this.rbExportToFolder_CheckedChanged);
            // 
            // FormPackAndGo
            // 
            this.AcceptButton = this.btnOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(395, 202);
            this.Controls.Add(this.rbExportToFolder);
            this.Controls.Add(this.rbSEPackAndGo);
            this.Controls.Add(this.chkRemoveRules);
            this.Controls.Add(this.tbAssemblyName);
            this.Controls.Add(this.lblAssemblyName);
            this.Controls.Add(this.btTargetFolder);
            this.Controls.Add(this.tbTargetFolder);
            this.Controls.Add(this.lblTargetFolder);
            this.Controls.Add(this.panel1);
            this.HelpButton = true;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormPackAndGo";
            this.ShowInTaskbar = false;
            this.Text = "Pack & Go";
            this.HelpButtonClicked += new System.ComponentModel.CancelEventHandler(this.FormPackAndGo_HelpButtonClicked);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}

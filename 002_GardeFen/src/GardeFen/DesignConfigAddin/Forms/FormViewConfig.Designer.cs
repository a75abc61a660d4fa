using System;
using System.Drawing;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Controls;

namespace GardeFen.DesignConfigAddin.Forms {

    partial class FormViewConfig : Form {

        #region Windows Form Designer generated code
        /// <summary>
        /// Required designer variable.
        /// 
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// 
        /// </summary>
        /// <param name="disposing">Indication if resource clean up is required.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        ///<summary>
        ///Required method for Designer support - do not modify
        ///the contents of this method with the code editor.
        ///</summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormViewConfig));
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.tbfxModelLink = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.lblAppliedTo = new System.Windows.Forms.Label();
            this.lblActionName = new System.Windows.Forms.Label();
            this.txtDftModel = new System.Windows.Forms.TextBox();
            this.tbfxModelConf = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.lblTargetName = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.btnShowView = new System.Windows.Forms.Button();
            this.tbfxOrigY = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.tbfxOrigX = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.lblOrigY = new System.Windows.Forms.Label();
            this.lblOrigX = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.txtViewName = new System.Windows.Forms.TextBox();
            this.tbfxCropRight = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.tbfxCropLeft = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.chkDelView = new System.Windows.Forms.CheckBox();
            this.chkAutoscale = new System.Windows.Forms.CheckBox();
            this.tbfxScale = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.label4 = new System.Windows.Forms.Label();
            this.chkUncrop = new System.Windows.Forms.CheckBox();
            this.tbfxCropTop = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.label5 = new System.Windows.Forms.Label();
            this.tbfxCropBottom = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.label6 = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnCancel);
            this.panel1.Controls.Add(this.btnOk);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 340);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(430, 34);
            this.panel1.TabIndex = 103;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(343, 6);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new EventHandler(this.BtnCancel_Click);
            // 
            // btnOk
            // 
            this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOk.Location = new System.Drawing.Point(262, 6);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.TabIndex = 2;
            this.btnOk.Text = "&OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new EventHandler(this.BtnOk_Click);
            // 
            // imageList1
            // 
            for (int i = 0; i < 3; i++) this.imageList1.Images.Add((System.Drawing.Image)resources.GetObject("imageList1.Placeholder"));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "POSITION");
            this.imageList1.Images.SetKeyName(1, "CSYS");
            this.imageList1.Images.SetKeyName(2, "OPTIONS");
            // 
            // tbfxModelLink
            // 
            this.tbfxModelLink.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.tbfxModelLink.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxModelLink.ButtonEnabled = true;
            this.tbfxModelLink.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxModelLink.ButtonTooltip = "";
            this.tbfxModelLink.ButtonVisible = true;
            this.tbfxModelLink.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxModelLink.Location = new System.Drawing.Point(93, 95);
            this.tbfxModelLink.Name = "tbfxModelLink";
            this.tbfxModelLink.Size = new System.Drawing.Size(323, 20);
            this.tbfxModelLink.TabIndex = 143;
            this.tbfxModelLink.Tag = "MX";
            this.tbfxModelLink.UseImageTooltip = false;
            // 
            // lblAppliedTo
            // 
            this.lblAppliedTo.Location = new System.Drawing.Point(-1, 99);
            this.lblAppliedTo.Name = "lblAppliedTo";
            this.lblAppliedTo.Size = new System.Drawing.Size(89, 13);
            this.lblAppliedTo.TabIndex = 142;
            this.lblAppliedTo.Text = "Model Link";
            this.lblAppliedTo.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // lblActionName
            // 
            this.lblActionName.Location = new System.Drawing.Point(0, 9);
            this.lblActionName.Name = "lblActionName";
            this.lblActionName.Size = new System.Drawing.Size(89, 17);
            this.lblActionName.TabIndex = 161;
            this.lblActionName.Text = "Draft Model";
            this.lblActionName.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // txtDftModel
            // 
            this.txtDftModel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtDftModel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtDftModel.Location = new System.Drawing.Point(94, 6);
            this.txtDftModel.Name = "txtDftModel";
            this.txtDftModel.ReadOnly = true;
            this.txtDftModel.Size = new System.Drawing.Size(323, 20);
            this.txtDftModel.TabIndex = 160;
            // 
            // tbfxModelConf
            // 
            this.tbfxModelConf.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.tbfxModelConf.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxModelConf.ButtonEnabled = true;
            this.tbfxModelConf.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxModelConf.ButtonTooltip = "";
            this.tbfxModelConf.ButtonVisible = true;
            this.tbfxModelConf.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxModelConf.Location = new System.Drawing.Point(93, 116);
            this.tbfxModelConf.Name = "tbfxModelConf";
            this.tbfxModelConf.Size = new System.Drawing.Size(323, 20);
            this.tbfxModelConf.TabIndex = 163;
            this.tbfxModelConf.Tag = "MX";
            this.tbfxModelConf.UseImageTooltip = false;
            // 
            // lblTargetName
            // 
            this.lblTargetName.Location = new System.Drawing.Point(-1, 119);
            this.lblTargetName.Name = "lblTargetName";
            this.lblTargetName.Size = new System.Drawing.Size(89, 13);
            this.lblTargetName.TabIndex = 162;
            this.lblTargetName.Text = "Model Config";
            this.lblTargetName.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // btnShowView
            // 
            this.btnShowView.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnShowView.FlatAppearance.BorderSize = 0;
            this.btnShowView.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnShowView.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Type;
            this.btnShowView.Location = new System.Drawing.Point(391, 32);
            this.btnShowView.Name = "btnShowView";
            this.btnShowView.Size = new System.Drawing.Size(25, 23);
            this.btnShowView.TabIndex = 179;
            this.toolTip1.SetToolTip(this.btnShowView, "Locate the view on open draft");
            this.btnShowView.UseVisualStyleBackColor = true;
            // 
            // tbfxOrigY
            // 
            this.tbfxOrigY.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.tbfxOrigY.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxOrigY.ButtonEnabled = true;
            this.tbfxOrigY.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxOrigY.ButtonTooltip = "";
            this.tbfxOrigY.ButtonVisible = true;
            this.tbfxOrigY.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxOrigY.Location = new System.Drawing.Point(93, 167);
            this.tbfxOrigY.Name = "tbfxOrigY";
            this.tbfxOrigY.Size = new System.Drawing.Size(323, 20);
            this.tbfxOrigY.TabIndex = 167;
            this.tbfxOrigY.Tag = "";
            this.tbfxOrigY.UseImageTooltip = false;
            // 
            // tbfxOrigX
            // 
            this.tbfxOrigX.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.tbfxOrigX.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxOrigX.ButtonEnabled = true;
            this.tbfxOrigX.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxOrigX.ButtonTooltip = "";
            this.tbfxOrigX.ButtonVisible = true;
            this.tbfxOrigX.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxOrigX.Location = new System.Drawing.Point(93, 145);
            this.tbfxOrigX.Name = "tbfxOrigX";
            this.tbfxOrigX.Size = new System.Drawing.Size(323, 20);
            this.tbfxOrigX.TabIndex = 166;
            this.tbfxOrigX.Tag = "";
            this.tbfxOrigX.UseImageTooltip = false;
            // 
            // lblOrigY
            // 
            this.lblOrigY.AutoSize = true;
            this.lblOrigY.Location = new System.Drawing.Point(40, 170);
            this.lblOrigY.Name = "lblOrigY";
            this.lblOrigY.Size = new System.Drawing.Size(33, 13);
            this.lblOrigY.TabIndex = 165;
            this.lblOrigY.Text = "OrigY";
            // 
            // lblOrigX
            // 
            this.lblOrigX.AutoSize = true;
            this.lblOrigX.Location = new System.Drawing.Point(40, 148);
            this.lblOrigX.Name = "lblOrigX";
            this.lblOrigX.Size = new System.Drawing.Size(33, 13);
            this.lblOrigX.TabIndex = 164;
            this.lblOrigX.Text = "OrigX";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(0, 37);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(89, 17);
            this.label1.TabIndex = 168;
            this.label1.Text = "View Name";
            this.label1.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // txtViewName
            // 
            this.txtViewName.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.txtViewName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtViewName.Location = new System.Drawing.Point(94, 33);
            this.txtViewName.Name = "txtViewName";
            this.txtViewName.ReadOnly = true;
            this.txtViewName.Size = new System.Drawing.Size(293, 20);
            this.txtViewName.TabIndex = 169;
            // 
            // tbfxCropRight
            // 
            this.tbfxCropRight.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.tbfxCropRight.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxCropRight.ButtonEnabled = true;
            this.tbfxCropRight.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxCropRight.ButtonTooltip = "";
            this.tbfxCropRight.ButtonVisible = true;
            this.tbfxCropRight.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxCropRight.Location = new System.Drawing.Point(93, 221);
            this.tbfxCropRight.Name = "tbfxCropRight";
            this.tbfxCropRight.Size = new System.Drawing.Size(323, 20);
            this.tbfxCropRight.TabIndex = 183;
            this.tbfxCropRight.Tag = "";
            this.tbfxCropRight.UseImageTooltip = false;
            // 
            // tbfxCropLeft
            // 
            this.tbfxCropLeft.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.tbfxCropLeft.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxCropLeft.ButtonEnabled = true;
            this.tbfxCropLeft.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxCropLeft.ButtonTooltip = "";
            this.tbfxCropLeft.ButtonVisible = true;
            this.tbfxCropLeft.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxCropLeft.Location = new System.Drawing.Point(93, 200);
            this.tbfxCropLeft.Name = "tbfxCropLeft";
            this.tbfxCropLeft.Size = new System.Drawing.Size(323, 20);
            this.tbfxCropLeft.TabIndex = 182;
            this.tbfxCropLeft.Tag = "";
            this.tbfxCropLeft.UseImageTooltip = false;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(25, 224);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(54, 13);
            this.label2.TabIndex = 181;
            this.label2.Text = "CropRight";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(25, 203);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(47, 13);
            this.label3.TabIndex = 180;
            this.label3.Text = "CropLeft";
            // 
            // chkDelView
            // 
            this.chkDelView.AutoSize = true;
            this.chkDelView.Location = new System.Drawing.Point(93, 65);
            this.chkDelView.Name = "chkDelView";
            this.chkDelView.Size = new System.Drawing.Size(83, 17);
            this.chkDelView.TabIndex = 184;
            this.chkDelView.Text = "Delete View";
            this.chkDelView.UseVisualStyleBackColor = true;
            // 
            // chkAutoscale
            // 
            this.chkAutoscale.AutoSize = true;
            this.chkAutoscale.Location = new System.Drawing.Point(194, 65);
            this.chkAutoscale.Name = "chkAutoscale";
            this.chkAutoscale.Size = new System.Drawing.Size(99, 17);
            this.chkAutoscale.TabIndex = 185;
            this.chkAutoscale.Text = "Autoscale View";
            this.chkAutoscale.UseVisualStyleBackColor = true;
            // 
            // tbfxScale
            // 
            this.tbfxScale.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.tbfxScale.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxScale.ButtonEnabled = true;
            this.tbfxScale.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxScale.ButtonTooltip = "";
            this.tbfxScale.ButtonVisible = true;
            this.tbfxScale.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxScale.Location = new System.Drawing.Point(93, 298);
            this.tbfxScale.Name = "tbfxScale";
            this.tbfxScale.Size = new System.Drawing.Size(323, 20);
            this.tbfxScale.TabIndex = 187;
            this.tbfxScale.Tag = "";
            this.tbfxScale.UseImageTooltip = false;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(39, 301);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(34, 13);
            this.label4.TabIndex = 186;
            this.label4.Text = "Scale";
            // 
            // chkUncrop
            // 
            this.chkUncrop.AutoSize = true;
            this.chkUncrop.Location = new System.Drawing.Point(299, 65);
            this.chkUncrop.Name = "chkUncrop";
            this.chkUncrop.Size = new System.Drawing.Size(87, 17);
            this.chkUncrop.TabIndex = 188;
            this.chkUncrop.Text = "Uncrop View";
            this.chkUncrop.UseVisualStyleBackColor = true;
            // 
            // tbfxCropTop
            // 
            this.tbfxCropTop.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.tbfxCropTop.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxCropTop.ButtonEnabled = true;
            this.tbfxCropTop.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxCropTop.ButtonTooltip = "";
            this.tbfxCropTop.ButtonVisible = true;
            this.tbfxCropTop.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxCropTop.Location = new System.Drawing.Point(93, 242);
            this.tbfxCropTop.Name = "tbfxCropTop";
            this.tbfxCropTop.Size = new System.Drawing.Size(323, 20);
            this.tbfxCropTop.TabIndex = 190;
            this.tbfxCropTop.Tag = "";
            this.tbfxCropTop.UseImageTooltip = false;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(25, 245);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(48, 13);
            this.label5.TabIndex = 189;
            this.label5.Text = "CropTop";
            // 
            // tbfxCropBottom
            // 
            this.tbfxCropBottom.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.tbfxCropBottom.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxCropBottom.ButtonEnabled = true;
            this.tbfxCropBottom.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxCropBottom.ButtonTooltip = "";
            this.tbfxCropBottom.ButtonVisible = true;
            this.tbfxCropBottom.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxCropBottom.Location = new System.Drawing.Point(93, 263);
            this.tbfxCropBottom.Name = "tbfxCropBottom";
            this.tbfxCropBottom.Size = new System.Drawing.Size(323, 20);
            this.tbfxCropBottom.TabIndex = 192;
            this.tbfxCropBottom.Tag = "";
            this.tbfxCropBottom.UseImageTooltip = false;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(25, 266);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(62, 13);
            this.label6.TabIndex = 191;
            this.label6.Text = "CropBottom";
            // 
            // FormViewConfig
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AcceptButton = this.btnOk;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(430, 374);
            this.Controls.Add(this.tbfxCropBottom);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.tbfxCropTop);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.chkUncrop);
            this.Controls.Add(this.tbfxScale);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.chkAutoscale);
            this.Controls.Add(this.chkDelView);
            this.Controls.Add(this.tbfxCropRight);
            this.Controls.Add(this.tbfxCropLeft);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.btnShowView);
            this.Controls.Add(this.txtViewName);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.tbfxOrigY);
            this.Controls.Add(this.tbfxOrigX);
            this.Controls.Add(this.lblOrigY);
            this.Controls.Add(this.lblOrigX);
            this.Controls.Add(this.tbfxModelConf);
            this.Controls.Add(this.lblTargetName);
            this.Controls.Add(this.lblActionName);
            this.Controls.Add(this.txtDftModel);
            this.Controls.Add(this.tbfxModelLink);
            this.Controls.Add(this.lblAppliedTo);
            this.Controls.Add(this.panel1);
            this.HelpButton = true;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(198, 193);
            this.Name = "FormViewConfig";
            this.ShowInTaskbar = false;
            this.Text = "View Config Settings";
            this.HelpButtonClicked += new System.ComponentModel.CancelEventHandler(this.FormPlacePart_HelpButtonClicked);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxModelLink;
        private System.Windows.Forms.Label lblAppliedTo;
        private System.Windows.Forms.Label lblActionName;
        private System.Windows.Forms.TextBox txtDftModel;
        private System.Windows.Forms.ImageList imageList1;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxModelConf;
        private System.Windows.Forms.Label lblTargetName;
        private System.Windows.Forms.ToolTip toolTip1;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxOrigY;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxOrigX;
        private System.Windows.Forms.Label lblOrigY;
        private System.Windows.Forms.Label lblOrigX;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txtViewName;
        private System.Windows.Forms.Button btnShowView;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxCropRight;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxCropLeft;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.CheckBox chkDelView;
        private System.Windows.Forms.CheckBox chkAutoscale;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxScale;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.CheckBox chkUncrop;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxCropTop;
        private System.Windows.Forms.Label label5;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxCropBottom;
        private System.Windows.Forms.Label label6;
    }
}

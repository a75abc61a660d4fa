namespace GardeFen.DesignConfigAddin.Forms {
    partial class FormPlacePart {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPlacePart));
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPagePosition = new System.Windows.Forms.TabPage();
            this.lblMatrix = new System.Windows.Forms.Label();
            this.tbfxMatrix = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.tbfxAngZ = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.tbfxAngY = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.tbfxAngX = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.tbfxOrigZ = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.tbfxOrigY = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.tbfxOrigX = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.optAbsolute = new System.Windows.Forms.RadioButton();
            this.optMatrix = new System.Windows.Forms.RadioButton();
            this.lblAngZ = new System.Windows.Forms.Label();
            this.lblAngY = new System.Windows.Forms.Label();
            this.lblAngX = new System.Windows.Forms.Label();
            this.lblOrigZ = new System.Windows.Forms.Label();
            this.lblOrigY = new System.Windows.Forms.Label();
            this.lblOrigX = new System.Windows.Forms.Label();
            this.tabPageMate = new System.Windows.Forms.TabPage();
            this.btModelCSys = new System.Windows.Forms.Button();
            this.btOrigCSys = new System.Windows.Forms.Button();
            this.chkCSysMate = new System.Windows.Forms.CheckBox();
            this.lblTargetPart = new System.Windows.Forms.Label();
            this.lblPlacementPart = new System.Windows.Forms.Label();
            this.txtModelCSys = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.lblTargetPartCSys = new System.Windows.Forms.Label();
            this.cbOrigPartRef = new GardeFen.DesignConfigAddin.Controls.ComboBoxClean();
            this.txtOrigCSys = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.lblOrigPartCsys = new System.Windows.Forms.Label();
            this.txtOrigPartExp = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.lblOrigPartName = new System.Windows.Forms.Label();
            this.tabPageOptions = new System.Windows.Forms.TabPage();
            this.chkAdjustable = new System.Windows.Forms.CheckBox();
            this.chkRollback = new System.Windows.Forms.CheckBox();
            this.chkReposition = new System.Windows.Forms.CheckBox();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.txtRefModel = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.lblAppliedTo = new System.Windows.Forms.Label();
            this.lblActionName = new System.Windows.Forms.Label();
            this.txtAsmName = new System.Windows.Forms.TextBox();
            this.txtModelNameExp = new GardeFen.DesignConfigAddin.Controls.TextBoxWithButton();
            this.lblTargetName = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.panel1.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tabPagePosition.SuspendLayout();
            this.tabPageMate.SuspendLayout();
            this.tabPageOptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnCancel);
            this.panel1.Controls.Add(this.btnOk);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 354);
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
            this.btnCancel.Click += new System.EventHandler(this.BtnCancel_Click);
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
            this.btnOk.Click += new System.EventHandler(this.BtnOk_Click);
            // 
            // tabControl1
            // 
            this.tabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.tabControl1.Controls.Add(this.tabPagePosition);
            this.tabControl1.Controls.Add(this.tabPageMate);
            this.tabControl1.Controls.Add(this.tabPageOptions);
            this.tabControl1.ImageList = this.imageList1;
            this.tabControl1.Location = new System.Drawing.Point(10, 81);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(412, 267);
            this.tabControl1.TabIndex = 105;
            // 
            // tabPagePosition
            // 
            this.tabPagePosition.Controls.Add(this.lblMatrix);
            this.tabPagePosition.Controls.Add(this.tbfxMatrix);
            this.tabPagePosition.Controls.Add(this.tbfxAngZ);
            this.tabPagePosition.Controls.Add(this.tbfxAngY);
            this.tabPagePosition.Controls.Add(this.tbfxAngX);
            this.tabPagePosition.Controls.Add(this.tbfxOrigZ);
            this.tabPagePosition.Controls.Add(this.tbfxOrigY);
            this.tabPagePosition.Controls.Add(this.tbfxOrigX);
            this.tabPagePosition.Controls.Add(this.optAbsolute);
            this.tabPagePosition.Controls.Add(this.optMatrix);
            this.tabPagePosition.Controls.Add(this.lblAngZ);
            this.tabPagePosition.Controls.Add(this.lblAngY);
            this.tabPagePosition.Controls.Add(this.lblAngX);
            this.tabPagePosition.Controls.Add(this.lblOrigZ);
            this.tabPagePosition.Controls.Add(this.lblOrigY);
            this.tabPagePosition.Controls.Add(this.lblOrigX);
            this.tabPagePosition.ImageKey = "POSITION";
            this.tabPagePosition.Location = new System.Drawing.Point(4, 23);
            this.tabPagePosition.Name = "tabPagePosition";
            this.tabPagePosition.Size = new System.Drawing.Size(404, 240);
            this.tabPagePosition.TabIndex = 2;
            this.tabPagePosition.Text = "Positioning Mode";
            this.tabPagePosition.UseVisualStyleBackColor = true;
            // 
            // lblMatrix
            // 
            this.lblMatrix.AutoSize = true;
            this.lblMatrix.Location = new System.Drawing.Point(10, 33);
            this.lblMatrix.Name = "lblMatrix";
            this.lblMatrix.Size = new System.Drawing.Size(49, 13);
            this.lblMatrix.TabIndex = 163;
            this.lblMatrix.Text = "MX (4x4)";
            // 
            // tbfxMatrix
            // 
            this.tbfxMatrix.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.tbfxMatrix.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxMatrix.ButtonEnabled = true;
            this.tbfxMatrix.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxMatrix.ButtonTooltip = "";
            this.tbfxMatrix.ButtonVisible = true;
            this.tbfxMatrix.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxMatrix.Location = new System.Drawing.Point(60, 30);
            this.tbfxMatrix.Name = "tbfxMatrix";
            this.tbfxMatrix.Size = new System.Drawing.Size(335, 20);
            this.tbfxMatrix.TabIndex = 162;
            this.tbfxMatrix.Tag = "MX";
            this.tbfxMatrix.UseImageTooltip = false;
            // 
            // tbfxAngZ
            // 
            this.tbfxAngZ.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.tbfxAngZ.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxAngZ.ButtonEnabled = true;
            this.tbfxAngZ.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxAngZ.ButtonTooltip = "";
            this.tbfxAngZ.ButtonVisible = true;
            this.tbfxAngZ.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxAngZ.Location = new System.Drawing.Point(60, 210);
            this.tbfxAngZ.Name = "tbfxAngZ";
            this.tbfxAngZ.Size = new System.Drawing.Size(335, 20);
            this.tbfxAngZ.TabIndex = 161;
            this.tbfxAngZ.Tag = "";
            this.tbfxAngZ.UseImageTooltip = false;
            // 
            // tbfxAngY
            // 
            this.tbfxAngY.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.tbfxAngY.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxAngY.ButtonEnabled = true;
            this.tbfxAngY.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxAngY.ButtonTooltip = "";
            this.tbfxAngY.ButtonVisible = true;
            this.tbfxAngY.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxAngY.Location = new System.Drawing.Point(60, 184);
            this.tbfxAngY.Name = "tbfxAngY";
            this.tbfxAngY.Size = new System.Drawing.Size(335, 20);
            this.tbfxAngY.TabIndex = 160;
            this.tbfxAngY.Tag = "";
            this.tbfxAngY.UseImageTooltip = false;
            // 
            // tbfxAngX
            // 
            this.tbfxAngX.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.tbfxAngX.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxAngX.ButtonEnabled = true;
            this.tbfxAngX.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxAngX.ButtonTooltip = "";
            this.tbfxAngX.ButtonVisible = true;
            this.tbfxAngX.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxAngX.Location = new System.Drawing.Point(60, 158);
            this.tbfxAngX.Name = "tbfxAngX";
            this.tbfxAngX.Size = new System.Drawing.Size(335, 20);
            this.tbfxAngX.TabIndex = 159;
            this.tbfxAngX.Tag = "";
            this.tbfxAngX.UseImageTooltip = false;
            // 
            // tbfxOrigZ
            // 
            this.tbfxOrigZ.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.tbfxOrigZ.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxOrigZ.ButtonEnabled = true;
            this.tbfxOrigZ.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxOrigZ.ButtonTooltip = "";
            this.tbfxOrigZ.ButtonVisible = true;
            this.tbfxOrigZ.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxOrigZ.Location = new System.Drawing.Point(60, 132);
            this.tbfxOrigZ.Name = "tbfxOrigZ";
            this.tbfxOrigZ.Size = new System.Drawing.Size(335, 20);
            this.tbfxOrigZ.TabIndex = 158;
            this.tbfxOrigZ.Tag = "";
            this.tbfxOrigZ.UseImageTooltip = false;
            // 
            // tbfxOrigY
            // 
            this.tbfxOrigY.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.tbfxOrigY.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxOrigY.ButtonEnabled = true;
            this.tbfxOrigY.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxOrigY.ButtonTooltip = "";
            this.tbfxOrigY.ButtonVisible = true;
            this.tbfxOrigY.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxOrigY.Location = new System.Drawing.Point(60, 106);
            this.tbfxOrigY.Name = "tbfxOrigY";
            this.tbfxOrigY.Size = new System.Drawing.Size(335, 20);
            this.tbfxOrigY.TabIndex = 157;
            this.tbfxOrigY.Tag = "";
            this.tbfxOrigY.UseImageTooltip = false;
            // 
            // tbfxOrigX
            // 
            this.tbfxOrigX.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.tbfxOrigX.BackColor = System.Drawing.SystemColors.Window;
            this.tbfxOrigX.ButtonEnabled = true;
            this.tbfxOrigX.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbfxOrigX.ButtonTooltip = "";
            this.tbfxOrigX.ButtonVisible = true;
            this.tbfxOrigX.ForeColor = System.Drawing.SystemColors.WindowText;
            this.tbfxOrigX.Location = new System.Drawing.Point(60, 80);
            this.tbfxOrigX.Name = "tbfxOrigX";
            this.tbfxOrigX.Size = new System.Drawing.Size(335, 20);
            this.tbfxOrigX.TabIndex = 156;
            this.tbfxOrigX.Tag = "";
            this.tbfxOrigX.UseImageTooltip = false;
            // 
            // optAbsolute
            // 
            this.optAbsolute.AutoSize = true;
            this.optAbsolute.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.optAbsolute.Location = new System.Drawing.Point(9, 57);
            this.optAbsolute.Name = "optAbsolute";
            this.optAbsolute.Size = new System.Drawing.Size(121, 17);
            this.optAbsolute.TabIndex = 148;
            this.optAbsolute.TabStop = true;
            this.optAbsolute.Text = "Relative Position";
            this.optAbsolute.UseVisualStyleBackColor = true;
            // 
            // optMatrix
            // 
            this.optMatrix.AutoSize = true;
            this.optMatrix.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.optMatrix.Location = new System.Drawing.Point(9, 7);
            this.optMatrix.Name = "optMatrix";
            this.optMatrix.Size = new System.Drawing.Size(119, 17);
            this.optMatrix.TabIndex = 149;
            this.optMatrix.TabStop = true;
            this.optMatrix.Text = "Transform Matrix";
            this.optMatrix.UseVisualStyleBackColor = true;
            // 
            // lblAngZ
            // 
            this.lblAngZ.AutoSize = true;
            this.lblAngZ.Location = new System.Drawing.Point(3, 213);
            this.lblAngZ.Name = "lblAngZ";
            this.lblAngZ.Size = new System.Drawing.Size(33, 13);
            this.lblAngZ.TabIndex = 155;
            this.lblAngZ.Text = "AngZ";
            // 
            // lblAngY
            // 
            this.lblAngY.AutoSize = true;
            this.lblAngY.Location = new System.Drawing.Point(4, 187);
            this.lblAngY.Name = "lblAngY";
            this.lblAngY.Size = new System.Drawing.Size(33, 13);
            this.lblAngY.TabIndex = 154;
            this.lblAngY.Text = "AngY";
            // 
            // lblAngX
            // 
            this.lblAngX.AutoSize = true;
            this.lblAngX.Location = new System.Drawing.Point(3, 161);
            this.lblAngX.Name = "lblAngX";
            this.lblAngX.Size = new System.Drawing.Size(33, 13);
            this.lblAngX.TabIndex = 153;
            this.lblAngX.Text = "AngX";
            // 
            // lblOrigZ
            // 
            this.lblOrigZ.AutoSize = true;
            this.lblOrigZ.Location = new System.Drawing.Point(10, 135);
            this.lblOrigZ.Name = "lblOrigZ";
            this.lblOrigZ.Size = new System.Drawing.Size(14, 13);
            this.lblOrigZ.TabIndex = 152;
            this.lblOrigZ.Text = "Z";
            // 
            // lblOrigY
            // 
            this.lblOrigY.AutoSize = true;
            this.lblOrigY.Location = new System.Drawing.Point(10, 109);
            this.lblOrigY.Name = "lblOrigY";
            this.lblOrigY.Size = new System.Drawing.Size(14, 13);
            this.lblOrigY.TabIndex = 151;
            this.lblOrigY.Text = "Y";
            // 
            // lblOrigX
            // 
            this.lblOrigX.AutoSize = true;
            this.lblOrigX.Location = new System.Drawing.Point(10, 83);
            this.lblOrigX.Name = "lblOrigX";
            this.lblOrigX.Size = new System.Drawing.Size(14, 13);
            this.lblOrigX.TabIndex = 150;
            this.lblOrigX.Text = "X";
            // 
            // tabPageMate
            // 
            this.tabPageMate.Controls.Add(this.btModelCSys);
            this.tabPageMate.Controls.Add(this.btOrigCSys);
            this.tabPageMate.Controls.Add(this.chkCSysMate);
            this.tabPageMate.Controls.Add(this.lblTargetPart);
            this.tabPageMate.Controls.Add(this.lblPlacementPart);
            this.tabPageMate.Controls.Add(this.txtModelCSys);
            this.tabPageMate.Controls.Add(this.lblTargetPartCSys);
            this.tabPageMate.Controls.Add(this.cbOrigPartRef);
            this.tabPageMate.Controls.Add(this.txtOrigCSys);
            this.tabPageMate.Controls.Add(this.lblOrigPartCsys);
            this.tabPageMate.Controls.Add(this.txtOrigPartExp);
            this.tabPageMate.Controls.Add(this.lblOrigPartName);
            this.tabPageMate.ImageKey = "CSYS";
            this.tabPageMate.Location = new System.Drawing.Point(4, 23);
            this.tabPageMate.Name = "tabPageMate";
            this.tabPageMate.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageMate.Size = new System.Drawing.Size(404, 240);
            this.tabPageMate.TabIndex = 0;
            this.tabPageMate.Text = "Mate CSys";
            this.tabPageMate.UseVisualStyleBackColor = true;
            // 
            // btModelCSys
            // 
            this.btModelCSys.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btModelCSys.FlatAppearance.BorderSize = 0;
            this.btModelCSys.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btModelCSys.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.csys_16;
            this.btModelCSys.Location = new System.Drawing.Point(374, 42);
            this.btModelCSys.Name = "btModelCSys";
            this.btModelCSys.Size = new System.Drawing.Size(20, 20);
            this.btModelCSys.TabIndex = 166;
            this.btModelCSys.UseVisualStyleBackColor = true;
            // 
            // btOrigCSys
            // 
            this.btOrigCSys.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btOrigCSys.FlatAppearance.BorderSize = 0;
            this.btOrigCSys.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btOrigCSys.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.csys_16;
            this.btOrigCSys.Location = new System.Drawing.Point(374, 136);
            this.btOrigCSys.Name = "btOrigCSys";
            this.btOrigCSys.Size = new System.Drawing.Size(20, 20);
            this.btOrigCSys.TabIndex = 165;
            this.btOrigCSys.UseVisualStyleBackColor = true;
            // 
            // chkCSysMate
            // 
            this.chkCSysMate.AutoSize = true;
            this.chkCSysMate.Location = new System.Drawing.Point(20, 179);
            this.chkCSysMate.Name = "chkCSysMate";
            this.chkCSysMate.Size = new System.Drawing.Size(186, 17);
            this.chkCSysMate.TabIndex = 164;
            this.chkCSysMate.Text = "Apply coordinate system constrain";
            this.chkCSysMate.UseVisualStyleBackColor = true;
            // 
            // lblTargetPart
            // 
            this.lblTargetPart.AutoSize = true;
            this.lblTargetPart.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTargetPart.Location = new System.Drawing.Point(10, 83);
            this.lblTargetPart.Name = "lblTargetPart";
            this.lblTargetPart.Size = new System.Drawing.Size(118, 13);
            this.lblTargetPart.TabIndex = 163;
            this.lblTargetPart.Text = "Target part position";
            // 
            // lblPlacementPart
            // 
            this.lblPlacementPart.AutoSize = true;
            this.lblPlacementPart.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblPlacementPart.Location = new System.Drawing.Point(10, 20);
            this.lblPlacementPart.Name = "lblPlacementPart";
            this.lblPlacementPart.Size = new System.Drawing.Size(124, 13);
            this.lblPlacementPart.TabIndex = 162;
            this.lblPlacementPart.Text = "Placement part CSys";
            // 
            // txtModelCSys
            // 
            this.txtModelCSys.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtModelCSys.BackColor = System.Drawing.SystemColors.Window;
            this.txtModelCSys.ButtonEnabled = true;
            this.txtModelCSys.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.txtModelCSys.ButtonTooltip = "";
            this.txtModelCSys.ButtonVisible = true;
            this.txtModelCSys.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtModelCSys.Location = new System.Drawing.Point(60, 43);
            this.txtModelCSys.Name = "txtModelCSys";
            this.txtModelCSys.Size = new System.Drawing.Size(309, 20);
            this.txtModelCSys.TabIndex = 161;
            this.txtModelCSys.Tag = "MX";
            this.txtModelCSys.UseImageTooltip = false;
            // 
            // lblTargetPartCSys
            // 
            this.lblTargetPartCSys.AutoSize = true;
            this.lblTargetPartCSys.Location = new System.Drawing.Point(17, 46);
            this.lblTargetPartCSys.Name = "lblTargetPartCSys";
            this.lblTargetPartCSys.Size = new System.Drawing.Size(31, 13);
            this.lblTargetPartCSys.TabIndex = 160;
            this.lblTargetPartCSys.Text = "CSys";
            // 
            // cbOrigPartRef
            // 
            this.cbOrigPartRef.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cbOrigPartRef.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbOrigPartRef.FormattingEnabled = true;
            this.cbOrigPartRef.Location = new System.Drawing.Point(60, 109);
            this.cbOrigPartRef.Name = "cbOrigPartRef";
            this.cbOrigPartRef.Size = new System.Drawing.Size(134, 21);
            this.cbOrigPartRef.TabIndex = 159;
            // 
            // txtOrigCSys
            // 
            this.txtOrigCSys.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtOrigCSys.BackColor = System.Drawing.SystemColors.Window;
            this.txtOrigCSys.ButtonEnabled = true;
            this.txtOrigCSys.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.txtOrigCSys.ButtonTooltip = "";
            this.txtOrigCSys.ButtonVisible = true;
            this.txtOrigCSys.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtOrigCSys.Location = new System.Drawing.Point(60, 136);
            this.txtOrigCSys.Name = "txtOrigCSys";
            this.txtOrigCSys.Size = new System.Drawing.Size(309, 20);
            this.txtOrigCSys.TabIndex = 157;
            this.txtOrigCSys.Tag = "MX";
            this.txtOrigCSys.UseImageTooltip = false;
            // 
            // lblOrigPartCsys
            // 
            this.lblOrigPartCsys.AutoSize = true;
            this.lblOrigPartCsys.Location = new System.Drawing.Point(17, 138);
            this.lblOrigPartCsys.Name = "lblOrigPartCsys";
            this.lblOrigPartCsys.Size = new System.Drawing.Size(31, 13);
            this.lblOrigPartCsys.TabIndex = 156;
            this.lblOrigPartCsys.Text = "CSys";
            // 
            // txtOrigPartExp
            // 
            this.txtOrigPartExp.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtOrigPartExp.BackColor = System.Drawing.SystemColors.Window;
            this.txtOrigPartExp.ButtonEnabled = true;
            this.txtOrigPartExp.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.txtOrigPartExp.ButtonTooltip = "";
            this.txtOrigPartExp.ButtonVisible = true;
            this.txtOrigPartExp.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtOrigPartExp.Location = new System.Drawing.Point(200, 110);
            this.txtOrigPartExp.Name = "txtOrigPartExp";
            this.txtOrigPartExp.Size = new System.Drawing.Size(169, 20);
            this.txtOrigPartExp.TabIndex = 143;
            this.txtOrigPartExp.Tag = "MX";
            this.txtOrigPartExp.UseImageTooltip = false;
            // 
            // lblOrigPartName
            // 
            this.lblOrigPartName.AutoSize = true;
            this.lblOrigPartName.Location = new System.Drawing.Point(14, 112);
            this.lblOrigPartName.Name = "lblOrigPartName";
            this.lblOrigPartName.Size = new System.Drawing.Size(35, 13);
            this.lblOrigPartName.TabIndex = 142;
            this.lblOrigPartName.Text = "Name";
            // 
            // tabPageOptions
            // 
            this.tabPageOptions.Controls.Add(this.chkAdjustable);
            this.tabPageOptions.Controls.Add(this.chkRollback);
            this.tabPageOptions.Controls.Add(this.chkReposition);
            this.tabPageOptions.ImageKey = "OPTIONS";
            this.tabPageOptions.Location = new System.Drawing.Point(4, 23);
            this.tabPageOptions.Name = "tabPageOptions";
            this.tabPageOptions.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageOptions.Size = new System.Drawing.Size(404, 240);
            this.tabPageOptions.TabIndex = 1;
            this.tabPageOptions.Text = "Advanced Options";
            this.tabPageOptions.UseVisualStyleBackColor = true;
            // 
            // chkAdjustable
            // 
            this.chkAdjustable.AutoSize = true;
            this.chkAdjustable.Location = new System.Drawing.Point(21, 76);
            this.chkAdjustable.Name = "chkAdjustable";
            this.chkAdjustable.Size = new System.Drawing.Size(131, 17);
            this.chkAdjustable.TabIndex = 3;
            this.chkAdjustable.Text = "Add part as adjustable";
            this.chkAdjustable.UseVisualStyleBackColor = true;
            // 
            // chkRollback
            // 
            this.chkRollback.AutoSize = true;
            this.chkRollback.Location = new System.Drawing.Point(21, 54);
            this.chkRollback.Name = "chkRollback";
            this.chkRollback.Size = new System.Drawing.Size(192, 17);
            this.chkRollback.TabIndex = 2;
            this.chkRollback.Text = "Rollback added part on mate errors";
            this.chkRollback.UseVisualStyleBackColor = true;
            // 
            // chkReposition
            // 
            this.chkReposition.AutoSize = true;
            this.chkReposition.Location = new System.Drawing.Point(21, 31);
            this.chkReposition.Name = "chkReposition";
            this.chkReposition.Size = new System.Drawing.Size(187, 17);
            this.chkReposition.TabIndex = 1;
            this.chkReposition.Text = "Move existing part to new location";
            this.chkReposition.UseVisualStyleBackColor = true;
            // 
            // imageList1
            // 
            for (int i = 0; i < 3; i++) this.imageList1.Images.Add((System.Drawing.Image)resources.GetObject("imageList1.Placeholder"));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "POSITION");
            this.imageList1.Images.SetKeyName(1, "CSYS");
            this.imageList1.Images.SetKeyName(2, "OPTIONS");
            // 
            // txtRefModel
            // 
            this.txtRefModel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtRefModel.BackColor = System.Drawing.SystemColors.Window;
            this.txtRefModel.ButtonEnabled = true;
            this.txtRefModel.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.txtRefModel.ButtonTooltip = "";
            this.txtRefModel.ButtonVisible = true;
            this.txtRefModel.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtRefModel.Location = new System.Drawing.Point(94, 31);
            this.txtRefModel.Name = "txtRefModel";
            this.txtRefModel.Size = new System.Drawing.Size(323, 20);
            this.txtRefModel.TabIndex = 143;
            this.txtRefModel.Tag = "MX";
            this.txtRefModel.UseImageTooltip = false;
            // 
            // lblAppliedTo
            // 
            this.lblAppliedTo.Location = new System.Drawing.Point(0, 35);
            this.lblAppliedTo.Name = "lblAppliedTo";
            this.lblAppliedTo.Size = new System.Drawing.Size(89, 13);
            this.lblAppliedTo.TabIndex = 142;
            this.lblAppliedTo.Text = "Placement Part";
            this.lblAppliedTo.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // lblActionName
            // 
            this.lblActionName.Location = new System.Drawing.Point(0, 9);
            this.lblActionName.Name = "lblActionName";
            this.lblActionName.Size = new System.Drawing.Size(89, 17);
            this.lblActionName.TabIndex = 161;
            this.lblActionName.Text = "Base Assembly";
            this.lblActionName.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // txtAsmName
            // 
            this.txtAsmName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtAsmName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtAsmName.Location = new System.Drawing.Point(94, 6);
            this.txtAsmName.Name = "txtAsmName";
            this.txtAsmName.ReadOnly = true;
            this.txtAsmName.Size = new System.Drawing.Size(323, 20);
            this.txtAsmName.TabIndex = 160;
            // 
            // txtModelNameExp
            // 
            this.txtModelNameExp.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtModelNameExp.BackColor = System.Drawing.SystemColors.Window;
            this.txtModelNameExp.ButtonEnabled = true;
            this.txtModelNameExp.ButtonImage = global::GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.txtModelNameExp.ButtonTooltip = "";
            this.txtModelNameExp.ButtonVisible = true;
            this.txtModelNameExp.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtModelNameExp.Location = new System.Drawing.Point(94, 55);
            this.txtModelNameExp.Name = "txtModelNameExp";
            this.txtModelNameExp.Size = new System.Drawing.Size(323, 20);
            this.txtModelNameExp.TabIndex = 163;
            this.txtModelNameExp.Tag = "MX";
            this.txtModelNameExp.UseImageTooltip = false;
            // 
            // lblTargetName
            // 
            this.lblTargetName.Location = new System.Drawing.Point(0, 58);
            this.lblTargetName.Name = "lblTargetName";
            this.lblTargetName.Size = new System.Drawing.Size(89, 13);
            this.lblTargetName.TabIndex = 162;
            this.lblTargetName.Text = "Unique Name";
            this.lblTargetName.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // FormPlacePart
            // 
            this.AcceptButton = this.btnOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(430, 388);
            this.Controls.Add(this.txtModelNameExp);
            this.Controls.Add(this.lblTargetName);
            this.Controls.Add(this.lblActionName);
            this.Controls.Add(this.txtAsmName);
            this.Controls.Add(this.txtRefModel);
            this.Controls.Add(this.lblAppliedTo);
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.panel1);
            this.HelpButton = true;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(198, 196);
            this.Name = "FormPlacePart";
            this.ShowInTaskbar = false;
            this.Text = "Place Part Settings";
            this.HelpButtonClicked += new System.ComponentModel.CancelEventHandler(this.FormPlacePart_HelpButtonClicked);
            this.panel1.ResumeLayout(false);
            this.tabControl1.ResumeLayout(false);
            this.tabPagePosition.ResumeLayout(false);
            this.tabPagePosition.PerformLayout();
            this.tabPageMate.ResumeLayout(false);
            this.tabPageMate.PerformLayout();
            this.tabPageOptions.ResumeLayout(false);
            this.tabPageOptions.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPagePosition;
        private System.Windows.Forms.Label lblMatrix;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxMatrix;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxAngZ;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxAngY;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxAngX;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxOrigZ;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxOrigY;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton tbfxOrigX;
        private System.Windows.Forms.RadioButton optAbsolute;
        private System.Windows.Forms.RadioButton optMatrix;
        private System.Windows.Forms.Label lblAngZ;
        private System.Windows.Forms.Label lblAngY;
        private System.Windows.Forms.Label lblAngX;
        private System.Windows.Forms.Label lblOrigZ;
        private System.Windows.Forms.Label lblOrigY;
        private System.Windows.Forms.Label lblOrigX;
        private System.Windows.Forms.TabPage tabPageMate;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton txtOrigPartExp;
        private System.Windows.Forms.Label lblOrigPartName;
        private System.Windows.Forms.TabPage tabPageOptions;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton txtOrigCSys;
        private System.Windows.Forms.Label lblOrigPartCsys;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton txtRefModel;
        private System.Windows.Forms.Label lblAppliedTo;
        private System.Windows.Forms.Label lblActionName;
        private System.Windows.Forms.TextBox txtAsmName;
        private System.Windows.Forms.ImageList imageList1;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton txtModelCSys;
        private System.Windows.Forms.Label lblTargetPartCSys;
        private System.Windows.Forms.Label lblPlacementPart;
        private System.Windows.Forms.Label lblTargetPart;
        private System.Windows.Forms.CheckBox chkReposition;
        private GardeFen.DesignConfigAddin.Controls.TextBoxWithButton txtModelNameExp;
        private System.Windows.Forms.Label lblTargetName;
        private System.Windows.Forms.CheckBox chkCSysMate;
        private GardeFen.DesignConfigAddin.Controls.ComboBoxClean cbOrigPartRef;
        private System.Windows.Forms.Button btModelCSys;
        private System.Windows.Forms.Button btOrigCSys;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.CheckBox chkRollback;
        private System.Windows.Forms.CheckBox chkAdjustable;
    }
}

namespace GardeFen.DesignConfigAddin.Forms
{
    partial class FormDatabaseWizard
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormDatabaseWizard));
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.tbQuery = new System.Windows.Forms.TextBox();
            this.listViewFields = new System.Windows.Forms.ListView();
            this.colHeaderField = new System.Windows.Forms.ColumnHeader();
            this.colHeaderType = new System.Windows.Forms.ColumnHeader();
            this.colHeaderRole = new System.Windows.Forms.ColumnHeader();
            this.colHeaderDesc = new System.Windows.Forms.ColumnHeader();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemValue = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemLabel = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemImage = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemVisib = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemTags = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItemUnsel = new System.Windows.Forms.ToolStripMenuItem();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.lblQuery = new System.Windows.Forms.Label();
            this.lblValues = new System.Windows.Forms.Label();
            this.lblTable = new System.Windows.Forms.Label();
            this.cbTables = new System.Windows.Forms.ComboBox();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnCancel);
            this.panel1.Controls.Add(this.btnOk);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(10, 406);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(386, 34);
            this.panel1.TabIndex = 1;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(298, 8);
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
            this.btnOk.Location = new System.Drawing.Point(219, 8);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.TabIndex = 2;
            this.btnOk.Text = "&OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.BtnOk_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.tbQuery);
            this.panel2.Controls.Add(this.listViewFields);
            this.panel2.Controls.Add(this.lblQuery);
            this.panel2.Controls.Add(this.lblValues);
            this.panel2.Controls.Add(this.lblTable);
            this.panel2.Controls.Add(this.cbTables);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(10, 10);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(386, 396);
            this.panel2.TabIndex = 2;
            // 
            // tbQuery
            // 
            this.tbQuery.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.tbQuery.Location = new System.Drawing.Point(0, 327);
            this.tbQuery.Multiline = true;
            this.tbQuery.Name = "tbQuery";
            this.tbQuery.Size = new System.Drawing.Size(386, 69);
            this.tbQuery.TabIndex = 6;
            // 
            // listViewFields
            // 
            this.listViewFields.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.listViewFields.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colHeaderField,
            this.colHeaderType,
            this.colHeaderRole,
            this.colHeaderDesc});
            this.listViewFields.ContextMenuStrip = this.contextMenuStrip1;
            this.listViewFields.FullRowSelect = true;
            this.listViewFields.HideSelection = false;
            this.listViewFields.Location = new System.Drawing.Point(0, 71);
            this.listViewFields.MultiSelect = false;
            this.listViewFields.Name = "listViewFields";
            this.listViewFields.Size = new System.Drawing.Size(386, 237);
            this.listViewFields.SmallImageList = this.imageList1;
            this.listViewFields.TabIndex = 5;
            this.listViewFields.UseCompatibleStateImageBehavior = false;
            this.listViewFields.View = System.Windows.Forms.View.Details;
            // 
            // colHeaderField
            // 
            this.colHeaderField.Text = "Field";
            this.colHeaderField.Width = 64;
            // 
            // colHeaderType
            // 
            this.colHeaderType.Text = "Datatype";
            this.colHeaderType.Width = 72;
            // 
            // colHeaderRole
            // 
            this.colHeaderRole.Text = "Role";
            this.colHeaderRole.Width = 69;
            // 
            // colHeaderDesc
            // 
            this.colHeaderDesc.Text = "Description";
            this.colHeaderDesc.Width = 163;
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.ImageScalingSize = new System.Drawing.Size(24, 24);
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemValue,
            this.toolStripMenuItemLabel,
            this.toolStripMenuItemImage,
            this.toolStripMenuItemVisib,
            this.toolStripMenuItemTags,
            this.toolStripMenuItem1,
            this.toolStripMenuItemUnsel});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(162, 142);
            this.contextMenuStrip1.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip1_Opening);
            // 
            // toolStripMenuItemValue
            // 
            this.toolStripMenuItemValue.Name = "toolStripMenuItemValue";
            this.toolStripMenuItemValue.Size = new System.Drawing.Size(161, 22);
            this.toolStripMenuItemValue.Text = "Bind as VALUE";
            this.toolStripMenuItemValue.Click += new System.EventHandler(this.toolStripMenuItemValue_Click);
            // 
            // toolStripMenuItemLabel
            // 
            this.toolStripMenuItemLabel.Name = "toolStripMenuItemLabel";
            this.toolStripMenuItemLabel.Size = new System.Drawing.Size(161, 22);
            this.toolStripMenuItemLabel.Text = "Bind as LABEL";
            this.toolStripMenuItemLabel.Click += new System.EventHandler(this.toolStripMenuItemLabel_Click);
            // 
            // toolStripMenuItemImage
            // 
            this.toolStripMenuItemImage.Name = "toolStripMenuItemImage";
            this.toolStripMenuItemImage.Size = new System.Drawing.Size(161, 22);
            this.toolStripMenuItemImage.Text = "Bind as IMAGE";
            this.toolStripMenuItemImage.Click += new System.EventHandler(this.toolStripMenuItemImage_Click);
            // 
            // toolStripMenuItemVisib
            // 
            this.toolStripMenuItemVisib.Name = "toolStripMenuItemVisib";
            this.toolStripMenuItemVisib.Size = new System.Drawing.Size(161, 22);
            this.toolStripMenuItemVisib.Text = "Bind as VISIBLE";
            this.toolStripMenuItemVisib.Click += new System.EventHandler(this.toolStripMenuItemVisible_Click);
            // 
            // toolStripMenuItemTags
            // 
            this.toolStripMenuItemTags.Name = "toolStripMenuItemTags";
            this.toolStripMenuItemTags.Size = new System.Drawing.Size(161, 22);
            this.toolStripMenuItemTags.Text = "Bind as TAGS";
            this.toolStripMenuItemTags.Click += new System.EventHandler(this.toolStripMenuItemTags_Click);
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(158, 6);
            // 
            // toolStripMenuItemUnsel
            // 
            this.toolStripMenuItemUnsel.Name = "toolStripMenuItemUnsel";
            this.toolStripMenuItemUnsel.Size = new System.Drawing.Size(161, 22);
            this.toolStripMenuItemUnsel.Text = "Remove binding";
            this.toolStripMenuItemUnsel.Click += new System.EventHandler(this.toolStripMenuItemUnselect_Click);
            // 
            // imageList1
            // 
            for (int i = 0; i < 2; i++) this.imageList1.Images.Add((System.Drawing.Image)resources.GetObject("imageList1.Placeholder"));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "FIELD");
            this.imageList1.Images.SetKeyName(1, "PRIMARYKEY");
            // 
            // lblQuery
            // 
            this.lblQuery.AutoSize = true;
            this.lblQuery.Location = new System.Drawing.Point(3, 310);
            this.lblQuery.Name = "lblQuery";
            this.lblQuery.Size = new System.Drawing.Size(75, 13);
            this.lblQuery.TabIndex = 4;
            this.lblQuery.Text = "Query preview";
            // 
            // lblValues
            // 
            this.lblValues.AutoSize = true;
            this.lblValues.Location = new System.Drawing.Point(3, 54);
            this.lblValues.Name = "lblValues";
            this.lblValues.Size = new System.Drawing.Size(240, 13);
            this.lblValues.TabIndex = 3;
            this.lblValues.Text = "Specify value, prompt, image, visibility, tags fileds ";
            // 
            // lblTable
            // 
            this.lblTable.AutoSize = true;
            this.lblTable.Location = new System.Drawing.Point(3, 2);
            this.lblTable.Name = "lblTable";
            this.lblTable.Size = new System.Drawing.Size(72, 13);
            this.lblTable.TabIndex = 1;
            this.lblTable.Text = "Select a table";
            // 
            // cbTables
            // 
            this.cbTables.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cbTables.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbTables.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.cbTables.FormattingEnabled = true;
            this.cbTables.Location = new System.Drawing.Point(0, 19);
            this.cbTables.Name = "cbTables";
            this.cbTables.Size = new System.Drawing.Size(386, 21);
            this.cbTables.TabIndex = 0;
            this.cbTables.SelectedIndexChanged += new System.EventHandler(this.cbTables_SelectedIndexChanged);
            // 
            // FormDatabaseWizard
            // 
            this.AcceptButton = this.btnOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(406, 450);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.HelpButton = true;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormDatabaseWizard";
            this.Padding = new System.Windows.Forms.Padding(10);
            this.ShowInTaskbar = false;
            this.Text = "Database Values Query Wizard";
            this.HelpButtonClicked += new System.ComponentModel.CancelEventHandler(this.FormDatabaseWizard_HelpButtonClicked);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TextBox tbQuery;
        private System.Windows.Forms.ListView listViewFields;
        private System.Windows.Forms.ColumnHeader colHeaderField;
        private System.Windows.Forms.ColumnHeader colHeaderType;
        private System.Windows.Forms.ColumnHeader colHeaderRole;
        private System.Windows.Forms.Label lblQuery;
        private System.Windows.Forms.Label lblValues;
        private System.Windows.Forms.Label lblTable;
        private System.Windows.Forms.ComboBox cbTables;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.ColumnHeader colHeaderDesc;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemValue;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemLabel;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemImage;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemVisib;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemTags;
        private System.Windows.Forms.ToolStripSeparator toolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemUnsel;
    }
}

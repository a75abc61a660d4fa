namespace GardeFen.DesignConfigAddin.Forms
{
	partial class FormValuePicker
	{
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

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormValuePicker));
			this.listViewValues = new BrightIdeasSoftware.ObjectListView();
			this.olvColumn1 = new BrightIdeasSoftware.OLVColumn();
			this.panelOkCancel = new System.Windows.Forms.Panel();
			this.checkBoxOption = new System.Windows.Forms.CheckBox();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOk = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.listViewValues)).BeginInit();
			this.panelOkCancel.SuspendLayout();
			this.SuspendLayout();
			// 
			// listViewValues
			// 
			this.listViewValues.AllColumns.Add(this.olvColumn1);
			this.listViewValues.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.listViewValues.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
			this.olvColumn1});
			this.listViewValues.Cursor = System.Windows.Forms.Cursors.Default;
			this.listViewValues.Dock = System.Windows.Forms.DockStyle.Fill;
			this.listViewValues.FullRowSelect = true;
			this.listViewValues.HideSelection = false;
			this.listViewValues.Location = new System.Drawing.Point(2, 2);
			this.listViewValues.Margin = new System.Windows.Forms.Padding(0);
			this.listViewValues.MultiSelect = false;
			this.listViewValues.Name = "listViewValues";
			this.listViewValues.ShowGroups = false;
			this.listViewValues.Size = new System.Drawing.Size(375, 192);
			this.listViewValues.TabIndex = 0;
			this.listViewValues.UseCompatibleStateImageBehavior = false;
			this.listViewValues.UseHotItem = true;
			this.listViewValues.View = System.Windows.Forms.View.Details;
			this.listViewValues.MouseUp += new System.Windows.Forms.MouseEventHandler(this.listViewValues_MouseUp);
			// 
			// olvColumn1
			// 
			this.olvColumn1.FillsFreeSpace = true;
			this.olvColumn1.IsEditable = false;
			this.olvColumn1.Text = "Select value...";
			// 
			// panelOkCancel
			// 
			this.panelOkCancel.Controls.Add(this.checkBoxOption);
			this.panelOkCancel.Controls.Add(this.btnCancel);
			this.panelOkCancel.Controls.Add(this.btnOk);
			this.panelOkCancel.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelOkCancel.Location = new System.Drawing.Point(2, 194);
			this.panelOkCancel.Name = "panelOkCancel";
			this.panelOkCancel.Size = new System.Drawing.Size(375, 34);
			this.panelOkCancel.TabIndex = 2;
			// 
			// checkBoxOption
			// 
			this.checkBoxOption.AutoSize = true;
			this.checkBoxOption.Location = new System.Drawing.Point(8, 9);
			this.checkBoxOption.Name = "checkBoxOption";
			this.checkBoxOption.Size = new System.Drawing.Size(63, 17);
			this.checkBoxOption.TabIndex = 4;
			this.checkBoxOption.Text = "[Option]";
			this.checkBoxOption.UseVisualStyleBackColor = true;
			this.checkBoxOption.Visible = false;
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnCancel.Location = new System.Drawing.Point(288, 8);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(75, 23);
			this.btnCancel.TabIndex = 3;
			this.btnCancel.Text = "&Cancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnOk
			// 
			this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnOk.Location = new System.Drawing.Point(208, 8);
			this.btnOk.Name = "btnOk";
			this.btnOk.Size = new System.Drawing.Size(75, 23);
			this.btnOk.TabIndex = 2;
			this.btnOk.Text = "&OK";
			this.btnOk.UseVisualStyleBackColor = true;
			this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
			// 
			// FormValuePicker
			// 
			this.AcceptButton = this.btnOk;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(379, 230);
			this.Controls.Add(this.listViewValues);
			this.Controls.Add(this.panelOkCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(200, 200);
			this.Name = "FormValuePicker";
			this.Padding = new System.Windows.Forms.Padding(2, 2, 2, 2);
			this.ShowInTaskbar = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Text = "----";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormValuePicker_FormClosing);
			this.Load += new System.EventHandler(this.FormValuePicker_Load);
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormValuePicker_KeyDown);
			this.Leave += new System.EventHandler(this.FormValuePicker_Leave);
			((System.ComponentModel.ISupportInitialize)(this.listViewValues)).EndInit();
			this.panelOkCancel.ResumeLayout(false);
			this.panelOkCancel.PerformLayout();
			this.ResumeLayout(false);

		}

		#endregion

		private BrightIdeasSoftware.ObjectListView listViewValues;
		private BrightIdeasSoftware.OLVColumn olvColumn1;
		private System.Windows.Forms.Panel panelOkCancel;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOk;
		private System.Windows.Forms.CheckBox checkBoxOption;
	}
}

namespace GardeFen.ExpressEngine.Forms
{
    partial class frmEditExpression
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmEditExpression));
            this.btnCancelHidden = new System.Windows.Forms.Button();
            this.ucExpressionEditor1 = new GardeFen.ExpressionLanguage.ELUserInterface.ucExpressionEditor();
            this.SuspendLayout();
            // 
            // btnCancelHidden
            // 
            this.btnCancelHidden.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancelHidden.Location = new System.Drawing.Point(777, -23);
            this.btnCancelHidden.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            this.btnCancelHidden.Name = "btnCancelHidden";
            this.btnCancelHidden.Size = new System.Drawing.Size(15, 15);
            this.btnCancelHidden.TabIndex = 1;
            this.btnCancelHidden.UseVisualStyleBackColor = true;
            this.btnCancelHidden.Click += new System.EventHandler(this.btnCancelHidden_Click);
            // 
            // ucExpressionEditor1
            // 
            this.ucExpressionEditor1.BackColor = System.Drawing.SystemColors.Control;
            this.ucExpressionEditor1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ucExpressionEditor1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ucExpressionEditor1.Location = new System.Drawing.Point(0, 0);
            this.ucExpressionEditor1.Margin = new System.Windows.Forms.Padding(6, 8, 6, 8);
            this.ucExpressionEditor1.Name = "ucExpressionEditor1";
            this.ucExpressionEditor1.Size = new System.Drawing.Size(848, 474);
            this.ucExpressionEditor1.TabIndex = 0;
            this.ucExpressionEditor1.TopPanelHeight = 215;
            this.ucExpressionEditor1.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.ucExpressionEditor1_HelpRequested);
            // 
            // frmEditExpression
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.CancelButton = this.btnCancelHidden;
            this.ClientSize = new System.Drawing.Size(848, 474);
            this.Controls.Add(this.ucExpressionEditor1);
            this.Controls.Add(this.btnCancelHidden);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.HelpButton = true;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(200, 200);
            this.Name = "frmEditExpression";
            this.Text = "Expression Editor";
            this.Load += new System.EventHandler(this.frmEditExpression_Load);
            this.ResumeLayout(false);
        }

        private GardeFen.ExpressionLanguage.ELUserInterface.ucExpressionEditor ucExpressionEditor1;
        private System.Windows.Forms.Button btnCancelHidden;
    }
}

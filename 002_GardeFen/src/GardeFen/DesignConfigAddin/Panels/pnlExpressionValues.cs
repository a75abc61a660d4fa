/*
 * Edits the expression that binds an input field's values. SetData copies the field's
 * ExpressionValues into the text box, and GetData writes the text back. The text box button opens
 * the host's expression editor. Import evaluates the text through the host's compiler runtime and
 * raises ImportValuesRequest with the resulting table. Initialize must run before any button is
 * clicked, because it sets Main.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Panels.Values;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Panels
{
    public partial class pnlExpressionValues : UserControl
    {
        public event EventHandler<ImportValuesEventArgs> ImportValuesRequest;
        protected virtual void OnImportValuesRequest(ImportValuesEventArgs e)
        {
            // Copying the delegate first means a handler removed on another thread between the
            // check and the call cannot cause a null invocation.
            EventHandler<ImportValuesEventArgs> handler = ImportValuesRequest;
            if (handler != null)
                handler(this, e);
        }

        public event EventHandler<EventArgs> HelpButtonClick;
        protected virtual void OnHelpButtonClick(EventArgs e)
        {
            EventHandler<EventArgs> handler = HelpButtonClick;
            if (handler != null)
                handler(this, e);
        }

        public pnlExpressionValues()
        {
            InitializeComponent();
        }

        public void Initialize(MyEdgeBarControl Main)
        {
            this.Main = Main;
            // Localized strings replace the designer's default English texts.
            Translate();
        }

        private void Translate()
        {
            labelHelp.Text = LanguageManager.LNG("pnlExpressionValues_labelHelp", "Select an expression for bound values");
            lblExpression.Text = CommonStrings.Expression;
            btnExpImport.Text = LanguageManager.LNG("pnlExternalValues_btnValuesImport", "Import Values");
        }

        public void SetData(InputField field)
        {
            // A null field clears the box so the previous field's expression does not linger.
            if (field == null)
            {
                tbExpression.Text = "";
                return;
            }
            tbExpression.Text = field.ExpressionValues;
        }

        public void GetData(InputField field)
        {
            // Unlike SetData, there is no null check here, so field must not be null.
            field.ExpressionValues = tbExpression.Text; 
        }

        private void tbExpression_ButtonClick(object sender, EventArgs e)
        {
            Main.EditExpression((Control)sender, null, "InputType", "Master Data");
        }

        private void btnHelp_Click(object sender, EventArgs e)
        {
            OnHelpButtonClick(new EventArgs());
        }

        private void btnExpImport_Click(object sender, EventArgs e)
        {
            try
            {
                string errorMsg;
                // The text is evaluated with a "list" result requested, and a non-empty error
                // message takes precedence over whatever value comes back.
                FMValue values = Main.Compiler.Runtime.EvalExpression(tbExpression.Text, "list", out errorMsg);
                if (!string.IsNullOrEmpty(errorMsg))
                {
                    UIUtil.ShowWarningDialog(Main, errorMsg);
                    return;
                }
                // A null result with no error imports nothing and shows no message.
                if (values == null)
                    return;
                // The list is converted to a string table and passed to subscribers; this panel
                // does not keep it.
                OnImportValuesRequest(new ImportValuesEventArgs(values.List.ToStringTable(), false));
            }
            catch (Exception ex)
            {
                // Exceptions from evaluation, conversion or subscriber handlers are shown in a
                // dialog instead of propagating to the click.
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        public TextBox GetExpressionControl()
        {
            // This exposes the plain TextBox inside the composite control.
            return tbExpression.TextBox;
        }


        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.lblExpression = new Label();
            this.labelHelp = new Label();
            this.btnHelp = new Label();
            this.tbExpression = new TextBoxWithButton();
            this.btnExpImport = new Button();
            this.SuspendLayout();
            // 
            // lblExpression
            // 
            this.lblExpression.Location = new System.Drawing.Point(-4, 31);
            this.lblExpression.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblExpression.Name = "lblExpression";
            this.lblExpression.Size = new System.Drawing.Size(88, 23);
            this.lblExpression.TabIndex = 100;
            this.lblExpression.Text = "Expression";
            this.lblExpression.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // labelHelp
            // 
            this.labelHelp.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelHelp.Location = new System.Drawing.Point(0, 0);
            this.labelHelp.Margin = new System.Windows.Forms.Padding(0);
            this.labelHelp.Name = "labelHelp";
            this.labelHelp.Padding = new System.Windows.Forms.Padding(5, 5, 27, 5);
            this.labelHelp.Size = new System.Drawing.Size(364, 30);
            this.labelHelp.TabIndex = 103;
            this.labelHelp.Text = "Select an expression for bound values";
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnHelp.BackColor = Color.Transparent;
            this.btnHelp.Cursor = Cursors.Help;
            this.btnHelp.FlatStyle = FlatStyle.Flat;
            this.btnHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
            this.btnHelp.Location = new System.Drawing.Point(333, 2);
            this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(29, 27);
            this.btnHelp.TabIndex = 102;
            this.btnHelp.Click += new EventHandler(this.btnHelp_Click);
            // 
            // tbExpression
            // 
            this.tbExpression.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.tbExpression.ButtonEnabled = true;
            this.tbExpression.ButtonImage = GardeFen.DesignConfigAddin.Properties.Resources.formula_16;
            this.tbExpression.ButtonTooltip = "";
            this.tbExpression.ButtonVisible = true;
            this.tbExpression.Location = new System.Drawing.Point(8, 58);
            this.tbExpression.Margin = new System.Windows.Forms.Padding(4);
            this.tbExpression.Multiline = true;
            this.tbExpression.Name = "tbExpression";
            this.tbExpression.Size = new System.Drawing.Size(348, 86);
            this.tbExpression.TabIndex = 104;
            this.tbExpression.UseImageTooltip = false;
            this.tbExpression.ButtonClick += new EventHandler<EventArgs>(this.tbExpression_ButtonClick);
            // 
            // btnExpImport
            // 
            this.btnExpImport.BackColor = SystemColors.Control;
            this.btnExpImport.FlatAppearance.BorderSize = 0;
            this.btnExpImport.FlatStyle = FlatStyle.Flat;
            this.btnExpImport.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.ImportValues;
            this.btnExpImport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnExpImport.Location = new System.Drawing.Point(8, 166);
            this.btnExpImport.Margin = new System.Windows.Forms.Padding(4);
            this.btnExpImport.Name = "btnExpImport";
            this.btnExpImport.Size = new System.Drawing.Size(133, 28);
            this.btnExpImport.TabIndex = 121;
            this.btnExpImport.Text = "Import Values";
            this.btnExpImport.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnExpImport.UseVisualStyleBackColor = false;
            this.btnExpImport.Click += new EventHandler(this.btnExpImport_Click);
            // 
            // pnlExpressionValues
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = SystemColors.Window;
            this.Controls.Add(this.btnExpImport);
            this.Controls.Add(this.tbExpression);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.labelHelp);
            this.Controls.Add(this.lblExpression);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "pnlExpressionValues";
            this.Size = new System.Drawing.Size(364, 254);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        /// <summary>
        /// A Label with a help cursor and image serves as the clickable help icon.
        /// </summary>
        private Label btnHelp;
        private Label lblExpression;
        private Label labelHelp;
        private TextBoxWithButton tbExpression;
        private Button btnExpImport;
    }
}

/*
 * Modal dialog around an expression editor control. EditExpression sets up the editor, shows the
 * form, and returns the edited text when the result is OK. The editor's ResultEvent or the hidden
 * cancel button sets DialogResult and closes the form, which ends ShowDialog. The splitter
 * position is carried between calls in SplitterPos, and help requests from the editor are raised
 * again as HelpButtonClick.
 */
using GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate;
using GardeFen.Configurator.RDBusinessLogic;
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.ExpressionLanguage.ELRDBasicFunctions;
using GardeFen.ExpressionLanguage.ELLogic;
using GardeFen.ExpressionLanguage.ELUserInterface;
using System;
using System.Drawing;
using System.Windows.Forms;
using BF = GardeFen.ExpressionLanguage.ELRDBasicFunctions.RDBasicFunctions;

namespace GardeFen.ExpressEngine.Forms
{
    public partial class frmEditExpression : Form
    {
        /// <summary>
        /// Zero means no saved position, so the editor keeps its own splitter default.
        /// </summary>
        public int SplitterPos = 0;

        public event EventHandler<EventArgs> HelpButtonClick;
        protected virtual void OnHelpButtonClick(EventArgs e)
        {
            // The handler is copied to a local first, so an unsubscribe between the null check and
            // the call cannot cause a null invocation.
            EventHandler<EventArgs> handler = HelpButtonClick;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        public frmEditExpression()
        {
            InitializeComponent();

            ucExpressionEditor1.ResultEvent += UcExpressionEditor1_ResultEvent;
        }

        /// <summary>
        /// Results other than OK or CANCEL still close the form, but leave DialogResult as it was.
        /// </summary>
        private void UcExpressionEditor1_ResultEvent(object sender, ucExpressionEditor.ResultEventArgs e)
        {
            switch (e.Result)
            {
                case ucExpressionEditor.ResultEventArgs.E_RESULT.OK:
                    DialogResult = DialogResult.OK;
                    break;
                case ucExpressionEditor.ResultEventArgs.E_RESULT.CANCEL:
                    DialogResult = DialogResult.Cancel;
                    break;
                default:
                    break;
            }
            Close();
        }

        public DialogResult EditExpression(IWin32Window owner,FMSemanticEnv SemEnv, E_EXP_TYPE ExpMode, int tierLevel, string inExp, out string outExp)
        {
            // Set before the dialog is shown, so a cancelled or closed dialog hands back the input
            // unchanged.
            outExp = inExp;

            EditorContext editCtxt = new EditorContext(SemEnv, true, ExpMode, "Label", "Desc");
            ucExpressionEditor1.Init(editCtxt, tierLevel, true, inExp);

            if (SplitterPos > 0)
            {
                ucExpressionEditor1.Splitter1.SplitPosition = SplitterPos;
            }

            DialogResult res = this.ShowDialog(owner);

            if (res == DialogResult.OK)
                outExp = ucExpressionEditor1.Text;

            // Saved whatever the result, so the next call reopens with the same split.
            SplitterPos = ucExpressionEditor1.Splitter1.SplitPosition;

            return res;
        }

        /// <summary>
        /// This button sits outside the visible client area. As the form's CancelButton, it turns
        /// Escape into Cancel.
        /// </summary>
        private void btnCancelHidden_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void frmEditExpression_Load(object sender, EventArgs e)
        {
            SizeF dpiSize = GraphicUtil.GetDPISize(this);
            // Scaling happens only above 120 DPI. At 144 DPI the factor is 144/96 = 1.5 in each
            // direction. The layout is scaled, then the form's own size is restored, so the child
            // controls grow while the window keeps its size.
            if (dpiSize.Width > 120)
            {
                SizeF scale = new SizeF(dpiSize.Width / 96, dpiSize.Height / 96);
                Font = new Font(SystemFonts.DefaultFont.FontFamily, 6, FontStyle.Regular);
                Size cursize = Size;
                this.Scale(scale);
                Size = cursize;
            }
        }

        private void ucExpressionEditor1_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            OnHelpButtonClick(new EventArgs());
        }
    }
}

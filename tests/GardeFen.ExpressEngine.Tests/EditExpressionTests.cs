/*
 * Opens frmEditExpression through EditExpression with a semantic environment that declares one
 * integer variable Count. Once the form is shown, the test types into its editor and clicks OK or
 * Cancel, then checks the dialog result and the expression that comes back.
 */
using System.Linq;
using System.Windows.Forms;
using GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate;
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.ExpressEngine.Forms;
using GardeFen.ExpressionLanguage.ELUserInterface;
using Xunit;

namespace GardeFen.ExpressEngine.Tests
{
    /// <summary>
    /// frmEditExpression.EditExpression as a caller uses it: the dialog opens on the expression,
    /// the user edits it and ends with OK or Cancel in the editor.
    /// </summary>
    public class EditExpressionTests
    {
        private static DialogResult Edit(string inExp, string typed, string button, out string outExp)
        {
            var semEnv = new FMSemanticEnv();
            semEnv.AddVar(new FMVar("Count", "integer"));
            using (var form = new frmEditExpression())
            {
                // BeginInvoke posts the edit, so it runs from the dialog's message loop after
                // Shown has returned.
                form.Shown += (s, e) => form.BeginInvoke(new MethodInvoker(() =>
                {
                    var editor = form.Controls.OfType<ucExpressionEditor>().Single();
                    // The editor must open on the expression passed in.
                    Assert.Equal(inExp, editor.Text);
                    editor.Text = typed;
                    ((Button)editor.Controls.Find(button, true).Single()).PerformClick();
                }));
                // Blocks until the clicked button closes the dialog.
                return form.EditExpression(null, semEnv, E_EXP_TYPE.EXP_EXPRESSION, 1, inExp, out outExp);
            }
        }

        [Fact]
        public void OkGivesTheEditedTextAndCancelTheTextUnchanged()
        {
            Assert.Equal(DialogResult.OK, Edit("Count", "Count * 2", "btnOK", out string edited));
            Assert.Equal("Count * 2", edited);

            Assert.Equal(DialogResult.Cancel, Edit("Count", "Count * 3", "btnCancel", out string cancelled));
            Assert.Equal("Count", cancelled);
        }
    }
}

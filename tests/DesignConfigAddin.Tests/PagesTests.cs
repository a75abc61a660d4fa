using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin;
using GardeFen.DesignConfigAddin.WizardPages;
using SolidEdge.Framework.Interop;
using Xunit;

// The edge-bar control is created by the pages' and the add-in's tests: Mono's Windows Forms and its
// GDI+ do not take controls made on several threads at once, so the classes run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DesignConfigAddinTests
{
    /// <summary>
    /// The wizard pages on a host stand-in assembly. The edge-bar page is not displayable without a
    /// licence, so each test creates the edge-bar control for the assembly directly (behind the check).
    /// </summary>
    public class PagesTests : IDisposable
    {
        private readonly SolidEdgeHost.Application app = new SolidEdgeHost.Application();
        private readonly Form host = new Form { Width = 420, Height = 700, ShowInTaskbar = false };
        private readonly MyEdgeBarControl ctl;
        private readonly SolidEdgeDocument asm;
        private readonly string dir = Path.Combine(Path.GetTempPath(), "dc-pages-" + Guid.NewGuid().ToString("N"));

        public PagesTests()
        {
            asm = (SolidEdgeDocument)app.Documents.Add("SolidEdge.AssemblyDocument");
            ((SolidEdgeHost.Variables)asm.Variables).SetSystemValue("Length", 100, (int)UnitTypeConstants.igUnitScalar);
            // The control works on a saved assembly: its folder is the base of the model keys.
            Directory.CreateDirectory(dir);
            asm.SaveAs(Path.Combine(dir, "Frame.asm"));
            ctl = PagesSample.Open(host, asm);
        }

        public void Dispose()
        {
            host.Dispose();
            app.Quit();
            Directory.Delete(dir, true);
        }

        private T Page<T>(string key) where T : class
        {
            T page = PagesSample.Page<T>(ctl, key);
            Assert.Equal(key, ctl.CurrentPageKey);
            return page;
        }

        private static T Field<T>(object owner, string name) => PagesSample.Field<T>(owner, name);

        [Fact]
        public void AnInputAddedOnTheInputsPageLandsInTheDataModel()
        {
            var page = Page<ucPageInputs>("PAGE_INPUTS");
            InputField field = page.AddInput();
            page.tbLabel.Text = "Frame width";
            page.cbDataType.SelectedItem = InputField.EFieldDataType.@double;
            page.OnLeavePage();

            InputField saved = ctl.Data.Inputs.Single();
            Assert.Same(field, saved);
            Assert.Equal("Input_1", saved.Name);
            Assert.Equal("Frame width", saved.Label);
            Assert.Equal(InputField.EFieldDataType.@double, saved.DataType);
        }

        [Fact]
        public void ARuleAddedOnTheRulesPageLandsInTheDataModelAndIsFoundBySearch()
        {
            var page = Page<ucPageRules>("PAGE_RULES");
            RuleItem rule = page.AddRule(RuleItem.ERuleType.expression);
            Field<Control>(page.GetRulePanel(RuleItem.ERuleType.expression), "tbSimpleRuleExp").Text = "Input_1 * 2";
            page.OnBeforeSave();

            Assert.Same(rule, ctl.Data.Rules.Single());
            Assert.Equal("Exp_1", rule.Name);
            var found = page.FindInRules("input_1");
            Assert.Equal(ucPageRules.RuleSearchItemFound.E_RuleSearchTarget.SimpleExp, found.Single().eTarget);
        }

        [Fact]
        public void TheToolbarStepButtonsSwitchPages()
        {
            string[] keys = { "PAGE_ASM", "PAGE_INPUTS", "PAGE_RULES", "PAGE_MODELS", "PAGE_PLAYER" };
            for (int i = keys.Length; i >= 1; i--)
            {
                Field<ToolStripButton>(ctl, "tsbStep" + i).Checked = true;
                System.Windows.Forms.Application.DoEvents();
                Assert.Equal(keys[i - 1], ctl.CurrentPageKey);
            }
        }

        [Fact]
        public void ThePlayersSubmitRunsTheRulesAndChangesTheModel()
        {
            ctl.Data.Inputs.Add(new InputField { Name = "Width", Label = "Width", DataType = InputField.EFieldDataType.@double, InitialValue = "10", Position = 1 });
            // The main assembly is checked in the assembly page's tree (tree mode), as the user does.
            var asmPage = Page<ucPageAssembly>("PAGE_ASM");
            Field<ToolStripButton>(asmPage, "tsbMode").PerformClick();
            var tree = Field<TreeView>(asmPage, "treeViewAsm");
            tree.Nodes.Cast<TreeNode>().Single(n => (string)n.Tag == "$MAINASMKEY$").Checked = true;
            ModelInfo model = ctl.Data.Models.Values.Single();
            model.ModelActions.Add(new ModelAction { ID = "A1", Type = ModelAction.EActionType.variableset, Position = 1, RefEntity = "Length", Expression = "Input.Width * 2" });

            var page = Page<ucPagePlayer>("PAGE_PLAYER");
            var browser = Field<Microsoft.Web.WebView2.WinForms.WebView2>(page, "_browser");
            for (int i = 0; i < 50 && browser.CoreWebView2 == null; i++) { System.Windows.Forms.Application.DoEvents(); Thread.Sleep(100); }
            dynamic form = browser.CoreWebView2.HostObjects["addin"];
            form.addvalue("Width", "60");
            form.submit("CONFIG");
            var length = ((SolidEdgeHost.Variables)asm.Variables).Find("Length");
            for (int i = 0; i < 100 && (length.Value != 120 || ctl.CurrentRunner != null); i++) { System.Windows.Forms.Application.DoEvents(); Thread.Sleep(100); }

            Assert.Equal(120, length.Value, 6);
        }
    }
}

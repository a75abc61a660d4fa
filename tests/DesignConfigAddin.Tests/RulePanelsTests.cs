/*
 * Adds rules of several types on the rules page of a control opened on an empty saved assembly,
 * and checks what each type's panel shows or writes back to its rule. Each test gets its own
 * control. The constructor creates dir before SaveAs, and RunningHost's Dispose removes the form,
 * the application and the folder.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin;
using GardeFen.DesignConfigAddin.WizardPages;
using SolidEdge.Framework.Interop;
using Xunit;

namespace DesignConfigAddinTests
{
    /// <summary>Rules of each type added on the rules page, through the edge-bar control created behind the licence check.</summary>
    public class RulePanelsTests : RunningHost
    {
        /// <summary>
        /// The control opened for this test. Its Data holds the rules that the tests add.
        /// </summary>
        private readonly MyEdgeBarControl ctl;

        public RulePanelsTests()
        {
            Directory.CreateDirectory(dir);
            var asm = (SolidEdgeDocument)app.Documents.Add("SolidEdge.AssemblyDocument");
            asm.SaveAs(Path.Combine(dir, "Frame.asm"));
            ctl = PagesSample.Open(host, asm);
        }

        [Fact]
        public void ATruthTableAddedOnTheRulesPageShowsItsRowsAndTheValueColumnsAdded()
        {
            var page = PagesSample.Page<ucPageRules>(ctl, "PAGE_RULES");

            page.AddRule(RuleItem.ERuleType.truthtable);
            Control panel = page.GetRulePanel(RuleItem.ERuleType.truthtable);
            // A new truth table already has one value column, C1, so one click is expected to add
            // C2.
            Field<ToolStripButton>(panel, "tsbAddColumn").PerformClick();

            var list = Field<ListView>(panel, "listViewConditions");
            Assert.Equal(2, list.Items.Count);
            // Only the columns after the first two are value columns.
            Assert.Equal(new[] { "C1", "C2" }, list.Columns.Cast<ColumnHeader>().Skip(2).Select(c => c.Text));
        }

        [Theory]
        [InlineData(RuleItem.ERuleType.propbinding)]
        [InlineData(RuleItem.ERuleType.varbinding)]
        [InlineData(RuleItem.ERuleType.truthtable)]
        public void ARuleRenamedAndSavedTwiceInOneEditKeepsTheRulesThatUseItPointingAtIt(RuleItem.ERuleType type)
        {
            var page = PagesSample.Page<ucPageRules>(ctl, "PAGE_RULES");
            RuleItem rule = page.AddRule(type);
            // A second rule that refers to the first by its current name, for example "Exp_1 + 1"
            // for an expression rule.
            var user = new RuleItem { Name = "Total", RuleType = RuleItem.ERuleType.expression, SimpleExp = rule.Name + " + 1" };
            ctl.Data.Rules.Add(user);
            var name = Field<TextBox>(page.GetRulePanel(type), "tbRuleName");

            name.Text = "Width";
            // The first save rewrites the reference to "Width + 1". The second save must then find
            // the rule under its new name and give "Depth + 1".
            page.OnBeforeSave();
            name.Text = "Depth";
            page.OnBeforeSave();

            Assert.Equal("Depth + 1", user.SimpleExp);
        }

        [Fact]
        public void ASegmentTypeChosenInItsDropDownOnTheRenameRulePanelIsKept()
        {
            var page = PagesSample.Page<ucPageRules>(ctl, "PAGE_RULES");
            RuleItem rule = page.AddRule(RuleItem.ERuleType.renamerule);
            Control panel = page.GetRulePanel(RuleItem.ERuleType.renamerule);
            Field<ToolStripButton>(panel, "tsbAddRow").PerformClick();
            var list = Field<BrightIdeasSoftware.ObjectListView>(panel, "listViewSegments");

            // Starting an edit on column 0 puts a combo box editor into the list's controls.
            // Single requires exactly one.
            list.StartCellEdit((BrightIdeasSoftware.OLVListItem)list.Items[0], 0);
            ComboBox types = list.Controls.OfType<ComboBox>().Single();
            // Choosing "Text" must reach the rule's condition row without the edit being finished.
            types.SelectedIndex = types.FindStringExact("Text");

            Assert.Equal(ConditionRow.ESegmentType.Text, rule.Conditions.Single().SegmentType);
        }
    }
}

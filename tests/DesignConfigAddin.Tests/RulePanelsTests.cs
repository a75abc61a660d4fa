using System.IO;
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
        private readonly MyEdgeBarControl ctl;

        public RulePanelsTests()
        {
            Directory.CreateDirectory(dir);
            var asm = (SolidEdgeDocument)app.Documents.Add("SolidEdge.AssemblyDocument");
            asm.SaveAs(Path.Combine(dir, "Frame.asm"));
            ctl = PagesSample.Open(host, asm);
        }

        [Fact]
        public void ATruthTableAddedOnTheRulesPageShowsItsInputAndOutputRows()
        {
            var page = PagesSample.Page<ucPageRules>(ctl, "PAGE_RULES");

            page.AddRule(RuleItem.ERuleType.truthtable);

            Assert.Equal(2, Field<ListView>(page.GetRulePanel(RuleItem.ERuleType.truthtable), "listViewConditions").Items.Count);
        }
    }
}

/*
 * Works the models, rules, player and inputs pages of the edge-bar control against Frame.asm
 * holding Plate.par, with a plate ModelInfo added by hand to the control's data. The player test
 * loads the page's embedded web view, submits its form through a host object and pumps Windows
 * messages while it waits, because both the page and the run need the message loop. Page switches
 * go through PagesSample.Page with page keys.
 */
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Application = System.Windows.Forms.Application;
using GardeFen.DesignConfigAddin;
using GardeFen.DesignConfigAddin.WizardPages;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using Xunit;

namespace DesignConfigAddinTests
{
    /// <summary>
    /// An action's entity chosen from its list, a condition table of the rules page as an action's
    /// condition and the inputs page after a page change, on Frame.asm holding Plate.par (cutout Hole1).
    /// </summary>
    public class EntitiesTests : RunningHost
    {
        private readonly MyEdgeBarControl ctl;
        private readonly ModelInfo plate;
        private readonly SolidEdgeHost.PartBase part;

        public EntitiesTests()
        {
            Directory.CreateDirectory(dir);
            var doc = (SolidEdgeDocument)app.Documents.Add("SolidEdge.PartDocument");
            ((SolidEdgeHost.PartBase)doc).ModelList.First.AddFeature("ExtrudedCutout", "Hole1", "Hole1");
            doc.SaveAs(Path.Combine(dir, "Plate.par"));
            doc.Close(false);
            var asm = (SolidEdgeDocument)app.Documents.Add("SolidEdge.AssemblyDocument");
            Occurrence occ = ((AssemblyDocument)asm).Occurrences.AddByFilename(Path.Combine(dir, "Plate.par"));
            asm.SaveAs(Path.Combine(dir, "Frame.asm"));
            // Taken from the occurrence, so checks read the document the assembly holds.
            part = (SolidEdgeHost.PartBase)occ.OccurrenceDocument;
            ctl = PagesSample.Open(host, asm);
            // Added straight into the control's data under the occurrence's reference key.
            plate = new ModelInfo { ID = "M1", Name = "Plate.par:1", File = Path.Combine(dir, "Plate.par"), Refkey = occ.GetBase64RefKey(), Type = ModelInfo.EModelType.part, Selected = true, Position = 1 };
            ctl.Data.Models.Add(plate.Refkey, plate);
        }

        [Fact]
        public void AFeatureChosenInTheSuppressActionsEntityListBecomesItsEntity()
        {
            var page = PagesSample.Page<ucPageModels>(ctl, "PAGE_MODELS");
            // Pressing the entity button shows a combo box over the action list, and the visible
            // one is the editor.
            ModelAction action = page.AddAction(plate, ModelAction.EActionType.featuresuppress);
            page.tsbEntity.PerformClick();
            ComboBox list = page.listViewActions.Controls.OfType<ComboBox>().Single(c => c.Visible);

            // Choosing an item is expected to write it into the action's RefEntity.
            list.SelectedIndex = list.FindStringExact("Hole1");

            Assert.Equal("Hole1", action.RefEntity);
        }

        [Fact]
        public void AConditionTableAddedOnTheRulesPageSuppressesTheFeatureInThePlayer()
        {
            ctl.Data.Inputs.Add(new InputField { Name = "Width", Label = "Width", DataType = InputField.EFieldDataType.@double, InitialValue = "2", Position = 1 });
            ctl.Data.Inputs.Add(new InputField { Name = "Legs", Label = "Legs", DataType = InputField.EFieldDataType.@double, InitialValue = "4", Position = 2 });
            var rules = PagesSample.Page<ucPageRules>(ctl, "PAGE_RULES");
            RuleItem cond = rules.AddRule(RuleItem.ERuleType.condtable);
            var addRow = Field<ToolStripButton>(rules.GetRulePanel(RuleItem.ERuleType.condtable), "tsbAddRow");
            // Two presses give two rows, Conditions[0] and Conditions[1].
            addRow.PerformClick();
            addRow.PerformClick();
            cond.Conditions[0].Expression = "Input.Width > 1.5"; // what the rows' cell editor writes
            cond.Conditions[1].Expression = "Input.Legs >= 4";
            // The action's condition is the rule's name, so the table decides. With Width 2 > 1.5
            // and Legs 4 >= 4, both rows hold.
            plate.ModelActions.Add(new ModelAction { ID = "A1", Type = ModelAction.EActionType.featuresuppress, Position = 1, RefEntity = "Hole1", Expression = cond.Name });

            var player = PagesSample.Page<ucPagePlayer>(ctl, "PAGE_PLAYER");
            var browser = Field<Microsoft.Web.WebView2.WinForms.WebView2>(player, "_browser");
            // The web view is created asynchronously; pumping messages for up to 5 seconds lets it
            // finish.
            for (int i = 0; i < 50 && browser.CoreWebView2 == null; i++) { Application.DoEvents(); Thread.Sleep(100); }
            // The page's host object, reached dynamically.
            dynamic form = browser.CoreWebView2.HostObjects["addin"];
            // Waits until Legs, the second input, appears in the form state.
            for (int i = 0; i < 50 && !form.FormState.ContainsKey("Legs"); i++) { Application.DoEvents(); Thread.Sleep(100); }
            // Submitting with CONFIG starts the run.
            form.submit("CONFIG");
            // Hole1 is the part's only feature.
            var hole = part.ModelList.First.List.Single();
            // Waits up to 10 seconds until the hole is suppressed and no runner is left.
            for (int i = 0; i < 100 && (!hole.Suppress || ctl.CurrentRunner != null); i++) { Application.DoEvents(); Thread.Sleep(100); }

            Assert.True(hole.Suppress);
        }

        [Fact]
        public void AnInputEditedAfterLeavingAndReenteringTheInputsPageKeepsTheEdit()
        {
            var inputs = PagesSample.Page<ucPageInputs>(ctl, "PAGE_INPUTS");
            // The edit comes after leaving and re-entering the page, so the label box must be tied
            // to this field again when the page returns.
            InputField field = inputs.AddInput();
            PagesSample.Page<ucPageRules>(ctl, "PAGE_RULES");
            PagesSample.Page<ucPageInputs>(ctl, "PAGE_INPUTS");

            inputs.tbLabel.Text = "Table width";
            // The label is checked only after the page is left again.
            PagesSample.Page<ucPageRules>(ctl, "PAGE_RULES");

            Assert.Equal("Table width", field.Label);
        }

        /// <summary>
        /// Marker keys for a missing file or a draft must not count as valid reference keys.
        /// </summary>
        [Theory]
        [InlineData("$MISSINGFILEKEY$")]
        [InlineData("$DRAFTFILEKEY$")]
        public void AMissingFileOrDraftMarkerKeyIsNoValidOccurrenceKey(string key) =>
            Assert.False(SolidEdgeUtil.IsBase64RefKeyValid(ctl.KeyContext, key));
    }
}

/*
 * Drives the edge-bar control's wizard pages and commands on a saved Table.asm that holds Leg.par
 * twice, built in the constructor inside the base class's folder. Private controls are reached by
 * name through Field, and buttons are pressed with PerformClick, so the tests run the same
 * handlers a user would. The connection-string test answers a modal dialog from a timer, because
 * the call under test blocks until that dialog closes.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin;
using GardeFen.DesignConfigAddin.WizardPages;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using Xunit;

namespace DesignConfigAddinTests
{
    /// <summary>
    /// Condition tables built in the rules page, Pack and Go of a part placed twice and the connection
    /// string wizard's Read Only and the atomic BOM, through the edge-bar control created behind the licence check.
    /// </summary>
    public class EdgeBarControlTests : RunningHost
    {
        private readonly MyEdgeBarControl ctl;
        private readonly SolidEdgeDocument asm;

        public EdgeBarControlTests()
        {
            Directory.CreateDirectory(dir);
            var part = (SolidEdgeDocument)app.Documents.Add("SolidEdge.PartDocument");
            // The part is saved and closed first, so both placements below load it from disk.
            part.SaveAs(Path.Combine(dir, "Leg.par"));
            part.Close(false);
            // Leg.par is placed twice, giving two occurrences of one file.
            asm = (SolidEdgeDocument)app.Documents.Add("SolidEdge.AssemblyDocument");
            ((AssemblyDocument)asm).Occurrences.AddByFilename(Path.Combine(dir, "Leg.par"));
            ((AssemblyDocument)asm).Occurrences.AddByFilename(Path.Combine(dir, "Leg.par"));
            // The assembly is saved so Pack and Go has files on disk to copy.
            asm.SaveAs(Path.Combine(dir, "Table.asm"));
            ctl = PagesSample.Open(host, asm);
        }

        /// <summary>
        /// Opens the rules page, adds a condition-table rule and presses its Add Row button once,
        /// so the panel holds one row.
        /// </summary>
        private RuleItem AddConditionTable(out ucPageRules page)
        {
            page = PagesSample.Page<ucPageRules>(ctl, "PAGE_RULES");
            RuleItem rule = page.AddRule(RuleItem.ERuleType.condtable);
            Field<ToolStripButton>(page.GetRulePanel(RuleItem.ERuleType.condtable), "tsbAddRow").PerformClick();
            return rule;
        }

        [Fact]
        public void AConditionAddedInTheConditionTablePanelShowsAndIsSavedWithTheRule()
        {
            RuleItem rule = AddConditionTable(out ucPageRules page);

            Assert.Single(Field<ListView>(page.GetRulePanel(RuleItem.ERuleType.condtable), "listViewConditions").Items);
            // The rows reach rule.Conditions in the page's before-save step, which is why the
            // check follows it.
            page.OnBeforeSave();
            Assert.Single(rule.Conditions);
        }

        [Fact]
        public void AConditionTableBuiltInThePanelIsTrueForAMatchingRow()
        {
            ctl.Data.Inputs.Add(new InputField { Name = "Width", Label = "Width", DataType = InputField.EFieldDataType.@double, InitialValue = "10", Position = 1 });
            RuleItem rule = AddConditionTable(out ucPageRules page);
            rule.Conditions.Single().Expression = "Input.Width = 10"; // what the row's cell editor writes
            page.OnBeforeSave();

            // The order matters: compile the model, then set the input values, and only then
            // preview a rule. With Width 10, the row Input.Width = 10 holds.
            Assert.False(ctl.Compiler.CompileDataModelForInput().Failed);
            Assert.False(ctl.Compiler.SetInputValuesAndValidate(new Hashtable { ["Width"] = 10.0 }, out _).Failed);
            // The preview returns the value as text, compared without regard to case.
            Assert.Equal("True", ctl.Compiler.PreviewRule(rule, out string error), ignoreCase: true);
        }

        [Fact]
        public void PackAndGoOfAPartPlacedTwiceLinksBothOccurrencesToTheCopy()
        {
            string target = Path.Combine(dir, "packed");

            Assert.True(ctl.PackAndGo(target, ""));

            var copy = (AssemblyDocument)SolidEdgeHost.DocumentFile.Load(app, Path.Combine(target, "Table.asm"));
            // Both occurrences must point to one copy of the part in the target folder.
            Assert.Equal(new[] { Path.Combine(target, "Leg.par"), Path.Combine(target, "Leg.par") },
                copy.Occurrences.Cast<Occurrence>().Select(o => o.OccurrenceFileName));
        }

        [Fact]
        public void AnAtomicBomCountsTheAssemblyOnceAndThePartPlacedTwiceTwice()
        {
            var items = Newtonsoft.Json.JsonConvert.DeserializeObject<BomItem[]>(ctl.GetBomAsJson("(ATOMICBOM)"));

            // The assembly counts once, and Leg.par counts 2 because it is placed twice.
            Assert.Equal(new[] { ("Table.asm", 1.0), ("Leg.par", 2.0) }, items.Select(i => (i.FileName, i.Quantity)));
        }

        [Fact]
        public void ReadOnlyInTheConnectionStringWizardGivesModeRead()
        {
            // The user picks MySQL, gives the server and the database, checks Read Only and presses Ok.
            var timer = new Timer { Interval = 200 };
            // Each tick looks for a visible wizard. Until one appears it returns and waits 200 ms
            // for the next tick; once found, the timer is disposed so the answers are given only
            // once.
            timer.Tick += (s, e) =>
            {
                var wizard = System.Windows.Forms.Application.OpenForms.OfType<GardeFen.Widgets.CSControls.ConnectionStringWizard.ConnectionStringWizard>().FirstOrDefault(f => f.Visible);
                if (wizard == null) return;
                timer.Dispose();
                Field<RadioButton>(wizard, "rbMySQL").Checked = true;
                Field<ComboBox>(wizard, "tbDataSource").Text = "dbhost";
                Field<ComboBox>(wizard, "tbInitialCatalog").Text = "parts";
                Field<CheckBox>(wizard, "chkReadOnly").Checked = true;
                Field<Button>(wizard, "cmdOk").PerformClick();
            };
            timer.Start();
            string connection = "";

            // Blocks while the wizard is open. Meanwhile the tick handler runs in the dialog's
            // message loop and presses Ok, and the built string comes back through ref.
            Assert.True(ctl.Compiler.EditConnectionString(host, ref connection));
            Assert.Contains("Mode=Read;", connection);
        }
    }
}

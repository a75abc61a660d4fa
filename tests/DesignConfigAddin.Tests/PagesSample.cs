using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Application = System.Windows.Forms.Application;
using GardeFen.DesignConfigAddin;
using GardeFen.DesignConfigAddin.WizardPages;
using SolidEdge.Framework.Interop;

namespace DesignConfigAddinTests
{
    /// <summary>
    /// The edge-bar control for an assembly of the host stand-in, created behind the licence check
    /// (the page is not displayable without a licence): its own environment, then the basic tier and
    /// the pages as a first page selection builds them. <see cref="Shoot"/> fills a sample table
    /// assembly's data model through the pages and takes a screenshot of each page (run it in an X
    /// display, README "Design Configurator add-in").
    /// </summary>
    public static class PagesSample
    {
        public static MyEdgeBarControl Open(Form host, SolidEdgeDocument asm)
        {
            var ctl = new MyEdgeBarControl { Dock = DockStyle.Fill };
            host.Controls.Add(ctl);
            host.Show();
            ctl.InitByDoc(asm);
            ctl.AddinLicense = GardeFen.Managers.AILicenseManager.ELicenseType.basic;
            Call(ctl, "LoadPages");
            Call(ctl, "EnableDisableAddin", true, "");
            Application.DoEvents();
            return ctl;
        }

        public static T Page<T>(MyEdgeBarControl ctl, string key) where T : class
        {
            ctl.MoveToPage(key);
            Application.DoEvents();
            return (T)(object)ctl.CurrentPage;
        }

        public static void Call(object owner, string name, params object[] args) =>
            owner.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(owner, args);

        public static T Field<T>(object owner, string name) =>
            (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(owner);

        /// <summary>Screenshots <paramref name="prefix"/>-assembly.png … -player.png of a table (top, two legs) with two inputs, a rule and the models' actions.</summary>
        public static void Shoot(string prefix)
        {
            var app = new SolidEdgeHost.Application();
            string dir = Path.Combine(Path.GetTempPath(), "dc-sample-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            var form = new Form { Text = "Design Configurator", Width = 460, Height = 1000, StartPosition = FormStartPosition.Manual, Location = new System.Drawing.Point(0, 0) };
            try
            {
                foreach (var part in new[] { ("Top.par", "Thickness", 25.0), ("Leg.par", "Height", 700.0) })
                {
                    var doc = (SolidEdgeDocument)app.Documents.Add("SolidEdge.PartDocument");
                    ((SolidEdgeHost.Variables)doc.Variables).SetSystemValue(part.Item2, part.Item3, (int)UnitTypeConstants.igUnitScalar);
                    doc.SaveAs(Path.Combine(dir, part.Item1));
                }
                var asm = (SolidEdgeDocument)app.Documents.Add("SolidEdge.AssemblyDocument");
                ((SolidEdgeHost.Variables)asm.Variables).SetSystemValue("Length", 1200, (int)UnitTypeConstants.igUnitScalar);
                var occs = ((SolidEdge.Assembly.Interop.AssemblyDocument)asm).Occurrences;
                occs.AddByFilename(Path.Combine(dir, "Top.par"));
                occs.AddByFilename(Path.Combine(dir, "Leg.par"));
                occs.AddByFilename(Path.Combine(dir, "Leg.par"));
                asm.SaveAs(Path.Combine(dir, "Table.asm"));
                MyEdgeBarControl ctl = Open(form, asm);

                // Assembly: the tree mode, the assembly and its parts checked.
                var asmPage = Page<ucPageAssembly>(ctl, "PAGE_ASM");
                Field<ToolStripButton>(asmPage, "tsbMode").PerformClick();
                var tree = Field<TreeView>(asmPage, "treeViewAsm");
                foreach (TreeNode node in Flatten(tree.Nodes).Where(n => n.Tag is string key && key != "$DRAFTFILEKEY$"))
                    node.Checked = true;
                Snap(prefix + "-assembly.png");

                // Inputs: a length and a number of legs with its listed values.
                var inputs = Page<ucPageInputs>(ctl, "PAGE_INPUTS");
                InputField length = inputs.AddInput();
                inputs.tbName.Text = "Length";
                inputs.tbLabel.Text = "Table length";
                inputs.cbDataType.SelectedItem = InputField.EFieldDataType.@double;
                inputs.cbUomType.SelectedItem = InputField.EFieldUomType.length;
                inputs.tbInitialValue.Text = "1200";
                InputField legs = inputs.AddInput();
                inputs.tbName.Text = "Legs";
                inputs.tbLabel.Text = "Number of legs";
                inputs.cbDataType.SelectedItem = InputField.EFieldDataType.integer;
                inputs.cbControlType.SelectedItem = InputField.EFieldControlType.dropdown;
                inputs.tbInitialValue.Text = "4";
                inputs.gridValues.Rows.Add("4", "Four legs");
                inputs.gridValues.Rows.Add("6", "Six legs");
                inputs.SelectInput(length);
                inputs.SelectInput(legs);
                Snap(prefix + "-inputs.png");

                // Rules: the top's thickness from the length.
                var rules = Page<ucPageRules>(ctl, "PAGE_RULES");
                rules.AddRule(RuleItem.ERuleType.expression);
                Field<Control>(rules.GetRulePanel(RuleItem.ERuleType.expression), "tbSimpleRuleExp").Text = "Input.Length / 40";
                Snap(prefix + "-rules.png");

                // Models: the assembly's length and the top's thickness set from the inputs and the rule.
                ModelInfo main = ctl.Data.Models.Values.First(m => m.Refkey == "$MAINASMKEY$");
                ModelInfo top = ctl.Data.Models.Values.First(m => m.Name.StartsWith("Top"));
                main.ModelActions.Add(new ModelAction { ID = "A1", Type = ModelAction.EActionType.variableset, Position = 1, RefEntity = "Length", Expression = "Input.Length" });
                top.ModelActions.Add(new ModelAction { ID = "A2", Type = ModelAction.EActionType.variableset, Position = 1, RefEntity = "Thickness", Expression = "Rule.Exp_1" });
                var models = Page<ucPageModels>(ctl, "PAGE_MODELS");
                models.SelectModel(top);
                Snap(prefix + "-models.png");

                Page<ucPagePlayer>(ctl, "PAGE_PLAYER");
                Snap(prefix + "-player.png");
            }
            finally
            {
                form.Dispose();
                app.Quit();
                Directory.Delete(dir, true);
            }
        }

        private static System.Collections.Generic.IEnumerable<TreeNode> Flatten(TreeNodeCollection nodes) =>
            nodes.Cast<TreeNode>().SelectMany(n => new[] { n }.Concat(Flatten(n.Nodes)));

        private static void Snap(string png)
        {
            for (int i = 0; i < 20; i++) { Application.DoEvents(); Thread.Sleep(100); }
            Process.Start("import", "-window root " + png).WaitForExit();
        }
    }
}

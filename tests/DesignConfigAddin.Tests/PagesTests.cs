/*
 * Drives the add-in's wizard pages through a real edge-bar control opened on a saved assembly, and
 * checks that what a user does on a page ends up in the control's data model, the assembly's
 * variables or files on disk. xUnit makes a new instance for each test, so the constructor creates
 * and saves a fresh assembly in the RunningHost folder and opens the control through
 * PagesSample.Open. Dispose then removes the form, the application, the folder and any file named
 * in extra. A modal dialog is answered by a Windows Forms timer started before the call that shows
 * it, because that call blocks until the dialog closes. Work that finishes later, such as the
 * player's browser or a run, is awaited by loops that pump messages with Application.DoEvents and
 * give up after a fixed number of passes.
 */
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
    public class PagesTests : RunningHost
    {
        /// <summary>
        /// The control under test. Every page is reached through it, and its Data is what the
        /// assertions read.
        /// </summary>
        private readonly MyEdgeBarControl ctl;
        private readonly SolidEdgeDocument asm;
        /// <summary>
        /// Path of a file that a test writes in the temp folder itself rather than in dir. Dispose
        /// deletes it, because deleting dir does not reach it. It stays null when a test writes no
        /// such file.
        /// </summary>
        private string extra;

        public PagesTests()
        {
            // Length starts at 100, so the player test can see the value change when its run sets
            // 120.
            asm = (SolidEdgeDocument)app.Documents.Add("SolidEdge.AssemblyDocument");
            ((SolidEdgeHost.Variables)asm.Variables).SetSystemValue("Length", 100, (int)UnitTypeConstants.igUnitScalar);
            // The control works on a saved assembly: its folder is the base of the model keys.
            Directory.CreateDirectory(dir);
            // dir is only a path until the line above creates it, and SaveAs needs the folder to
            // exist.
            asm.SaveAs(Path.Combine(dir, "Frame.asm"));
            // Open sets the basic tier and builds the pages, so the tests can move to any page key
            // straight away.
            ctl = PagesSample.Open(host, asm);
        }

        public override void Dispose()
        {
            // The base removes host, app and dir. extra lies outside dir, so it needs its own
            // delete.
            base.Dispose();
            if (extra != null) File.Delete(extra);
        }

        /// <summary>
        /// Beyond the cast in PagesSample.Page, this checks that CurrentPageKey reports the
        /// requested key, not just that the current page has type T.
        /// </summary>
        private T Page<T>(string key) where T : class
        {
            T page = PagesSample.Page<T>(ctl, key);
            Assert.Equal(key, ctl.CurrentPageKey);
            return page;
        }

        [Fact]
        public void AnInputAddedOnTheInputsPageLandsInTheDataModel()
        {
            var page = Page<ucPageInputs>("PAGE_INPUTS");
            // AddInput returns the new field and makes it the one that the edit boxes below
            // change.
            InputField field = page.AddInput();
            page.tbLabel.Text = "Frame width";
            page.cbDataType.SelectedItem = InputField.EFieldDataType.@double;
            // Leaving the page is the step these assertions depend on to write the edited boxes
            // into the input.
            page.OnLeavePage();

            InputField saved = ctl.Data.Inputs.Single();
            Assert.Same(field, saved);
            // No name was typed, so this is the name the page gives the first input added.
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
            // OnBeforeSave is the step the assertions depend on to commit the expression typed
            // into the panel.
            page.OnBeforeSave();

            Assert.Same(rule, ctl.Data.Rules.Single());
            Assert.Equal("Exp_1", rule.Name);
            // The search term is lower case while the expression holds Input_1, so the match must
            // ignore case. It is reported as found in the simple expression.
            var found = page.FindInRules("input_1");
            Assert.Equal(ucPageRules.RuleSearchItemFound.E_RuleSearchTarget.SimpleExp, found.Single().eTarget);
        }

        [Fact]
        public void TheToolbarStepButtonsSwitchPages()
        {
            string[] keys = { "PAGE_ASM", "PAGE_INPUTS", "PAGE_RULES", "PAGE_MODELS", "PAGE_PLAYER" };
            // tsbStep{i} is expected to show keys[i - 1]. For example, i = 3 checks tsbStep3 and
            // expects PAGE_RULES.
            for (int i = keys.Length; i >= 1; i--)
            {
                // Checking the button, rather than calling MoveToPage, exercises the toolbar's own
                // handler.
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
            // Checking the main assembly's node is expected to make it a model, and Single on the
            // next line requires exactly that one.
            tree.Nodes.Cast<TreeNode>().Single(n => (string)n.Tag == "$MAINASMKEY$").Checked = true;
            ModelInfo model = ctl.Data.Models.Values.Single();
            // Width is 10 at first and 60 after addvalue, so this action should set Length to 60 ×
            // 2 = 120.
            model.ModelActions.Add(new ModelAction { ID = "A1", Type = ModelAction.EActionType.variableset, Position = 1, RefEntity = "Length", Expression = "Input.Width * 2" });

            var page = Page<ucPagePlayer>("PAGE_PLAYER");
            var browser = Field<Microsoft.Web.WebView2.WinForms.WebView2>(page, "_browser");
            // Waits up to 5 s (50 passes of 100 ms) for the WebView2 core to be created.
            // HostObjects is not reachable before that.
            for (int i = 0; i < 50 && browser.CoreWebView2 == null; i++) { System.Windows.Forms.Application.DoEvents(); Thread.Sleep(100); }
            // The object the page exposes to the form's script as "addin". Through dynamic, the
            // test calls its members as the script would.
            dynamic form = browser.CoreWebView2.HostObjects["addin"];
            // The form is built on a worker thread; a value given before it stands is lost.
            for (int i = 0; i < 50 && !form.FormState.ContainsKey("Width"); i++) { System.Windows.Forms.Application.DoEvents(); Thread.Sleep(100); }
            form.addvalue("Width", "60");
            form.submit("CONFIG");
            var length = ((SolidEdgeHost.Variables)asm.Variables).Find("Length");
            // Waits up to 10 s until Length reads 120 and the runner has ended (CurrentRunner
            // null), so the run does not outlive the test's Dispose.
            for (int i = 0; i < 100 && (length.Value != 120 || ctl.CurrentRunner != null); i++) { System.Windows.Forms.Application.DoEvents(); Thread.Sleep(100); }

            // Compared to 6 decimal places because Length is a double.
            Assert.Equal(120, length.Value, 6);
        }

        /// <summary>A run started in debug mode (Shift held on submit) waits paused for the runner page's Play or Step.</summary>
        [Fact]
        public void ADebugRunPausesWithPlayStepAndAbortEnabledOnTheRunnerPage()
        {
            var asmPage = Page<ucPageAssembly>("PAGE_ASM");
            Field<ToolStripButton>(asmPage, "tsbMode").PerformClick();
            Field<TreeView>(asmPage, "treeViewAsm").Nodes.Cast<TreeNode>().Single(n => (string)n.Tag == "$MAINASMKEY$").Checked = true;
            var page = Page<ucPagePlayer>("PAGE_PLAYER");
            var browser = Field<Microsoft.Web.WebView2.WinForms.WebView2>(page, "_browser");
            for (int i = 0; i < 50 && browser.CoreWebView2 == null; i++) { System.Windows.Forms.Application.DoEvents(); Thread.Sleep(100); }

            // GetRunner is non-public, so it is called through reflection. The run is then started
            // on the runner directly, not through a submit from the form.
            var runner = (GardeFen.DesignConfigAddin.Engine.ExpressRunner)page.GetType().GetMethod("GetRunner", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(page, null);
            runner.GoConfigure(true, false);
            // Takes the whole <input> tag with that id from the browser's HTML. If there is no
            // such tag, the result is an empty string, which fails the ^<input match below.
            string Button(string id) => System.Text.RegularExpressions.Regex.Match(browser.DocumentHtml, "<input[^>]*id=\"" + id + "\"[^>]*>").Value;
            // A fixed 3 s wait, because the paused run offers no state to poll.
            for (int i = 0; i < 30; i++) { System.Windows.Forms.Application.DoEvents(); Thread.Sleep(100); }
            string play = Button("btnPlay"), step = Button("btnStep"), abort = Button("btnAbort");
            // STOP ends the paused run. The loop then waits for CurrentRunner to clear before the
            // test ends.
            runner.SetCommand("STOP");
            for (int i = 0; i < 50 && ctl.CurrentRunner != null; i++) { System.Windows.Forms.Application.DoEvents(); Thread.Sleep(100); }

            // The lookahead rejects a tag that has "disabled" anywhere after <input, so each
            // button must be enabled.
            Assert.All(new[] { play, step, abort }, button => Assert.Matches("^<input(?!.*disabled)", button));
        }

        [Fact]
        public void RulesSavedToJsonAndLoadedIntoAnotherAssemblyGiveItTheSameInputsRulesAndActions()
        {
            ctl.Data.Inputs.Add(new InputField { Name = "Width", Label = "Width", DataType = InputField.EFieldDataType.@double, InitialValue = "10", Position = 1 });
            ctl.Data.Rules.Add(new RuleItem { Name = "Area", RuleType = RuleItem.ERuleType.expression, DataType = InputField.EFieldDataType.@double, SimpleExp = "Input.Width * 2" });
            var asmPage = Page<ucPageAssembly>("PAGE_ASM");
            Field<ToolStripButton>(asmPage, "tsbMode").PerformClick();
            Field<TreeView>(asmPage, "treeViewAsm").Nodes.Cast<TreeNode>().Single(n => (string)n.Tag == "$MAINASMKEY$").Checked = true;
            // The action reads the rule, so the saved JSON has to carry all three kinds of data
            // for the comparison below.
            ctl.Data.Models.Values.Single().ModelActions.Add(new ModelAction { ID = "A1", Type = ModelAction.EActionType.variableset, Position = 1, RefEntity = "Length", Expression = "Rule.Area" });
            // The dialogs' files lie in the temp folder, which Mono keeps as the file dialogs' last folder
            // (the test's own folder is deleted after it).
            string json = Path.Combine(Path.GetTempPath(), Path.GetFileName(dir) + ".json");
            extra = json;
            // Answer must come before DoSaveRules, because the save shows the dialog modally and
            // returns only after the timer has pressed Save.
            Answer(Field<SaveFileDialog>(ctl, "saveFileDialog1"), json);
            ctl.DoSaveRules();
            // A save that wrote no file fails here, not in the load dialog's "does not exist" box.
            Assert.True(File.Exists(json));

            // The second folder lies inside dir, so RunningHost's Dispose deletes it too.
            string dir2 = Path.Combine(dir, "other");
            Directory.CreateDirectory(dir2);
            var asm2 = (SolidEdgeDocument)app.Documents.Add("SolidEdge.AssemblyDocument");
            asm2.SaveAs(Path.Combine(dir2, "Other.asm"));
            using (var host2 = new Form { Width = 420, Height = 700, ShowInTaskbar = false })
            {
                // A second control on its own form, which the using block disposes. Its data
                // starts empty before the load.
                MyEdgeBarControl ctl2 = PagesSample.Open(host2, asm2);
                Answer(Field<OpenFileDialog>(ctl2, "openFileDialog1"), json);
                ctl2.DoLoadRules();

                // Serializes the inputs, rules and each model's actions into one JSON string, so
                // equality compares their content rather than object references.
                string Rules(DataModel d) => Newtonsoft.Json.JsonConvert.SerializeObject(new object[] { d.Inputs, d.Rules, d.Models.Values.Select(m => m.ModelActions) });
                Assert.Equal(Rules(ctl.Data), Rules(ctl2.Data));
                // Exactly one input shows that the load did not add the input twice.
                Assert.Single(ctl2.Data.Inputs);
                // Checks that the loaded rules were also stored in asm2 under "DesignConfig", not
                // just held in ctl2's data.
                Assert.Equal(Rules(ctl.Data), Rules(AddInStorage.StorageManager<DataModel>.GetDataModelFromStorage("DesignConfig", asm2, false)));
            }
        }

        [Fact]
        public void TheModelBrowsedInTheReplaceActionsModelSelectorBecomesItsEntity()
        {
            var asmPage = Page<ucPageAssembly>("PAGE_ASM");
            Field<ToolStripButton>(asmPage, "tsbMode").PerformClick();
            Field<TreeView>(asmPage, "treeViewAsm").Nodes.Cast<TreeNode>().Single(n => (string)n.Tag == "$MAINASMKEY$").Checked = true;
            ModelInfo model = ctl.Data.Models.Values.Single();
            var page = Page<ucPageModels>("PAGE_MODELS");
            ModelAction action = page.AddAction(model, ModelAction.EActionType.modelreplace);
            // The file only has to exist for the dialog to accept it, so it is written empty.
            string other = Path.Combine(Path.GetTempPath(), Path.GetFileName(dir) + ".asm");
            extra = other;
            File.WriteAllText(other, "");
            // The user adds a file under the browsed documents (its context menu and file dialog) and presses OK.
            var timer = new System.Windows.Forms.Timer { Interval = 200 };
            // Polls every 200 ms until a visible model selector opens. It then disposes itself, so
            // it acts only once.
            timer.Tick += (s, e) =>
            {
                var selector = System.Windows.Forms.Application.OpenForms.OfType<GardeFen.DesignConfigAddin.Forms.FormModelSelector>().FirstOrDefault(f => f.Visible);
                if (selector == null) return;
                timer.Dispose();
                // The third root node is selected before Add File, so the added file goes under
                // that node.
                Field<TreeView>(selector, "treeView1").SelectedNode = Field<TreeView>(selector, "treeView1").Nodes[2];
                Answer(Field<OpenFileDialog>(selector, "openFileDialog1"), other);
                Field<ToolStripMenuItem>(selector, "tsiAddFile").PerformClick();
                Field<Button>(selector, "btnOk").PerformClick();
            };
            timer.Start();

            // EditActionEntity blocks while the selector is open and returns true once OK has been
            // pressed.
            Assert.True(page.EditActionEntity(model, action));
            // RefEntity may be relative to dir or absolute, and either way it must resolve to
            // other. For example, ../dc-pages-X.asm combined with /tmp/dc-pages-X gives
            // /tmp/dc-pages-X.asm.
            Assert.Equal(other, Path.GetFullPath(Path.Combine(dir, action.RefEntity)));
        }

        [Fact]
        public void CancellingTheRenameOfADraftWithASuffixLeavesItsFile()
        {
            // The draft lies beside Frame.asm, which is how it appears as a child of the main
            // assembly's node below.
            string draft = Path.Combine(dir, "Frame_front.dft");
            File.WriteAllText(draft, "");
            var asmPage = Page<ucPageAssembly>("PAGE_ASM");
            Field<ToolStripButton>(asmPage, "tsbMode").PerformClick();
            var tree = Field<TreeView>(asmPage, "treeViewAsm");
            tree.SelectedNode = tree.Nodes.Cast<TreeNode>().Single(n => (string)n.Tag == "$MAINASMKEY$").Nodes.Cast<TreeNode>().Single(n => n.Text == "Frame_front.dft");
            // Calls the Opening handler directly with a fresh CancelEventArgs, preparing the menu
            // for the selected draft as a right-click would.
            PagesSample.Call(asmPage, "CtxMenuModels_Opening", asmPage, new System.ComponentModel.CancelEventArgs());
            // The user presses Cancel in the input box that asks for the new suffix.
            var timer = new System.Windows.Forms.Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                // Any visible form other than host is taken to be the input box.
                var box = System.Windows.Forms.Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f != host);
                if (box == null) return;
                timer.Dispose();
                box.CancelButton.PerformClick();
            };
            timer.Start();
            // The click blocks until the timer has cancelled the input box.
            Field<ToolStripMenuItem>(asmPage, "tsiRenameDrawing").PerformClick();

            Assert.True(File.Exists(draft));
            // Besides the file being kept, there must be no copy under the name without the
            // suffix.
            Assert.False(File.Exists(Path.Combine(dir, "Frame.dft")));
        }

        /// <summary>When <paramref name="dialog"/> opens, types <paramref name="file"/> into its name box and presses its Save/Open button, as the user does.</summary>
        private static void Answer(FileDialog dialog, string file)
        {
            // Mono's dialog keeps its window and controls in FileDialog's fields.
            T Part<T>(string name) => (T)typeof(FileDialog).GetField(name, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(dialog);
            // Where the code names no folder, the dialog starts in the file's (else Mono's dialog starts
            // in the folder it was last in, which may be gone); the user gives the file's full name.
            dialog.InitialDirectory = Path.GetDirectoryName(file);
            // Started before the caller's blocking ShowDialog. It presses the button only once the
            // dialog's window is visible.
            var timer = new System.Windows.Forms.Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                if (!Part<Form>("form").Visible) return;
                timer.Dispose();
                // The name box and button are reached through the dialog's non-public fields, as
                // the user would fill and press them.
                Part<ComboBox>("fileNameComboBox").Text = file;
                Part<Button>("openSaveButton").PerformClick();
            };
            timer.Start();
        }

        [Fact]
        public void ThePlayersChangeReEvaluatesTheInputsThatDependOnTheChangedOne()
        {
            ctl.Data.Inputs.Add(new InputField { Name = "Width", Label = "Width", DataType = InputField.EFieldDataType.@double, InitialValue = "10", Position = 1 });
            // With Width at 10, the rule Width > 50 is false, so Depth starts hidden. After Width
            // becomes 60, Depth should read 60 × 2 = 120 and become visible.
            ctl.Data.Inputs.Add(new InputField { Name = "Depth", Label = "Depth", DataType = InputField.EFieldDataType.@double, ImpliedValue = "Input.Width * 2", VisibleRule = "Input.Width > 50", Position = 2 });

            var page = Page<ucPagePlayer>("PAGE_PLAYER");
            var browser = Field<Microsoft.Web.WebView2.WinForms.WebView2>(page, "_browser");
            for (int i = 0; i < 50 && browser.CoreWebView2 == null; i++) { System.Windows.Forms.Application.DoEvents(); Thread.Sleep(100); }
            dynamic form = browser.CoreWebView2.HostObjects["addin"];
            System.Collections.Generic.Dictionary<string, WebFormFieldState> state = form.FormState;
            // Waits for Depth to exist and be hidden, reading FormState again on each pass because
            // the form is built on a worker thread.
            for (int i = 0; i < 50 && !(state.ContainsKey("Depth") && !state["Depth"].Visibile); i++) { System.Windows.Forms.Application.DoEvents(); Thread.Sleep(100); state = form.FormState; }
            Assert.False(state["Depth"].Visibile);

            // fieldchanged reports one field's edit, and Depth is expected to be evaluated again
            // from it.
            form.fieldchanged("Width", "60");
            // Reads state["Depth"] on each pass until it turns visible, for up to 5 s.
            for (int i = 0; i < 50 && !state["Depth"].Visibile; i++) { System.Windows.Forms.Application.DoEvents(); Thread.Sleep(100); }

            Assert.Equal("120", state["Depth"].CurrentValue);
            Assert.True(state["Depth"].Visibile);
        }
    }
}

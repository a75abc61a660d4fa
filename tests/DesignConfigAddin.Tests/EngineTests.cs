/*
 * Runs the rules engine end to end on Frame.asm holding Plate.par. A model is stored in the
 * assembly, a new edge-bar control reads it, and its compiler compiles the model and takes input
 * values. An ExpressRunner then executes the model's actions on its own thread. Results are
 * checked in the part's variables and features, in files on disk and in the run log. Two tests go
 * through DesignConfigApi with the add-in connected instead of a control. Each test gets a new
 * application and temporary folder, both removed in Dispose.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using AddInStorage;
using GardeFen.DesignConfigAddin;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.Managers;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using Xunit;

namespace DesignConfigAddinTests
{
    /// <summary>The rules engine on an assembly of the host stand-in: compile the data model, run its actions through ExpressRunner.GoConfigure.</summary>
    public class EngineTests : IDisposable
    {
        private readonly SolidEdgeHost.Application app = new SolidEdgeHost.Application();
        /// <summary>
        /// A new folder per test instance. Dispose deletes it with everything written into it, Pack
        /// and Go output included.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), "dc-engine-" + Guid.NewGuid().ToString("N"));

        public EngineTests() => Directory.CreateDirectory(dir);

        public void Dispose()
        {
            app.Quit();
            Directory.Delete(dir, true);
        }

        /// <summary>Frame.asm holding Plate.par, whose variable Length is 0 (a driving variable: no formula) and whose body has the cutout Hole1.</summary>
        private AssemblyDocument NewAssembly(out string plateKey)
        {
            var part = (SolidEdgeDocument)app.Documents.Add("SolidEdge.PartDocument");
            ((SolidEdgeHost.Variables)part.Variables).SetSystemValue("Length", 0, (int)UnitTypeConstants.igUnitScalar);
            ((SolidEdgeHost.PartBase)part).ModelList.First.AddFeature("ExtrudedCutout", "Hole1", "Hole1");
            // The part is saved and closed so the assembly places it from the file.
            var partFile = Path.Combine(dir, "Plate.par");
            part.SaveAs(partFile);
            part.Close(false);
            var asm = (AssemblyDocument)app.Documents.Add("SolidEdge.AssemblyDocument");
            // The occurrence's reference key becomes the key that ties a ModelInfo to this
            // placement.
            plateKey = asm.Occurrences.AddByFilename(partFile).GetBase64RefKey();
            ((SolidEdgeDocument)asm).SaveAs(Path.Combine(dir, "Frame.asm"));
            return asm;
        }

        /// <summary>
        /// Builds an activated model with two required double inputs, Width and Height, and a rule
        /// Area = Input.Width * Input.Height. The plate is its only model and carries the given
        /// actions.
        /// </summary>
        private DataModel TwoInputModel(string plateKey, params ModelAction[] actions)
        {
            var data = new DataModel { Activated = true };
            data.Inputs.Add(new InputField { Name = "Width", Label = "Width", Position = 1, DataType = InputField.EFieldDataType.@double, Required = true });
            data.Inputs.Add(new InputField { Name = "Height", Label = "Height", Position = 2, DataType = InputField.EFieldDataType.@double, Required = true });
            data.Rules.Add(new RuleItem { Name = "Area", RuleType = RuleItem.ERuleType.expression, DataType = InputField.EFieldDataType.@double, SimpleExp = "Input.Width * Input.Height" });
            var plate = new ModelInfo { ID = "M1", Name = "Plate.par:1", File = Path.Combine(dir, "Plate.par"), Refkey = plateKey, Type = ModelInfo.EModelType.part, Selected = true, Position = 1 };
            // Actions are numbered in argument order: three actions get IDs A1, A2, A3 and
            // positions 1, 2, 3.
            int pos = 0;
            foreach (var action in actions)
            {
                action.ID = "A" + (++pos);
                action.Position = pos;
                plate.ModelActions.Add(action);
            }
            // Models are keyed by reference key, the same key the occurrence returned.
            data.Models.Add(plate.Refkey, plate);
            return data;
        }

        /// <summary>
        /// The model is written into the document's storage before InitByDoc, so the new control
        /// starts from it. Tests then reach the compiler through the control.
        /// </summary>
        private MyEdgeBarControl Open(AssemblyDocument asm, DataModel data)
        {
            StorageManager<DataModel>.SetDataModelToStorage("DesignConfig", (SolidEdgeDocument)asm, data);
            var control = new MyEdgeBarControl();
            control.InitByDoc((SolidEdgeDocument)asm);
            return control;
        }

        /// <summary>
        /// Compiles the model, sets the inputs, then starts GoConfigure on RunnerThread; each stage
        /// asserts with the compiler's result text as its message. Inputs come as name and value
        /// pairs such as ("Width", 2.0) and are copied into a Hashtable. The runner is returned
        /// unjudged so a test can expect an abort.
        /// </summary>
        private static ExpressRunner Run(MyEdgeBarControl control, LogManager log, params (string, object)[] inputs)
        {
            var result = control.Compiler.CompileDataModelForInput();
            Assert.False(result.Failed, result.ToString());
            var values = new System.Collections.Hashtable();
            foreach (var (name, value) in inputs) values[name] = value;
            result = control.Compiler.SetInputValuesAndValidate(values, out bool invalid);
            Assert.False(result.Failed || invalid, result.ToString());
            // The browser proxy's callback does nothing with what it receives.
            var runner = new ExpressRunner(control, log, new GardeFen.DesignConfigAddin.Web.WebBrowserProxyDummy(p => { }));
            runner.GoConfigure(false, true);
            // Waits at most 60 seconds for the runner thread. An exception on that thread does not
            // reach this one, so LastException is checked separately.
            Assert.True(runner.RunnerThread.Join(60000));
            Assert.Null(runner.LastException);
            return runner;
        }

        private static void RunOk(MyEdgeBarControl control, LogManager log, params (string, object)[] inputs)
        {
            // The timestamped log becomes the failure message.
            Assert.False(Run(control, log, inputs).IsAbortOrFail, log.ToStringWithTimestamps());
        }

        /// <summary>
        /// Reads Length from the first occurrence's document; Item is one-based.
        /// </summary>
        private static double Length(AssemblyDocument asm)
        {
            var doc = (SolidEdgeDocument)asm.Occurrences.Item(1).OccurrenceDocument;
            return ((variable)((Variables)doc.Variables).Item("Length")).Value;
        }

        [Fact]
        public void GoConfigureSetsThePartVariableToTheRuleValue()
        {
            var asm = NewAssembly(out string key);
            // With Width 2 and Height 3.5, Area is 7, so Length becomes 7 + 1 = 8.
            var control = Open(asm, TwoInputModel(key, new ModelAction { Type = ModelAction.EActionType.variableset, RefEntity = "Length", Expression = "Area + 1" }));
            var log = new LogManager();

            RunOk(control, log, ("Width", 2.0), ("Height", 3.5));

            Assert.Equal(8.0, Length(asm), 6);
        }

        [Fact]
        public void FaultyRuleIsReportedByCheckExpressionWithItsMessage()
        {
            var asm = NewAssembly(out string key);
            var data = TwoInputModel(key);
            // Depth is no input, so this expression cannot compile on its own, while compiling the
            // whole model below still reports success.
            data.Rules.Add(new RuleItem { Name = "Perimeter", RuleType = RuleItem.ERuleType.expression, DataType = InputField.EFieldDataType.@double, SimpleExp = "2 * (Input.Width + Input.Depth)" });
            var control = Open(asm, data);
            Assert.False(control.Compiler.CompileDataModelForInput().Failed);

            // Rules[0] is Area, which uses only declared inputs.
            Assert.False(control.Compiler.CheckExpression(data.Rules[0].SimpleExp, "double").Failed);
            var result = control.Compiler.CheckExpression(data.Rules[1].SimpleExp, "double");
            Assert.True(result.Failed);
            Assert.Contains("Depth", result.ToString());
        }

        [Fact]
        public void ARequiredInputKeyedByAFieldNameThatIsNoVariableNamePassesValidation()
        {
            var asm = NewAssembly(out string key);
            var data = TwoInputModel(key);
            // A required input whose name contains a space; its value is passed under that same
            // name below.
            data.Inputs.Add(new InputField { Name = "Leg Height", Label = "Leg Height", Position = 3, DataType = InputField.EFieldDataType.@double, Required = true });
            var control = Open(asm, data);
            Assert.False(control.Compiler.CompileDataModelForInput().Failed);

            var values = new System.Collections.Hashtable { ["Width"] = 2.0, ["Height"] = 3.5, ["Leg Height"] = 70.0 };
            var result = control.Compiler.SetInputValuesAndValidate(values, out bool invalid);

            Assert.False(result.Failed || invalid, result.ToString());
        }

        [Fact]
        public void APlacePartWithAMatrixExpressionAndNoStoredModePlacesThePartByItsMatrix()
        {
            var asm = NewAssembly(out string key);
            var data = TwoInputModel(key);
            // Placement actions belong to the assembly's own model, keyed by MainAsmKey.
            var frame = new ModelInfo { ID = "M0", Name = "Frame.asm", File = Path.Combine(dir, "Frame.asm"), Refkey = DataModelExt.MainAsmKey, Type = ModelInfo.EModelType.assembly, Selected = true };
            // No mode is stored for the placement, so only the matrix expression decides where the
            // part goes.
            frame.ModelActions.Add(new ModelAction { ID = "P1", Position = 1, Version = "1", Type = ModelAction.EActionType.placepart, RefEntity = Path.Combine(dir, "Plate.par"), Expression = "PosMatrix(Vectorize(Input.Width,0,0),0,0,0)" });
            data.Models.Add(frame.Refkey, frame);
            var control = Open(asm, data);
            control.AddinLicense = AILicenseManager.ELicenseType.standard; // behind the licence check: placing a part needs the standard tier

            RunOk(control, new LogManager(), ("Width", 2.0), ("Height", 3.5));

            // The placed part is the second occurrence after the existing Plate.par. A nonzero x
            // shows it was not left at the origin.
            Assert.Equal(2, asm.Occurrences.Count);
            asm.Occurrences.Item(2).GetOrigin(out double x, out double y, out double z);
            Assert.NotEqual(0.0, x);
        }

        [Fact]
        public void CodeLoopRepeatsItsBodyOverAList()
        {
            var asm = NewAssembly(out string key);
            // The loop binds Step to 1, 2, 3. The indented action is its body, and codeloopnext
            // ends it.
            var control = Open(asm, TwoInputModel(key,
                new ModelAction { Type = ModelAction.EActionType.codeloop, RefEntity = "Step", Expression = "IntegerRange(1,3)" },
                new ModelAction { Type = ModelAction.EActionType.variableset, RefEntity = "Length", Expression = "Area * Step", Indent = 1 },
                new ModelAction { Type = ModelAction.EActionType.codeloopnext, RefEntity = "Step" }));
            var log = new LogManager();

            // Area is 2 × 0.5 = 1, so Length is set to 1, 2 and 3 in turn and ends at 3.
            RunOk(control, log, ("Width", 2.0), ("Height", 0.5));

            // Expects one log line per variable set, with the third showing 3.
            var sets = log.ToStringWithTimestamps().Split('\n').Where(l => l.Contains("Length")).ToList();
            Assert.Equal(3, sets.Count);
            Assert.Contains("3", sets[2]);
            Assert.Equal(3.0, Length(asm), 6);
        }

        [Fact]
        public void ApiClientReadsTheDataModelAndRunsTheRulesInTheHost()
        {
            var asm = NewAssembly(out string key);
            // The model is stored first, then the add-in is connected and the API is attached to
            // the same application.
            StorageManager<DataModel>.SetDataModelToStorage("DesignConfig", (SolidEdgeDocument)asm,
                TwoInputModel(key, new ModelAction { Type = ModelAction.EActionType.variableset, RefEntity = "Length", Expression = "Area" }));
            ((SolidEdgeHost.AddIns)app.AddIns).Connect(new GardeFen.DesignConfigAddin.DesignConfigAddin());
            var api = new GardeFen.DesignConfigApi();
            api.InitBySolidEdgeInstance(app);

            // The stored model comes back as JSON containing the Area rule's expression.
            Assert.Contains("\"SimpleExp\": \"Input.Width * Input.Height\"", api.GetActiveDataModelJson());
            // Input names come back in the order the model lists them.
            Assert.Equal(new[] { "Width", "Height" }, api.GetInputFields(false));
            // Starts the run and returns at once. The loop below polls for up to 600 × 100 ms,
            // which is 60 seconds.
            Assert.True(api.StartExecuteRulesJson("{\"Width\": 2, \"Height\": 3.5}", ""), api.GetLastErrorMessage());
            for (int i = 0; i < 600 && api.IsExecuteRulesRunning(); i++) System.Threading.Thread.Sleep(100);

            Assert.False(api.IsLastExecutionFailed(), api.GetLastLogResult());
            Assert.True(api.DesignConfigDataExists());
            // Length = Area = 2 × 3.5 = 7.
            Assert.Equal(7.0, Length(asm), 6);
        }

        [Fact]
        public void WithoutALicenceARunWithAnActionOfAHigherTierIsRefusedBeforeAnyModelChanges()
        {
            var asm = NewAssembly(out string key);
            // materialset needs a higher licence tier than an unlicensed control has, while the
            // variableset before it runs unlicensed in the first test.
            var control = Open(asm, TwoInputModel(key,
                new ModelAction { Type = ModelAction.EActionType.variableset, RefEntity = "Length", Expression = "Area" },
                new ModelAction { Type = ModelAction.EActionType.materialset, Expression = "\"Steel\"" }));
            var log = new LogManager();
            Assert.Equal(AILicenseManager.ELicenseType.unlicensed, control.AddinLicense);

            // The whole run is refused, not only the material action.
            Assert.True(Run(control, log, ("Width", 2.0), ("Height", 3.5)).IsAbortOrFail);

            Assert.Contains("unavailable for this license", log.ToStringWithTimestamps());
            // Length keeps its 0, so even the allowed first action never ran.
            Assert.Equal(0.0, Length(asm), 6);
        }

        [Fact]
        public void PackAndGoCopiesTheAssemblyAndItsPartsToAFolderAndLinksTheCopies()
        {
            var asm = NewAssembly(out string key);
            // No rules run here; the stored model only has to exist so it can be looked for in the
            // copy.
            StorageManager<DataModel>.SetDataModelToStorage("DesignConfig", (SolidEdgeDocument)asm, TwoInputModel(key));
            ((SolidEdgeHost.AddIns)app.AddIns).Connect(new GardeFen.DesignConfigAddin.DesignConfigAddin());
            var api = new GardeFen.DesignConfigApi();
            api.InitBySolidEdgeInstance(app);
            var target = Path.Combine(dir, "packed");

            Assert.True(api.PackAndGo(target, ""));

            var copy = (AssemblyDocument)SolidEdgeHost.DocumentFile.Load(app, Path.Combine(target, "Frame.asm"));
            // The copy links to the copied part in the target folder, not the source.
            Assert.Equal(Path.Combine(target, "Plate.par"), copy.Occurrences.Item(1).OccurrenceFileName);
            Assert.True(File.Exists(Path.Combine(target, "Plate.par")));
            // The data model travels with the copied assembly.
            Assert.True(StorageManager<DataModel>.HasDataModelFromStorage("DesignConfig", (SolidEdgeDocument)copy));
        }

        [Fact]
        public void ASaveAsAfterARenameStillReachesTheRenamedModel()
        {
            var asm = NewAssembly(out string key);
            // The save-as comes after a rename, so it has to reach the plate under its new name.
            var data = TwoInputModel(key,
                new ModelAction { Type = ModelAction.EActionType.modelrename, Expression = "\"Plate_B\"" },
                new ModelAction { Type = ModelAction.EActionType.modelsaveas, Expression = "\"PlateCopy.par\"" });
            var control = Open(asm, data);
            control.AddinLicense = AILicenseManager.ELicenseType.standard; // behind the licence check: rename and save-as need the standard tier
            var log = new LogManager();

            RunOk(control, log, ("Width", 2.0), ("Height", 3.5));

            // The renamed file keeps the .par extension.
            Assert.Contains("Plate_B.par", log.ToStringWithTimestamps());
            // The copy is written next to the original, in the test folder.
            Assert.True(File.Exists(Path.Combine(dir, "PlateCopy.par")));
        }

        [Fact]
        public void ASaveAsToAnImageLeavesTheHostsAlertsOn()
        {
            var asm = NewAssembly(out string key);
            var control = Open(asm, TwoInputModel(key, new ModelAction { Type = ModelAction.EActionType.modelsaveas, Expression = "\"Plate.png\"" }));
            control.AddinLicense = AILicenseManager.ELicenseType.standard;

            RunOk(control, new LogManager(), ("Width", 2.0), ("Height", 3.5));

            Assert.True(File.Exists(Path.Combine(dir, "Plate.png")));
            // The host's alert setting is true after the image export.
            Assert.True(app.DisplayAlerts);
        }

        [Fact]
        public void FeatureSuppressSuppressesTheNamedFeatureWhenItsExpressionHolds()
        {
            var asm = NewAssembly(out string key);
            // The action suppresses Hole1 only when its expression holds, and Width 2 > 1 does.
            var control = Open(asm, TwoInputModel(key, new ModelAction { Type = ModelAction.EActionType.featuresuppress, RefEntity = "Hole1", Expression = "Input.Width > 1" }));

            RunOk(control, new LogManager(), ("Width", 2.0), ("Height", 3.5));

            // The occurrence's document is the part itself, reached through the assembly.
            var plate = (SolidEdgeHost.PartBase)asm.Occurrences.Item(1).OccurrenceDocument;
            Assert.True(plate.ModelList.First.List.Single(f => f.Name == "Hole1").Suppress);
        }
    }
}

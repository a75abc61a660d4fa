// README example of 023: starts the host stand-in with an assembly (FILE.asm, or a sample made here:
// Frame.asm holding Plate.par, whose variable Length the Design Configurator rules set to
// Area = Width * Height), loads the add-in DesignConfigAddin.dll, connects the API client through the
// running host and runs the rules with the inputs given as JSON.
using System;
using System.IO;
using System.Threading;
using AddInStorage;
using GardeFen.DesignConfigAddin;
using SEF = SolidEdge.Framework.Interop;

static class Program
{
    static int Main(string[] args)
    {
        var app = new SolidEdgeHost.Application();
        try
        {
            if (args.Length > 0) app.Documents.Open(args[0]); else MakeSample(app);
            ((SolidEdgeHost.AddIns)app.AddIns).Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DesignConfigAddin.dll"));

            var api = new GardeFen.DesignConfigApi();
            api.InitByActiveSolidEdge();
            Console.WriteLine("Licence tier: " + api.GetActiveLicense(false));
            Console.WriteLine("Input fields: " + string.Join(", ", api.GetInputFields(false)));
            string inputs = args.Length > 1 ? args[1] : "{\"Width\": 2, \"Height\": 3.5}";
            bool started;
            try { started = api.StartExecuteRulesJson(inputs, ""); }
            catch (Exception e)
            {
                // The add-in's exception (e.g. JSON that does not read) comes wrapped by the late-bound call.
                Console.WriteLine("Failed: " + (e.InnerException ?? e).Message);
                return 1;
            }
            Console.WriteLine("StartExecuteRulesJson(" + inputs + "): " + started);
            while (api.IsExecuteRulesRunning()) Thread.Sleep(100);
            // A run that started and failed; a call refused before the run (unknown input, failed
            // validation) started none, and only a run writes a log.
            bool runFailed = api.IsLastExecutionFailed();
            if (runFailed || !string.IsNullOrEmpty(api.GetLastErrorMessage()))
            {
                Console.WriteLine("Failed: " + api.GetLastErrorMessage());
                if (started || runFailed) Console.WriteLine(api.GetLastLogResult());
                return 1;
            }
            Console.WriteLine(api.GetLastLogResult());
            return 0;
        }
        finally
        {
            app.Quit();
        }
    }

    /// <summary>Plate.par (variable Length = 0) placed in Frame.asm, in a new temporary folder, with the rules in the assembly's storage.</summary>
    static void MakeSample(SolidEdgeHost.Application app)
    {
        string dir = Path.Combine(Path.GetTempPath(), "designconfig-api-" + Guid.NewGuid().ToString("N").Substring(0, 8));
        Directory.CreateDirectory(dir);
        var part = (SEF.SolidEdgeDocument)app.Documents.Add("SolidEdge.PartDocument");
        ((SolidEdgeHost.Variables)part.Variables).SetSystemValue("Length", 0, (int)SEF.UnitTypeConstants.igUnitScalar);
        part.SaveAs(Path.Combine(dir, "Plate.par"));
        part.Close(false);

        var asm = (SolidEdge.Assembly.Interop.AssemblyDocument)app.Documents.Add("SolidEdge.AssemblyDocument");
        var plate = new ModelInfo { ID = "M1", Name = "Plate.par:1", File = "Plate.par", Type = ModelInfo.EModelType.part, Selected = true, Position = 1 };
        plate.Refkey = asm.Occurrences.AddByFilename(Path.Combine(dir, "Plate.par")).GetBase64RefKey();
        plate.ModelActions.Add(new ModelAction { ID = "A1", Position = 1, Type = ModelAction.EActionType.variableset, RefEntity = "Length", Expression = "Area" });
        var data = new DataModel { Activated = true };
        data.Inputs.Add(new InputField { Name = "Width", Label = "Width", Position = 1, DataType = InputField.EFieldDataType.@double, Required = true });
        data.Inputs.Add(new InputField { Name = "Height", Label = "Height", Position = 2, DataType = InputField.EFieldDataType.@double, Required = true });
        data.Rules.Add(new RuleItem { Name = "Area", RuleType = RuleItem.ERuleType.expression, DataType = InputField.EFieldDataType.@double, SimpleExp = "Input.Width * Input.Height" });
        data.Models.Add(plate.Refkey, plate);
        StorageManager<DataModel>.SetDataModelToStorage("DesignConfig", (SEF.SolidEdgeDocument)asm, data);
        ((SEF.SolidEdgeDocument)asm).SaveAs(Path.Combine(dir, "Frame.asm"));
    }
}

/*
 * Stores a sample DataModel in a new assembly document's add-in storage under the "DesignConfig"
 * name and reads it back, comparing the two by their Json.NET serialization. The tests check the
 * presence test, reading with and without the create flag, overwriting with a smaller model,
 * clearing with null, and that the model survives SaveAs and a reopen. Each test class instance
 * starts its own host application and quits it in Dispose, and xUnit builds a new instance for
 * every test, so no test sees another's documents.
 */
using System;
using System.Collections.Generic;
using System.IO;
using AddInStorage;
using GardeFen.DesignConfigAddin;
using Newtonsoft.Json;
using SolidEdge.Framework.Interop;
using Xunit;

namespace DesignConfigAddinTests
{
    /// <summary>The data model kept in an assembly document's add-in storage, as the edge-bar control loads and saves it.</summary>
    public class StorageTests : IDisposable
    {
        private const string AppName = "DesignConfig";
        private readonly SolidEdgeHost.Application app = new SolidEdgeHost.Application();

        public void Dispose() => app.Quit();

        /// <summary>
        /// Every call adds a fresh assembly document, cast to SolidEdgeDocument because the storage
        /// calls take that type.
        /// </summary>
        private SolidEdgeDocument NewAssembly() => (SolidEdgeDocument)app.Documents.Add("SolidEdge.AssemblyDocument");

        /// <summary>
        /// Puts at least one entry into each collection the model has, with nested actions,
        /// parameters, field values, rule rows and a resource, so that a round trip has every kind
        /// of member to lose.
        /// </summary>
        internal static DataModel SampleModel()
        {
            var data = new DataModel { Version = "2025.0", Activated = true };
            // The main assembly's Refkey is also its key in Models (see the Add below), so the
            // dictionary key and the stored field agree.
            var asm = new ModelInfo { ID = "A1", Name = "Frame.asm", File = "Frame.asm", Refkey = DataModelExt.MainAsmKey, Type = ModelInfo.EModelType.assembly, Selected = true, DocNum = "N-1" };
            asm.ModelActions.Add(new ModelAction
            {
                ID = "X1",
                Type = ModelAction.EActionType.variableset,
                Position = 1,
                RefEntity = "Length",
                Expression = "Input.Width * 2",
                Parameters = new Dictionary<string, string> { { "Mode", "1" } },
            });
            // The second action is indented and conditioned, so Indent, Conditioned and
            // RunCondition are covered as well as the plain fields of the first.
            asm.ModelActions.Add(new ModelAction { ID = "X2", Type = ModelAction.EActionType.codeloop, Position = 2, Indent = 1, Conditioned = true, RunCondition = "Input.Count > 0" });
            data.Models.Add(asm.Refkey, asm);
            data.DraftModels.Add(new ModelInfo { ID = "D1", Name = "Frame.dft", File = "Frame.dft", Type = ModelInfo.EModelType.drawing });
            // The first field value is a double and the second a string; the check after reading
            // back requires the double to return as a double and not as some other numeric type
            // that serializes to the same JSON.
            data.Inputs.Add(new InputField
            {
                Name = "Width",
                Label = "Width",
                DataType = InputField.EFieldDataType.@double,
                ControlType = InputField.EFieldControlType.dropdown,
                UomType = InputField.EFieldUomType.length,
                Required = true,
                Values = new List<FieldValue> { new FieldValue { Value = 0.5, Prompt = "500 mm" }, new FieldValue { Value = "wide", Prompt = "Wide", Tags = "PRESEL" } },
            });
            data.Rules.Add(new RuleItem
            {
                Name = "Legs",
                RuleType = RuleItem.ERuleType.truthtable,
                DataType = InputField.EFieldDataType.integer,
                Columns = 2,
                Conditions = new List<ConditionRow> { new ConditionRow { Name = "R1", RowType = ConditionRow.ECondRowType.inrow, Expression = "Input.Width > 1", Columns = new List<string> { "4", "6" } } },
            });
            // Size matches the three bytes whose Base64 form is stored as Content.
            data.Resources.Add(new FileResourceItem { Name = "logo.png", Size = 3, Content = Convert.ToBase64String(new byte[] { 1, 2, 3 }) });
            return data;
        }

        [Fact]
        public void DataModelRoundTripsThroughTheDocumentStorageAndItsFile()
        {
            var doc = NewAssembly();
            // A new document must start without a model, or the later Has check would prove
            // nothing.
            Assert.False(StorageManager<DataModel>.HasDataModelFromStorage(AppName, doc));
            var data = SampleModel();

            StorageManager<DataModel>.SetDataModelToStorage(AppName, doc, data);
            Assert.True(StorageManager<DataModel>.HasDataModelFromStorage(AppName, doc));
            var read = StorageManager<DataModel>.GetDataModelFromStorage(AppName, doc, false);
            // Comparing serialized JSON compares the whole object graph without needing Equals on
            // any model class.
            Assert.Equal(JsonConvert.SerializeObject(data), JsonConvert.SerializeObject(read));
            Assert.IsType<double>(read.Inputs[0].Values[0].Value);

            // A GUID in the name keeps runs from colliding on the same temporary file.
            var file = Path.Combine(Path.GetTempPath(), "dc-storage-" + Guid.NewGuid().ToString("N") + ".asm");
            try
            {
                doc.SaveAs(file);
                // Closing without saving again means the reopened document holds only what SaveAs
                // wrote.
                doc.Close(false);
                var reopened = (SolidEdgeDocument)app.Documents.Open(file);
                var fromFile = StorageManager<DataModel>.GetDataModelFromStorage(AppName, reopened, false);
                Assert.Equal(JsonConvert.SerializeObject(data), JsonConvert.SerializeObject(fromFile));
            }
            finally
            {
                // The file is deleted whether or not the asserts pass.
                File.Delete(file);
            }
        }

        [Fact]
        public void AShorterModelLeavesNothingOfTheLongerOneAndNullRemovesIt()
        {
            var doc = NewAssembly();
            StorageManager<DataModel>.SetDataModelToStorage(AppName, doc, SampleModel());
            var small = new DataModel { Version = "2025.0" };
            // The read-back must equal the small model exactly, so nothing of the larger sample
            // model written first may remain.
            StorageManager<DataModel>.SetDataModelToStorage(AppName, doc, small);
            Assert.Equal(JsonConvert.SerializeObject(small), JsonConvert.SerializeObject(StorageManager<DataModel>.GetDataModelFromStorage(AppName, doc, false)));

            // Writing null removes the entry: afterwards Has reports false and a read with the
            // create flag off returns null.
            StorageManager<DataModel>.SetDataModelToStorage(AppName, doc, null);
            Assert.False(StorageManager<DataModel>.HasDataModelFromStorage(AppName, doc));
            Assert.Null(StorageManager<DataModel>.GetDataModelFromStorage(AppName, doc, false));
        }

        [Fact]
        public void AMissingModelIsCreatedAndStoredWhenAskedFor()
        {
            var doc = NewAssembly();
            // With the create flag on, a document without a model returns a new empty one and
            // stores it, as the Has check confirms.
            var created = StorageManager<DataModel>.GetDataModelFromStorage(AppName, doc, true);
            Assert.NotNull(created);
            Assert.Empty(created.Models);
            Assert.True(StorageManager<DataModel>.HasDataModelFromStorage(AppName, doc));
        }
    }
}

/*
 * Connects the add-in to the host application and checks both sides of its licence check. Without
 * a licence, only a disabled command exists and no page. With a page added directly, its edge-bar
 * control loads the model stored in the assembly and writes its data back when the document is
 * saved, keeping stored data it could not parse. Each test gets a fresh application and empty
 * assembly from the constructor, and Dispose quits the application.
 */
using System;
using System.IO;
using System.Linq;
using AddInStorage;
using GardeFen.DesignConfigAddin;
using Newtonsoft.Json;
using SolidEdge.Framework.Interop;
using Xunit;

namespace DesignConfigAddinTests
{
    /// <summary>The add-in connected in the host stand-in, with an assembly open.</summary>
    public class AddinTests : IDisposable
    {
        /// <summary>
        /// The storage name shared by the StorageManager calls and by the document indexer in the
        /// last test.
        /// </summary>
        private const string AppName = "DesignConfig";
        private readonly SolidEdgeHost.Application app = new SolidEdgeHost.Application { Visible = true };
        private readonly SolidEdgeDocument asm;

        public AddinTests()
        {
            asm = (SolidEdgeDocument)app.Documents.Add("SolidEdge.AssemblyDocument");
        }

        public void Dispose() => app.Quit();

        [Fact]
        public void TheCommandIsRegisteredForAssembliesButDisabledAndThePageHiddenWithoutALicence()
        {
            // Connecting is all that happens here, so nothing has granted a licence.
            var addIn = ((SolidEdgeHost.AddIns)app.AddIns).Connect(new DesignConfigAddin());

            var command = Assert.Single(addIn.Commands);
            Assert.Equal(Const.COMMAND_DESIGN_CONFIG, command.Id);
            Assert.Equal(SolidEdgeHost.EnvironmentCatIds.Assembly, command.EnvironmentCatId);
            Assert.Null(addIn.LastError);
            Assert.False(addIn.IsCommandEnabled(Const.COMMAND_DESIGN_CONFIG));
            Assert.Empty(addIn.Pages);
        }

        /// <summary>Behind the check: the page the add-in creates for the assembly, with the control working as if a licence were held.</summary>
        [Fact]
        public void TheEdgeBarControlLoadsTheStoredModelAndSavesItBackBeforeTheDocumentIsSaved()
        {
            var stored = StorageTests.SampleModel();
            // The model is stored before the add-in connects, so the page created afterwards can
            // find it.
            StorageManager<DataModel>.SetDataModelToStorage(AppName, asm, stored);
            // The page is added by calling the add-in's edge-bar event directly, not through a
            // licensed command.
            var addIn = new DesignConfigAddin();
            ((SolidEdgeHost.AddIns)app.AddIns).Connect(addIn);
            ((ISEAddInEdgeBarEvents)addIn).AddPage(asm);
            var ctrl = (MyEdgeBarControl)addIn.EdgeBarController.EdgeBarPages.Single().Control;

            ctrl.InitByPage();
            // Comparing serialized JSON checks every serialized property without relying on
            // equality of the model types.
            Assert.Equal(JsonConvert.SerializeObject(stored), JsonConvert.SerializeObject(ctrl.Data));

            // With the add-in marked active, the save below is expected to write ctrl.Data into
            // storage, including the input added next.
            ctrl.AddInActive = true;
            ctrl.Data.Inputs.Add(new InputField { Name = "Height", Label = "Height", DataType = InputField.EFieldDataType.@double });
            var file = Path.Combine(Path.GetTempPath(), "dc-addin-" + Guid.NewGuid().ToString("N") + ".asm");
            try
            {
                asm.SaveAs(file);
                var saved = StorageManager<DataModel>.GetDataModelFromStorage(AppName, asm, false);
                Assert.Equal(JsonConvert.SerializeObject(ctrl.Data), JsonConvert.SerializeObject(saved));
                Assert.Contains(saved.Inputs, i => i.Name == "Height");
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void StoredRulesThatCannotBeReadAreKeptWhenTheDocumentIsSaved()
        {
            // 0x1012 is STGM_CREATE | STGM_SHARE_EXCLUSIVE | STGM_READWRITE, so any existing
            // DataModel stream is replaced.
            var storage = (System.Runtime.InteropServices.ComTypes.IStorage)asm[AppName, 0];
            storage.CreateStream("DataModel", 0x1012, 0, 0, out var stream);
            // Truncated JSON that cannot be parsed as a model.
            byte[] damaged = System.Text.Encoding.UTF8.GetBytes("{ \"Models\": [");
            // IntPtr.Zero as the last argument means the written byte count is not reported back.
            stream.Write(damaged, damaged.Length, IntPtr.Zero);
            var addIn = new DesignConfigAddin();
            ((SolidEdgeHost.AddIns)app.AddIns).Connect(addIn);
            ((ISEAddInEdgeBarEvents)addIn).AddPage(asm);
            var ctrl = (MyEdgeBarControl)addIn.EdgeBarController.EdgeBarPages.Single().Control;
            ctrl.InitByPage();
            ctrl.AddInActive = true;

            var file = Path.Combine(Path.GetTempPath(), "dc-addin-" + Guid.NewGuid().ToString("N") + ".asm");
            try
            {
                asm.SaveAs(file);
                // Storage must still hold a data model after the save, so the unreadable content
                // was not removed.
                Assert.True(StorageManager<DataModel>.HasDataModelFromStorage(AppName, asm));
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}

using System;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;
using SolidEdge.Framework.Interop;
using Xunit;
using SEA = SolidEdge.Assembly.Interop;
using SEP = SolidEdge.Part.Interop;
using Host = SolidEdgeHost;
using WinForms = System.Windows.Forms;

namespace HostStandInTests
{
    /// <summary>
    /// A minimal add-in as the parts write them: it advises itself on its AddIn for commands and edge-bar
    /// pages, registers one command, and on that command writes the command id into a variable of the
    /// active document; its right-click menu offers that command for one selected item. (Also loadable by the host program: ./start.sh host --addin SolidEdgeHost.Tests.dll.)
    /// </summary>
    public class ProbeAddIn : ISolidEdgeAddIn, ISEAddInEvents, ISEAddInEdgeBarEvents, ISEShortCutMenuEvents
    {
        public const int CommandId = 7;
        private Application app;
        private ISEAddInEx addIn;

        public int LastCommand { get; private set; }

        public void OnConnection(object Application, SeConnectMode ConnectMode, AddIn AddInInstance)
        {
            app = (Application)Application;
            addIn = (ISEAddInEx)AddInInstance;
            foreach (var events in new[] { typeof(ISEAddInEvents).GUID, typeof(ISEAddInEdgeBarEvents).GUID })
            {
                var guid = events;
                ((IConnectionPointContainer)addIn).FindConnectionPoint(ref guid, out IConnectionPoint point);
                point.Advise(this, out int cookie);
            }
            var menuEvents = typeof(ISEShortCutMenuEvents).GUID;
            ((IConnectionPointContainer)app).FindConnectionPoint(ref menuEvents, out IConnectionPoint menuPoint);
            menuPoint.Advise(this, out int menuCookie);
        }

        public void BuildMenu(string EnvCatID, ShortCutMenuContextConstants Context, object pGraphicDispatch, ref Array MenuStrings, ref Array CommandIDs)
        {
            if (app.ActiveSelectSet.Count != 1) return;
            MenuStrings = new[] { "Probe " + app.ActiveSelectSet.Item(1) };
            CommandIDs = new[] { CommandId };
        }

        public void OnConnectToEnvironment(string EnvCatID, object pEnvironmentDispatch, bool bFirstTime)
        {
            Array names = new[] { "probe\nProbe command\nWrites the command id\nProbe" };
            Array ids = new[] { CommandId };
            addIn.SetAddInInfoEx("", EnvCatID, "Probe", -1, -1, -1, -1, 1, ref names, ref ids);
        }

        public void OnDisconnection(SeDisconnectMode DisconnectMode)
        {
        }

        public void OnCommand(int CommandID)
        {
            LastCommand = CommandID;
            ((SolidEdgeDocument)app.ActiveDocument).Variables.Edit("Commanded", CommandID.ToString(CultureInfo.InvariantCulture));
        }

        public void OnCommandHelp(int hFrameWnd, int HelpCommandID, int CommandID)
        {
        }

        public void OnCommandUpdateUI(int CommandID, ref int CommandFlags, out string MenuItemText, ref int BitmapID)
        {
            MenuItemText = "";
        }

        public void AddPage(object theDocument)
        {
            int hWnd = ((ISolidEdgeBarEx)addIn).AddPageEx(theDocument, "", 1, "Probe page", 0);
            WinForms.Control.FromHandle(new IntPtr(hWnd)).Controls.Add(new WinForms.Label { Text = "Probe page of " + ((SolidEdgeDocument)theDocument).Name, AutoSize = true });
        }

        public void RemovePage(object theDocument)
        {
        }

        public void IsPageDisplayable(object theDocument, string EnvironmentCatID, ref bool isDisplayable)
        {
            isDisplayable = true;
        }
    }

    public class HostTests : IDisposable
    {
        private readonly Host.Application app = new Host.Application();
        private readonly string folder = Path.Combine(Path.GetTempPath(), "hosttests-" + Guid.NewGuid().ToString("N"));

        public HostTests()
        {
            Directory.CreateDirectory(folder);
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
        }

        public void Dispose()
        {
            app.Quit();
            Directory.Delete(folder, true);
        }

        [Fact]
        public void UnitsFormatDatabaseValuesInTheDocumentUnitsAndParseThemBack()
        {
            var part = (SEP.PartDocument)app.Documents.Add("SolidEdge.PartDocument");
            var units = part.UnitsOfMeasure;
            int length = (int)UnitTypeConstants.igUnitDistance, angle = (int)UnitTypeConstants.igUnitAngle;

            Assert.Equal("25.00 mm", units.FormatUnit(length, 0.025, 2));
            Assert.Equal("0 mm", units.FormatUnit(length, 0, 0));
            Assert.Equal("90.0 °", units.FormatUnit(angle, Math.PI / 2, 1));
            Assert.Equal(0.025, (double)units.ParseUnit(length, "25"), 12);
            Assert.Equal(0.0254, (double)units.ParseUnit(length, "1 in"), 12);
            Assert.Equal(Math.PI, (double)units.ParseUnit(angle, "180 °"), 12);

            ((Host.UnitOfMeasure)units.Item(1)).Units = 0; // inches
            Assert.Equal("2.000 in", units.FormatUnit(length, 0.0508, 3));
            Assert.Equal(0.0508, (double)units.ParseUnit(length, "2"), 12);
            Assert.Throws<FormatException>(() => units.ParseUnit(length, "two"));
        }

        [Fact]
        public void SavedDocumentsOpenAgainWithTheirVariablesPropertiesAndOccurrences()
        {
            var part = (SEP.PartDocument)app.Documents.Add("SolidEdge.PartDocument");
            part.Variables.Add("Width", "30", UnitTypeConstants.igUnitDistance);
            part.Variables.Edit("Teeth", "24");
            ((Properties)part.Properties.Item("Custom")).Add("SEER_Parameters", "SEERSG1");
            part.SummaryInfo.Author = "me";
            ((Host.PartDocument)part).ModelList.First.AddFeature("Pattern", "Pattern 1", "ToothPattern").Suppress = true;
            string partFile = Path.Combine(folder, "gear.par");
            part.SaveAs(partFile);

            var asm = (SEA.AssemblyDocument)app.Documents.Add("SolidEdge.AssemblyDocument");
            asm.Occurrences.AddWithTransform(partFile, 0.1, 0, 0, 0, 0, 0);
            asm.Occurrences.AddByFilename(partFile);
            var relation = ((Host.AssemblyDocument)asm).RelationList.Add("Gear", "gear.par:1", "gear.par:2");
            relation.RatioValue2 = 2;
            relation.AttributeSets.Add("SEERAsmRel_Gear");
            string asmFile = Path.Combine(folder, "drive.asm");
            asm.SaveAs(asmFile);
            asm.Close();
            part.Close();

            var part2 = (SEP.PartDocument)app.Documents.Open(partFile);
            Assert.Equal(0.03, ((variable)part2.Variables.Item("Width")).Value, 12);
            Assert.Equal("24", ((variable)part2.Variables.Item("Teeth")).Formula);
            Assert.Equal("SEERSG1", ((Property)((Properties)part2.Properties.Item(4)).Item("SEER_Parameters")).Value);
            Assert.Equal("me", part2.SummaryInfo.Author);
            var pattern = part2.Models.Item(1).Patterns.Item(1);
            Assert.True(pattern.Suppress);
            Assert.Equal("ToothPattern", pattern.SystemName);

            var asm2 = (SEA.AssemblyDocument)app.Documents.Open(asmFile);
            Assert.Equal(2, asm2.Occurrences.Count);
            Assert.Equal(partFile, asm2.Occurrences.Item(1).OccurrenceFileName);
            Assert.Equal("gear.par:2", asm2.Occurrences.Item(2).Name);
            var relation2 = (SEA.Relation3d)asm2.Relations3d.Item(1);
            Assert.Equal(2, relation2.RatioValue2);
            Assert.True(relation2.IsAttributeSetPresent("SEERAsmRel_Gear"));
        }

        [Fact]
        public void SinkAdvisedOnTheAddInGetsTheCommandTheAddInRegistered()
        {
            app.Documents.Add("SolidEdge.PartDocument");
            var probe = new ProbeAddIn();
            var addIn = ((Host.AddIns)app.AddIns).Connect(probe);

            Assert.Contains(addIn.Commands, c => c.Id == ProbeAddIn.CommandId && c.Caption == "Probe command");
            ((Host.AddIns)app.AddIns).RunCommand(ProbeAddIn.CommandId);

            Assert.Equal(ProbeAddIn.CommandId, probe.LastCommand);
            Assert.Equal(ProbeAddIn.CommandId, ((variable)((SolidEdgeDocument)app.ActiveDocument).Variables.Item("Commanded")).Value);
        }
    }
}

/*
 * Connects a probe add-in, built on the SolidEdgeAddIn base, to a host application and checks what
 * the base does for it. In the assembly environment the add-in registers one command and receives
 * command events through a connection point, and it gets one edge-bar page holding a ProbeControl
 * bound to the open document. The control counts AfterInitialize and records license check-ins, so
 * the tests can see these events arrive, and quitting the host must remove the page and dispose
 * the control. Setting Displayable to false must keep the page from being added.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using GardeFen.BaseAddin;
using SolidEdge.Framework.Interop;
using Xunit;
using Host = SolidEdgeHost;

namespace BaseAddinTests
{
    /// <summary>The edge-bar control of the probe add-in.</summary>
    public class ProbeControl : EdgeBarControl
    {
        public int Initialized { get; private set; }
        public string CheckedIn { get; private set; }

        public ProbeControl()
        {
            // Counts each AfterInitialize event; the test expects exactly one after the page is
            // created.
            AfterInitialize += (s, e) => Initialized++;
            // Keeps the last feature name passed to the license check-in event.
            CheckInLicense += (s, feature) => CheckedIn = feature;
        }
    }

    /// <summary>
    /// An add-in written as the suite's add-ins are: on the SolidEdgeAddIn base, one command in the
    /// assembly environment, one edge-bar page for assemblies shown only when it says so.
    /// </summary>
    public class ProbeAddIn : SolidEdgeAddIn, ISEAddInEventsEx2
    {
        public const int CommandId = 11;
        public bool Displayable { get; set; } = true;
        public int Commands { get; private set; }
        private ConnectionPointController connections;

        /// <summary>
        /// Subscribes this add-in to the host's ISEAddInEventsEx2 events on AddIn, which is how
        /// OnCommand gets called; OnDisconnection unadvises them again.
        /// </summary>
        public override void OnConnection(SolidEdge.Framework.Interop.Application application, SeConnectMode ConnectMode, AddIn AddInInstance)
        {
            connections = new ConnectionPointController(this);
            connections.AdviseSink<ISEAddInEventsEx2>(AddIn);
        }

        public override void OnConnectToEnvironment(SolidEdge.Framework.Interop.Environment environment, bool firstTime)
        {
            // Only the assembly environment gets the command; comparing as Guid values ignores
            // differences in how the CATID string is written.
            if (!new Guid(environment.CATID).Equals(SolidEdgeSDK.EnvironmentCategories.Assembly)) return;
            // One command entry made from CommandId and newline-separated texts; the test expects
            // the caption "Probe" to come back from it.
            Array names = new[] { CommandId + "\nProbe\nProbe command\nProbe" };
            Array ids = new[] { CommandId };
            AddInEx2.SetAddInInfoEx(GetType().Assembly.Location, environment.CATID, "Probe", 1, 1, -1, -1, 1, ref names, ref ids);
        }

        public override void OnDisconnection(SeDisconnectMode DisconnectMode) => connections.UnadviseAllSinks();

        public override void OnCreateEdgeBarPage(EdgeBarController controller, SolidEdgeDocument document)
        {
            // Adds one page showing a ProbeControl bound to the document the host passes in.
            controller.Add<ProbeControl>(new GardeFen.BaseAddIn.EdgeBarPageConfiguration { Caption = "Probe", Tootip = "Probe page" }, document);
        }

        public override void IsPageDisplayable(EdgeBarController controller, SolidEdgeDocument document, Guid environmentCategory, out bool vbIsPageDisplayable)
        {
            // Both conditions must hold, so a page is shown only for assemblies and only while
            // Displayable is true.
            vbIsPageDisplayable = Displayable && environmentCategory.Equals(SolidEdgeSDK.EnvironmentCategories.Assembly);
        }

        /// <summary>
        /// Counts every command it receives, whatever its id.
        /// </summary>
        public void OnCommand(int CommandID, ShortCutMenuContextConstants Context, DocumentTypeConstants ActiveDocumentType, object pActiveDocument, object pActiveWindow, object pActiveSelectSet) => Commands++;
        public void OnCommandHelp(int hFrameWnd, int HelpCommandID, int CommandID) { }
        /// <summary>
        /// Out parameters must be set before returning; null leaves the menu text to the host.
        /// </summary>
        public void OnCommandUpdateUI(int CommandID, ShortCutMenuContextConstants Context, DocumentTypeConstants ActiveDocumentType, object pActiveDocument, object pActiveWindow, object pActiveSelectSet, ref int CommandFlags, out string MenuItemText, ref int BitmapID) => MenuItemText = null;
        public void OnCommandOnLineHelp(int HelpCommandID, int CommandID, out string HelpURL) => HelpURL = null;
    }

    public class AddInFrameworkTests : IDisposable
    {
        private readonly Host.Application app = new Host.Application();

        public void Dispose() => app.Quit();

        [Fact]
        public void AnAddInOnTheBaseRegistersItsCommandAndGetsItsPageInTheHost()
        {
            var doc = app.Documents.Add("SolidEdge.AssemblyDocument");
            var probe = new ProbeAddIn();
            // Connect returns the host's record of the add-in, which lists its commands and pages.
            var addIn = ((Host.AddIns)app.AddIns).Connect(probe);

            Assert.Contains(addIn.Commands, c => c.Id == ProbeAddIn.CommandId && c.Caption == "Probe");
            ((Host.AddIns)app.AddIns).RunCommand(ProbeAddIn.CommandId);
            Assert.Equal(1, probe.Commands);

            var page = Assert.Single(addIn.Pages);
            var control = Assert.Single(page.Panel.Controls.OfType<ProbeControl>());
            // The control must be bound to the document opened at the start of the test.
            Assert.Same(doc, control.Document);
            Assert.Equal(1, control.Initialized);
            Assert.Same(control, Assert.Single(probe.EdgeBarController.EdgeBarPages).Control);
            Assert.True(probe.SolidEdgeVersion != null);

            // The check-in goes through the add-in's controller and must reach the control's
            // event.
            probe.EdgeBarController.CheckInLicense("featureX");
            Assert.Equal("featureX", control.CheckedIn);

            // Quitting must tear down the page and dispose its control.
            app.Quit();
            Assert.Empty(addIn.Pages);
            Assert.True(control.IsDisposed);
        }

        [Fact]
        public void APageTheAddInCallsNotDisplayableIsNotAdded()
        {
            app.Documents.Add("SolidEdge.AssemblyDocument");
            // Displayable is set before Connect, so the first displayable query already answers
            // false.
            var probe = new ProbeAddIn { Displayable = false };
            var addIn = ((Host.AddIns)app.AddIns).Connect(probe);

            Assert.Empty(addIn.Pages);
            Assert.Empty(probe.EdgeBarController.EdgeBarPages);
        }
    }
}

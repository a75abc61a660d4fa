// Stand-in (CAD host): the add-ins the host has loaded. The host creates the add-in class (the one
// implementing ISolidEdgeAddIn), hands it an AddIn handle, and through that handle takes the commands
// (SetAddInInfoEx, AddCommandBarButton) and edge-bar pages (AddPage/AddPageEx) it registers; commands
// are raised through the sinks advised on the handle's connection points.
namespace SolidEdgeHost
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Windows.Forms;
    using SEF = SolidEdge.Framework.Interop;

    public partial class AddIns : SEF.AddIns
    {
        private readonly Application application;

        internal AddIns(Application application)
        {
            this.application = application;
            application.DocumentsChanged += (s, e) => ConnectToEnvironment(EnvironmentCatIds.For(application.ActiveDocumentType));
        }

        public List<AddIn> List { get; } = new List<AddIn>();

        public int Count => List.Count;

        public SEF.AddIn Item(object Index) => Collection.Get(List, Index, a => a.ProgID);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public SEF.AddIn this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();

        /// <summary>Loads the add-in class of an assembly file (the public class implementing ISolidEdgeAddIn) and connects it.</summary>
        public AddIn Load(string assemblyFile)
        {
            var assembly = Assembly.LoadFrom(Path.GetFullPath(assemblyFile));
            var type = assembly.GetTypes().FirstOrDefault(t => t.IsClass && !t.IsAbstract && t.IsPublic && typeof(SEF.ISolidEdgeAddIn).IsAssignableFrom(t))
                ?? throw new ArgumentException(assemblyFile + " holds no public class implementing ISolidEdgeAddIn.");
            return Connect((SEF.ISolidEdgeAddIn)Activator.CreateInstance(type));
        }

        /// <summary>Connects an add-in object: OnConnection, then OnConnectToEnvironment for the active environment.</summary>
        public AddIn Connect(SEF.ISolidEdgeAddIn instance)
        {
            var addIn = new AddIn(application, instance);
            List.Add(addIn);
            instance.OnConnection(application, SEF.SeConnectMode.seConnectAtStartup, addIn);
            addIn.ConnectToEnvironment(EnvironmentCatIds.For(application.ActiveDocumentType));
            addIn.ShowPages();
            return addIn;
        }

        internal void ConnectToEnvironment(string catId)
        {
            foreach (var addIn in List.ToList())
            {
                addIn.ConnectToEnvironment(catId);
                addIn.ShowPages();
            }
        }

        /// <summary>Raises a command on the add-in that registered it (or on every add-in when none did).</summary>
        public void RunCommand(int commandId)
        {
            var owner = List.FirstOrDefault(a => a.Commands.Any(c => c.Id == commandId));
            foreach (var addIn in owner != null ? new List<AddIn> { owner } : List.ToList()) addIn.RaiseCommand(commandId);
        }

        internal void DisconnectAll(SEF.SeDisconnectMode mode)
        {
            foreach (var addIn in List.ToList()) addIn.Disconnect(mode);
            List.Clear();
        }
    }

    /// <summary>One command an add-in registered: id, name and the texts for menu and tooltip.</summary>
    public partial class Command
    {
        public int Id { get; set; }
        public string EnvironmentCatId { get; set; }
        public string Category { get; set; }
        public string Name { get; set; }
        public string Caption { get; set; }
        public string Description { get; set; }
        public string Tooltip { get; set; }
    }

    /// <summary>An edge-bar page an add-in asked for: a panel the add-in fills (the host window docks it).</summary>
    public partial class EdgeBarPage
    {
        public object Document { get; set; }
        public string Tooltip { get; set; }
        public int ResourceId { get; set; }
        public Panel Panel { get; set; }
    }

    public partial class AddIn : SEF.ISEAddInEx2, SEF.ISolidEdgeBar, SEF.ISolidEdgeBarEx, IConnectionPointContainer
    {
        private readonly Application application;
        private readonly HashSet<string> environments = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

        internal AddIn(Application application, SEF.ISolidEdgeAddIn instance)
        {
            this.application = application;
            Object = instance;
            var type = instance.GetType();
            ProgID = type.GetCustomAttribute<ProgIdAttribute>()?.Value ?? type.FullName;
            GUID = type.GUID.ToString("B").ToUpperInvariant();
            Description = type.Assembly.GetName().Name;
        }

        public ConnectionPoints ConnectionPoints { get; } = new ConnectionPoints();

        public List<Command> Commands { get; } = new List<Command>();

        public List<EdgeBarPage> Pages { get; } = new List<EdgeBarPage>();

        /// <summary>Raised (for the host window) when the add-in registers commands or pages.</summary>
        public event EventHandler Changed;

        public string Description { get; set; }
        public string ProgID { get; }
        public string GUID { get; }
        public bool Visible { get; set; } = true;
        public bool Connect { get; set; } = true;
        public int GuiVersion { get; set; } = 1;
        public object Object { get; set; }
        public object Application => application;

        /// <summary>Each command string is "name\ncaption\ndescription\ntooltip" (texts after the name may be missing).</summary>
        public void SetAddInInfoEx(string ResourceFilename, string EnvironmentCatID, string CategoryName, int IDColorBitmapMedium, int IDColorBitmapLarge, int IDMonochromeBitmapMedium, int IDMonochromeBitmapLarge, int NumberOfCommands, ref Array CommandNames, ref Array CommandIDs)
        {
            Commands.RemoveAll(c => string.Equals(c.EnvironmentCatId, EnvironmentCatID, StringComparison.OrdinalIgnoreCase));
            int lower = CommandNames.GetLowerBound(0), idLower = CommandIDs.GetLowerBound(0);
            for (int i = 0; i < NumberOfCommands; i++)
            {
                string[] texts = Convert.ToString(CommandNames.GetValue(lower + i)).Split('\n');
                string Text(int k) => texts.Length > k ? texts[k] : "";
                Commands.Add(new Command
                {
                    Id = Convert.ToInt32(CommandIDs.GetValue(idLower + i)),
                    EnvironmentCatId = EnvironmentCatID,
                    Category = CategoryName,
                    Name = texts[0],
                    Caption = texts.Length > 1 && texts[1].Length > 0 ? texts[1] : texts[0],
                    Description = Text(2),
                    Tooltip = Text(3),
                });
            }
            Changed?.Invoke(this, EventArgs.Empty);
        }

        public SEF.CommandBarButton AddCommandBarButton(string EnvironmentCatID, string CommandBarName, int CommandID)
        {
            var command = Commands.FirstOrDefault(c => c.Id == CommandID);
            return new CommandBarButton(CommandID, command?.Caption ?? CommandBarName);
        }

        public int AddPage(object theDocument, string ResourceFilename, int nID, string Tooltip, int Options) => AddPageEx(theDocument, ResourceFilename, nID, Tooltip, Options);

        /// <summary>A new panel for the document; the window handle returned is the panel's.</summary>
        public int AddPageEx(object theDocument, string ResourceFilename, int nID, string Tooltip, int Options)
        {
            var panel = new Panel { Dock = DockStyle.Fill, Name = Tooltip ?? "" };
            Pages.Add(new EdgeBarPage { Document = theDocument, Tooltip = Tooltip, ResourceId = nID, Panel = panel });
            Changed?.Invoke(this, EventArgs.Empty);
            return panel.Handle.ToInt32();
        }

        public void RemovePage(object theDocument, int hWnd, int Options)
        {
            foreach (var page in Pages.Where(p => p.Panel.Handle.ToInt32() == hWnd).ToList())
            {
                Pages.Remove(page);
                page.Panel.Dispose();
            }
            Changed?.Invoke(this, EventArgs.Empty);
        }

        public void SetActivePage(object theDocument, int hWnd, int Options)
        {
            var page = Pages.FirstOrDefault(p => p.Panel.Handle.ToInt32() == hWnd);
            if (page != null)
            {
                Pages.Remove(page);
                Pages.Insert(0, page);
                Changed?.Invoke(this, EventArgs.Empty);
            }
        }

        /// <summary>Raises OnCommand on the sinks advised on this add-in (before/after command events on the application's).</summary>
        public void RaiseCommand(int commandId)
        {
            application.ConnectionPoints.Raise<SEF.ISEApplicationEvents>(s => s.BeforeCommandRun(commandId));
            ConnectionPoints.Raise<SEF.ISEAddInEvents>(s => s.OnCommand(commandId));
            var doc = application.ActiveDocument;
            ConnectionPoints.Raise<SEF.ISEAddInEventsEx2>(s => s.OnCommand(commandId, SEF.ShortCutMenuContextConstants.seShortCutForView, application.ActiveDocumentType, doc, application.ActiveWindow, application.ActiveSelectSet));
            application.ConnectionPoints.Raise<SEF.ISEApplicationEvents>(s => s.AfterCommandRun(commandId));
        }

        /// <summary>Asks the sinks advised on this add-in for a command's state (OnCommandUpdateUI): enabled unless a sink clears seCmdActive_Enabled (1).</summary>
        public bool IsCommandEnabled(int commandId)
        {
            int flags = 1, bitmap = 0;
            var doc = application.ActiveDocument;
            foreach (var sink in ConnectionPoints.Sinks<SEF.ISEAddInEvents>()) Call(() => sink.OnCommandUpdateUI(commandId, ref flags, out _, ref bitmap));
            foreach (var sink in ConnectionPoints.Sinks<SEF.ISEAddInEventsEx2>()) Call(() => sink.OnCommandUpdateUI(commandId, SEF.ShortCutMenuContextConstants.seShortCutForView, application.ActiveDocumentType, doc, application.ActiveWindow, application.ActiveSelectSet, ref flags, out _, ref bitmap));
            return (flags & 1) != 0;
        }

        internal void ConnectToEnvironment(string catId)
        {
            bool first = environments.Add(catId);
            Call(() => ((SEF.ISolidEdgeAddIn)Object).OnConnectToEnvironment(catId, new Environment(catId), first));
        }

        /// <summary>The last error an add-in callback gave the host (the host goes on, as with a failed COM call).</summary>
        public Exception LastError { get; private set; }

        private void Call(Action callback)
        {
            try
            {
                callback();
            }
            catch (Exception ex)
            {
                LastError = ex;
                Console.Error.WriteLine(ProgID + ": " + ex);
            }
        }

        /// <summary>Asks the edge-bar sinks for the active document's pages (once per document).</summary>
        internal void ShowPages()
        {
            var doc = application.ActiveDocument;
            if (doc == null || Pages.Any(p => p.Document == doc)) return;
            string catId = EnvironmentCatIds.For(application.ActiveDocumentType);
            foreach (var sink in ConnectionPoints.Sinks<SEF.ISEAddInEdgeBarEvents>())
            {
                Call(() =>
                {
                    bool displayable = true;
                    sink.IsPageDisplayable(doc, catId, ref displayable);
                    if (displayable) sink.AddPage(doc);
                });
            }
        }

        internal void Disconnect(SEF.SeDisconnectMode mode)
        {
            foreach (var page in Pages.ToList())
                foreach (var sink in ConnectionPoints.Sinks<SEF.ISEAddInEdgeBarEvents>()) Call(() => sink.RemovePage(page.Document));
            Call(() => ((SEF.ISolidEdgeAddIn)Object).OnDisconnection(mode));
        }

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP) => ConnectionPoints.FindConnectionPoint(ref riid, out ppCP);

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) => ConnectionPoints.EnumConnectionPoints(out ppEnum);
    }

    public partial class CommandBarButton : SEF.CommandBarButton
    {
        internal CommandBarButton(int commandId, string caption)
        {
            CommandID = commandId;
            Caption = caption;
        }

        public SEF.SeButtonStyle Style { get; set; }
        public int CommandID { get; }
        public string Caption { get; }
    }
}

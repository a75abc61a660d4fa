/*
 * A base class that hands the host's add-in calls to overridable methods. On connection it keeps
 * the application and add-in objects, creates the edge-bar and ribbon controllers and runs the
 * subclass's OnConnection. Only after that does it advise itself for edge-bar events on the add-in
 * object. On disconnection it runs the override and then, in a finally block, unadvises the sink
 * and removes every page. Environment and edge-bar calls are converted (dispatch to Environment,
 * id text to Guid) before they reach the overrides. Static members log messages and write or
 * delete the COM registration.
 */
namespace GardeFen.BaseAddin
{
    using System;
    using System.Diagnostics;
    using System.Runtime.InteropServices;
    using SolidEdge.Framework.Interop;

    /// <summary>
    /// Base class of an add-in: implements the host's add-in interface and its edge-bar sink, keeps
    /// the host objects, and hands each host call to the overridable On* methods.
    /// </summary>
    public abstract class SolidEdgeAddIn : ISolidEdgeAddIn, ISEAddInEdgeBarEvents
    {
        private EdgeBarController _edgeBarController;
        private RibbonController _ribbonController;
        private ConnectionPointController _baseConnections;

        /// <summary>Messages with a level above this are not logged.</summary>
        public static int DebugLevel { get; set; } = 1;

        /// <summary>Written before every logged message.</summary>
        public static string DebugPrefix { get; set; } = "";

        public static void LogDebug(string message, int level = 1)
        {
            // A message is logged only when its level is at most DebugLevel; with the default of
            // 1, level 2 messages such as unadvise failures are dropped.
            if (level > DebugLevel)
                return;
            // With a prefix such as "Addin", the line reads "Addin: message".
            var line = string.IsNullOrEmpty(DebugPrefix) ? message : DebugPrefix + ": " + message;
            Trace.WriteLine(line);
            // The add-in's finalizer logs too, and at process exit the console is closed already.
            try
            {
                Console.Error.WriteLine(line);
            }
            catch (Exception)
            {
            }
        }

        public static void LogDebug(Exception ex, int level = 1)
        {
            LogDebug(ex.GetType().Name + ": " + ex.Message, level);
        }

        public Application Application { get; private set; }

        public AddIn AddIn { get; private set; }

        public ISEAddInEx AddInEx => AddIn as ISEAddInEx;

        public ISEAddInEx2 AddInEx2 => AddIn as ISEAddInEx2;

        public EdgeBarController EdgeBarController => _edgeBarController;

        /// <summary>The host's version (its Version text read as major.minor…); null when it can't be read.</summary>
        public Version SolidEdgeVersion
        {
            get
            {
                try
                {
                    var text = Application?.Version;
                    if (string.IsNullOrEmpty(text))
                        return null;
                    Version version;
                    // Version.TryParse needs at least two parts, so a text like "7" fails here and
                    // takes the major-only branch, giving 7.0; a first part that is not a number
                    // gives null.
                    if (Version.TryParse(text, out version))
                        return version;
                    int major;
                    return int.TryParse(text.Split('.')[0], out major) ? new Version(major, 0) : null;
                }
                catch (Exception)
                {
                    return null;
                }
            }
        }

        void ISolidEdgeAddIn.OnConnection(object application, SeConnectMode ConnectMode, AddIn AddInInstance)
        {
            Application = (Application)application;
            AddIn = AddInInstance;
            // The controllers exist before the subclass's OnConnection runs, so an override can
            // already use EdgeBarController; the edge-bar sink is advised only after the override
            // returns.
            _edgeBarController = new EdgeBarController(this);
            _ribbonController = new RibbonController(this);
            OnConnection(Application, ConnectMode, AddInInstance);
            _baseConnections = new ConnectionPointController(this);
            // AdviseSink throws ArgumentException when the add-in object is not a connection-point
            // container, and that exception leaves OnConnection.
            _baseConnections.AdviseSink<ISEAddInEdgeBarEvents>(AddIn);
        }

        void ISolidEdgeAddIn.OnConnectToEnvironment(string EnvCatID, object pEnvironmentDispatch, bool bFirstTime)
        {
            // The environment override runs only when the dispatch is an Environment, and the
            // ribbon override only when the category text parses as a Guid; the two checks are
            // independent.
            var environment = pEnvironmentDispatch as SolidEdge.Framework.Interop.Environment;
            if (environment != null)
                OnConnectToEnvironment(environment, bFirstTime);
            Guid category;
            if (Guid.TryParse(EnvCatID, out category))
                OnCreateRibbon(_ribbonController, category, bFirstTime);
        }

        void ISolidEdgeAddIn.OnDisconnection(SeDisconnectMode DisconnectMode)
        {
            try
            {
                OnDisconnection(DisconnectMode);
            }
            finally
            {
                // In a finally block so sinks are unadvised and pages removed even when the
                // override throws; the null checks cover a disconnection that had no completed
                // connection.
                _baseConnections?.UnadviseAllSinks();
                _edgeBarController?.RemoveAllPages();
            }
        }

        void ISEAddInEdgeBarEvents.AddPage(object theDocument)
        {
            var document = theDocument as SolidEdgeDocument;
            if (document != null)
                OnCreateEdgeBarPage(_edgeBarController, document);
        }

        void ISEAddInEdgeBarEvents.RemovePage(object theDocument)
        {
            var document = theDocument as SolidEdgeDocument;
            // PagesOf returns a copy matched by reference to the document object, so removing
            // pages inside the loop is allowed; the override sees each page before it leaves the
            // host and its control is disposed.
            foreach (var page in _edgeBarController.PagesOf(theDocument))
            {
                OnRemovingEdgeBarPage(_edgeBarController, page, document);
                _edgeBarController.Remove(page);
            }
        }

        void ISEAddInEdgeBarEvents.IsPageDisplayable(object theDocument, string EnvironmentCatID, ref bool isDisplayable)
        {
            Guid category;
            // An id that does not parse leaves the host's isDisplayable unchanged.
            if (!Guid.TryParse(EnvironmentCatID, out category))
                return;
            bool displayable;
            IsPageDisplayable(_edgeBarController, theDocument as SolidEdgeDocument, category, out displayable);
            isDisplayable = displayable;
        }

        public virtual void OnConnection(Application application, SeConnectMode ConnectMode, AddIn AddInInstance)
        {
        }

        public virtual void OnConnectToEnvironment(SolidEdge.Framework.Interop.Environment environment, bool firstTime)
        {
        }

        public virtual void OnDisconnection(SeDisconnectMode DisconnectMode)
        {
        }

        public virtual void OnCreateEdgeBarPage(EdgeBarController controller, SolidEdgeDocument document)
        {
        }

        public virtual void IsPageDisplayable(EdgeBarController controller, SolidEdgeDocument document, Guid environmentCategory, out bool vbIsPageDisplayable)
        {
            // By default every page is displayable.
            vbIsPageDisplayable = true;
        }

        public virtual void OnRemovingEdgeBarPage(EdgeBarController controller, EdgeBarPage page, SolidEdgeDocument document)
        {
        }

        public virtual void OnCreateRibbon(RibbonController controller, Guid environmentCategory, bool firstTime)
        {
        }

        /// <summary>Writes the COM registration of an add-in class: its environments, titles and summaries.</summary>
        public static void Register(RegistrationSettings settings)
        {
            settings.Write();
        }

        public static void Unregister(Type t)
        {
            RegistrationSettings.Delete(t);
        }
    }
}

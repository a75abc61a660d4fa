// Stand-in (CAD host): the add-in command and its mouse that 002's graphics picker drives (see
// stubs/SolidEdgeInterop/More.Picker.cs). The stand-in has no graphics window, so nothing is ever
// located or clicked: a command keeps its locate settings, tells its sinks when it starts
// (Activate) and when it is ended (Terminate, once Done is set).
namespace SolidEdgeHost
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices.ComTypes;
    using SEF = SolidEdge.Framework.Interop;

    public partial class Application
    {
        public object CreateCommand(int CmdFlag) => new RunningCommand(CmdFlag);
    }

    /// <summary>A command of an add-in; see the file's header.</summary>
    public class RunningCommand : SEF.ISECommand, IConnectionPointContainer
    {
        private readonly ConnectionPoints points = new ConnectionPoints();
        private bool done;

        public RunningCommand(int flags)
        {
            Flags = flags;
        }

        public int Flags { get; }
        public object Mouse { get; } = new CommandMouse();
        public SEF.SEReactionConstants OnEditOwnerChange { get; set; }
        public SEF.SEReactionConstants OnEnvironmentChange { get; set; }
        public bool Started { get; private set; }

        public bool Done
        {
            get { return done; }
            set
            {
                if (!value || done)
                    return;
                done = true;
                points.Raise<SEF.ISECommandEvents>(s => s.Terminate());
            }
        }

        public void Start()
        {
            Started = true;
            points.Raise<SEF.ISECommandEvents>(s => s.Activate());
        }

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP) => points.FindConnectionPoint(ref riid, out ppCP);
        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) => points.EnumConnectionPoints(out ppEnum);
    }

    /// <summary>The mouse of a command: its locate settings and filter.</summary>
    public class CommandMouse : SEF.ISEMouseEx3, IConnectionPointContainer
    {
        private readonly ConnectionPoints points = new ConnectionPoints();

        public bool EnabledMove { get; set; }
        public int WindowTypes { get; set; }
        public int DynamicsMode { get; set; }
        public int LocateMode { get; set; }
        public bool PathfinderLocate { get; set; }
        public bool InterDocumentLocate { get; set; }
        public List<int> LocateFilter { get; } = new List<int>();

        public void ClearLocateFilter() => LocateFilter.Clear();
        public void AddToLocateFilter(int Filter) => LocateFilter.Add(Filter);

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP) => points.FindConnectionPoint(ref riid, out ppCP);
        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) => points.EnumConnectionPoints(out ppEnum);
    }
}

// Stand-in (CAD host): connection points of the host objects. Sinks advised through
// IConnectionPointContainer.FindConnectionPoint(typeof(ISomeEvents).GUID) are kept per interface and
// called by the host when it raises an event of that interface.
namespace SolidEdgeHost
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>The connection points of one host object, one per event interface asked for.</summary>
    public partial class ConnectionPoints : IConnectionPointContainer
    {
        private readonly Dictionary<Guid, ConnectionPoint> points = new Dictionary<Guid, ConnectionPoint>();

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            lock (points)
            {
                if (!points.TryGetValue(riid, out var point))
                {
                    point = new ConnectionPoint(this, riid);
                    points.Add(riid, point);
                }
                ppCP = point;
            }
        }

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
        {
            throw new NotSupportedException("The host stand-in does not enumerate its connection points.");
        }

        /// <summary>Every advised sink that implements <typeparamref name="T"/>, whichever point it was advised on.</summary>
        public List<T> Sinks<T>() where T : class
        {
            lock (points)
            {
                return points.Values.SelectMany(p => p.Sinks).OfType<T>().Distinct().ToList();
            }
        }

        /// <summary>Calls <paramref name="call"/> on every sink of <typeparamref name="T"/>.</summary>
        public void Raise<T>(Action<T> call) where T : class
        {
            foreach (var sink in Sinks<T>())
            {
                call(sink);
            }
        }
    }

    public partial class ConnectionPoint : IConnectionPoint
    {
        private readonly ConnectionPoints container;
        private readonly Guid iid;
        private readonly Dictionary<int, object> sinks = new Dictionary<int, object>();
        private int nextCookie = 1;

        internal ConnectionPoint(ConnectionPoints container, Guid iid)
        {
            this.container = container;
            this.iid = iid;
        }

        internal IEnumerable<object> Sinks
        {
            get { lock (sinks) { return sinks.Values.ToList(); } }
        }

        public void GetConnectionInterface(out Guid pIID) => pIID = iid;

        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) => ppCPC = container;

        public void Advise(object pUnkSink, out int pdwCookie)
        {
            if (pUnkSink == null) throw new ArgumentNullException(nameof(pUnkSink));
            lock (sinks)
            {
                pdwCookie = nextCookie++;
                sinks.Add(pdwCookie, pUnkSink);
            }
        }

        public void Unadvise(int dwCookie)
        {
            lock (sinks)
            {
                if (!sinks.Remove(dwCookie)) throw new ArgumentException("No sink is advised with cookie " + dwCookie + ".");
            }
        }

        public void EnumConnections(out IEnumConnections ppEnum)
        {
            throw new NotSupportedException("The host stand-in does not enumerate its connections.");
        }
    }
}

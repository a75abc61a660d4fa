// Stand-in (CAD host): the application members 021_PartCompare calls: the PDM client (none unless a
// caller sets one) and the add-ins whose events are switched off. The stand-in only records the
// switch (DisabledEventAddIns); its event delivery does not consult it.
namespace SolidEdgeHost
{
    using System;
    using System.Collections.Generic;

    public partial class Application
    {
        private readonly HashSet<string> disabledEventAddIns = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

        public object SolidEdgeTCE { get; set; }

        /// <summary>Names of the add-ins whose events are switched off.</summary>
        public IEnumerable<string> DisabledEventAddIns => disabledEventAddIns;

        public void DisableEventsForGivenAddIn(string AddInName)
        {
            disabledEventAddIns.Add(AddInName);
        }

        public void EnableEventsForGivenAddIn(string AddInName)
        {
            disabledEventAddIns.Remove(AddInName);
        }
    }
}

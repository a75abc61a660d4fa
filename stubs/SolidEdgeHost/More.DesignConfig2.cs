// Stand-in (CAD host) for 002_GardeFen's rules engine and host helpers: the members they call beside
// those of More.DesignConfig.cs.
namespace SolidEdgeHost
{
    using System;
    using System.Collections.Generic;
    using SEF = SolidEdge.Framework.Interop;

    public partial class Properties
    {
        /// <summary>The numeric ids of the standard properties in each set, as the host's property-id constants number them.</summary>
        private static readonly Dictionary<string, Dictionary<int, string>> Ids = new Dictionary<string, Dictionary<int, string>>
        {
            ["SummaryInformation"] = new Dictionary<int, string> { [2] = "Title", [3] = "Subject", [4] = "Author", [5] = "Keywords", [6] = "Comments" },
            ["DocumentSummaryInformation"] = new Dictionary<int, string> { [2] = "Category", [14] = "Manager", [15] = "Company" },
            ["ExtendedSummaryInformation"] = new Dictionary<int, string> { [7] = "Status", [8] = "Username" },
            ["ProjectInformation"] = new Dictionary<int, string> { [2] = "Document Number", [3] = "Revision", [4] = "Project Name" },
            ["MechanicalModeling"] = new Dictionary<int, string> { [3] = "Material" },
        };

        public SEF.Property PropertyByID(object PropertyID)
        {
            if (!Ids.TryGetValue(Name, out var names)) return null;
            if (!names.TryGetValue(Convert.ToInt32(PropertyID), out var name)) return null;
            return Find(name);
        }
    }
}

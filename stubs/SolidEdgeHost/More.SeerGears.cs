// Stand-in (CAD host): the members the SEER gear calculators call beside the others:
// Model.RollToFeature with its second argument (declared in stubs/SolidEdgeInterop/More.SeerGears.cs)
// and Occurrence.Relations3d, the assembly's relations that involve the occurrence, which the
// model routines of 017 read late-bound to edit a pair's relations.
using System.Linq;

namespace SolidEdgeHost
{
    public partial class Model
    {
        /// <summary>Rolls to the feature; the stand-in keeps no geometry, so stopping before or after it is the same.</summary>
        public void RollToFeature(object pFeature, object AfterFeature)
        {
            RollToFeature(pFeature);
        }
    }

    public partial class Occurrence
    {
        /// <summary>The relations of the assembly between this occurrence and another (the same relation objects).</summary>
        public Relations3d Relations3d
        {
            get
            {
                var relations = new Relations3d();
                relations.List.AddRange(assembly.RelationList.List.Where(r => r.Occurrence1 == Name || r.Occurrence2 == Name));
                return relations;
            }
        }
    }
}

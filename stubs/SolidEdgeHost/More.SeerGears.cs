// Stand-in (CAD host): the members the SEER gear calculators call beside the others:
// Model.RollToFeature with its second argument (declared in stubs/SolidEdgeInterop/More.SeerGears.cs).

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

}

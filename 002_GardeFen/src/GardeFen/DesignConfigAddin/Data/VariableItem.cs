// Part of the add-in's data model (see DataModel.cs): the variables of a model as the host reports
// them. Out of the build until SolidEdgeUtil (its E_UType) compiles.
namespace GardeFen.DesignConfigAddin
{
    /// <summary>A variable or dimension of a model, as the host reports it.</summary>
    public class VariableItem
    {
        public string Name { get; set; }
        public string SystemName { get; set; }
        public string Description { get; set; }
        public string Formula { get; set; }
        /// <summary>The value in the host's database units.</summary>
        public double UValue { get; set; }
        public SolidEdgeUtil.E_UType UType { get; set; }
        /// <summary>The value formatted in the document's units.</summary>
        public string Value { get; set; }
        public double[] DiscreteValues { get; set; }
        public bool IsDimension { get; set; }
        public bool IsDriven { get; set; }
        public bool IsSuppress { get; set; }
        public bool IsSystem { get; set; }
    }
}

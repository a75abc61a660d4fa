// Stand-in: declarations of the CAD host's automation types that the SEER gear calculators (012
// SpurGear, BevelGear, WormGear, RackGear) call beside the others: the unit kinds under the older
// namespace name SolidEdgeConstants, the object kinds and AssemblyRelationConstants under
// SolidEdge.Constant.Interop, and
// Model.RollToFeature with its second argument. Compiled into 031's interop assembly.
#pragma warning disable CS1591
namespace SolidEdgeConstants
{
    /// <summary>The unit kinds of SolidEdge.Framework.Interop.UnitTypeConstants, same values.</summary>
    public enum UnitTypeConstants
    {
        igUnitDistance = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance,
        igUnitAngle = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitAngle,
        igUnitMass = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitMass,
        igUnitTime = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitTime,
        igUnitForce = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitForce,
        igUnitTorque = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitTorque,
        igUnitPower = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitPower,
        igUnitPressureOrStress = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitPressureOrStress,
        igUnitAngularVelocity = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitAngularVelocity,
        igUnitLinearVelocity = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitLinearVelocity,
        igUnitScalar = SolidEdge.Framework.Interop.UnitTypeConstants.igUnitScalar,
        igUnitLength = igUnitDistance,
    }
}

namespace SolidEdge.Part.Interop
{
    public partial interface Model
    {
        /// <summary>Rolls the model to a feature; the second argument tells whether to stop after it.</summary>
        void RollToFeature(object pFeature, object AfterFeature);
    }
}

namespace SolidEdge.Constant.Interop
{
    /// <summary>The host's true/false constant of assembly relation settings.</summary>
    public enum AssemblyRelationConstants
    {
        seFalse = 0,
    }
}

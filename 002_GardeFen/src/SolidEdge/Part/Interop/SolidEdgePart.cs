/*
 * Declares COM interop types for the part and sheet metal documents of the Solid Edge CAD
 * application, so .NET code can call them through late-bound IDispatch. Each member carries a
 * DispId, and calls are dispatched by that number rather than by member order, so each DispId must
 * match the one the running application exposes. The two document interfaces declare many of the
 * same members under the same DispIds. The enums supply the integer codes that cross the COM
 * boundary for global parameters and physical-property status.
 */
namespace SolidEdge.Part.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Keys for PartDocument.GetGlobalParameter. The numbers are explicit and contiguous from 1 to
    /// 8 because the raw integer is what reaches the server, so changing a value would make it read
    /// a different setting.
    /// </summary>
    public enum PartGlobalConstants
    {
        sePartGlobalDensity = 1,
        sePartGlobalAccuracyForDensity = 2,
        sePartGlobalMaterial = 3,
        sePartGlobalCombMaximumDensity = 4,
        sePartGlobalCombMaximumMagnitude = 5,
        sePartGlobalPartCopyUpdateMode = 6,
        sePartGlobalAutomaticUpdate = 7,
        sePartGlobalUpdatePhysicalPropertiesOnSave = 8
    }

    [ComImport, Guid("23C52E80-4698-11CE-B307-0800363A1E02"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public partial interface PartDocument
    {
        /// <summary>
        /// Only NewName is required. Each optional argument is marshaled as a VARIANT, and the C#
        /// compiler passes Type.Missing for any that are left out, so the server receives them as
        /// not supplied.
        /// </summary>
        [DispId(0x5b)]
        void SaveAsJT([In, MarshalAs(UnmanagedType.BStr)] string NewName, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Include_PreciseGeom, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Prod_Structure_Option, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_PMI, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_CoordinateSystem, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_3DBodies, [In, Optional, MarshalAs(UnmanagedType.Struct)] object NumberofLODs, [In, Optional, MarshalAs(UnmanagedType.Struct)] object JTFileUnit, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Write_Which_Files, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Use_Simplified_TopAsm, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Use_Simplified_SubAsm, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Use_Simplified_Part, [In, Optional, MarshalAs(UnmanagedType.Struct)] object EnableDefaultOutputPath, [In, Optional, MarshalAs(UnmanagedType.Struct)] object IncludeSEProperties, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_VisiblePartsOnly, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_VisibleConstructionsOnly, [In, Optional, MarshalAs(UnmanagedType.Struct)] object RemoveUnsafeCharacters, [In, Optional, MarshalAs(UnmanagedType.Struct)] object ExportSEPartFileAsSingleJTFile);

        [DispId(0x56)]
        bool IsGeometricVersionDirty { get; }

        [DispId(0x6069)]
        Models Models { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(0x6070)]
        CoordinateSystems CoordinateSystems { [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// Value comes back as a VARIANT boxed in an object. Its runtime type depends on which
        /// constant was requested, so callers must check or cast it before use.
        /// </summary>
        [DispId(0x607c)]
        void GetGlobalParameter([In] PartGlobalConstants Parameter, [MarshalAs(UnmanagedType.Struct)] out object Value);

        /// <summary>
        /// Unlike the other object-valued properties, the returned pointer is marshaled as
        /// IDispatch rather than as a typed interface.
        /// </summary>
        [DispId(0x6087)]
        SolidEdge.Framework.Interop.FaceStyles FaceStyles { [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// Volume, Area and Mass arrive as plain doubles. The other six outputs are SAFEARRAYs of
        /// VT_R8 turned into System.Array, so callers read their elements as double; their lengths
        /// and bounds are not fixed by this declaration.
        /// </summary>
        [DispId(0x1398)]
        void GetUserPhysicalProperties(out double Volume, out double Area, out double Mass, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_R8)] out Array CenterOfGravity, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_R8)] out Array CenterOfVolume, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_R8)] out Array GlobalMomentsOfInertia, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_R8)] out Array PrincipalMomentsOfInertia, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_R8)] out Array PrincipalAxes, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_R8)] out Array RadiiOfGyration);

        /// <summary>
        /// Takes no arguments and returns nothing, so a failing HRESULT from the server surfaces as
        /// a COMException.
        /// </summary>
        [DispId(0x13a8)]
        void Recompute();

        [DispId(0x608d)]
        EdgebarFeatures DesignEdgebarFeatures { [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// The DispId is written in decimal (80), unlike its neighbours. The returned integer is
        /// read as PhysicalPropertiesStatusConstants.
        /// </summary>
        [DispId(80)]
        PhysicalPropertiesStatusConstants PhysicalPropertiesStatus { get; }

        [DispId(0x6091)]
        AdjustableDefinition AdjustableDefinition { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(0x608f)]
        EdgebarFeatures FlatPatternEdgebarFeatures { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(0x60d2)]
        SolidEdge.Framework.Interop.InterDocumentUpdate InterDocumentUpdate { [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// Read-write flag. Setting it goes through the same DispId as reading it.
        /// </summary>
        [DispId(0x60dd)]
        bool UpdateOnFileSave { get; set; }
    }

    [ComImport, Guid("DD8522E0-2375-11D0-AC05-080036FD1802"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public partial interface SheetMetalDocument
    {
        /// <summary>
        /// Gives access to the hosting application object from a sheet metal document.
        /// </summary>
        [DispId(3)]
        SolidEdge.Framework.Interop.Application Application { [return: MarshalAs(UnmanagedType.Interface)] get;
        }

        /// <summary>
        /// Same DispId and parameter list as PartDocument.SaveAsJT. The two interfaces are
        /// unrelated types, though, so shared export code must call each one separately or go
        /// through dynamic.
        /// </summary>
        [DispId(0x5b)]
        void SaveAsJT([In, MarshalAs(UnmanagedType.BStr)] string NewName, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Include_PreciseGeom, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Prod_Structure_Option, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_PMI, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_CoordinateSystem, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_3DBodies, [In, Optional, MarshalAs(UnmanagedType.Struct)] object NumberofLODs, [In, Optional, MarshalAs(UnmanagedType.Struct)] object JTFileUnit, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Write_Which_Files, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Use_Simplified_TopAsm, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Use_Simplified_SubAsm, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Use_Simplified_Part, [In, Optional, MarshalAs(UnmanagedType.Struct)] object EnableDefaultOutputPath, [In, Optional, MarshalAs(UnmanagedType.Struct)] object IncludeSEProperties, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_VisiblePartsOnly, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_VisibleConstructionsOnly, [In, Optional, MarshalAs(UnmanagedType.Struct)] object RemoveUnsafeCharacters, [In, Optional, MarshalAs(UnmanagedType.Struct)] object ExportSEPartFileAsSingleJTFile);

        [DispId(0x6069)]
        Models Models { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(0x6070)]
        CoordinateSystems CoordinateSystems { [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// Shares its DispId with the part version but takes SheetMetalGlobalConstants. Both enums
        /// use 1 for density, while the later codes differ between them.
        /// </summary>
        [DispId(0x607c)]
        void GetGlobalParameter([In] SheetMetalGlobalConstants Parameter, [MarshalAs(UnmanagedType.Struct)] out object Value);

        /// <summary>
        /// Present here and absent from PartDocument. It exposes the flat-pattern models of the
        /// sheet metal body.
        /// </summary>
        [DispId(0x6083)]
        FlatPatternModels FlatPatternModels { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(0x6087)]
        SolidEdge.Framework.Interop.FaceStyles FaceStyles { [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// Same output layout as the part version: three doubles followed by six VT_R8 arrays that
        /// callers must cast element by element.
        /// </summary>
        [DispId(0x1398)]
        void GetUserPhysicalProperties(out double Volume, out double Area, out double Mass, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_R8)] out Array CenterOfGravity, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_R8)] out Array CenterOfVolume, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_R8)] out Array GlobalMomentsOfInertia, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_R8)] out Array PrincipalMomentsOfInertia, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_R8)] out Array PrincipalAxes, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_R8)] out Array RadiiOfGyration);

        [DispId(0x13a8)]
        void Recompute();

        [DispId(0x608d)]
        EdgebarFeatures DesignEdgebarFeatures { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(0x608f)]
        EdgebarFeatures FlatPatternEdgebarFeatures { [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// Mirrors PartDocument.PhysicalPropertiesStatus, including the decimal DispId 80.
        /// </summary>
        [DispId(80)]
        PhysicalPropertiesStatusConstants PhysicalPropertiesStatus { get; }

        [DispId(0x6091)]
        AdjustableDefinition AdjustableDefinition { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(0x60d2)]
        SolidEdge.Framework.Interop.InterDocumentUpdate InterDocumentUpdate { [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// Same DispId as the part document's UpdateOnFileSave, so both are set the same way.
        /// </summary>
        [DispId(0x60dd)]
        bool UpdateOnFileSave { get; set; }
    }

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("8576D504-0C31-467C-AC8E-618679DE103A")]
    public partial interface SuppressVariable
    {
        /// <summary>
        /// Read-write boolean exposed through DispId 100, so setting it is a late-bound property
        /// put.
        /// </summary>
        [DispId(100)]
        bool Suppress { get; set; }
    }

    /// <summary>
    /// Members carry no explicit values, so they are 0, 1 and 2 in order. Because None is 0,
    /// default(PhysicalPropertiesStatusConstants) equals sePhysicalPropertiesStatus_None.
    /// </summary>
    public enum PhysicalPropertiesStatusConstants
    {
        sePhysicalPropertiesStatus_None,
        sePhysicalPropertiesStatus_Model,
        sePhysicalPropertiesStatus_User
    }

    /// <summary>
    /// Keys for SheetMetalDocument.GetGlobalParameter. Hex and decimal literals are mixed, yet the
    /// values form an unbroken run from 1 to 26: for example 0x10 is 16, 20 sits between 0x13 (19)
    /// and 0x15 (21), and 0x1a is 26.
    /// </summary>
    public enum SheetMetalGlobalConstants
    {
        seSheetMetalGlobalDensity = 1,
        seSheetMetalGlobalAccuracyForDensity = 2,
        seSheetMetalGlobalMaterial = 3,
        seSheetMetalGlobalMaterialThickness = 4,
        seSheetMetalGlobalBendRadius = 5,
        seSheetMetalGlobalReliefWidth = 6,
        seSheetMetalGlobalReliefLength = 7,
        seSheetMetalGlobalNeutralFactor = 8,
        seSheetMetalGlobalBendEquationType = 9,
        seSheetMetalGlobalBendEquationProgramId = 10,
        seSheetMetalGlobalFlatPatternOutsideCornerTreatmentType = 11,
        seSheetMetalGlobalFlatPatternInsideCornerTreatmentType = 12,
        seSheetMetalGlobalFlatPatternSimplifyBSplines = 13,
        seSheetMetalGlobalFlatPatternRemoveSystemGeneratedBendRelief = 14,
        seSheetMetalGlobalFlatPatternOutsideCornerTreatmentValue = 15,
        /// <summary>
        /// 0x10 is 16, continuing directly after the decimal 15 above.
        /// </summary>
        seSheetMetalGlobalFlatPatternInsideCornerTreatmentValue = 0x10,
        seSheetMetalGlobalFlatPatternMinimumArcLength = 0x11,
        seSheetMetalGlobalFlatPatternDeviationalTolerance = 0x12,
        seSheetMetalGlobalPartCopyUpdateMode = 0x13,
        /// <summary>
        /// Written in decimal, this is 20, the value between 0x13 (19) and 0x15 (21).
        /// </summary>
        seSheetMetalGlobalAutomaticUpdate = 20,
        seSheetMetalGlobalUpdatePhysicalPropertiesOnSave = 0x15,
        seSheetMetalGlobalFlatPatternFormedFeatureDisplay = 0x16,
        seSheetMetalNeutralFactorFromExcel = 0x17,
        seSheetMetalGlobalBendCalculationMethod = 0x18,
        seSheetMetalGlobalBendDeduction = 0x19,
        /// <summary>
        /// 0x1a is 26, the highest code in this enum.
        /// </summary>
        seSheetMetalGlobalBendAllowance = 0x1a
    }
}

/*
 * Declares a late-bound COM view of a weldment document: with InterfaceIsIDispatch, every call
 * goes through IDispatch by the DispId on each member, not by its C# name. The InternalCall and
 * Runtime markings mean none of these members has a managed body, and the runtime forwards each
 * call to the COM object. The WeldmentModels property hands out the enumerable collection declared
 * with it. GetGlobalParameter takes a WeldmentGlobalConstants value to select what it reads.
 * Recompute, PhysicalPropertiesStatus and GetUserPhysicalProperties work on the same
 * physical-property data.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.Part.Interop
{
  // Define the InterfaceType, which can be set to ComInterfaceType.InterfaceIsDual
  // to support Early Binding or ComInterfaceType.InterfaceIsIDispatch for Late Binding.
  [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
  [ComImport()]
  [Guid("98CCDF9C-213B-11D4-B64C-00C04F79B2BF")]
  public partial interface WeldmentDocument
  {
    /// <summary>
    /// Only NewName is required. Every other argument is marked Optional and marshaled as a
    /// VARIANT, so C# callers can leave out any trailing ones and the interop layer sends
    /// Type.Missing in their place.
    /// </summary>
    [DispId(91)]
    [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    void SaveAsJT([In, MarshalAs(UnmanagedType.BStr)] string NewName, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Include_PreciseGeom, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Prod_Structure_Option, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_PMI, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_CoordinateSystem, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_3DBodies, [In, Optional, MarshalAs(UnmanagedType.Struct)] object NumberofLODs, [In, Optional, MarshalAs(UnmanagedType.Struct)] object JTFileUnit, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Write_Which_Files, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Use_Simplified_TopAsm, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Use_Simplified_SubAsm, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Use_Simplified_Part, [In, Optional, MarshalAs(UnmanagedType.Struct)] object EnableDefaultOutputPath, [In, Optional, MarshalAs(UnmanagedType.Struct)] object IncludeSEProperties, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_VisiblePartsOnly, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Export_VisibleConstructionsOnly, [In, Optional, MarshalAs(UnmanagedType.Struct)] object RemoveUnsafeCharacters, [In, Optional, MarshalAs(UnmanagedType.Struct)] object ExportSEPartFileAsSingleJTFile);

    /// <summary>
    /// Read-only and returned as an interface pointer. The result is the WeldmentModels collection,
    /// which can be enumerated or indexed through its default Item member.
    /// </summary>
    [DispId(24704)]
    WeldmentModels WeldmentModels
    {
      [DispId(24704)]
      [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
      [return: MarshalAs(UnmanagedType.Interface)]
      get;
    }

    /// <summary>
    /// The result comes back as a VARIANT boxed in object, so the caller casts it to the type that
    /// suits the chosen parameter. For example, passing seWeldmentGlobalDensity (1) selects the
    /// density entry.
    /// </summary>
    [DispId(24700)]
    [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    void GetGlobalParameter([In] WeldmentGlobalConstants Parameter, [MarshalAs(UnmanagedType.Struct)] out object Value);

    /// <summary>
    /// Volume, Area and Mass come back as doubles. The six vector and matrix results come back as
    /// SAFEARRAYs of VT_R8 typed as System.Array, so check their rank and bounds before casting or
    /// indexing.
    /// </summary>
    [DispId(5016)]
    [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    void GetUserPhysicalProperties(out double Volume, out double Area, out double Mass, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_R8)] out System.Array CenterOfGravity, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_R8)] out System.Array CenterOfVolume, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_R8)] out System.Array GlobalMomentsOfInertia, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_R8)] out System.Array PrincipalMomentsOfInertia, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_R8)] out System.Array PrincipalAxes, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_R8)] out System.Array RadiiOfGyration);

    [DispId(5032)]
    [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    void Recompute();

    [DispId(80)]
    PhysicalPropertiesStatusConstants PhysicalPropertiesStatus
    {
      [DispId(80)]
      [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
      get;
    }

    /// <summary>
    /// The getter and setter share DispId 24797. IDispatch tells them apart by the invoke flag
    /// (property get or property put), not by the id.
    /// </summary>
    [DispId(24797)]
    bool UpdateOnFileSave
    {
      [DispId(24797)]
      [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
      get;
      [DispId(24797)]
      [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
      set;
    }

  }
}

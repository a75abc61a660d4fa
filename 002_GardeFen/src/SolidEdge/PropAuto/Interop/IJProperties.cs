/*
 * Late-bound collection of the properties in one property set, enumerable with foreach. Items come
 * back as object or dynamic, so callers must cast them or resolve their members at runtime.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.PropAuto.Interop
{
  [ComImport()]
  [Guid("AED8FE61-3129-11D1-BC83-0800360E1E02")]
  public partial interface IJProperties : IEnumerable
  {
    /// <summary>
    /// Index is sent as a VARIANT, so the COM side decides which key types it accepts. The item
    /// comes back as an IDispatch pointer typed as object.
    /// </summary>
    [DispId(0)]
    object this[[MarshalAs(UnmanagedType.Struct)] object Index] { [DispId(0), MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
    [DispId(3)]
    string Name { [DispId(3), MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

    [DispId(4)]
    [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    void Save();

    [DispId(5)]
    [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object Add([In, MarshalAs(UnmanagedType.BStr)] string Name, [In, MarshalAs(UnmanagedType.Struct)] object Value);

    /// <summary>
    /// Takes a plain int, so PropertyIDs values must be cast. The result is dynamic, so its members
    /// are bound at runtime and a wrong name fails only when the call runs.
    /// </summary>
    [SpecialName()]
    [DispId(6)]
    [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    dynamic get_PropertyByID(int PropID);

    /// <summary>
    /// DispId -4 is the standard new-enumerator id. The custom marshaler wraps the COM IEnumVARIANT
    /// as an IEnumerator, which is what makes foreach work.
    /// </summary>
    [DispId(-4)]
    [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
    IEnumerator GetEnumerator();
  }
}

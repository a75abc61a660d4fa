/*
 * Collection of the property sets that belong to one file. It is opened by file name, enumerated
 * or indexed for each set, then saved or closed through the methods below.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.PropAuto.Interop
{
  [ComImport()]
  [Guid("AED8FE5F-3129-11D1-BC83-0800360E1E02")]
  public partial interface IJPropertySets : IEnumerable
  {
    /// <summary>
    /// OpenReadOnly is an optional VARIANT that C# callers may leave out, in which case
    /// Type.Missing is sent.
    /// </summary>
    [DispId(1)]
    [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    void Open([In, MarshalAs(UnmanagedType.BStr)] string FileName, [In, Optional, MarshalAs(UnmanagedType.Struct)] object OpenReadOnly);

    [DispId(2)]
    int Count { [DispId(2), MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

    /// <summary>
    /// Index is sent as a VARIANT, and the set comes back as an IDispatch pointer typed as object.
    /// </summary>
    [DispId(0)]
    object this[[In, MarshalAs(UnmanagedType.Struct)] object Index] { [DispId(0), MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

    [DispId(-4)]
    [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
    IEnumerator GetEnumerator();

    [DispId(5)]
    [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    void Save();

    /// <summary>
    /// Takes its own FileName rather than the one passed to Open. It returns the names as a
    /// SAFEARRAY of BSTR typed as System.Array, with the count also returned separately in
    /// MemberCount.
    /// </summary>
    [DispId(9)]
    [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    void GetFamilyOfAssemblyMemberNames([In, MarshalAs(UnmanagedType.BStr)] string FileName, out int MemberCount, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)] out System.Array MemberNames);

    [DispId(10)]
    [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    void Close();
  }
}

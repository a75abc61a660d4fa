/*
 * Late-bound single property: a read-only Name plus a Value that can be read and written.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Reflection;

namespace SolidEdge.PropAuto.Interop
{
  [ComImport()]
  [Guid("AED8FE63-3129-11D1-BC83-0800360E1E02")]
  [DefaultMember("Value")]
  public partial interface IJProperty
  {
    [DispId(1)]
    string Name { [DispId(1), MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

    /// <summary>
    /// DispId 0 together with DefaultMember("Value") makes Value the default member. It is
    /// marshaled as a VARIANT in both directions, so its runtime type depends on the property.
    /// </summary>
    [DispId(0)]
    object Value { [DispId(0), MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Struct)] get; [DispId(0), MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: In, MarshalAs(UnmanagedType.Struct)] set; }

  }
}

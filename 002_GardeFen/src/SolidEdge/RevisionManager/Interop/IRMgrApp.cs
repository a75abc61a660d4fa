/*
 * Late-bound entry point of the revision-management application. It opens documents by file name
 * and shuts the application down with Quit.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.RevisionManager.Interop
{
  // Define the InterfaceType, which can be set to ComInterfaceType.InterfaceIsDual
  // to support Early Binding or ComInterfaceType.InterfaceIsIDispatch for Late Binding.
  [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
  [ComImport()]
  [Guid("DF778D1B-0AA4-11D1-BC6E-0800360E1E02")]
  public partial interface IRMgrApp
  {
    /// <summary>
    /// Both revision-rule arguments are optional VARIANTs that C# callers may leave out. The opened
    /// document comes back as an IDispatch pointer typed as object, and the caller casts it.
    /// </summary>
    [DispId(3)]
    [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object Open([MarshalAs(UnmanagedType.BStr)] string FileName, [In, Optional, MarshalAs(UnmanagedType.Struct)] object RevisionRuleOption, [In, Optional, MarshalAs(UnmanagedType.Struct)] object StopFileOpenIfRevisionRuleNotApplicable);
 
    /// <summary>
    /// Quits the application through this interface.
    /// </summary>
    [DispId(21)]
    [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    void Quit();
  }
}

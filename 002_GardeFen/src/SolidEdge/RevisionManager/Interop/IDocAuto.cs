/*
 * Late-bound handle to a document in revision management. It exposes the document's full path, its
 * linked documents, and calls that change the path and save the links.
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
  [Guid("5CAC1972-0CD0-11D1-BC6F-0800360E1E02")]
  public partial interface IDocAuto
  {
    [DispId(5)]
    string FullName { [DispId(5), MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(5), MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }

    /// <summary>
    /// DispId 0 makes this the dispinterface's default member. It holds the same kind of path
    /// string as FullName but under a separate id.
    /// </summary>
    [DispId(0)]
    string _FullName { [DispId(0), MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(0), MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }

    /// <summary>
    /// IndexerName makes this indexer appear as LinkedDocuments to other languages, while C# still
    /// calls it as doc[option]. The option can be left out, and the result is dynamic, so its
    /// members are bound at runtime.
    /// </summary>
    [IndexerName("LinkedDocuments")]
    [DispId(9)]
    dynamic this[[In, Optional, MarshalAs(UnmanagedType.Struct)] object LinkTypeOption] { [DispId(9), MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

    /// <summary>
    /// PreserveSig is set and the return type is int, so the COM status value comes back as the
    /// result. It is not thrown as an exception.
    /// </summary>
    [DispId(53)]
    [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    int SetPath([MarshalAs(UnmanagedType.BStr)] string NewFileName);

    /// <summary>
    /// Returns the COM status as an int rather than throwing on failure.
    /// </summary>
    [DispId(33)]
    [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    int SaveAllLinks();
  }
}

/*
 * Exposes parts lists as a COM collection with a count, an Item accessor and enumeration, shaped
 * the same way as the drawing-view collection.
 */
namespace SolidEdge.Draft.Interop
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("86F045DB-AD81-11D3-A431-0004AC9695CB"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), DefaultMember("Item")]
    public partial interface PartsLists : IEnumerable
    {
        [DispId(103)]
        int Count { [DispId(103), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-4)] [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
        /// <summary>
        /// Dispatch id 0 makes Item the default member for late-bound callers. Index is a VARIANT,
        /// so whatever object the caller supplies is passed through to the server without
        /// conversion on the managed side.
        /// </summary>
        [DispId(0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)]
        PartsList Item([In, MarshalAs(UnmanagedType.Struct)] object Index);
    }
}

/*
 * Exposes a COM collection of drawing views that can be counted, fetched through Item, and walked
 * with foreach.
 */
namespace SolidEdge.Draft.Interop
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, DefaultMember("Item"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("61F55454-5269-11CE-9CFE-08003637FB01")]
    public partial interface DrawingViews : IEnumerable
    {
        [DispId(2)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; }
        /// <summary>
        /// Dispatch id -4 is the standard new-enumerator member. The custom marshaler wraps the
        /// server's IEnumVARIANT as a .NET IEnumerator, and new hides the inherited IEnumerable
        /// method so that this attributed one is the one used.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-4)] [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0)] [return: MarshalAs(UnmanagedType.Interface)]
        DrawingView Item([In, MarshalAs(UnmanagedType.Struct)] object Index);
    }
}

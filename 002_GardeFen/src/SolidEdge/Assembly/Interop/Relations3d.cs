/*
 * Declares a late-bound COM interface for a collection of 3D relations. Every call goes through
 * IDispatch by its DispId, so these DispId values must match the server's, whatever order the
 * members are declared in.
 */
#pragma warning disable CS1591

namespace SolidEdge.Assembly.Interop
{
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Collections;
    
    
    [ComImport()]
    [Guid("E0046380-54C4-11CE-951A-08003601BE52")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("Item")]
    public partial interface Relations3d : System.Collections.IEnumerable
    {
        [DispId(3)]
        int Count
        {
            [DispId(3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// DispId 0 is the COM default member. Together with DefaultMember("Item"), it lets callers
        /// index the collection directly. Index travels as a VARIANT, so it can carry any index
        /// type the server accepts.
        /// </summary>
        [DispId(0)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item([In()] [MarshalAs(UnmanagedType.Struct)] object Index);
        
        /// <summary>
        /// Both coordinate systems go in as IDispatch pointers, and the new relation comes back as
        /// a typed interface rather than a bare object.
        /// </summary>
        [DispId(18)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CoordinateSystemRelation3d AddCoordinateSystem([In()] [MarshalAs(UnmanagedType.IDispatch)] object pCoordSystem1, [In()] [MarshalAs(UnmanagedType.IDispatch)] object pCoordSystem2);
    }
}

/*
 * Declares a dispatch collection of structural frames. Items can be fetched by a VARIANT index
 * through the default member, or looked up by the occurrence they belong to.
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
    [Guid("D38D0CC0-92D3-46FE-A3F0-27831CD78946")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("Item")]
    public partial interface StructuralFrames : System.Collections.IEnumerable
    {
        [DispId(0)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        StructuralFrame Item([In()] [MarshalAs(UnmanagedType.Struct)] object Index);
        
        /// <summary>
        /// The occurrence is passed as a plain IDispatch pointer, so any COM object can be handed
        /// in. Only the server decides whether it resolves to a frame.
        /// </summary>
        [DispId(44)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        StructuralFrame GetStructuralFrameByOccurrence([In()] [MarshalAs(UnmanagedType.IDispatch)] object Occurrence);
    }
}

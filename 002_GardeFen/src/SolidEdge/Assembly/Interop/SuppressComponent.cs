/*
 * Declares a dispatch interface for a suppressed component. It exposes read-only identifying data,
 * a call to unsuppress the component, and a way to add a suppression variable. The returned
 * variable type comes from the part interop namespace.
 */
#pragma warning disable CS1591

namespace SolidEdge.Assembly.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [ComImport()]
    [Guid("2052B07C-7514-46AC-BA34-39D0D12A4CC7")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public partial interface SuppressComponent
    {
        /// <summary>
        /// Takes no arguments and returns nothing. Any failure reported by the server surfaces as a
        /// COM exception.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UnSuppress();
        
        [DispId(4)]
        string Name
        {
            [DispId(4)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(6)]
        string OccurrenceFileName
        {
            [DispId(6)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// Unlike the other object properties, this one is marshaled as IUnknown rather than
        /// IDispatch. The caller must query for a concrete interface before late-bound calls will
        /// work.
        /// </summary>
        [DispId(7)]
        object OccurrenceDocument
        {
            [DispId(7)]
            [return: MarshalAs(UnmanagedType.IUnknown)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// The member is dispatched under DispId 65534. The result comes back as an interface
        /// declared in the part interop namespace rather than in this assembly namespace.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(65534)]
        SolidEdge.Part.Interop.SuppressVariable AddSuppressionVariable();
    }
}

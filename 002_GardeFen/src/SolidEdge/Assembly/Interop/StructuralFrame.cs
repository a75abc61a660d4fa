/*
 * Exposes a single read-write string property of a structural frame over IDispatch. The getter and
 * setter share DispId 11, so they reach the same dispatch member as property get and put.
 */
#pragma warning disable CS1591

namespace SolidEdge.Assembly.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [ComImport()]
    [Guid("4BAAA61F-14EF-4F61-8D70-26599F8D4328")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public partial interface StructuralFrame
    {
        [DispId(11)]
        string GlobalDocument
        {
            [DispId(11)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            // The setter marshals the managed string in as a BSTR, matching the getter's return
            // type.
            [DispId(11)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
    }
}

/*
 * Declares a dispatch interface with a single member, Name, which is read and written as a BSTR
 * through DispId 3, so both directions go through IDispatch on the COM object.
 */
namespace SolidEdge.Assembly.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("7C4A9134-D124-4EEE-A233-AAE354844A24")]
    public partial interface InternalComponent
    {
        [DispId(3)]
        string Name { [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
    }
}

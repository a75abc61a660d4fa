/*
 * Declares a dispatch-only COM interface for one named property, so each call goes through
 * IDispatch by the DispId shown rather than by vtable slot.
 */
namespace SolidEdge.Assembly.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("59C0A0E8-E6C9-47B9-B8FC-C808EEC586F3")]
    public partial interface AssemblyProperty
    {
        [DispId(3)]
        string Name { [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] set; }

        /// <summary>
        /// The VARIANT result arrives as a boxed object whose runtime type depends on the item, so
        /// callers must cast it.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        object GetItemValue([In, MarshalAs(UnmanagedType.BStr)] string ItemName);
    }
}

/*
 * Declares a dispatch interface for one layout, giving its reference plane and a switch for
 * showing sketch colors.
 */
namespace SolidEdge.Assembly.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3C883F03-9BDF-11D3-A473-00500471D7AC")]
    public partial interface Layout
    {
        [DispId(5)]
        AsmRefPlane RefPlane { [return: MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)] get; }
        /// <summary>
        /// Through IDispatch the bool travels as a VARIANT_BOOL, so true and false map to the COM
        /// values -1 and 0.
        /// </summary>
        [DispId(8)]
        bool ShowSketchColors { [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)] set; }
    }
}

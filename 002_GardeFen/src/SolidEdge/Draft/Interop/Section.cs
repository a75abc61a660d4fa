/*
 * Declares the section dispatch interface, whose Sheets property returns the section's sheets as a
 * SectionSheets interface pointer.
 */
namespace SolidEdge.Draft.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("2F364920-5EB1-11CE-956A-08003601DFE5")]
    public partial interface Section
    {
        [DispId(104)]
        SectionSheets Sheets { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(104)] [return: MarshalAs(UnmanagedType.Interface)] get; }
    }
}

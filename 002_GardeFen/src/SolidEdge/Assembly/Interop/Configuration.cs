/*
 * Exposes a named configuration over IDispatch: Apply and Update act on it, and Name is read-only
 * because no setter is declared.
 */
namespace SolidEdge.Assembly.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("7BF47882-0E78-11D5-B9BD-0004AC969177")]
    public partial interface Configuration
    {
        /// <summary>
        /// Both arguments are VARIANTs marked optional, so a caller may omit either one and a
        /// missing value is sent in its place.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)]
        void Apply([Optional, MarshalAs(UnmanagedType.Struct), In] object ActivationOverride, [Optional, MarshalAs(UnmanagedType.Struct), In] object SimplifyOverride);
        [DispId(4)]
        string Name { [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)]
        void Update();
    }
}

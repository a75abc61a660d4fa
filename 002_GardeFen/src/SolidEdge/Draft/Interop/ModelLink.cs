/*
 * Declares the model-link dispatch interface. It has a call that refreshes views and one that
 * repoints the link at a file given by full path, with an optional VARIANT Member argument.
 */
namespace SolidEdge.Draft.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("A32FC151-10C7-11D0-A1C3-08003627CF02"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public partial interface ModelLink
    {
        [DispId(107), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UpdateViews();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(116)]
        void ChangeSource([In, MarshalAs(UnmanagedType.BStr)] string FullPath, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Member);
    }
}

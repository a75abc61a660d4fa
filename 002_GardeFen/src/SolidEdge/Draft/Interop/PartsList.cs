/*
 * Declares a parts-list dispatch interface with an argument-less Update call that is forwarded to
 * the server under its dispatch id.
 */
namespace SolidEdge.Draft.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("86F045DD-AD81-11D3-A431-0004AC9695CB"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public partial interface PartsList
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(104)]
        void Update();
    }
}

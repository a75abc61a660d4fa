/*
 * Declares a COM dispatch interface whose only member is a readable and writable Visible flag.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.Assembly.Interop
{
   [ComImport]
   [Guid("AA0C3292-667E-11D3-AED8-00500471C49E")]
   [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
   public partial interface AsmRefPlane
   {
      /// <summary>
      /// Both accessors go through IDispatch using dispatch id 8.
      /// </summary>
      [DispId(8)]
      bool Visible { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
   }
}

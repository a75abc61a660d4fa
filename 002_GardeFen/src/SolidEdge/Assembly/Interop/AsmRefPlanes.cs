/*
 * Declares a COM dispatch collection of AsmRefPlane objects. It can be enumerated with foreach, is
 * indexed through Item, and has its own collection-level Visible flag.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.Assembly.Interop
{
   [ComImport]
   [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
   [Guid("AA0C3293-667E-11D3-AED8-00500471C49E")]
   [DefaultMember("Item")]
   public partial interface AsmRefPlanes : IEnumerable
   {
      /// <summary>
      /// Dispatch id 0 makes Item the default member, and the index travels as a VARIANT, so any
      /// type the COM side accepts can be passed.
      /// </summary>
      [DispId(0)]
      [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
      [return: MarshalAs(UnmanagedType.Interface)]
      AsmRefPlane Item([In][MarshalAs(UnmanagedType.Struct)] object Index);

      /// <summary>
      /// Uses dispatch id 10, separate from the single-plane Visible at id 8.
      /// </summary>
      [DispId(10)]
      bool Visible { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
   }

}

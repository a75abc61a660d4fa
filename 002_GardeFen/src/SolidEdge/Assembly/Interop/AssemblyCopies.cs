/*
 * Declares a COM dispatch collection of AssemblyCopy objects. It can be enumerated with foreach
 * and has two indexers and a read-only count.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.Assembly.Interop
{
   [ComImport]
   [Guid("CEAFF9A2-30FC-4B1E-B993-819724D0BAE3")]
   [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
   [DefaultMember("ItemEx")]
   public partial interface AssemblyCopies : IEnumerable
   {
      /// <summary>
      /// Item uses dispatch id 3, so it is not the default member; default indexing goes to ItemEx
      /// instead.
      /// </summary>
      [DispId(3)]
      [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
      [return: MarshalAs(UnmanagedType.Interface)]
      AssemblyCopy Item([In][MarshalAs(UnmanagedType.Struct)] object Index);

      /// <summary>
      /// Dispatch id 0 matches the DefaultMember attribute, which names ItemEx.
      /// </summary>
      [DispId(0)]
      [return: MarshalAs(UnmanagedType.Interface)]
      [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
      AssemblyCopy ItemEx([In][MarshalAs(UnmanagedType.Struct)] object Index);

      /// <summary>
      /// Read-only count, fetched through dispatch id 6.
      /// </summary>
      [DispId(6)]
      int CountEx { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
   }
}

/*
 * Declares a late-bound COM dispatch interface with one method that exchanges arrays of part
 * variables and assembly variables with the COM object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace SolidEdge.Assembly.Interop
{
   [ComImport]
   [Guid("E0DB57E8-57C9-44C2-8F02-BDABDD85060E")]
   [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
   public partial interface AdjustablePart
   {
      /// <summary>
      /// Both arrays are marshalled in and out as SAFEARRAYs, of dispatch pointers and of variants,
      /// so changes made by the COM side come back in the same variables.
      /// </summary>
      [DispId(102)]
      [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
      void SetAdjustables([In] int NumberOfEntries, [In][Out][MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_DISPATCH)] ref Array PartVariables, [In][Out][MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)] ref Array AsmVariables);
   }
}

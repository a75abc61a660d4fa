/*
 * Declares a COM dispatch interface for one assembly copy. It exposes a read-only source file
 * name, a settable name, and a method that points the copy at another source file.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SolidEdge.Assembly.Interop
{
   [ComImport]
   [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
   [Guid("07094198-5FE4-4622-9EAA-B1D1E4604DA4")]
   public partial interface AssemblyCopy
   {
      /// <summary>
      /// Read-only; the string crosses the COM boundary as a BSTR.
      /// </summary>
      [DispId(4)]
      string SourceFilename { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

      /// <summary>
      /// Both get and set marshal the string as a BSTR.
      /// </summary>
      [DispId(16)]
      string Name { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [param: MarshalAs(UnmanagedType.BStr)] [param: In] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }

      /// <summary>
      /// The last two arguments are optional VARIANTs, which C# passes as missing when left out.
      /// The selection value says whether all components or only specified ones are included or
      /// excluded.
      /// </summary>
      [DispId(17)]
      [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
      void ChangeSource([MarshalAs(UnmanagedType.BStr)][In] string FileName, [In] AssemblyCopyComponentConstants SpecifiedComponentSelection, [MarshalAs(UnmanagedType.Struct)][Optional][In] object NumSpecifiedComponents, [Optional][In][MarshalAs(UnmanagedType.Struct)] object SpecifiedComponents);
   }
}

using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Reflection;

namespace SolidEdge.Part.Interop
{
  // Define the InterfaceType, which can be set to ComInterfaceType.InterfaceIsDual
  // to support Early Binding or ComInterfaceType.InterfaceIsIDispatch for Late Binding.
  [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
  [ComImport]
  [Guid("A75FE42E-1BA6-11D4-A41E-0004AC96A939")]
  [DefaultMember("Item")]
  public partial interface WeldmentModels : IEnumerable
  {
    /// <summary>
    /// DispId 0 makes Item the default member; index is a VARIANT, so it may be a position or a
    /// name as the server accepts.
    /// </summary>
    [DispId(0)]
    [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
    [return: MarshalAs(UnmanagedType.Interface)]
    WeldmentModel Item([In, MarshalAs(UnmanagedType.Struct)] object index);
  }
}

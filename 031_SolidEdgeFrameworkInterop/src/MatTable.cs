namespace SolidEdge.Framework.Interop
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Material table support
    /// </summary>
    [Guid("E25441E6-A8EC-4907-B3C5-0454EE164E1D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("GetMaterialList")]
    [ComImport()]
    public partial interface MatTable
    {
        /// <summary>
        /// Get List of Materials and Their Number
        /// </summary>
        [DispId(0)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        void GetMaterialList(out int plNumMaterials, [MarshalAs(UnmanagedType.Struct)] out object listOfMaterials);

        /// <summary>Gets paths of folders that contain libraries of materials.</summary>
        /// <param name="bstrMtlFolderPath">Path of the materials folder.</param>
        [DispId(29)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [PreserveSig]
        void GetMaterialsFolderPath([MarshalAs(UnmanagedType.BStr)] out string bstrMtlFolderPath);
    }
}

/*
 * Declares the COM IPropertySetStorage interface for creating, opening, deleting and enumerating
 * property sets in a compound file, each set identified by its format GUID.
 */
using System;
using System.Runtime.InteropServices;

namespace WelvaTix.StructuredStorage
{
    /// <summary>
    /// With InterfaceIsIUnknown the runtime calls these methods by vtable slot, so their
    /// declaration order must not change.
    /// </summary>
    [Guid("0000013A-0000-0000-C000-000000000046"),
        InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IPropertySetStorage
    {
        /// <summary>
        /// PreserveSig hands back the raw HRESULT as an int instead of turning failures into
        /// exceptions, so the caller has to check it.
        /// </summary>
        [PreserveSig]
        int Create(
            [In, MarshalAs(UnmanagedType.LPStruct)]        Guid rfmtid,
            [In, MarshalAs(UnmanagedType.LPStruct)]        Guid pclsid,
            [In]            PROPSETFLAG grfFlags,
            [In]            STGM grfMode,
            [Out]           out IPropertyStorage ppprstg);

        [PreserveSig]
        int Open(
            [In, MarshalAs(UnmanagedType.LPStruct)]        Guid rfmtid,
            [In]            STGM grfMode,
            [Out]           out IPropertyStorage ppprstg);

        [PreserveSig]
        int Delete(
            [In, MarshalAs(UnmanagedType.LPStruct)] Guid rfmtid);

        [PreserveSig]
        void Enum(
            [Out]   out IEnumSTATPROPSETSTG ppenum);
    }
}

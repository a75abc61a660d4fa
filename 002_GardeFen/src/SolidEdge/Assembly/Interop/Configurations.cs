/*
 * Declares an enumerable dispatch collection of configurations: Item looks one up, Add creates one
 * by name, and GetConfigComponentList reports components for a named configuration.
 */
namespace SolidEdge.Assembly.Interop
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), DefaultMember("Item"), Guid("62BA35E0-0E79-11D5-B9BD-0004AC969177")]
    public partial interface Configurations : IEnumerable
    {
        /// <summary>
        /// The index travels as a VARIANT, so any boxed value may be passed and the COM side
        /// decides how to read it.
        /// </summary>
        [DispId(0), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Configuration Item([MarshalAs(UnmanagedType.Struct), In] object Index);
        /// <summary>
        /// DispId -4 is the standard enumerator id; the custom marshaler wraps the returned
        /// IEnumVARIANT as an IEnumerator so foreach works.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [DispId(-4)]
        new IEnumerator GetEnumerator();

        [DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Configuration Add([In, MarshalAs(UnmanagedType.BStr)] string Name);
        /// <summary>
        /// The BSTR SAFEARRAY is passed by reference in both directions, so the result replaces the
        /// caller's array variable.
        /// </summary>
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetConfigComponentList([MarshalAs(UnmanagedType.BStr), In] string bstrConfigName, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_BSTR), In, Out] ref Array bstrActiveComponentList);
    }
}

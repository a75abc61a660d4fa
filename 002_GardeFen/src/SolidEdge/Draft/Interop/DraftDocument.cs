/*
 * Declares the late-bound COM contract for a draft document. Each member carries a dispatch id, so
 * calls go through IDispatch to the host application instead of into managed code. The properties
 * hand out related interop objects (sections, the active sheet, parts lists, tables), and a caller
 * starts at the document and walks down from there. Strings cross as BSTR, and optional arguments
 * cross as VARIANTs that the server receives in the form it expects.
 */
namespace SolidEdge.Draft.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("016B11FB-CDC0-11CE-A035-08003601E53B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public partial interface DraftDocument
    {
        /// <summary>
        /// The getters return interface pointers marshaled as COM interfaces. The
        /// InternalCall/Runtime pair means there is no managed body: the runtime performs the
        /// dispatch call itself.
        /// </summary>
        [DispId(4199)]
        Sections Sections { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4199)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(4198)]
        Sheet ActiveSheet { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4198)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(4203)]
        PartsLists PartsLists { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4203)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(4218)]
        Tables Tables { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4218)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(4216)]
        int QuicksheetTemplateCount { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4216)] get; }
        /// <summary>
        /// All three arguments are optional VARIANTs, so a caller can leave out any of them, and an
        /// omitted one reaches the server as not supplied.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)]
        void Close([In, Optional, MarshalAs(UnmanagedType.Struct)] object SaveChanges, [In, Optional, MarshalAs(UnmanagedType.Struct)] object FileName, [In, Optional, MarshalAs(UnmanagedType.Struct)] object RouteWorkbook);
        [DispId(4212), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UpdatePropertyTextDisplay();
        [DispId(4213), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UpdatePropertyTextCacheAndDisplay();
        [DispId(4233), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ClearAllDimensionTrackerEntries();
        /// <summary>
        /// The template path crosses as a BSTR and nothing is returned, so any failure HRESULT
        /// shows up as a COM exception thrown from the call.
        /// </summary>
        [DispId(4215), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void PopulateQuicksheetTemplate([MarshalAs(UnmanagedType.BStr)] string FileName);
        [DispId(4248), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UpdateRetrievedDimensionsAndAnnotations();
        /// <summary>
        /// Only NewName is required. The eight trailing VARIANT arguments are optional and are left
        /// to the server's own handling when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(35)]
        void SaveAs([In, MarshalAs(UnmanagedType.BStr)] string NewName, [In, Optional, MarshalAs(UnmanagedType.Struct)] object IsATemplate, [In, Optional, MarshalAs(UnmanagedType.Struct)] object FileFormat, [In, Optional, MarshalAs(UnmanagedType.Struct)] object ReadOnlyEnforced, [In, Optional, MarshalAs(UnmanagedType.Struct)] object ReadOnlyRecommended, [In, Optional, MarshalAs(UnmanagedType.Struct)] object NewStatus, [In, Optional, MarshalAs(UnmanagedType.Struct)] object CreateBackup, [In, Optional, MarshalAs(UnmanagedType.Struct)] object UpdateLinkInContainer, [In, Optional, MarshalAs(UnmanagedType.Struct)] object UpdateAllLinksInContainer);
    }
}

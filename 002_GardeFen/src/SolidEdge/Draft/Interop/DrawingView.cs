/*
 * Describes one drawing view as a dispatch interface. Scale, crop margins, description,
 * configuration and several flags are read-write properties, while bounds and origin come back
 * through out parameters. ModelLink and Parent are returned as dynamic IDispatch values, so calls
 * on them bind at run time; Application is typed to the framework interop.
 */
namespace SolidEdge.Draft.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using SolidEdge.Framework.Interop;

    [ComImport, Guid("61F55450-5269-11CE-9CFE-08003637FB01"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public partial interface DrawingView
    {
        /// <summary>
        /// Each read-write double maps to a COM get/put pair under one dispatch id, and assigning a
        /// value invokes the put side on the server right away.
        /// </summary>
        [DispId(1)]
        double ScaleFactor { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In] [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(6)]
        double CropLeft { [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In] [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(7)]
        double CropRight { [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In] [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(8)]
        double CropTop { [DispId(8), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In] [DispId(8), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(9)]
        double CropBottom { [DispId(9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [param: In] [DispId(9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(13)]
        string Description { [DispId(13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [DispId(13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        /// <summary>
        /// Because the result is typed as dynamic, member access on it compiles without checks and
        /// is resolved through IDispatch at run time. It can be cast to the ModelLink interface
        /// declared alongside if the object implements that interface.
        /// </summary>
        [DispId(27)]
        dynamic ModelLink { [DispId(27), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(28)]
        bool IsUpToDate { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(28)] get; }
        [DispId(24677)]
        SolidEdge.Framework.Interop.Application Application { [DispId(24677), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// The COM Name property takes an optional Recurse argument, which C# can only express as
        /// an indexer. IndexerName makes the emitted property name Name instead of Item.
        /// </summary>
        [IndexerName("Name"), DispId(24679)]
        string this[[In, Optional, MarshalAs(UnmanagedType.Struct)] object Recurse] { [DispId(24679), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(24680)]
        dynamic Parent { [DispId(24680), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610702860)]
        void Delete();
        [DispId(1610702865), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Select();
        /// <summary>
        /// Returns the view's extent as two corner points through out parameters. For example, a
        /// caller gets the width as max_x - min_x.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610702866)]
        void Range(out double min_x, out double min_y, out double max_x, out double max_y);
        [DispId(24697)]
        string Configuration { [DispId(24697), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [DispId(24697), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        /// <summary>
        /// ViewType is read-only and comes back as a plain int, not an enum, so callers compare it
        /// against raw values.
        /// </summary>
        [DispId(24699)]
        int ViewType { [DispId(24699), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(24700)]
        bool MatchConfiguration { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(24700)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(24700)] set; }
        /// <summary>
        /// Only the first two parameters use the Optional attribute. The eleven bool flags after
        /// them have C# default values, so a caller names just the flags it changes; for example,
        /// RetrieveDimensions(TypeAnnotation: false) keeps every other default. As written, linear,
        /// radial, angular, annotation, center-mark and center-mark-to-circle default to true, and
        /// the other five default to false.
        /// </summary>
        [DispId(24709), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RetrieveDimensions([In, Optional, DefaultParameterValue(true)] bool IsRetrieve, [In, Optional, MarshalAs(UnmanagedType.BStr)] string DimensionStyleName, [In] bool TypeLinear = true, [In] bool TypeRadial = true, [In] bool TypeAngular = true, [In] bool TypeAnnotation = true, [In] bool TypeCenterMark = true, [In] bool GetDuplicatedRadial = false, [In] bool GetDimensionToHiddenLines = false, [In] bool ProjectCenterMark = false, [In] bool ConnectCenters = false, [In] bool GetCenterMarkToCircle = true, [In] bool GetCenterMarkToArc = false);
        [DispId(24766)]
        bool LockView { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(24766)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(24766)] set; }
        [DispId(24782), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ForceUpdate();
        /// <summary>
        /// Both calls add to the host's selection set and return nothing.
        /// </summary>
        [DispId(24826), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddConnectedDimensionsToSelectSet();
        [DispId(24827), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddConnectedAnnotationsToSelectSet();
        [DispId(24839)]
        bool RetrieveDimOnUpdate { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(24839)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(24839)] set; }
        /// <summary>
        /// The origin is a method pair and not a property because it has two coordinates. GetOrigin
        /// fills x and y through out parameters, and SetOrigin sends both together.
        /// </summary>
        [DispId(1610678274), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GetOrigin(out double x, out double y);
        [DispId(1610678275), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetOrigin([In] double x, [In] double y);
    }
}

/*
 * Declares late-bound COM interfaces through which managed code reaches a part document's
 * coordinate systems, copied parts, features, flat pattern models and models. Each interface is
 * IDispatch-based, so a call is routed by the DispId on the member rather than by its position,
 * and reordering members leaves behaviour unchanged. The collection interfaces follow the
 * automation pattern: DispId 0 marks Item as the default member and, where declared, DispId -4
 * supplies the enumerator that foreach uses. Parameters marshaled as Struct travel as VARIANTs, so
 * callers pass boxed values and get boxed results back.
 */
namespace SolidEdge.Part.Interop {
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport()]
    [Guid("A71C54E7-F998-11D2-BEE5-080036B4D502")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public partial interface CoordinateSystem {
        /// <summary>
        /// The six orientation values come back as VARIANT out parameters, so each arrives as a
        /// plain object that the caller must cast or unbox. RelativeToParent and ZFirstRotation are
        /// optional inputs. C# fills omitted optional object arguments with Type.Missing, which COM
        /// receives as a missing parameter.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetOrientation([Optional()] [MarshalAs(UnmanagedType.Struct)] out object XOffset, [Optional()] [MarshalAs(UnmanagedType.Struct)] out object YOffset, [Optional()] [MarshalAs(UnmanagedType.Struct)] out object ZOffset, [Optional()] [MarshalAs(UnmanagedType.Struct)] out object XRotation, [Optional()] [MarshalAs(UnmanagedType.Struct)] out object YRotation, [Optional()] [MarshalAs(UnmanagedType.Struct)] out object ZRotation, [In()] [Optional()] [MarshalAs(UnmanagedType.Struct)] object RelativeToParent, [In()] [Optional()] [MarshalAs(UnmanagedType.Struct)] object ZFirstRotation);

        /// <summary>
        /// Read-only: only a getter is declared, and the BSTR result is converted to a managed
        /// string.
        /// </summary>
        [DispId(5049)]
        string EdgebarName {
            [DispId(5049)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// The getter and setter share DispId 10. IDispatch tells them apart by the property-get or
        /// property-put flag, not by separate IDs.
        /// </summary>
        [DispId(10)]
        bool Visible {
            [DispId(10)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            get;
            [DispId(10)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            set;
        }
    }

    [ComImport()]
    [Guid("A71C54F3-F998-11D2-BEE5-080036B4D502")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("Item")]
    public partial interface CoordinateSystems : System.Collections.IEnumerable {
        /// <summary>
        /// DispIds are scoped per interface, so this collection-wide Visible uses 7 even though a
        /// single CoordinateSystem's Visible uses 10.
        /// </summary>
        [DispId(7)]
        bool Visible {
            [DispId(7)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            get;
            [DispId(7)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            set;
        }
        /// <summary>
        /// DispId -4 is the standard new-enum ID. The custom marshaler wraps the returned
        /// IEnumVARIANT as an IEnumerator, and the new modifier hides IEnumerable.GetEnumerator so
        /// foreach goes through this COM member. The marshaler is named by an assembly-qualified
        /// string, so that assembly must resolve at runtime or enumeration fails on first use.
        /// </summary>
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler"+
            ", CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        /// <summary>
        /// DispId 0 matches DefaultMember("Item"), so late-bound callers can index the collection
        /// directly. The index is sent as a VARIANT, and the result is returned as a typed
        /// CoordinateSystem interface.
        /// </summary>
        [DispId(0)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CoordinateSystem Item([In()] [MarshalAs(UnmanagedType.Struct)] object index);
    }

    [ComImport()]
    [Guid("906F3EB4-61BF-11D1-8851-080036E8B802")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public partial interface CopiedPart {
        /// <summary>
        /// Read-write. The setter's In and BStr attributes send the managed string to the server as
        /// a BSTR owned by the call.
        /// </summary>
        [DispId(15)]
        string FileName {
            [DispId(15)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            get;
            [DispId(15)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        /// Both accessors use the same DispId, following the same get/put rule as the other
        /// properties in this file.
        /// </summary>
        [DispId(16397)]
        string Name {
            [DispId(16397)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            get;
            [DispId(16397)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            set;
        }
    }

    [ComImport()]
    [Guid("0555C350-A996-4B17-AC61-DA58B328A53B")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("Item")]
    public partial interface CopiedParts : System.Collections.IEnumerable {
        /// <summary>
        /// Read-only. No setter is declared, so the count can only change through the server.
        /// </summary>
        [DispId(5)]
        int Count {
            [DispId(5)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// Works the same way as the coordinate-system enumerator: DispId -4 plus the
        /// IEnumVARIANT-to-IEnumerator marshaler.
        /// </summary>
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler"+
            ", CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        /// <summary>
        /// Returns a typed CopiedPart, unlike the feature collections, whose Item returns a plain
        /// object.
        /// </summary>
        [DispId(0)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CopiedPart Item([In()] [MarshalAs(UnmanagedType.Struct)] object index);
    }

    [ComImport()]
    [Guid("2F1D1DB0-FE35-4B99-91AB-86A7BCF3F685")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("Item")]
    public partial interface EdgebarFeatures : System.Collections.IEnumerable {
        [DispId(5)]
        int Count {
            [DispId(5)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            get;
        }
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler"+
            ", CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        /// <summary>
        /// Marshaled as IDispatch and typed as object, so the caller must cast the result to the
        /// specific interface it expects.
        /// </summary>
        [DispId(0)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item([In()] [MarshalAs(UnmanagedType.Struct)] object index);
    }

    [ComImport()]
    [Guid("777E2640-3331-11CF-81E1-080036C20002")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("Item")]
    public partial interface Features : System.Collections.IEnumerable {
        /// <summary>
        /// This collection declares no Count, so its size can only be found by enumerating through
        /// this member.
        /// </summary>
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler"+
            ", CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        /// <summary>
        /// As in EdgebarFeatures, the element comes back as an untyped IDispatch object that
        /// callers cast themselves.
        /// </summary>
        [DispId(0)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item([In()] [MarshalAs(UnmanagedType.Struct)] object index);
    }

    [ComImport()]
    [Guid("671F500A-8E11-40F2-A50F-AEB52D0A5E14")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public partial interface FlatPatternModel {
        /// <summary>
        /// Read-only state flag with no setter. It only reports state; Update is what acts on the
        /// model.
        /// </summary>
        [DispId(78)]
        bool IsUpToDate {
            [DispId(78)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// Takes no arguments and returns nothing, so its outcome can only be observed through
        /// other members such as IsUpToDate.
        /// </summary>
        [DispId(79)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Update();
    }

    [ComImport()]
    [Guid("2DFE01A2-B6B8-458A-B628-1B85F2178ABC")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("Item")]
    public partial interface FlatPatternModels : System.Collections.IEnumerable {
        /// <summary>
        /// Read-only count of the flat pattern models exposed by this collection.
        /// </summary>
        [DispId(5)]
        int Count {
            [DispId(5)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// Returns a typed FlatPatternModel, looked up by a VARIANT index.
        /// </summary>
        [DispId(0)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        FlatPatternModel Item([In()] [MarshalAs(UnmanagedType.Struct)] object index);
    }

    /// <summary>
    /// Values start at 1, so default(MeasureDistanceTypeConstants) is 0, which names no member.
    /// </summary>
    public enum MeasureDistanceTypeConstants {
        MeasureDistanceTypeConstants_MinimumDistance = 1,
        MeasureDistanceTypeConstants_MaximumDistance = 2,
        MeasureDistanceTypeConstants_SmartDistance = 3,
    }

    [ComImport()]
    [Guid("49852F8C-A403-11CE-818E-0800363A1E02")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("Item")]
    public partial interface Models : System.Collections.IEnumerable {
        /// <summary>
        /// Declared before Count, which is harmless because dispatch uses the DispIds, not the
        /// declaration order.
        /// </summary>
        [DispId(0)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Model Item([In()] [MarshalAs(UnmanagedType.Struct)] object index);
        /// <summary>
        /// Read-only, with no setter declared.
        /// </summary>
        [DispId(5)]
        int Count {
            [DispId(5)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// Face, Edge and Vertex are each passed as IDispatch references, and FileName is sent as a
        /// BSTR. UseFlatPatternModel is a managed bool that IDispatch marshaling carries to the
        /// server as a VARIANT_BOOL.
        /// </summary>
        [DispId(261)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SaveAsFlatDXFEx([In()] [MarshalAs(UnmanagedType.BStr)] string FileName, [In()] [MarshalAs(UnmanagedType.IDispatch)] object Face, [In()] [MarshalAs(UnmanagedType.IDispatch)] object Edge, [In()] [MarshalAs(UnmanagedType.IDispatch)] object Vertex, [In()] bool UseFlatPatternModel);
    }
}

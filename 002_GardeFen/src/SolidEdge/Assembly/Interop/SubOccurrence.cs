/*
 * Describes one occurrence nested below the top level of an assembly, as a late-bound dispatch
 * interface. From it a caller can walk upward through Parent and TopLevelDocument, or downward
 * through SubOccurrences, which returns a collection of further SubOccurrence objects. Most
 * members are read-only properties. Visible, Style and the custom property indexer can also be
 * written.
 */
#pragma warning disable CS1591

namespace SolidEdge.Assembly.Interop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [ComImport()]
    [Guid("C32A477B-8C85-11D3-9737-0060973828B5")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public partial interface SubOccurrence
    {
        [DispId(3)]
        SolidEdge.Framework.Interop.Application Application
        {
            [DispId(3)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// Parent comes back as an untyped IDispatch object, so the caller must cast or use late
        /// binding to reach its members.
        /// </summary>
        [DispId(4)]
        object Parent
        {
            [DispId(4)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(5)]
        AssemblyDocument TopLevelDocument
        {
            [DispId(5)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// The document is returned as IDispatch and typed dynamic, so its members are bound at run
        /// time. A misspelled member fails only when it is called, not at compile time.
        /// </summary>
        [DispId(6)]
        dynamic SubOccurrenceDocument
        {
            [DispId(6)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(7)]
        string SubOccurrenceFileName
        {
            [DispId(7)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// ReferenceKey is passed by reference as a SAFEARRAY of unsigned bytes, and is marshaled
        /// both in and back out. KeySize is an optional out VARIANT, so its actual type is known
        /// only at run time.
        /// </summary>
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GetReferenceKey([In()] [Out()] [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType=VarEnum.VT_UI1)] ref System.Array ReferenceKey, [Optional()] [MarshalAs(UnmanagedType.Struct)] out object KeySize);
        
        /// <summary>
        /// Returns the next level down, which lets a caller recurse: each item of this collection
        /// is again a SubOccurrence with its own SubOccurrences.
        /// </summary>
        [DispId(9)]
        SubOccurrences SubOccurrences
        {
            [DispId(9)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(12)]
        bool Subassembly
        {
            [DispId(12)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(14)]
        string Name
        {
            [DispId(14)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(16)]
        bool Visible
        {
            [DispId(16)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(16)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// Gives the same node through the Occurrence interface, so code written against Occurrence
        /// can be reused here.
        /// </summary>
        [DispId(27)]
        Occurrence ThisAsOccurrence
        {
            [DispId(27)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(36)]
        bool IsAdjustablePart
        {
            [DispId(36)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(50)]
        SolidEdge.Framework.Interop.Reference Reference
        {
            [DispId(50)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// Declared as a method rather than a property, so callers must invoke it with parentheses.
        /// </summary>
        [DispId(52)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool FileMissing();
        
        /// <summary>
        /// IndexerName makes this indexer appear as the named property CustomPropertyValue. The key
        /// is the custom property's name, sent as a BSTR.
        /// </summary>
        [DispId(65)]
        [IndexerName("CustomPropertyValue")]
        string this[[In()] [MarshalAs(UnmanagedType.BStr)] string CustomPropertyName]
        {
            [DispId(65)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            // Reading and writing share DispId 65. Assigning through the indexer therefore sends a
            // property put to the same member that the getter reads.
            [DispId(65)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// Style can be both read and written. Both directions marshal the value as a BSTR under
        /// DispId 72.
        /// </summary>
        [DispId(72)]
        string Style
        {
            [DispId(72)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(72)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(75)]
        bool IsInternalComponent
        {
            [DispId(75)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// Read alongside IsInternalComponent, which tells a caller whether this property applies
        /// to the node.
        /// </summary>
        [DispId(76)]
        InternalComponent InternalComponent
        {
            [DispId(76)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
    }
}

/*
 * Declares a read-only dispatch collection of AssemblyProperty items, reached through Item with a
 * VARIANT index and sized by Count.
 */
namespace SolidEdge.Assembly.Interop
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("E4766118-0958-4441-896A-22A8CE1C6853"), DefaultMember("Item")]
    public partial interface DefaultCustomOccurrenceProperties : IEnumerable
    {
        /// <summary>
        /// DispId 0 is the dispatch default member, matching the DefaultMember attribute on the
        /// interface.
        /// </summary>
        [DispId(0), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        AssemblyProperty Item([MarshalAs(UnmanagedType.Struct), In] object Index);
        [DispId(3)]
        int Count { [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
    }
}

// Stand-in declarations (CAD host) for 002_GardeFen (the Design Configurator add-in): the add-in
// storage a document hands out by name, and the structured-storage interface (ole32's IStorage,
// which the framework's ComTypes do not declare) through which the add-in reads and writes it.
namespace SolidEdge.Framework.Interop
{
    public partial interface SolidEdgeDocument
    {
        /// <summary>The document's storage kept for the named add-in (an IStorage), created on first use.</summary>
        object this[string AddInName, int grfMode] { get; }
    }
}

namespace System.Runtime.InteropServices.ComTypes
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>ole32's structured storage: a storage holding named streams and sub-storages.</summary>
    [ComImport]
    [Guid("0000000B-0000-0000-C000-000000000046")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IStorage
    {
        void CreateStream(string pwcsName, int grfMode, int reserved1, int reserved2, out IStream ppstm);
        void OpenStream(string pwcsName, IntPtr reserved1, int grfMode, int reserved2, out IStream ppstm);
        void CreateStorage(string pwcsName, int grfMode, int reserved1, int reserved2, out IStorage ppstg);
        void OpenStorage(string pwcsName, IStorage pstgPriority, int grfMode, IntPtr snbExclude, int reserved, out IStorage ppstg);
        void CopyTo(int ciidExclude, Guid[] rgiidExclude, IntPtr snbExclude, IStorage pstgDest);
        void MoveElementTo(string pwcsName, IStorage pstgDest, string pwcsNewName, int grfFlags);
        void Commit(int grfCommitFlags);
        void Revert();
        void EnumElements(int reserved1, IntPtr reserved2, int reserved3, out object ppenum);
        void DestroyElement(string pwcsName);
        void RenameElement(string pwcsOldName, string pwcsNewName);
        void SetElementTimes(string pwcsName, FILETIME pctime, FILETIME patime, FILETIME pmtime);
        void SetClass(ref Guid clsid);
        void SetStateBits(int grfStateBits, int grfMask);
        void Stat(out STATSTG pstatstg, int grfStatFlag);
    }
}

// Stand-in (CAD host) for 002_GardeFen: the add-in storage of a document. Each add-in gets a storage
// by name (doc["Name", 0]) holding streams; the streams are kept in the document's records, one
// "addinstream <add-in> <stream> <base64 bytes>" record each, so they are saved and opened with it.
namespace SolidEdgeHost
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using FILETIME = System.Runtime.InteropServices.ComTypes.FILETIME;
    using STATSTG = System.Runtime.InteropServices.ComTypes.STATSTG;

    public abstract partial class Document
    {
        private readonly Dictionary<string, AddInStorage> addInStorages = new Dictionary<string, AddInStorage>(StringComparer.OrdinalIgnoreCase);

        public object this[string AddInName, int grfMode]
        {
            get
            {
                if (!addInStorages.TryGetValue(AddInName, out var storage))
                    addInStorages[AddInName] = storage = new AddInStorage(this, AddInName);
                return storage;
            }
        }
    }

    /// <summary>The streams of one add-in in a document (sub-storages are not kept).</summary>
    public partial class AddInStorage : IStorage
    {
        internal const string RecordKind = "addinstream";
        private const int STG_E_FILENOTFOUND = unchecked((int)0x80030002);
        private const int STG_E_FILEALREADYEXISTS = unchecked((int)0x80030050);
        private const int STGM_CREATE = 0x1000;
        private readonly Document document;

        internal AddInStorage(Document document, string name)
        {
            this.document = document;
            Name = name;
        }

        public string Name { get; }

        private string[] Record(string stream) => document.OtherRecords.FirstOrDefault(r => r.Length >= 4 && r[0] == RecordKind && r[1] == Name && r[2] == stream);

        internal byte[] Read(string stream) => Convert.FromBase64String(Record(stream)[3]);

        internal void Write(string stream, byte[] bytes)
        {
            var record = Record(stream);
            if (record == null) document.OtherRecords.Add(new[] { RecordKind, Name, stream, Convert.ToBase64String(bytes) });
            else record[3] = Convert.ToBase64String(bytes);
            document.Dirty = true;
        }

        public void CreateStream(string pwcsName, int grfMode, int reserved1, int reserved2, out IStream ppstm)
        {
            if (Record(pwcsName) != null && (grfMode & STGM_CREATE) == 0)
                throw new COMException("The stream exists.", STG_E_FILEALREADYEXISTS);
            Write(pwcsName, new byte[0]);
            ppstm = new AddInStream(this, pwcsName);
        }

        public void OpenStream(string pwcsName, IntPtr reserved1, int grfMode, int reserved2, out IStream ppstm)
        {
            if (Record(pwcsName) == null)
                throw new COMException("No stream " + pwcsName + ".", STG_E_FILENOTFOUND);
            ppstm = new AddInStream(this, pwcsName);
        }

        public void DestroyElement(string pwcsName)
        {
            var record = Record(pwcsName) ?? throw new COMException("No stream " + pwcsName + ".", STG_E_FILENOTFOUND);
            document.OtherRecords.Remove(record);
            document.Dirty = true;
        }

        public void Commit(int grfCommitFlags)
        {
        }

        public void Revert()
        {
        }

        public void CreateStorage(string pwcsName, int grfMode, int reserved1, int reserved2, out IStorage ppstg) => throw new NotSupportedException("The host stand-in keeps no sub-storages.");

        public void OpenStorage(string pwcsName, IStorage pstgPriority, int grfMode, IntPtr snbExclude, int reserved, out IStorage ppstg) => throw new NotSupportedException("The host stand-in keeps no sub-storages.");

        public void CopyTo(int ciidExclude, Guid[] rgiidExclude, IntPtr snbExclude, IStorage pstgDest) => throw new NotSupportedException();

        public void MoveElementTo(string pwcsName, IStorage pstgDest, string pwcsNewName, int grfFlags) => throw new NotSupportedException();

        public void EnumElements(int reserved1, IntPtr reserved2, int reserved3, out object ppenum) => throw new NotSupportedException();

        public void RenameElement(string pwcsOldName, string pwcsNewName)
        {
            var record = Record(pwcsOldName) ?? throw new COMException("No stream " + pwcsOldName + ".", STG_E_FILENOTFOUND);
            record[2] = pwcsNewName;
        }

        public void SetElementTimes(string pwcsName, FILETIME pctime, FILETIME patime, FILETIME pmtime)
        {
        }

        public void SetClass(ref Guid clsid)
        {
        }

        public void SetStateBits(int grfStateBits, int grfMask)
        {
        }

        public void Stat(out STATSTG pstatstg, int grfStatFlag) => pstatstg = new STATSTG { pwcsName = Name, type = 1 };
    }

    /// <summary>One stream of an add-in storage; what is written goes to the document at once.</summary>
    public partial class AddInStream : IStream
    {
        private readonly AddInStorage storage;
        private readonly string name;
        private readonly MemoryStream data;

        internal AddInStream(AddInStorage storage, string name)
        {
            this.storage = storage;
            this.name = name;
            data = new MemoryStream();
            var bytes = storage.Read(name);
            data.Write(bytes, 0, bytes.Length);
            data.Position = 0;
        }

        private void Store() => storage.Write(name, data.ToArray());

        public void Read(byte[] pv, int cb, IntPtr pcbRead)
        {
            int read = data.Read(pv, 0, Math.Min(cb, pv.Length));
            if (pcbRead != IntPtr.Zero) Marshal.WriteInt32(pcbRead, read);
        }

        public void Write(byte[] pv, int cb, IntPtr pcbWritten)
        {
            data.Write(pv, 0, cb);
            Store();
            if (pcbWritten != IntPtr.Zero) Marshal.WriteInt32(pcbWritten, cb);
        }

        public void Seek(long dlibMove, int dwOrigin, IntPtr plibNewPosition)
        {
            long position = data.Seek(dlibMove, (SeekOrigin)dwOrigin);
            if (plibNewPosition != IntPtr.Zero) Marshal.WriteInt64(plibNewPosition, position);
        }

        public void SetSize(long libNewSize)
        {
            data.SetLength(libNewSize);
            Store();
        }

        public void CopyTo(IStream pstm, long cb, IntPtr pcbRead, IntPtr pcbWritten) => throw new NotSupportedException();

        public void Commit(int grfCommitFlags) => Store();

        public void Revert()
        {
        }

        public void LockRegion(long libOffset, long cb, int dwLockType)
        {
        }

        public void UnlockRegion(long libOffset, long cb, int dwLockType)
        {
        }

        public void Stat(out STATSTG pstatstg, int grfStatFlag) => pstatstg = new STATSTG { pwcsName = name, type = 2, cbSize = data.Length };

        public void Clone(out IStream ppstm) => ppstm = new AddInStream(storage, name);
    }
}

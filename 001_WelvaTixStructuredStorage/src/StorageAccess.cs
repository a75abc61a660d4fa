using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using OpenMcdf;

namespace WelvaTix.StructuredStorage
{
    // The storage halves of the partial classes: the compound file is read and written with
    // OpenMcdf, the property sets with PropertySetStorage.

    public sealed partial class PropertySets
    {
        /// <summary>
        /// Opens the property sets of a compound file. Read-only opens share the file with others;
        /// a read-write open fails when the file is read-only.
        /// </summary>
        public static PropertySets Open(string path, bool readOnly)
        {
            RootStorage root = readOnly
                ? RootStorage.Open(path, FileMode.Open, FileAccess.Read, StorageModeFlags.None)
                : RootStorage.Open(path, FileMode.Open, FileAccess.ReadWrite, StorageModeFlags.None);
            PropertySets sets = new PropertySets();
            sets.m_path = path;
            sets.m_readOnly = readOnly;
            sets.m_masterStorage = root;
            sets.m_storage = root;
            sets.m_propSetStorage = new PropertySetStorage(root, readOnly);
            return sets;
        }

        public string Path
        {
            get { return this.m_path; }
        }

        private void EnumeratePropertySets()
        {
            foreach (PropertySet set in this.m_propertySets.Values)
            {
                set.Dispose();
            }
            this.m_propertySets.Clear();

            IEnumSTATPROPSETSTG sets;
            this.m_propSetStorage.Enum(out sets);
            STATPROPSETSTG[] stat = new STATPROPSETSTG[1];
            uint fetched;
            while (sets.Next(1, stat, out fetched) == 0)
            {
                IPropertyStorage storage;
                if (this.m_propSetStorage.Open(stat[0].fmtid, this.m_readOnly ? STGM.Read : STGM.ReadWrite, out storage) != 0)
                {
                    continue;
                }
                PropertySet set = new PropertySet(this, SetName(stat[0].fmtid), storage);
                this.m_propertySets[set.Name] = set;
            }
            this.m_enumerated = true;
        }

        string SetName(Guid formatIdentifier)
        {
            if (formatIdentifier == PropertySetIds.SummaryInformation) return "SummaryInformation";
            if (formatIdentifier == PropertySetIds.DocumentSummaryInformation) return "DocumentSummaryInformation";
            if (formatIdentifier == PropertySetIds.ExtendedSummaryInformation) return "ExtendedSummaryInformation";
            if (formatIdentifier == PropertySetIds.MechanicalModeling) return "MechanicalModeling";
            if (formatIdentifier == PropertySetIds.ProjectInformation) return "ProjectInformation";
            return PropertySetStorage.StreamName(formatIdentifier).Substring(1);
        }

        /// <summary>
        /// The versions are the names of the creating application (summary set) and of the saving
        /// application (extended summary set); empty when the set or the value is missing.
        /// </summary>
        private void GetVersionInfo()
        {
            this.m_createdVersion = ValueText(PropertySetIds.SummaryInformation, SummaryInfoIds.AppName);
            this.m_lastSavedVersion = ValueText(PropertySetIds.ExtendedSummaryInformation, ExtendedSummaryInfoIds.NameOfSavingApplication);
            this.m_gotVersionInfo = true;
        }

        string ValueText(Guid set, int id)
        {
            if (!this.Contains(set) || !this[set].Contains(id) || this[set][id].Value == null)
            {
                return string.Empty;
            }
            return this[set][id].Value.ToString();
        }

        /// <summary>
        /// Adds an empty set; ansi makes it store text in the ANSI code page instead of Unicode.
        /// </summary>
        public PropertySet Add(Guid formatIdentifier, bool ansi)
        {
            if (this.m_readOnly)
            {
                throw new InvalidOperationException("Property Sets are read-only");
            }
            IPropertyStorage storage;
            int hr = this.m_propSetStorage.Create(formatIdentifier, Guid.Empty,
                ansi ? PROPSETFLAG.Ansi : PROPSETFLAG.Default, STGM.ReadWrite | STGM.ShareExclusive, out storage);
            if (hr != 0)
            {
                throw new IOException(String.Format("Property Set '{0}' could not be created (0x{1:X8})", formatIdentifier, hr));
            }
            this.EnumeratePropertySets();
            return this[formatIdentifier];
        }

        private void ReleaseStorage()
        {
            if (this.m_masterStorage != null)
            {
                // disposing flushes what was written to the file
                this.m_masterStorage.Dispose();
            }
            this.m_masterStorage = null;
            this.m_storage = null;
            this.m_propSetStorage = null;
        }
    }

    public sealed partial class PropertySet
    {
        IPropertyStorage m_storage;

        internal PropertySet(PropertySets parent, string name, IPropertyStorage storage)
        {
            this.m_parent = parent;
            this.m_name = name;
            this.m_storage = storage;
            this.m_formatIdentifier = storage.FormatIdentifier;
            this.m_properties = new Dictionary<int, Property>();
        }

        private void EnumerateProperties()
        {
            this.m_properties.Clear();
            this.m_codePage = this.m_storage.CodePage;
            this.m_unicode = this.m_codePage == 1200;
            foreach (int id in this.m_storage.GetIds())
            {
                PropertyType type;
                object value = this.m_storage.Read(id, out type);
                string name = this.m_storage.GetName(id) ?? this.GetPropertyName(id);
                this.m_properties[id] = new Property(this, id, name, value, type);
            }
            this.m_enumerated = true;
        }

        internal void Add_(int id, object value)
        {
            if (this.m_parent.IsReadOnly)
            {
                throw new InvalidOperationException("Property Sets are read-only");
            }
            this.m_storage.Write(id, value);
            this.m_storage.Commit();
        }

        /// <summary>
        /// A name the tables or the resolver know is stored under its id; any other name gets an id
        /// of its own in the set's dictionary.
        /// </summary>
        internal void Add_(string name, object value)
        {
            int id = this.GetPropertyId(name);
            if (id == -1)
            {
                if (this.m_parent.IsReadOnly)
                {
                    throw new InvalidOperationException("Property Sets are read-only");
                }
                id = this.m_storage.GetOrAddNamedId(name);
            }
            this.Add_(id, value);
        }
    }

    public sealed partial class Stream
    {
        /// <summary>
        /// Opens the file with storageMode and the stream strName with streamMode (STGM values).
        /// strName may name storages before the stream, separated by '/' or '\'. A read-write open
        /// creates a missing stream. Returns 0 or the status err gives for the failure.
        /// </summary>
        public int OpenEx(string strFile, string strName, int storageMode, int streamMode)
        {
            Close();
            bool write = (storageMode & 3) != 0 && (streamMode & 3) != 0;
            try
            {
                pRootStorage = write
                    ? RootStorage.Open(strFile, FileMode.Open, FileAccess.ReadWrite, StorageModeFlags.None)
                    : RootStorage.Open(strFile, FileMode.Open, FileAccess.Read, StorageModeFlags.None);
                string[] path = strName.Split(new[] { '/', '\\' }, StringSplitOptions.RemoveEmptyEntries);
                Storage storage = pRootStorage;
                for (int i = 0; i < path.Length - 1; i++)
                {
                    storage = storage.OpenStorage(path[i]);
                }
                pStorage = storage;
                CfbStream stream;
                if (!storage.TryOpenStream(path[path.Length - 1], out stream))
                {
                    if (!write)
                    {
                        throw new FileNotFoundException(strName);
                    }
                    stream = storage.CreateStream(path[path.Length - 1]);
                }
                pStream = stream;
                err(0, 0);
            }
            catch (Exception e)
            {
                Close();
                err(HResult(e), 0);
            }
            return ret;
        }

        static int HResult(Exception e)
        {
            if (e is FileNotFoundException || e is DirectoryNotFoundException)
                return unchecked((int)0x80030002);      // STG_E_FILENOTFOUND
            if (e is UnauthorizedAccessException)
                return unchecked((int)0x80030005);      // STG_E_ACCESSDENIED
            if (e is OpenMcdf.FileFormatException)
                return unchecked((int)0x800300FB);      // STG_E_INVALIDHEADER
            if (e is IOException)
                return unchecked((int)0x80030020);      // STG_E_SHAREVIOLATION
            if (e is ArgumentException)
                return unchecked((int)0x80070057);      // E_INVALIDARG
            return e.HResult;
        }

        /// <summary>Releases the stream, its storage and the file (writing what was changed) and the buffer.</summary>
        public unsafe void Close()
        {
            if (pStream != null)
            {
                pStream.Dispose();
            }
            if (pRootStorage != null)
            {
                pRootStorage.Dispose();
            }
            pStream = null;
            pStorage = null;
            pRootStorage = null;
            if (pBuf != null)
            {
                NativeCrt.free(pBuf);
            }
            pBuf = null;
            szBuf = 0;
            nPos = 0;
        }

        /// <summary>Length of the stream in bytes; -1 when no stream is open.</summary>
        public int GetSize()
        {
            if (pStream == null)
            {
                return -1;
            }
            return (int)pStream.Length;
        }

        /// <summary>Reads the whole stream into buf, which holds GetSize() bytes. 0 or an err status.</summary>
        private unsafe int ReadAll(sbyte* buf)
        {
            try
            {
                int size = GetSize();
                byte[] data = new byte[size];
                pStream.Position = 0;
                int read = 0;
                while (read < size)
                {
                    int n = pStream.Read(data, read, size - read);
                    if (n <= 0) break;
                    read += n;
                }
                System.Runtime.InteropServices.Marshal.Copy(data, 0, new IntPtr(buf), read);
                err(0, 0);
            }
            catch (Exception e)
            {
                err(HResult(e), 0);
            }
            return ret;
        }
    }

    public sealed partial class MetadataDump
    {
        /// <summary>
        /// Copies the metadata of src into dest: every property set stream of the root, and with
        /// includeNotNullGuidStreams also the root's storages that carry a class id. With the
        /// preview removal set (DumpEx), the thumbnail of the summary set is left out of dest.
        /// movedElements tells whether anything was copied. False when either file can't be used.
        /// </summary>
        private bool Dump(string src, string dest, bool includeNotNullGuidStreams, ref bool movedElements)
        {
            movedElements = false;
            try
            {
                using (RootStorage from = RootStorage.OpenRead(src, StorageModeFlags.None))
                using (RootStorage to = RootStorage.Open(dest, FileMode.Open, FileAccess.ReadWrite, StorageModeFlags.None))
                {
                    foreach (EntryInfo entry in from.EnumerateEntries().ToList())
                    {
                        bool propertySet = entry.Type == EntryType.Stream && entry.Name.StartsWith("\u0005", StringComparison.Ordinal);
                        bool classStorage = includeNotNullGuidStreams && entry.Type == EntryType.Storage && entry.CLSID != Guid.Empty;
                        if (!propertySet && !classStorage)
                        {
                            continue;
                        }
                        if (to.ContainsEntry(entry.Name))
                        {
                            to.Delete(entry.Name);
                        }
                        if (classStorage)
                        {
                            Storage copy = to.CreateStorage(entry.Name);
                            copy.CLSID = entry.CLSID;
                            from.OpenStorage(entry.Name).CopyTo(copy);
                        }
                        else
                        {
                            using (CfbStream input = from.OpenStream(entry.Name))
                            using (CfbStream output = to.CreateStream(entry.Name))
                            {
                                input.CopyTo(output);
                            }
                            if (this.bRemovePreview && entry.Name == PropertySetStorage.StreamName(PropertySetIds.SummaryInformation))
                            {
                                PropertySetStream summary = PropertySetStream.Load(to, entry.Name, false);
                                summary.Remove(SummaryInfoIds.Thumbnail);
                                summary.Commit();
                            }
                        }
                        movedElements = true;
                    }
                }
                return true;
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is OpenMcdf.FileFormatException)
            {
                return false;
            }
        }
    }
}

/*
 * Reads and writes the OLE property set streams of one compound-file storage, the streams whose
 * names begin with U+0005, over OpenMcdf. PropertySetStorage finds those streams and loads each
 * through PropertySetStream.Load; it creates, opens, deletes and enumerates sets by format
 * identifier and answers with HRESULT-style codes. PropertySetStream holds the first section in
 * memory as an id-to-raw-bytes map plus an id-to-name dictionary, and keeps later sections as raw
 * bytes. Read decodes a value on demand and Write encodes one, but nothing reaches the file until
 * Commit rebuilds the whole stream with ToBytes and overwrites it. The storage's read-only flag is
 * handed to every set it loads; on such a set Write throws and Commit does nothing.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using OpenMcdf;

namespace WelvaTix.StructuredStorage
{
    /// <summary>
    /// The property sets of one storage, kept in its "\u0005…" streams (the OLE property set stream
    /// format), over OpenMcdf. Takes the place of ole32's property set storage, which Mono lacks.
    /// </summary>
    internal sealed class PropertySetStorage : IPropertySetStorage
    {
        const int S_OK = 0;
        const int STG_E_FILENOTFOUND = unchecked((int)0x80030002);
        const int STG_E_ACCESSDENIED = unchecked((int)0x80030005);

        readonly Storage m_storage;
        /// <summary>
        /// Handed to every set that ReadAll loads. Create and Delete refuse with STG_E_ACCESSDENIED
        /// when it is set.
        /// </summary>
        readonly bool m_readOnly;

        internal PropertySetStorage(Storage storage, bool readOnly)
        {
            m_storage = storage;
            m_readOnly = readOnly;
        }

        /// <summary>The stream name of a set: the two standard sets have fixed names, the others
        /// are the identifier written in 26 letters and digits, five bits each.</summary>
        internal static string StreamName(Guid fmtid)
        {
            if (fmtid == PropertySetIds.SummaryInformation)
            {
                return "\u0005SummaryInformation";
            }
            if (fmtid == PropertySetIds.DocumentSummaryInformation)
            {
                return "\u0005DocumentSummaryInformation";
            }
            // The alphabet has 32 symbols, so each 5-bit group indexes exactly one, and the name
            // is U+0005 followed by 26 symbols.
            const string alphabet = "abcdefghijklmnopqrstuvwxyz012345";
            byte[] bytes = fmtid.ToByteArray();
            StringBuilder name = new StringBuilder("\u0005");
            // bit runs 0, 5, …, 125, which gives 26 groups. The last group holds only bits 125 to
            // 127, so its value stays below 8 and it is one of the letters a to h.
            for (int bit = 0; bit < 128; bit += 5)
            {
                int value = 0;
                for (int i = 0; i < 5 && bit + i < 128; i++)
                {
                    // Bits are taken in ToByteArray order, lowest bit of each byte first. For
                    // example, bit = 5 reads bits 5 to 7 of byte 0 and bits 0 and 1 of byte 1, so
                    // a first byte of 0x20 with a zero second byte gives 'b'.
                    if ((bytes[(bit + i) / 8] & (1 << ((bit + i) % 8))) != 0)
                    {
                        value |= 1 << i;
                    }
                }
                name.Append(alphabet[value]);
            }
            return name.ToString();
        }

        /// <summary>
        /// Loads every U+0005 stream afresh on each call, so callers get new objects built from the
        /// file and never see other instances' uncommitted changes.
        /// </summary>
        IEnumerable<KeyValuePair<string, PropertySetStream>> ReadAll()
        {
            foreach (EntryInfo entry in m_storage.EnumerateEntries().ToList())
            {
                if (entry.Type != EntryType.Stream || !entry.Name.StartsWith("\u0005", StringComparison.Ordinal))
                {
                    continue;
                }
                PropertySetStream set;
                try
                {
                    set = PropertySetStream.Load(m_storage, entry.Name, m_readOnly);
                }
                catch (InvalidDataException)
                {
                    // A U+0005 stream that doesn't parse is left out without a report, so it never
                    // shows in Open, Delete or Enum.
                    continue;
                }
                yield return new KeyValuePair<string, PropertySetStream>(entry.Name, set);
            }
        }

        public int Create(Guid rfmtid, Guid pclsid, PROPSETFLAG grfFlags, STGM grfMode, out IPropertyStorage ppprstg)
        {
            ppprstg = null;
            if (m_readOnly)
            {
                return STG_E_ACCESSDENIED;
            }
            // ANSI sets get code page 1252. Any other flag gives 1200, which TextEncoding maps to
            // UTF-16LE.
            uint codePage = (grfFlags & PROPSETFLAG.Ansi) != 0 ? 1252u : 1200u;
            // The stream name comes from the identifier, so creating a set that already exists
            // replaces it, because Commit truncates the existing stream.
            PropertySetStream set = new PropertySetStream(m_storage, StreamName(rfmtid), rfmtid, pclsid, codePage);
            // Committed at once so the empty set, holding only its code page, is in the storage
            // and ReadAll finds it.
            set.Commit();
            ppprstg = set;
            return S_OK;
        }

        public int Open(Guid rfmtid, STGM grfMode, out IPropertyStorage ppprstg)
        {
            // Sets are matched by the identifier parsed from their first section, not by stream
            // name, and the first match is returned.
            foreach (var it in ReadAll())
            {
                if (it.Value.FormatIdentifier == rfmtid)
                {
                    ppprstg = it.Value;
                    return S_OK;
                }
            }
            ppprstg = null;
            return STG_E_FILENOTFOUND;
        }

        public int Delete(Guid rfmtid)
        {
            if (m_readOnly)
            {
                return STG_E_ACCESSDENIED;
            }
            // ToList loads all sets before any entry is deleted, so the storage isn't changed
            // while ReadAll is still walking it.
            foreach (var it in ReadAll().ToList())
            {
                if (it.Value.FormatIdentifier == rfmtid)
                {
                    m_storage.Delete(it.Key);
                    return S_OK;
                }
            }
            return STG_E_FILENOTFOUND;
        }

        public void Enum(out IEnumSTATPROPSETSTG ppenum)
        {
            // The list is built now, so the enumerator shows the sets as they were at this call.
            // Code page 1200 reports Default, and any other code page reports Ansi.
            ppenum = new SetEnumerator(ReadAll().Select(it => new STATPROPSETSTG
            {
                fmtid = it.Value.FormatIdentifier,
                clsid = it.Value.ClassId,
                grfFlags = it.Value.CodePage == 1200 ? PROPSETFLAG.Default : PROPSETFLAG.Ansi
            }).ToList());
        }

        /// <summary>The stream names of the sets, by format identifier.</summary>
        internal Dictionary<Guid, string> StreamNames()
        {
            return ReadAll().ToDictionary(it => it.Value.FormatIdentifier, it => it.Key);
        }

        sealed class SetEnumerator : IEnumSTATPROPSETSTG
        {
            readonly List<STATPROPSETSTG> m_sets;
            int m_next;

            internal SetEnumerator(List<STATPROPSETSTG> sets)
            {
                m_sets = sets;
            }

            public int Next(uint celt, STATPROPSETSTG[] rgelt, out uint pceltFetched)
            {
                pceltFetched = 0;
                // Copies up to celt entries and returns 0 only when all celt slots were filled,
                // else 1. With 3 sets and celt 2, the first call fetches 2 and returns 0; the
                // second fetches 1 and returns 1.
                while (pceltFetched < celt && m_next < m_sets.Count)
                {
                    rgelt[pceltFetched++] = m_sets[m_next++];
                }
                return pceltFetched == celt ? 0 : 1;
            }
        }
    }

    /// <summary>
    /// One property set stream: a header, the first section (the set itself) parsed, and any further
    /// sections kept as they are. Properties not written again keep their stored bytes.
    /// </summary>
    internal sealed class PropertySetStream : IPropertyStorage
    {
        /// <summary>
        /// Flag bit in a type that marks a counted vector of values of the type without it.
        /// </summary>
        const int VT_VECTOR = 0x1000;

        readonly Storage m_storage;
        readonly string m_streamName;
        readonly bool m_readOnly;

        /// <summary>
        /// The version is 0 and the system id the default below for a new set; a loaded set keeps
        /// the stored values, and ToBytes writes them back.
        /// </summary>
        ushort m_version;
        uint m_systemId = 0x00020006;
        Guid m_classId;
        Guid m_fmtid;
        uint m_codePage;
        // id → the stored typed value (type, padding, value), in the order they were stored
        readonly SortedDictionary<uint, byte[]> m_values = new SortedDictionary<uint, byte[]>();
        /// <summary>
        /// Names from the section's dictionary, keyed by id; SectionBytes writes them back as
        /// property 0.
        /// </summary>
        readonly SortedDictionary<uint, string> m_names = new SortedDictionary<uint, string>();
        /// <summary>
        /// Sections after the first, with their identifiers, kept byte for byte and written back in
        /// the same order.
        /// </summary>
        readonly List<KeyValuePair<Guid, byte[]>> m_otherSections = new List<KeyValuePair<Guid, byte[]>>();

        internal PropertySetStream(Storage storage, string streamName, Guid fmtid, Guid classId, uint codePage)
        {
            m_storage = storage;
            m_streamName = streamName;
            m_fmtid = fmtid;
            m_classId = classId;
            m_codePage = codePage;
            // Property 1 holds the code page as a 16-bit value, so a new set carries it from the
            // start; 1200 is stored as the bytes B0 04.
            m_values[1] = TypedValue(PropertyType.Short, BitConverter.GetBytes((short)codePage));
        }

        PropertySetStream(Storage storage, string streamName, bool readOnly)
        {
            m_storage = storage;
            m_streamName = streamName;
            m_readOnly = readOnly;
        }

        public Guid FormatIdentifier { get { return m_fmtid; } }
        public Guid ClassId { get { return m_classId; } }
        public uint CodePage { get { return m_codePage; } }

        Encoding TextEncoding
        {
            get
            {
                // Any code page other than 1200 that GetEncoding can't supply falls back to 1252
                // instead of failing the read or write.
                if (m_codePage == 1200)
                {
                    return Encoding.Unicode;
                }
                try
                {
                    return Encoding.GetEncoding((int)m_codePage);
                }
                catch (Exception)
                {
                    return Encoding.GetEncoding(1252);
                }
            }
        }

        internal static PropertySetStream Load(Storage storage, string streamName, bool readOnly)
        {
            byte[] data;
            using (CfbStream stream = storage.OpenStream(streamName))
            {
                data = new byte[stream.Length];
                int read = 0;
                // Read may return fewer bytes than asked, so the loop runs until the buffer is
                // full or Read returns nothing. An early stop leaves the rest of the buffer zero.
                while (read < data.Length)
                {
                    int n = stream.Read(data, read, data.Length - read);
                    if (n <= 0) break;
                    read += n;
                }
            }
            PropertySetStream set = new PropertySetStream(storage, streamName, readOnly);
            set.Parse(data);
            return set;
        }

        void Parse(byte[] data)
        {
            try
            {
                // The header is the mark 0xFFFE, a 16-bit version, a 32-bit system id, the 16-byte
                // class id and the section count at offset 24. Then come 20 bytes per section from
                // offset 28, so 48 bytes hold a header with one section entry.
                if (data.Length < 48 || BitConverter.ToUInt16(data, 0) != 0xFFFE)
                {
                    throw new InvalidDataException("Not a property set stream: " + m_streamName);
                }
                m_version = BitConverter.ToUInt16(data, 2);
                m_systemId = BitConverter.ToUInt32(data, 4);
                m_classId = ReadGuid(data, 8);
                int sections = (int)BitConverter.ToUInt32(data, 24);
                for (int s = 0; s < sections; s++)
                {
                    // Section s has its identifier at 28 + 20s and its offset at 44 + 20s; for s =
                    // 1 these are 48 and 64.
                    Guid fmtid = ReadGuid(data, 28 + 20 * s);
                    int offset = (int)BitConverter.ToUInt32(data, 44 + 20 * s);
                    // The offset counts from the start of the stream, and each section's first
                    // 32-bit word is its size in bytes.
                    int size = (int)BitConverter.ToUInt32(data, offset);
                    // Only the first section becomes properties; later ones are copied raw so
                    // ToBytes can write them back unchanged.
                    if (s == 0)
                    {
                        m_fmtid = fmtid;
                        ParseSection(data, offset, size);
                    }
                    else
                    {
                        byte[] raw = new byte[size];
                        Array.Copy(data, offset, raw, 0, size);
                        m_otherSections.Add(new KeyValuePair<Guid, byte[]>(fmtid, raw));
                    }
                }
            }
            catch (ArgumentException e)
            {
                // Reads past the end of data make BitConverter or Array.Copy throw
                // ArgumentException or a subclass of it. These become InvalidDataException, which
                // ReadAll treats as "not a property set".
                throw new InvalidDataException("Damaged property set stream: " + m_streamName, e);
            }
        }

        void ParseSection(byte[] data, int start, int size)
        {
            // After the size come the property count and one pair per property: the id, then the
            // value's offset from the section start.
            int count = (int)BitConverter.ToUInt32(data, start + 4);
            var offsets = new List<KeyValuePair<uint, int>>();
            for (int i = 0; i < count; i++)
            {
                offsets.Add(new KeyValuePair<uint, int>(BitConverter.ToUInt32(data, start + 8 + 8 * i),
                    (int)BitConverter.ToUInt32(data, start + 12 + 8 * i)));
            }
            // the code page first: the dictionary and the strings depend on it
            m_codePage = 1252;
            // The code page is read before the values so the dictionary and strings decode
            // correctly. It sits 4 bytes past its offset, and the cast through ushort keeps large
            // code pages: a stored -535 becomes 65001. Without property 1 the set uses 1252.
            foreach (var it in offsets)
            {
                if (it.Key == 1)
                {
                    m_codePage = (uint)(ushort)BitConverter.ToInt16(data, start + it.Value + 4);
                }
            }
            // Each value runs up to the next higher offset, or to the section size for the last
            // one. With offsets 24, 48 and 64 in an 80-byte section, the value at 48 gets 16
            // bytes, padding included.
            var ends = offsets.Select(it => it.Value).Concat(new[] { size }).OrderBy(o => o).ToList();
            foreach (var it in offsets)
            {
                int begin = start + it.Value;
                int end = start + ends.First(o => o > it.Value);
                // Property 0 only fills m_names and never enters m_values, because SectionBytes
                // rebuilds it from the names.
                if (it.Key == 0)
                {
                    ParseDictionary(data, begin);
                    continue;
                }
                byte[] raw = new byte[end - begin];
                Array.Copy(data, begin, raw, 0, raw.Length);
                m_values[it.Key] = raw;
            }
        }

        void ParseDictionary(byte[] data, int pos)
        {
            // The dictionary is an entry count, then for each entry the id, the length and the
            // name with its terminator. The length counts characters in Unicode sets and bytes
            // otherwise.
            int entries = (int)BitConverter.ToUInt32(data, pos);
            pos += 4;
            for (int i = 0; i < entries; i++)
            {
                uint id = BitConverter.ToUInt32(data, pos);
                int length = (int)BitConverter.ToUInt32(data, pos + 4);
                pos += 8;
                int bytes = m_codePage == 1200 ? length * 2 : length;
                m_names[id] = TextEncoding.GetString(data, pos, bytes).TrimEnd('\0');
                pos += bytes;
                // Only Unicode names are padded to 4 bytes. For example, 5 characters at position
                // 8 take 10 bytes and end at 18, so the next entry starts at 20.
                if (m_codePage == 1200)
                {
                    pos = Align(pos);
                }
            }
        }

        static Guid ReadGuid(byte[] data, int pos)
        {
            byte[] g = new byte[16];
            Array.Copy(data, pos, g, 0, 16);
            return new Guid(g);
        }

        static int Align(int n)
        {
            // Rounds up to a multiple of 4: 5 gives 8, while 8 stays 8.
            return (n + 3) & ~3;
        }

        public int[] GetIds()
        {
            // Leaves out 0, 1 and ids with the top bit set, and lists the rest in ascending order.
            return m_values.Keys.Where(id => id > 1 && id < 0x80000000).Select(id => (int)id).ToArray();
        }

        public string GetName(int id)
        {
            string name;
            return m_names.TryGetValue((uint)id, out name) ? name : null;
        }

        public int GetOrAddNamedId(string name)
        {
            foreach (var it in m_names)
            {
                if (string.Equals(it.Value, name, StringComparison.OrdinalIgnoreCase))
                {
                    return (int)it.Key;
                }
            }
            uint id = 2;
            // A known name, compared ignoring case, keeps its id. Otherwise the new id is one
            // above the highest id below 0x80000000 used by a value or a name, and at least 2:
            // values 1, 2 and 5 with a name at 3 give 6.
            foreach (uint used in m_values.Keys.Concat(m_names.Keys))
            {
                if (used >= id && used < 0x80000000)
                {
                    id = used + 1;
                }
            }
            // Only the name is recorded, so GetIds doesn't list the id until Write stores a value
            // for it.
            m_names[id] = name;
            return (int)id;
        }

        public object Read(int id, out PropertyType type)
        {
            byte[] raw;
            if (!m_values.TryGetValue((uint)id, out raw))
            {
                type = PropertyType.Empty;
                return null;
            }
            // The stored type is in the first two bytes, and the value starts at 4, after two
            // padding bytes.
            type = (PropertyType)BitConverter.ToUInt16(raw, 0);
            int pos = 4;
            try
            {
                return ReadValue(raw, ref pos, (int)type);
            }
            catch (ArgumentException)
            {
                // A value too short for its type gives null, while type still reports the stored
                // type.
                return null;
            }
        }

        object ReadValue(byte[] raw, ref int pos, int type)
        {
            // A vector is a 32-bit count followed by the items, each read with the flag cleared;
            // pos carries on from item to item.
            if ((type & VT_VECTOR) != 0)
            {
                int n = (int)BitConverter.ToUInt32(raw, pos);
                pos += 4;
                object[] items = new object[n];
                for (int i = 0; i < n; i++)
                {
                    items[i] = ReadValue(raw, ref pos, type & ~VT_VECTOR);
                }
                return items;
            }
            object value;
            switch ((PropertyType)type)
            {
                case PropertyType.Empty:
                case PropertyType.Null:
                    return null;
                case PropertyType.Variant:
                    int inner = BitConverter.ToUInt16(raw, pos);
                    pos += 4;
                    return ReadValue(raw, ref pos, inner);
                case PropertyType.Short:
                    value = BitConverter.ToInt16(raw, pos); pos += 2; return value;
                case PropertyType.UShort:
                    value = BitConverter.ToUInt16(raw, pos); pos += 2; return value;
                case PropertyType.Bool:
                    value = BitConverter.ToInt16(raw, pos) != 0; pos += 2; return value;
                case PropertyType.SByte:
                    value = (sbyte)raw[pos]; pos += 1; return value;
                case PropertyType.Byte:
                    value = raw[pos]; pos += 1; return value;
                case PropertyType.Int:
                case PropertyType.Int2:
                    value = BitConverter.ToInt32(raw, pos); pos += 4; return value;
                case PropertyType.UInt:
                case PropertyType.UInt2:
                case PropertyType.Error:
                    value = BitConverter.ToUInt32(raw, pos); pos += 4; return value;
                case PropertyType.Float:
                    value = BitConverter.ToSingle(raw, pos); pos += 4; return value;
                case PropertyType.Double:
                    value = BitConverter.ToDouble(raw, pos); pos += 8; return value;
                case PropertyType.Date:
                    value = DateTime.FromOADate(BitConverter.ToDouble(raw, pos)); pos += 8; return value;
                case PropertyType.Currency:
                    // Currency is a 64-bit integer scaled by 10000, so a stored 25000 reads as
                    // 2.5.
                    value = BitConverter.ToInt64(raw, pos) / 10000m; pos += 8; return value;
                case PropertyType.Long:
                    value = BitConverter.ToInt64(raw, pos); pos += 8; return value;
                case PropertyType.ULong:
                    value = BitConverter.ToUInt64(raw, pos); pos += 8; return value;
                case PropertyType.FileTime:
                    long ticks = BitConverter.ToInt64(raw, pos);
                    pos += 8;
                    return DateTime.FromFileTimeUtc(ticks);
                case PropertyType.ClassId:
                    value = ReadGuid(raw, pos); pos += 16; return value;
                case PropertyType.String:
                case PropertyType.BString:
                    {
                        // The count is in bytes with the terminator included, decoded in the set's
                        // code page. "Demo" plus its null is 5 bytes, so pos goes from 4 to 13 and
                        // aligns to 16.
                        int bytes = (int)BitConverter.ToUInt32(raw, pos);
                        value = TextEncoding.GetString(raw, pos + 4, bytes).TrimEnd('\0');
                        pos = Align(pos + 4 + bytes);
                        return value;
                    }
                case PropertyType.UnicodeString:
                    {
                        // This count is in UTF-16 characters, two bytes each, whatever the set's
                        // code page.
                        int chars = (int)BitConverter.ToUInt32(raw, pos);
                        value = Encoding.Unicode.GetString(raw, pos + 4, chars * 2).TrimEnd('\0');
                        pos = Align(pos + 4 + chars * 2);
                        return value;
                    }
                case PropertyType.Blob:
                case PropertyType.ClipboardData:
                    {
                        int bytes = (int)BitConverter.ToUInt32(raw, pos);
                        byte[] blob = new byte[bytes];
                        Array.Copy(raw, pos + 4, blob, 0, bytes);
                        pos = Align(pos + 4 + bytes);
                        return blob;
                    }
                default:
                    // a type this library does not read: the bytes stay stored as they are
                    pos = raw.Length;
                    return null;
            }
        }

        static byte[] TypedValue(PropertyType type, byte[] value)
        {
            // Lays out the 16-bit type, two zero bytes and the value, zero-padded to a multiple of
            // 4. A Short needs 4 + 2 = 6 bytes, rounded to 8.
            byte[] raw = new byte[Align(4 + value.Length)];
            BitConverter.GetBytes((ushort)type).CopyTo(raw, 0);
            value.CopyTo(raw, 4);
            return raw;
        }

        byte[] Counted(byte[] text, int count)
        {
            byte[] value = new byte[4 + text.Length];
            BitConverter.GetBytes(count).CopyTo(value, 0);
            text.CopyTo(value, 4);
            return value;
        }

        public void Write(int id, object value)
        {
            if (m_readOnly)
            {
                throw new InvalidOperationException("The property set is open read-only");
            }
            byte[] raw;
            if (value == null)
                raw = TypedValue(PropertyType.Empty, new byte[0]);
            else if (value is string)
            {
                // Strings are stored as the String type in the set's code page, with the
                // terminator counted. "Demo" in 1252 is 5 bytes with count 5, 13 bytes in all,
                // stored as 16.
                byte[] text = TextEncoding.GetBytes((string)value + "\0");
                raw = TypedValue(PropertyType.String, Counted(text, text.Length));
            }
            else if (value is int)
                raw = TypedValue(PropertyType.Int, BitConverter.GetBytes((int)value));
            else if (value is Enum)
                raw = TypedValue(PropertyType.Int, BitConverter.GetBytes(Convert.ToInt32(value)));
            else if (value is short)
                raw = TypedValue(PropertyType.Short, BitConverter.GetBytes((short)value));
            else if (value is uint)
                raw = TypedValue(PropertyType.UInt, BitConverter.GetBytes((uint)value));
            else if (value is long)
                raw = TypedValue(PropertyType.Long, BitConverter.GetBytes((long)value));
            else if (value is ulong)
                raw = TypedValue(PropertyType.ULong, BitConverter.GetBytes((ulong)value));
            else if (value is bool)
                raw = TypedValue(PropertyType.Bool, BitConverter.GetBytes((short)((bool)value ? -1 : 0)));
            else if (value is double)
                raw = TypedValue(PropertyType.Double, BitConverter.GetBytes((double)value));
            else if (value is float)
                raw = TypedValue(PropertyType.Float, BitConverter.GetBytes((float)value));
            else if (value is DateTime)
                raw = TypedValue(PropertyType.FileTime, BitConverter.GetBytes(((DateTime)value).ToFileTimeUtc()));
            else if (value is Guid)
                raw = TypedValue(PropertyType.ClassId, ((Guid)value).ToByteArray());
            else if (value is byte[])
                raw = TypedValue(PropertyType.Blob, Counted((byte[])value, ((byte[])value).Length));
            else
                throw new ArgumentException("Type " + value.GetType() + " can't be stored in a property set");
            // Replaces whatever was stored under the id, including types Read can't decode.
            // Nothing reaches the stream until Commit.
            m_values[(uint)id] = raw;
        }

        /// <summary>Removes a property; true when it was there.</summary>
        internal bool Remove(int id)
        {
            // The name is dropped as well, but the result reports only whether a value was there.
            m_names.Remove((uint)id);
            return m_values.Remove((uint)id);
        }

        byte[] SectionBytes()
        {
            // Works on a copy, so the rebuilt dictionary becomes property 0 in this output only
            // and m_values stays as it is.
            var values = new SortedDictionary<uint, byte[]>(m_values);
            if (m_names.Count > 0)
            {
                MemoryStream dictionary = new MemoryStream();
                BinaryWriter w = new BinaryWriter(dictionary);
                w.Write(m_names.Count);
                foreach (var it in m_names)
                {
                    byte[] text = TextEncoding.GetBytes(it.Value + "\0");
                    w.Write(it.Key);
                    // The length counts characters in Unicode sets and bytes otherwise, terminator
                    // included, matching ParseDictionary.
                    w.Write(m_codePage == 1200 ? text.Length / 2 : text.Length);
                    w.Write(text);
                    if (m_codePage == 1200)
                    {
                        while (dictionary.Length % 4 != 0) w.Write((byte)0);
                    }
                }
                while (dictionary.Length % 4 != 0) w.Write((byte)0);
                values[0] = dictionary.ToArray();
            }
            // Values start after the size, the count and an 8-byte pair per value, so with 3
            // values the first sits at 32. Each later offset adds the aligned length of the value
            // before, matching the padding written below.
            int offset = 8 + 8 * values.Count;
            MemoryStream section = new MemoryStream();
            BinaryWriter s = new BinaryWriter(section);
            // Placeholder for the section size, which is filled in once the whole section is
            // written.
            s.Write(0);
            s.Write(values.Count);
            foreach (var it in values)
            {
                s.Write(it.Key);
                s.Write(offset);
                offset += Align(it.Value.Length);
            }
            foreach (var it in values)
            {
                s.Write(it.Value);
                while (section.Length % 4 != 0) s.Write((byte)0);
            }
            s.Seek(0, SeekOrigin.Begin);
            s.Write((int)section.Length);
            return section.ToArray();
        }

        internal byte[] ToBytes()
        {
            var sections = new List<KeyValuePair<Guid, byte[]>>();
            // The first section is always rebuilt from memory; any others follow as loaded.
            sections.Add(new KeyValuePair<Guid, byte[]>(m_fmtid, SectionBytes()));
            sections.AddRange(m_otherSections);
            MemoryStream data = new MemoryStream();
            BinaryWriter w = new BinaryWriter(data);
            w.Write((ushort)0xFFFE);
            w.Write(m_version);
            w.Write(m_systemId);
            w.Write(m_classId.ToByteArray());
            w.Write(sections.Count);
            // Section data starts after the 28-byte header and 20 bytes per section entry, so with
            // 2 sections the first begins at 68.
            int offset = 28 + 20 * sections.Count;
            foreach (var it in sections)
            {
                w.Write(it.Key.ToByteArray());
                w.Write(offset);
                offset += Align(it.Value.Length);
            }
            foreach (var it in sections)
            {
                w.Write(it.Value);
                while (data.Length % 4 != 0) w.Write((byte)0);
            }
            return data.ToArray();
        }

        public void Commit()
        {
            if (m_readOnly)
            {
                // A read-only set returns here without writing, so it is Write that reports
                // read-only.
                return;
            }
            byte[] data = ToBytes();
            CfbStream stream;
            // The stream is opened if present and created otherwise, so a new set gets its stream
            // on its first Commit.
            if (!m_storage.TryOpenStream(m_streamName, out stream))
            {
                stream = m_storage.CreateStream(m_streamName);
            }
            using (stream)
            {
                // Truncating first keeps a shorter new version from leaving old bytes at the end.
                stream.SetLength(0);
                stream.Write(data, 0, data.Length);
            }
        }
    }
}

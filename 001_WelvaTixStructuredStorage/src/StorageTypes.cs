using System;
using System.Runtime.InteropServices;

namespace WelvaTix.StructuredStorage
{
    /// <summary>
    /// Format identifiers of the property sets this library names. The summary and document summary
    /// sets are the standard OLE ones; the other three are this library's own identifiers, so
    /// sets written by another program under other identifiers
    /// show up under their own stream names.
    /// </summary>
    public static class PropertySetIds
    {
        public static readonly Guid SummaryInformation = new Guid("F29F85E0-4FF9-1068-AB91-08002B27B3D9");
        public static readonly Guid DocumentSummaryInformation = new Guid("D5CDD502-2E9C-101B-9397-08002B2CF9AE");
        public static readonly Guid ExtendedSummaryInformation = new Guid("2802B9F7-26BD-4136-AD6D-8B946B95E1CE");
        public static readonly Guid MechanicalModeling = new Guid("08F9DA46-8503-4BDE-9464-6D592A0F9E71");
        public static readonly Guid ProjectInformation = new Guid("A5DB07ED-B8C4-43DF-9078-1EA8ECA8C474");
    }

    /// <summary>
    /// What a name resolver is asked: either Name (to find Id) or Id (to find Name) is given, with
    /// the set it belongs to. The resolver fills in the other one, or leaves it null.
    /// </summary>
    public struct PropertyInfo
    {
        public string Name;
        public int? Id;
        public Guid PropertySetId;
    }

    public delegate void NameResolverDelegate(ref PropertyInfo info);

    /// <summary>
    /// The stored type of a property value (the OLE variant type numbers; Vector is or'ed in).
    /// </summary>
    public enum PropertyType
    {
        Empty = 0, Null = 1, Short = 2, Int = 3, Float = 4, Double = 5, Currency = 6, Date = 7,
        BString = 8, Error = 10, Bool = 11, Variant = 12, SByte = 16, Byte = 17, UShort = 18,
        UInt = 19, Long = 20, ULong = 21, Int2 = 22, UInt2 = 23, String = 30, UnicodeString = 31,
        FileTime = 64, Blob = 65, ClipboardData = 71, ClassId = 72, Vector = 0x1000
    }

    /// <summary>Storage access modes, as the callers pass them (the OLE STGM values).</summary>
    [Flags]
    public enum STGM
    {
        Read = 0, Write = 1, ReadWrite = 2, ShareDenyNone = 0x40, ShareDenyRead = 0x30,
        ShareDenyWrite = 0x20, ShareExclusive = 0x10, Create = 0x1000, Transacted = 0x10000,
        DirectSWMR = 0x400000
    }

    [Flags]
    public enum PROPSETFLAG
    {
        Default = 0, NonSimple = 1, Ansi = 2, Unbuffered = 4, CaseSensitive = 8
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct STATPROPSETSTG
    {
        public Guid fmtid;
        public Guid clsid;
        public PROPSETFLAG grfFlags;
    }

    /// <summary>
    /// One property set, opened from a storage (the ole32 property storage is not on Mono: this is
    /// the managed one of PropertySetStream). Members are those this library calls.
    /// </summary>
    public interface IPropertyStorage
    {
        Guid FormatIdentifier { get; }
        uint CodePage { get; }
        /// <summary>Ids of the stored properties, without the dictionary (0) and code page (1).</summary>
        int[] GetIds();
        object Read(int id, out PropertyType type);
        /// <summary>The name the set's dictionary gives the id, or null.</summary>
        string GetName(int id);
        /// <summary>The id of a name in the set's dictionary; a new id is added when absent.</summary>
        int GetOrAddNamedId(string name);
        void Write(int id, object value);
        void Commit();
    }

    public interface IEnumSTATPROPSETSTG
    {
        /// <summary>Hands out the next sets; 0 (S_OK) when celt were fetched, 1 (S_FALSE) otherwise.</summary>
        [PreserveSig]
        int Next(uint celt, [Out] STATPROPSETSTG[] rgelt, out uint pceltFetched);
    }

    /// <summary>
    /// The C runtime's allocation calls the buffers are handled with, over the process heap.
    /// </summary>
    internal static unsafe class NativeCrt
    {
        public static void* malloc(ulong size)
        {
            try
            {
                return Marshal.AllocHGlobal(new IntPtr((long)size)).ToPointer();
            }
            catch (OutOfMemoryException)
            {
                return null;
            }
        }

        public static void* realloc(void* p, ulong size)
        {
            if (p == null)
            {
                return malloc(size);
            }
            try
            {
                return Marshal.ReAllocHGlobal(new IntPtr(p), new IntPtr((long)size)).ToPointer();
            }
            catch (OutOfMemoryException)
            {
                return null;
            }
        }

        public static void free(void* p)
        {
            if (p != null)
            {
                Marshal.FreeHGlobal(new IntPtr(p));
            }
        }

        public static void delete(void* p)
        {
            free(p);
        }
    }
}

/*
 * Wraps an OpenMcdf compound-file stream with a native, CRT-allocated byte buffer and a cursor,
 * nPos, so callers can fill or drain the buffer in one pass. Open or OpenExternal attaches the
 * stream first and allocates a buffer of incBuf bytes. StartWriting or StartReading then resets
 * the cursor; StartReading also sizes the buffer to the whole stream and hands it to ReadAll.
 * GetPos, SetPos and Skip move the cursor, EnlargeBuffer grows the buffer, and GetStatus reports
 * closed, read-write or read-only.
 */
using System;
using System.Runtime.InteropServices;
using OpenMcdf;

namespace WelvaTix.StructuredStorage
{
    public sealed partial class Stream : IDisposable
    {
        /// <summary>
        /// Bytes 13 and 10 (carriage return, line feed) form a two-byte separator, which is why
        /// sepLength is 2.
        /// </summary>
        private static sbyte strSep1 = 13;
        private static sbyte strSep2 = 10;
        private static int sepLength = 2;

        /// <summary>
        /// GetStatus returns bReadOnly directly, so its values 0 and 1 line up with
        /// STATUS_READWRITE and STATUS_READONLY.
        /// </summary>
        public static int STATUS_CLOSED = -1;
        public static int STATUS_READWRITE = 0;
        public static int STATUS_READONLY = 1;

        RootStorage pRootStorage;
        Storage pStorage;
        CfbStream pStream;
        /// <summary>
        /// pBuf is allocated through NativeCrt; szBuf is its size in bytes, incBuf is the
        /// allocation and growth step set by SetQ, and nPos is the cursor.
        /// </summary>
        unsafe sbyte* pBuf;
        int szBuf;
        int incBuf;
        int nPos;
        int bReadOnly;
        int ret;
        unsafe char* strAddInStorage;

        /// <summary>
        /// Any old buffer is discarded rather than resized, so its contents are lost and the cursor
        /// returns to 0. If malloc fails, szBuf becomes 0 so later size checks see no capacity.
        /// </summary>
        private unsafe bool AllocBuffer()
        {
            sbyte* pBuf;

            if (this.pBuf != null)
            {
                NativeCrt.free(this.pBuf);
            }

            pBuf = (sbyte*)NativeCrt.malloc((ulong)incBuf);

            this.pBuf = pBuf;
            this.nPos = 0;

            if (pBuf == null)
            {
                this.szBuf = 0;
                return false;
            }
            else
            {
                this.szBuf = this.incBuf;
                return true;
            }
        }

        /// <summary>
        /// A result equal to OK clears ret to 0, and each listed code maps to a fixed number. For
        /// example, err(unchecked((int)0x80070057), 0) sets ret to 1, a plain 1 gives 6, and any
        /// unlisted code gives 99.
        /// </summary>
        private void err(int eret, int OK)
        {
            if (eret == OK)
                ret = 0;
            else
            {
                switch (eret)
                {
                    case unchecked((int)0x8000000A):
                        ret = 2;
                        break;

                    case unchecked((int)0x8000FFFF):
                        ret = 3;
                        break;

                    case unchecked((int)0x80030001):
                        ret = 12;
                        break;

                    case unchecked((int)0x80030002):
                        ret = 9;
                        break;

                    case unchecked((int)0x80030003):
                        ret = 21;
                        break;

                    case unchecked((int)0x80030004):
                        ret = 25;
                        break;

                    case unchecked((int)0x80030005):
                        ret = 7;
                        break;

                    case unchecked((int)0x80030008):
                        ret = 10;
                        break;

                    case unchecked((int)0x80030009):
                        ret = 15;
                        break;

                    case unchecked((int)0x8003001D):
                        ret = 26;
                        break;

                    case unchecked((int)0x80030020):
                        ret = 24;
                        break;

                    case unchecked((int)0x80030021):
                        ret = 16;
                        break;

                    case unchecked((int)0x80030050):
                        ret = 8;
                        break;

                    case unchecked((int)0x80030057):
                        ret = 14;
                        break;

                    case unchecked((int)0x80030070):
                        ret = 17;
                        break;

                    case unchecked((int)0x800300F0):
                        ret = 22;
                        break;

                    case unchecked((int)0x800300FC):
                        ret = 13;
                        break;

                    case unchecked((int)0x800300FF):
                        ret = 11;
                        break;

                    case unchecked((int)0x80030101):
                        ret = 18;
                        break;

                    case unchecked((int)0x80030102):
                        ret = 23;
                        break;

                    case unchecked((int)0x80030104):
                        ret = 20;
                        break;

                    case unchecked((int)0x80030105):
                        ret = 19;
                        break;
                    case unchecked((int)0x80070057):
                        ret = 1;
                        break;
                    case 1:
                        ret = 6;
                        break;
                    default:
                        ret = 99;
                        break;
                }
            }
        }

        private unsafe void DestroyAddInStorage()
        {
            NativeCrt.delete(strAddInStorage);
        }

        /// <summary>
        /// If a writable open is requested, OpenEx is tried first with flags 2 | 16. If that leaves
        /// pStream null, or readOnly was asked for, OpenEx is retried with the second flag set and
        /// the object is marked read-only, so a failed writable open falls back to read-only. A
        /// nonzero ret closes the object and is returned.
        /// </summary>
        public unsafe int Open(string strFile, string strName, bool readOnly)
        {
            pStream = null;
            if (!readOnly)
            {
                ret = OpenEx(strFile, strName, 2 | 16, 2 | 16);
            }
            if (pStream == null)
            {
                ret = OpenEx(strFile, strName, 0x400000 | 0x40, 0x400000 | 0x10);
                bReadOnly = 1;
            }
            else
            {
                bReadOnly = 0;
            }
            if (ret != 0)
            {
                Close();
                return ret;
            }
            else
            {
                int returnValue = -1;
                if (AllocBuffer())
                {
                    // ~(-1) is 0, so a successful allocation returns 0 and a failed one returns
                    // -1.
                    returnValue = ~returnValue;
                }
                return returnValue;
            }
        }

        public unsafe int OpenExternal(IntPtr stream)
        {
            // The caller's stream (a GCHandle of an OpenMcdf stream) is adopted as is; with pStorage null, GetStatus reports
            // this object as closed.
            pStream = (CfbStream)GCHandle.FromIntPtr(stream).Target;
            pStorage = null;
            // Uses the same return rule as Open: 0 when the buffer is allocated, -1 when it is
            // not.
            int returnValue = -1;
            if (AllocBuffer())
            {
                returnValue = ~returnValue;
            }
            return returnValue;
        }

        public int GetPos()
        {
            return nPos;
        }

        public int SetPos(int nNewPos)
        {
            nPos = nNewPos;
            return 0;
        }

        /// <summary>
        /// Returns -2 when read-only and -3 if allocation fails. A buffer smaller than incBuf is
        /// replaced. For example, after StartReading of a 10-byte stream with incBuf 4096, szBuf is
        /// 10, so the old buffer is freed and a new 4096-byte buffer is allocated.
        /// </summary>
        public unsafe int StartWriting()
        {
            if (bReadOnly != 0)
                return -2;

            sbyte* p;

            if (szBuf < incBuf)
            {
                if (pBuf != null) NativeCrt.free(pBuf);
                pBuf = null;
            }
            if (pBuf == null)
            {
                p = (sbyte*)NativeCrt.malloc((ulong)incBuf);
                pBuf = p;
                szBuf = incBuf;
                if (p == null)
                    return -3;
            }
            nPos = 0;
            return 0;

        }

        /// <summary>
        /// A negative size gives -2. realloc runs only if the buffer is missing or too small, but
        /// szBuf is then set to the stream size in every case. For example, a 4096-byte buffer
        /// reading a 100-byte stream keeps its memory, and szBuf becomes 100.
        /// </summary>
        public unsafe int StartReading()
        {
            int size = GetSize();
            if (size < 0)
                return -2;
            if (szBuf < size || pBuf == null)
            {
                sbyte* p = (sbyte*)NativeCrt.realloc(pBuf, (ulong)size);
                pBuf = p;
                if (p == null)
                {
                    szBuf = 0;
                    return -3;
                }
            }
            szBuf = size;
            nPos = 0;
            return ReadAll(pBuf);
        }

        /// <summary>
        /// The cursor moves by nBytes, so a negative value moves it back.
        /// </summary>
        public int Skip(int nBytes)
        {
            nPos = nPos + nBytes;
            return 0;
        }

        /// <summary>
        /// realloc keeps the existing bytes while adding incBuf. For example, with szBuf 4096 and
        /// incBuf 4096 the buffer grows to 8192. On failure, szBuf becomes 0 and the method returns
        /// -1.
        /// </summary>
        public unsafe int EnlargeBuffer()
        {
            void* tn;
            szBuf = incBuf + szBuf;
            tn = NativeCrt.realloc(pBuf, (ulong)szBuf);
            pBuf = (sbyte*)tn;
            if (tn == null)
            {
                szBuf = 0;
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// Open and OpenExternal allocate incBuf bytes straight away, so call this before them.
        /// </summary>
        public int SetQ(int q)
        {
            incBuf = q;
            return 0;
        }

        /// <summary>
        /// Both pStream and pStorage must be set, so a stream adopted through OpenExternal reports
        /// closed.
        /// </summary>
        public unsafe int GetStatus()
        {
            if (pStream != null && pStorage != null)
                return bReadOnly;
            else
                return STATUS_CLOSED;
        }

        /// <summary>
        /// With disposing false, nothing is released.
        /// </summary>
        unsafe void Dispose(bool disposing)
        {
            if (disposing)
            {
                Close();
                NativeCrt.delete(strAddInStorage);
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}

using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.IO;

namespace AddInStorage
{
    /// <summary>
    /// Extension methods for COM IStream objects.
    /// </summary>
    public static class IStreamExtensions
    {
        // Note: Cannot use 1 MB buffer size as that kills the GC. 80KB is the max recommended value.
        // See MSDN: https://msdn.microsoft.com/en-us/library/system.io.stream.copyto(v=vs.110).aspx
        private const int bufferSize = 8192;

        /// <summary>
        /// Reads an IStream to a MemoryStream
        /// </summary>
        /// <param name="comStream"></param>
        /// <returns>MemoryStream</returns>
        public static MemoryStream ReadToMemoryStream(this IStream comStream)
        {

            // Reads from the COM stream's current position to its end, then rewinds the result so
            // callers read from the start.
            MemoryStream OStream = new MemoryStream();
            IntPtr bytesReadPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(typeof(Int32)));

            try
            {
                // The count is seeded with the buffer size so the loop runs at least once. It
                // stops when Read reports zero bytes, and each pass copies only the bytes actually
                // read.
                Marshal.WriteInt32(bytesReadPtr, bufferSize);
                byte[] buffer = new byte[bufferSize];
                while (Marshal.ReadInt32(bytesReadPtr) > 0)
                {
                    comStream.Read(buffer, buffer.Length, bytesReadPtr);
                    OStream.Write(buffer, 0, Marshal.ReadInt32(bytesReadPtr));
                }
            }
            finally
            {
                // Released in finally so the unmanaged count is freed even when Read throws.
                Marshal.FreeCoTaskMem(bytesReadPtr);
            }

            // to start reading from the top, set the position to begin:
            OStream.Position = 0;

            return OStream;
        }
    }
}

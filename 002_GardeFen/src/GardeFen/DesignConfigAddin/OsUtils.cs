/*
 * Works out once per process whether the OS is Windows 11 or later by asking ntdll's RtlGetVersion
 * for the version numbers, then caches the answer in a nullable flag. The struct mirrors the
 * native version record field by field, so its field order and sizes must not change.
 */
using System;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;

namespace GardeFen.DesignConfigAddin
{
    internal static class OsUtils
    {
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct OSVERSIONINFOEX
        {
            //
            // The OSVersionInfoSize field must be set to Marshal.SizeOf(typeof(OSVERSIONINFOEX)
            //
            internal int OSVersionInfoSize;

            internal int MajorVersion;
            internal int MinorVersion;
            internal int BuildNumber;
            internal int PlatformId;

            /// <summary>
            /// A fixed inline buffer of 128 characters, marshalled as Unicode because of the
            /// struct's CharSet.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst=128)]
            internal string CSDVersion;

            internal UInt16 ServicePackMajor;
            internal UInt16 ServicePackMinor;
            internal Int16 SuiteMask;
            internal Byte ProductType;
            internal Byte Reserved;
        }

		[DllImport("ntdll.dll", SetLastError = true)]
        [SecurityCritical]
        internal static extern int RtlGetVersion(ref OSVERSIONINFOEX versionInfo);

        /// <summary>
        /// Null until the first read; after that the stored result is returned without calling into
        /// ntdll again.
        /// </summary>
        private static bool? _isRunningOnWidows11;

        public static bool IsRunningOnWidows11
        {
            get
            {
                if (!_isRunningOnWidows11.HasValue)
                {
                    var osInfo = new OSVERSIONINFOEX()
                    {
                        OSVersionInfoSize = System.Runtime.InteropServices.Marshal.SizeOf(typeof(OSVERSIONINFOEX))
                    };

                    // A nonzero status leaves the struct unreliable, so the result becomes false;
                    // outside Windows there is no ntdll to ask.
                    int retVal = Environment.OSVersion.Platform == PlatformID.Win32NT ? RtlGetVersion(ref osInfo) : -1;

                    // Status 0 means success. Major version 10 counts only from build 22000, e.g.
                    // 10.0.19045 gives false and 10.0.22631 gives true; any major version above 10
                    // gives true.
                    if (retVal == 0)
                        _isRunningOnWidows11 = osInfo.MajorVersion > 10 || (osInfo.MajorVersion == 10 && !(osInfo.BuildNumber < 22000));
                    else
                        _isRunningOnWidows11 = false;
                }

                return _isRunningOnWidows11.Value;
            }
        }
    }
}

/*
 * Decides which feature tier the add-in may run at by consulting up to three sources: a native
 * licensor in jutil3.dll or jutil3d.dll, the RD_DESIGNCONFIG_LIC environment variable, and a
 * float-license checker. Native calls go through private wrappers that choose the debug or release
 * DLL from the cached IsDebug test, and checkout and checkin raise LicenseLocallyChanged only
 * while the native call runs. SetActiveLicense releases the other tiers' features before checking
 * out the requested one, then may fall back to borrowing a float license.
 * SetActiveLicenseAutoFallback steps down from the requested tier until one succeeds. Float
 * licensing keeps one checker in static state, built lazily by InitializeGardeFenLicensing and
 * cleared by DisposeGardeFenLicense.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using GardeFen.BaseAddin;
using GardeFen.DesignConfigAddin;
using GardeFen.DesignConfigAddin.Attributes;
using GardeFen.FloatLicense;

namespace GardeFen.Managers
{
    public static class AILicenseManager
    {
        // Possible License states
        public enum ELicenseType
        {
            /// <summary>
            /// Value 0, so it is the default; it has no language key, and the override and
            /// availability checks never grant it.
            /// </summary>
            unlicensed,
            /// <summary>
            /// Member names are lowercase because GetEnvLicenseOverride lowercases the variable's
            /// text before Enum.TryParse, so these spellings are what it matches.
            /// </summary>
            [LanguageKey("cmn_lic_basic")] basic,
            [LanguageKey("cmn_lic_standard")] standard,
            [LanguageKey("cmn_lic_advanced")] advanced

        }

        private const bool EnableSolidEdgeLicensing = true;
        private const bool EnableGardeFenLicensing = true;

        /// <summary>
        /// Result codes from the native licensor calls: 0 is success and failures are negative.
        /// SetActiveLicense compares against the literal -5, which equals
        /// LicResult_NoSuchFeatureExist.
        /// </summary>
        public const int LicResult_Success = 0;
        public const int LicResult_CantFindLicFile = -1;
        public const int LicResult_LicFileCorrupted = -2;
        public const int LicResult_CantConnectLicServer = -3;
        public const int LicResult_MaxUserReached = -4;
        public const int LicResult_NoSuchFeatureExist = -5;
        public const int LicResult_NoTcpIpFlex = -6;
        public const int LicResult_NoSocketToTalk = -7;
        public const int LicResult_BadEncryptionCode = -8;
        public const int LicResult_LHostFailureCode = -9;
        public const int LicResult_SoftwareExpired = -10;
        public const int LicResult_BadDateInLicFile = -11;
        public const int LicResult_BadReturnFromServer = -12;
        public const int LicResult_NoSererSpecInLicFile = -13;
        public const int LicResult_BadServerHostInLicFile = -14;
        public const int LicResult_CannotConnectToServer = -15;
        public const int LicResult_CannotReadFromServer = -16;
        public const int LicResult_CannotWriteToServer = -17;
        public const int LicResult_DerverDontSupportFeat = -18;


        #region Solid Edge Licensing

        /// <summary>
        /// Null until IsDebug is first read, then fixed for the life of the process.
        /// </summary>
        private static bool? _isDebug;
        private static bool IsDebug
        {
            get
            {
                if (_isDebug.HasValue) return _isDebug.Value;

                // As we are loaded in-process, perform Process.GetCurrentProcess().MainModule.ModuleName to assess if edged.exe or edgedebug.exe is in memory
                var pathname = Process.GetCurrentProcess().MainModule.ModuleName;
                // Lowercased before the prefix test, so case is ignored: a main module "EdgeD.exe"
                // gives true and routes every wrapper to jutil3d.dll, while "edge.exe" gives false
                // and routes to jutil3.dll.
                _isDebug = pathname.ToLower().StartsWith("edged");
                return _isDebug.Value;
            }
        }

        // jutil DLL interaction
        internal static class JUtil3APIDebug
        {
            /// <summary>
            /// Same entry points as JUtil3APIRelease but bound to jutil3d.dll; the wrappers below
            /// choose between the two classes at each call.
            /// </summary>
            [DllImport("jutil3d.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorStartUp();

            [DllImport("jutil3d.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorCheckout(string Feature);

            [DllImport("jutil3d.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorCheckin(string Feature);

            [DllImport("jutil3d.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorIsFeatureValid(string Feature, out bool bIsValid);

            [DllImport("jutil3d.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorIsFeatureDefinedInLicenseFile(string Feature, out bool bIsDefined);

            [DllImport("jutil3d.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorEnableUserMessages(bool bEnable, int LangID);

            [DllImport("jutil3d.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorGetDaysUntilExpiration(string Feature, out Int32 DaysUntilExpiration, out bool bIsResellerLicense);

            /// <summary>
            /// Unicode marshalling here but Ansi for the error string. The caller passes the buffer
            /// capacity, and the needed size comes back through the out parameter.
            /// </summary>
            [DllImport("jutil3d.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
            public static extern Int32 SELicensorGetPreferencesFolder(StringBuilder lpFolder, Int64 numberOfelements, out Int64 numberNeeded);

            [DllImport("jutil3d.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
            public static extern Int32 SELicensorGetErrorString(Int32 iCLTError, StringBuilder lpErrorString, Int64 numberOfelements, out Int64 ActualNumberOfElements);
        }

        // jutil DLL interaction
        internal static class JUtil3APIRelease
        {
            /// <summary>
            /// Release-build binding of the same native entry points, used whenever IsDebug is
            /// false.
            /// </summary>
            [DllImport("jutil3.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorStartUp();

            [DllImport("jutil3.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorCheckout(string Feature);

            [DllImport("jutil3.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorCheckin(string Feature);

            [DllImport("jutil3.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorIsFeatureValid(string Feature, out bool bIsValid);

            [DllImport("jutil3.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorIsFeatureDefinedInLicenseFile(string Feature, out bool bIsDefined);

            [DllImport("jutil3.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorEnableUserMessages(bool bEnable, int LangID);

            [DllImport("jutil3.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 SELicensorGetDaysUntilExpiration(string Feature, out Int32 DaysUntilExpiration, out bool bIsResellerLicense);

            [DllImport("jutil3.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
            public static extern Int32 SELicensorGetPreferencesFolder(StringBuilder lpFolder, Int64 numberOfelements, out Int64 numberNeeded);

            [DllImport("jutil3.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
            public static extern Int32 SELicensorGetErrorString(Int32 iCLTError, StringBuilder lpErrorString, Int64 numberOfelements, out Int64 ActualNumberOfElements);
        }

        // Sets a state variable that is used by the JSON side of things, 
        // to prevent clustering and writing back files, when settings updated from remote coming back to local machine.
        public static bool LicenseLocallyChanged = false;

        /// <summary>
        /// Every wrapper like this one re-reads IsDebug, which is cached after the first call, so
        /// the DLL choice is made once per process.
        /// </summary>
        private static int SELicensorIsFeatureValid(string Feature, out bool bIsValid)
        {
            if (IsDebug) return JUtil3APIDebug.SELicensorIsFeatureValid(Feature, out bIsValid);
            else return JUtil3APIRelease.SELicensorIsFeatureValid(Feature, out bIsValid);
        }

        /// <summary>
        /// The flag is true only while the native checkout runs. The finally block resets it even
        /// if the call throws, such as when the DLL cannot be loaded.
        /// </summary>
        private static int SELicensorCheckout(string Feature)
        {
            try
            {
                LicenseLocallyChanged = true;
                if (IsDebug) return JUtil3APIDebug.SELicensorCheckout(Feature);
                else return JUtil3APIRelease.SELicensorCheckout(Feature);
            }
            finally { LicenseLocallyChanged = false; }
        }

        /// <summary>
        /// Same flag handling as SELicensorCheckout, around a checkin.
        /// </summary>
        private static int SELicensorCheckin(string Feature)
        {
            try
            {
                LicenseLocallyChanged = true;
                if (IsDebug) return JUtil3APIDebug.SELicensorCheckin(Feature);
                else return JUtil3APIRelease.SELicensorCheckin(Feature);
            }
            finally { LicenseLocallyChanged = false; }
        }

        private static int SELicensorIsFeatureDefinedInLicenseFile(string Feature, out bool bIsDefined)
        {
            if (IsDebug) return JUtil3APIDebug.SELicensorIsFeatureDefinedInLicenseFile(Feature, out bIsDefined);
            else return JUtil3APIRelease.SELicensorIsFeatureDefinedInLicenseFile(Feature, out bIsDefined);
        }

        /// <summary>
        /// The caller owns the StringBuilder and passes its capacity; the native side fills it.
        /// </summary>
        private static int SELicensorGetErrorString(int iCLTError, StringBuilder lpErrorString, long numberOfelements, out long ActualNumberOfElements)
        {
            if (IsDebug) return JUtil3APIDebug.SELicensorGetErrorString(iCLTError, lpErrorString, numberOfelements, out ActualNumberOfElements);
            else return JUtil3APIRelease.SELicensorGetErrorString(iCLTError, lpErrorString, numberOfelements, out ActualNumberOfElements);
        }

        /// <summary>
        /// OutputDebugString sends text to an attached debugger or system debug viewer, not to the
        /// add-in's own log.
        /// </summary>
        internal static class NativeDebug
        {
            [DllImport("kernel32.dll", CharSet = CharSet.Auto)]
            public static extern void OutputDebugString(string message);
        }

        internal static class NativeDllLoader
        {
            [DllImport(@"kernel32.dll")]
            public static extern IntPtr LoadLibrary(string fileName);
        }

        /// <summary>
        /// Only the exception message is sent, with a fixed prefix; the stack trace is dropped.
        /// </summary>
        private static void WriteDebug(Exception ex)
        {
            NativeDebug.OutputDebugString("SEDC LicenseManager: " + ex.Message);
        }

        /// <summary>
        /// Asks the licensor first whether the feature is already valid, and checks out only if it
        /// is not, so a feature already held is not checked out again. iaResult ends up holding the
        /// code of the last native call made.
        /// </summary>
        private static bool CheckLicense(string lictoken, out int iaResult)
        {
            iaResult = LicResult_Success;
            bool isValid;

            iaResult = SELicensorIsFeatureValid(lictoken, out isValid);
            // A failing validity query also falls through to checkout, and the checkout's code
            // replaces the query's code.
            if (iaResult == LicResult_Success && isValid)
                return true;

            iaResult = SELicensorCheckout(lictoken);

            return (iaResult == LicResult_Success);
        }

        /// <summary>
        /// Checks the feature back in. The result is success only when the native code is 0.
        /// </summary>
        private static bool ReleaseLicense(string lictoken, out int iaResult)
        {
            iaResult = LicResult_Success;
            iaResult = SELicensorCheckin(lictoken);
            return (iaResult == LicResult_Success);
        }

        /// <summary>
        /// Bound to AddInlm.dll, and used here only by the obsolete CheckLicenseAddInLM.
        /// </summary>
        internal static class AddInLmProxy
        {
            [DllImport("AddInlm.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 AIStart();

            [DllImport("AddInlm.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern Int32 AICheckOut(string Feature);
        }

        [Obsolete("Alternate old method, do not use")]
        private static bool CheckLicenseAddInLM(string lictoken, out int iaResult)
        {
            iaResult = LicResult_Success;

            // Start must succeed before checkout; the first non-zero code stops the sequence and
            // stays in iaResult.
            iaResult = AddInLmProxy.AIStart();
            if (iaResult != LicResult_Success)
                return false;

            iaResult = AddInLmProxy.AICheckOut(lictoken);
            if (iaResult != LicResult_Success)
                return false;

            return true;
        }


        /// <summary>
        /// Asks the licensor whether the basic feature is valid and otherwise defers to
        /// IsLicenseTokenAvailable(basic). That also accepts host product features, the environment
        /// override and the float license.
        /// </summary>
        public static bool IsBasicLicenseAvailable()
        {
            try
            {
                bool isValid = false;

                string feature = "sedesignconfigbasic";
                // The returned code is ignored; only the isValid flag decides.
                int iaResult = SELicensorIsFeatureValid(feature, out isValid);

                if (!isValid)
                    isValid = IsLicenseTokenAvailable(ELicenseType.basic);

                return isValid;
            }
            catch (Exception ex1)
            {
                // Any exception, including a failure to load the native DLL, is logged and
                // reported as no license.
                SolidEdgeAddIn.LogDebug(ex1);
                return false;
            }
        }


        /// <summary>
        /// Checks whether a tier's feature is defined in the license file, without checking
        /// anything out. It then tries, in order, host product features (basic only), the
        /// environment override and the float license, stopping once one succeeds.
        /// </summary>
        public static bool IsLicenseTokenAvailable(ELicenseType licType)
        {
            try
            {
                // Stays empty for unlicensed or any value outside the three cases, and then the
                // method returns false.
                string feature = "";
                switch (licType)
                {
                    case ELicenseType.basic:
                        feature = "sedesignconfigbasic";
                        break;
                    case ELicenseType.standard:
                        feature = "sedesignconfigstd";
                        break;
                    case ELicenseType.advanced:
                        feature = "sedesignconfigadv";
                        break;
                }

                if (string.IsNullOrEmpty(feature)) return false;

                bool bDefined;
                int result = SELicensorIsFeatureDefinedInLicenseFile(feature, out bDefined);

                #region For the moment, if you own a standard+ SE License, we give you Basic without you having to register.
                // For basic only, each host product feature is tried in turn until one is defined.
                // For example, a file defining only "solidedgeclassic" stops at the fourth check
                // with bDefined true.
                if (!bDefined && licType == ELicenseType.basic)
                {
                    if (!bDefined) result = SELicensorIsFeatureDefinedInLicenseFile("solidedgeacademicu", out bDefined);
                    if (!bDefined) result = SELicensorIsFeatureDefinedInLicenseFile("solidedgepremium", out bDefined);
                    if (!bDefined) result = SELicensorIsFeatureDefinedInLicenseFile("solidedgeclassicplus", out bDefined);
                    if (!bDefined) result = SELicensorIsFeatureDefinedInLicenseFile("solidedgeclassic", out bDefined);
                    if (!bDefined) result = SELicensorIsFeatureDefinedInLicenseFile("solidedge", out bDefined);
                }
                #endregion

                #region SYSTEM LICENSE OVERRIDE ENV. VAR
                // The override is consulted only when the license file gave nothing. An unset or
                // unparsable variable yields unlicensed, which never equals basic, standard or
                // advanced.
                if (!bDefined)
                {
                    var envOverride = GetEnvLicenseOverride();
                    if (licType == envOverride) return true;
                }
                #endregion

                #region if no legit jutil, check GardeFen Float License.
                // _internalCheckGardeFenLicense returns true for basic as soon as initialization
                // succeeds. Standard and advanced depend on the module flags read from the product
                // cache.
                if (!bDefined && IsGardeFenLicensingAvailable)
                    bDefined = CheckGardeFenLicense(licType);
                #endregion
                // The native result codes are discarded; only bDefined decides the answer.
                return bDefined;
            }
            catch (Exception ex1)
            {
                SolidEdgeAddIn.LogDebug(ex1);
                return false;
            }
        }

        /// <summary>
        /// Requesting unlicensed succeeds at once without touching any license. Otherwise errCode
        /// receives the native code from CheckLicense, or stays 0 if an override or exception ends
        /// the method first.
        /// </summary>
        public static bool SetActiveLicense(ELicenseType licType, out int errCode)
        {
            bool bSuccess = false;
            errCode = 0;

            if (licType == ELicenseType.unlicensed) return true;

            try
            {
                #region SYSTEM LICENSE OVERRIDE ENV. VAR
                var envOverride = GetEnvLicenseOverride();
                // A matching override returns success before any release or checkout happens, so
                // no native license is held for that tier.
                if (licType == envOverride) return true;
                #endregion

                switch (licType)
                {
                    case ELicenseType.basic:
                        #region SE-REG BASIC        
                        // The other two tiers' features are checked in first so that only one tier
                        // is held. Their codes and any exceptions are ignored, because failing to
                        // release a feature that was never held must not block the checkout.
                        try
                        {
                            ReleaseLicense("sedesignconfigadv", out var releaseErr);
                            ReleaseLicense("sedesignconfigstd", out releaseErr);
                        }
                        catch { }
                        // errCode keeps the native code, so a failure here can be turned into text
                        // with GetLicenseErrorMessage.
                        bSuccess = CheckLicense("sedesignconfigbasic", out errCode);

                        // do we not have an SE basic license, but have a recognized Solid Edge License...
                        if (!bSuccess && errCode == -5) //"NoSuchFeatureExist" if no license for Design Config Basic...
                        {
                            // test for Solid Edge Licensing
                            bSuccess = IsBasicLicenseAvailable();
                        }
                        #endregion
                        break;

                    case ELicenseType.standard:
                        #region SE-REG STANDARD        
                        try
                        {
                            ReleaseLicense("sedesignconfigbasic", out var releaseErr);
                            ReleaseLicense("sedesignconfigadv", out releaseErr);
                        }
                        catch { }
                        bSuccess = CheckLicense("sedesignconfigstd", out errCode);
                        #endregion
                        break;

                    case ELicenseType.advanced:
                        #region SE-REG ADVANCED        
                        try
                        {
                            ReleaseLicense("sedesignconfigbasic", out var releaseErr);
                            ReleaseLicense("sedesignconfigstd", out releaseErr);
                        }
                        catch { }
                        bSuccess = CheckLicense("sedesignconfigadv", out errCode);
                        #endregion
                        break;
                }

                #region RD-FLOAT LICENSING
                // Only standard and advanced reach the float path. Any float license already
                // borrowed is returned to the pool before borrowing for the new tier, and errCode
                // still holds the earlier licensor code even if the float license succeeds.
                if (!bSuccess && licType != ELicenseType.basic && IsGardeFenLicensingAvailable)
                {
                    ReleaseGardeFenLicense();
                    bSuccess = AcquireGardeFenLicense(licType);
                }
                #endregion

                return bSuccess;
            }
            catch (Exception ex1)
            {
                SolidEdgeAddIn.LogDebug(ex1);
                return false;
            }
        }

        /// <summary>
        /// Tries the requested tier and then lower ones, returning the tier the caller should run
        /// at. For example, if advanced fails both ways and standard checks out, the result is
        /// standard. errCode holds the code from the last SetActiveLicense call made.
        /// </summary>
        public static ELicenseType SetActiveLicenseAutoFallback(ELicenseType licType, out int errCode)
        {
            errCode = 0;

            switch (licType)
            {
                case ELicenseType.basic:
                    #region BASIC FALLBACK
                    if (SetActiveLicense(ELicenseType.basic, out errCode))
                    {
                        return ELicenseType.basic;
                    }
                    if (AcquireGardeFenLicense(ELicenseType.basic))
                    {
                        return ELicenseType.standard;
                    }
                    return ELicenseType.unlicensed;
                #endregion

                case ELicenseType.standard:
                    #region STANDARD FALLBACK
                    // SetActiveLicense(standard) already tries the float license when checkout
                    // fails; the result is standard if either succeeds.
                    if (SetActiveLicense(ELicenseType.standard, out errCode))
                    {
                        return ELicenseType.standard;
                    }
                    if (AcquireGardeFenLicense(ELicenseType.standard))
                    {
                        return ELicenseType.standard;
                    }
                    // Last attempt before giving up: checks out basic, which also releases any
                    // standard or advanced feature still held.
                    if (SetActiveLicense(ELicenseType.basic, out errCode))
                    {
                        return ELicenseType.basic;
                    }
                    return ELicenseType.unlicensed;
                #endregion

                case ELicenseType.advanced:
                    #region ADVANCED FALLBACK
                    if (SetActiveLicense(ELicenseType.advanced, out errCode))
                    {
                        return ELicenseType.advanced;
                    }
                    if (AcquireGardeFenLicense(ELicenseType.advanced))
                    {
                        return ELicenseType.standard;
                    }
                    // The attempts continue downward in the same way: standard through the
                    // licensor, standard through the float license, then basic.
                    if (SetActiveLicense(ELicenseType.standard, out errCode))
                    {
                        return ELicenseType.standard;
                    }
                    if (AcquireGardeFenLicense(ELicenseType.standard))
                    {
                        return ELicenseType.standard;
                    }
                    if (SetActiveLicense(ELicenseType.basic, out errCode))
                    {
                        return ELicenseType.basic;
                    }
                    return ELicenseType.unlicensed;
                    #endregion

            }
            // Reached for unlicensed or any value outside the three tiers, with errCode left at 0.
            return ELicenseType.unlicensed;
        }
        /// <summary>
        /// Fills a 2048-character buffer with the licensor's text for the code and returns it. The
        /// native return value and reported length are ignored, so a failed lookup yields whatever
        /// the buffer holds, which may be empty.
        /// </summary>
        public static string GetLicenseErrorMessage(int errCode)
        {
            System.Text.StringBuilder lpErrorString = new System.Text.StringBuilder(2048);
            int result;
            long ActualNumberOfElements;

            result = SELicensorGetErrorString(errCode, lpErrorString, 2048, out ActualNumberOfElements);

            return lpErrorString.ToString();
        }


        /// <summary>
        /// Reads the override tier from RD_DESIGNCONFIG_LIC. For example, "Advanced" is lowercased
        /// to "advanced" and parses to ELicenseType.advanced. Enum.TryParse also accepts numeric
        /// text, so "2" gives standard. An empty, unset or unparsable value gives unlicensed.
        /// </summary>
        public static ELicenseType GetEnvLicenseOverride()
        {
            string envLic = Environment.GetEnvironmentVariable("RD_DESIGNCONFIG_LIC");
            if (!string.IsNullOrEmpty(envLic))
            {
                ELicenseType license = ELicenseType.unlicensed;
                if (Enum.TryParse<ELicenseType>(envLic.ToLowerInvariant(), out license))
                {
                    return license;
                }
            }
            return ELicenseType.unlicensed;
        }

        #endregion


        #region GardeFen Licensing (Gen3)

        /// <summary>
        /// Used both as dictionary keys into each product's Modules and as the main module name
        /// given to the checker before borrowing.
        /// </summary>
        private static readonly string Module_DesignConfig_Standard_2024 = "DESIGNCONFIG STANDARD 2024";
        private static readonly string Module_DesignConfig_Advanced_2024 = "DESIGNCONFIG ADVANCED 2024";

        /// <summary>
        /// expects an instance of GardeFen.FloatLicense.FloatLicenseChecker
        /// </summary>
        private static object _rdLicensing = null;
        /// <summary>
        /// Set only by _internalInitializeGardeFenLicensing from the product cache, and read when
        /// standard or advanced is checked.
        /// </summary>
        private static bool _rdModuleLicenseStandardExist = false;
        private static bool _rdModuleLicenseAdvancedExist = false;
        private static bool _rdLicensingInitialized = false;
        /// <summary>
        /// Null until the first read of IsGardeFenLicensingAvailable, and after that cached.
        /// </summary>
        private static bool? _rdLicensingAvailable;

        public static bool IsGardeFenLicensingInitialized => _rdLicensingInitialized;

        /// <summary>
        /// Availability means the float-license DLL sits beside this assembly. The answer is cached
        /// on first read, so a DLL added later is not seen until the process restarts. An exception
        /// during the check is cached as false.
        /// </summary>
        public static bool IsGardeFenLicensingAvailable
        {
            get
            {
                if (_rdLicensingAvailable.HasValue) return _rdLicensingAvailable.Value;
                try
                {
                    var dirpath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
                    var filepath = Path.Combine(dirpath, "GardeFen.FloatLicenseManager.dll");
                    _rdLicensingAvailable = File.Exists(filepath);
                    return _rdLicensingAvailable.Value;
                }
                catch (Exception ex)
                {
                    WriteDebug(ex);
                }
                _rdLicensingAvailable = false;
                return false;
            }
        }

        /// <summary>
        /// Returns true at once once initialized. Otherwise it initializes only if the DLL is
        /// present, and exceptions are written to debug output and reported as false.
        /// </summary>
        public static bool InitializeGardeFenLicensing()
        {
            try
            {
                if (IsGardeFenLicensingInitialized) return true;
                if (!IsGardeFenLicensingAvailable) return false;
                return _internalInitializeGardeFenLicensing();
            }
            catch (Exception ex)
            {
                WriteDebug(ex);
            }
            return false;
        }

        private static bool _internalInitializeGardeFenLicensing()
        {
            // Initialize not automatically called in license constructor, due to legacy compatibility with old licensing systems.
            _rdLicensing = new FloatLicenseChecker();
            var rdLicense = _rdLicensing as FloatLicenseChecker;

            _rdLicensingInitialized = rdLicense.AnalyzeLicenseFile();
            if (!_rdLicensingInitialized) return false;

            var lsProd = rdLicense.GetProductCache();

            // A tier counts as present if any cached product lists its module key. For example,
            // one product with the standard key and none with the advanced key gives standard true
            // and advanced false.
            _rdModuleLicenseStandardExist = lsProd.Any(prod => prod.Modules.ContainsKey(Module_DesignConfig_Standard_2024));
            _rdModuleLicenseAdvancedExist = lsProd.Any(prod => prod.Modules.ContainsKey(Module_DesignConfig_Advanced_2024));

            return true;
        }

        public static string LastGardeFenLicensingError()
        {
            try
            {
                // Uninitialized is reported before unavailable, since a checker exists only after
                // initialization.
                if (!IsGardeFenLicensingInitialized) return "Licensing Uninitialized";
                if (!IsGardeFenLicensingAvailable) return "Licensing Unavailable";
                return _internalLastGardeFenLicensingError();
            }
            catch (Exception ex)
            {
                WriteDebug(ex);
                return ex.Message;
            }
        }

        private static string _internalLastGardeFenLicensingError()
        {
            var rdLicense = _rdLicensing as FloatLicenseChecker;
            // The default error code means no error and gives an empty string. Otherwise the
            // result looks like "(CodeName) message".
            if (rdLicense.LastErrorCode == default(FloatLicenseChecker.E_LIC_ERRCODE)) return string.Empty;
            return $"({rdLicense.LastErrorCode.ToString()}) {rdLicense.LastErrorMessage}";
        }

        public static string GardeFenLicensedProductName()
        {
            try
            {
                // Returns fixed text instead of a name when the checker is absent. Any exception's
                // message is returned as the name.
                if (!IsGardeFenLicensingInitialized) return "Uninitialized";
                if (!IsGardeFenLicensingAvailable) return "Unavailable";
                return _internalGardeFenLicensedProductName();
            }
            catch (Exception ex)
            {
                WriteDebug(ex);
                return ex.Message;
            }
        }

        private static string _internalGardeFenLicensedProductName()
        {
            var rdLicense = _rdLicensing as FloatLicenseChecker;
            var prod = rdLicense.GetActiveProductInfo();
            if (prod == null) return "No product info";
            var prodname = prod.Name;
            // " (Floating)" is appended only when the checker reports a floating license.
            if (rdLicense.IsLicensedAsFloating()) prodname += " (Floating)";
            return prodname;
        }

        /// <summary>
        /// Initializes lazily, then answers from the flags cached at initialization without
        /// borrowing anything.
        /// </summary>
        public static bool CheckGardeFenLicense(ELicenseType licType)
        {
            try
            {
                if (!InitializeGardeFenLicensing()) return false;
                return _internalCheckGardeFenLicense(licType);
            }
            catch (Exception ex)
            {
                WriteDebug(ex);
            }
            return false;
        }

        private static bool _internalCheckGardeFenLicense(ELicenseType licType)
        {
            switch (licType)
            {
                // Basic needs no module, so initialization alone makes it available.
                case ELicenseType.basic:
                    return true;

                case ELicenseType.standard:
                    return _rdModuleLicenseStandardExist;

                case ELicenseType.advanced:
                    return _rdModuleLicenseAdvancedExist;

                default:
                    return false;
            }
        }

        /// <summary>
        /// Initializes lazily, then borrows a float license for the tier. Exceptions are written to
        /// debug output and reported as false.
        /// </summary>
        public static bool AcquireGardeFenLicense(ELicenseType licType)
        {
            try
            {
                if (!InitializeGardeFenLicensing()) return false;
                return _internalAcquireGardeFenLicense(licType);
            }
            catch (Exception ex)
            {
                WriteDebug(ex);
            }
            return false;
        }


        /// <summary>
        /// For standard and advanced, the steps run in order: set the main module, check the
        /// license file, confirm the module is licensed, and borrow from the pool. A failure at any
        /// step returns false without going on.
        /// </summary>
        private static bool _internalAcquireGardeFenLicense(ELicenseType licType)
        {
            var rdLicense = _rdLicensing as FloatLicenseChecker;
            // We'll only allocate one license through the config checker, these floatlicenses only have one license exposed at a time.
            bool retVal;

            switch (licType)
            {
                // Basic needs no module, so nothing is borrowed and the result is true.
                case ELicenseType.basic:
                    return true;

                case ELicenseType.standard:

                    // The module name, version text "2024" and the current time are set first, so
                    // the checks that follow apply to this module.
                    rdLicense.SetMainModuleName(Module_DesignConfig_Standard_2024, @"2024", DateTime.Now);

                    // basic FloatLicenseChecker setup
                    retVal = rdLicense.CheckLicenseFile();
                    if (!retVal) return false;

                    // validate the license can be used
                    retVal = rdLicense.IsProductModuleLicensed(Module_DesignConfig_Standard_2024);
                    if (!retVal) return false;

                    // The borrow's result becomes the method's result.
                    return rdLicense.BorrowLicenseFromPool();

                case ELicenseType.advanced:
                    rdLicense.SetMainModuleName(Module_DesignConfig_Advanced_2024, @"2024", DateTime.Now);

                    // basic FloatLicenseChecker setup
                    retVal = rdLicense.CheckLicenseFile();
                    if (!retVal) return false;

                    // validate the license can be used
                    retVal = rdLicense.IsProductModuleLicensed(Module_DesignConfig_Advanced_2024);
                    if (!retVal) return false;

                    return rdLicense.BorrowLicenseFromPool();

                default:
                    return false;
            }
        }

        /// <summary>
        /// Calling this may build and analyze the checker, because it initializes first. It returns
        /// false when nothing floating is held.
        /// </summary>
        public static bool ReleaseGardeFenLicense()
        {
            try
            {
                if (!InitializeGardeFenLicensing()) return false;
                return _internalReleaseGardeFenLicense();
            }
            catch (Exception ex)
            {
                WriteDebug(ex);
            }
            return false;
        }

        private static bool _internalReleaseGardeFenLicense()
        {
            var rdLicense = _rdLicensing as FloatLicenseChecker;
            // Only a floating license is returned to the pool. An exception from the return is
            // swallowed and reported as false.
            if (rdLicense != null && rdLicense.IsLicensedAsFloating())
            {
                try
                {
                    return rdLicense.ReleaseLicenseToPool();
                }
                catch { }
            }
            return false;
        }

        /// <summary>
        /// Does nothing unless initialized, and exceptions are only written to debug output.
        /// </summary>
        public static void DisposeGardeFenLicense()
        {
            try
            {
                if (!IsGardeFenLicensingInitialized) return;
                _internalDisposeGardeFenLicense();
            }
            catch (Exception ex)
            {
                WriteDebug(ex);
            }
        }

        private static void _internalDisposeGardeFenLicense()
        {
            // manually release our gardefen floatlicense
            if (_rdLicensing != null)
                _internalReleaseGardeFenLicense();
            // Clearing both fields makes the next InitializeGardeFenLicensing build and analyze a
            // new checker. The module flags are left as they are until that happens.
            _rdLicensing = null;
            _rdLicensingInitialized = false;
        }
        #endregion
    }
}

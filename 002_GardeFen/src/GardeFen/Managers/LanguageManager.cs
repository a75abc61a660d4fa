/*
 * Resolves UI text through a resource table for a selectable culture, with debug modes that show
 * keys instead of text. SwitchLanguage sets the culture on the current thread and on the resource
 * accessor, and stores two display flags. Every later LNG call checks those flags first, then the
 * resource table, then the caller's default text. LNG1 to LNG3 format the resolved text. The enum
 * helpers map enum members to resource keys or locale ids through attributes, and map translated
 * text back to members, so their results follow whichever culture was last switched to.
 */
using GardeFen.DesignConfigAddin.Attributes;
using System;
using System.Globalization;
using System.Threading;

namespace GardeFen.Managers
{
    public static class LanguageManager
    {
        /// <summary>
        /// Reads an environment variable and treats 1, T, YES, TRUE or ON in any letter case as
        /// enabled; an unset, empty or other value yields false.
        /// </summary>
        public static bool LanguageDebugMode()
        {
            string envVar = Environment.GetEnvironmentVariable("RD_DESIGNCONFIG_LNG");
            if (!string.IsNullOrEmpty(envVar))
            {
                switch (envVar.ToUpperInvariant())
                {
                    case "1":
                    case "T":
                    case "YES":
                    case "TRUE":
                    case "ON":
                        return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Because the class is static, these flags and the chosen culture last for the whole
        /// process; only SwitchLanguage changes them.
        /// </summary>
        private static bool _show_missing_str = false;
        private static bool _show_token_str = false;
        private static CultureInfo _currentUICulture = null;

        public static void SwitchLanguage(int lcid, bool showMissingStrings, bool showTokenStrings)
        {
            _show_missing_str = showMissingStrings;
            _show_token_str = showTokenStrings;
            DesignConfigAddin.CommonStrings.LanguageDebug = showMissingStrings;
            DesignConfigAddin.CommonStrings.LanguageToken = showTokenStrings;
            String cultureID = "";
            switch (lcid)
            {
                case 0x0404://Locale.TW
                    cultureID = "zh-TW";
                    break;
                case 0x0804://Locale.CN
                    cultureID = "zh-CN";
                    break;
                case 0x0405://Locale.CZ
                    cultureID = "cs";
                    break;
                case 0x0407://Locale.DE:
                    cultureID = "de";
                    break;
                case 0x0408://Locale.GR:
                    cultureID = "el";
                    break;
                case 0x0409://Locale.US:
                    cultureID = "en";
                    break;
                case 0x040A://Locale.SP:
                    cultureID = "es";
                    break;
                case 0x040B://Locale.FI:
                    cultureID = "fi";
                    break;
                case 0x040C://Locale.FR:
                    cultureID = "fr";
                    break;
                case 0x040E://Locale.HU:
                    cultureID = "hu";
                    break;
                case 0x0410://Locale.IT:
                    cultureID = "it";
                    break;
                case 0x0411://Locale.JP:
                    cultureID = "ja";
                    break;
                case 0x0412://Locale.KR:
                    cultureID = "ko";
                    break;
                case 0x0413://Locale.NL:
                    cultureID = "nl";
                    break;
                case 0x0415://Locale.PL:
                    cultureID = "pl";
                    break;
                case 0x0416://Locale.PT:
                    cultureID = "pt";
                    break;
                case 0x0419://Locale.RU:
                    cultureID = "ru";
                    break;
                case 0x041D://Locale.SE:
                    cultureID = "sv";
                    break;
                default:
                    // An id not listed above falls back to the two-letter language of the thread's
                    // present UI culture, so an unknown id keeps the current language rather than
                    // forcing one.
                    cultureID = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName;
                    break;
            }
            // An unrecognized culture name makes GetCultureInfo throw. The empty catch then leaves
            // the thread culture and the resource culture as they were, while the debug flags set
            // above stay changed.
            try
            {
                _currentUICulture = CultureInfo.GetCultureInfo(cultureID);
                Thread.CurrentThread.CurrentUICulture = _currentUICulture;
                DesignConfigResources.strings.Culture = _currentUICulture;
            }
            catch
            {
            }
        }

        /// <summary>
        /// Returns the culture stored by the last successful SwitchLanguage, so it stays fixed even
        /// if the thread culture is changed elsewhere; before any switch it reports the thread's
        /// own UI culture.
        /// </summary>
        public static CultureInfo GetCurrentUICulture()
        {
            if (_currentUICulture != null)
                return _currentUICulture;

            return Thread.CurrentThread.CurrentUICulture;
        }

        public static string LNG(string token)
        {
            return LNG(token, "");
        }

        /// <summary>
        /// Example-1: Language key is missing in resource file (e.g. UI text is on GUI Designer)
        /// LNG("mytoken","My example text on GUI designer") => My example text on GUI designer; LNG returns the default string when the resource key is missing
        /// Override the returned string by adding a resource key "mytoken=My example text on Resources/MYDLL.resx file
        /// 
        /// Example-2: Language key is available in resource file (e.g. UI text is not on GUI Designer)
        /// LNG("mytoken","My meaningful key description") => My example text on Resources/MYDLL.resx; This is the text of the key
        /// The key's text and description are different.
        /// </summary>
        /// <param name="token">Resource file language key</param>
        /// <param name="defstring">Default UI string (when the key does not exist in resource file)</param>
        public static string LNG(string token, string defstring)
        {
            string s = null;
            // Token mode returns the key in brackets and re-appends each placeholder from {0} to
            // {3} found in the default, so LNG1 to LNG3 can still insert their arguments; e.g.
            // token x with default Saved {0} yields [x] {0} followed by a space.
            if (_show_token_str)
            {
                string TStr = "[" + token + "]";
                if (defstring.Contains("{0}")) TStr += " {0} ";
                if (defstring.Contains("{1}")) TStr += " {1} ";
                if (defstring.Contains("{2}")) TStr += " {2} ";
                if (defstring.Contains("{3}")) TStr += " {3} ";
                return TStr;
            }

            // An empty key skips the resource lookup and uses the unescaped default text.
            if (string.IsNullOrEmpty(token))
                return Unescape(defstring);

            s = DesignConfigResources.strings.ResourceManager.GetString(token);

            // A key missing from the resource table shows as [NOKEY:key] when no default was given
            // or missing-string mode is on; otherwise the default text is returned.
            if (string.IsNullOrEmpty(s))
            {
                if (string.IsNullOrEmpty(defstring) || _show_missing_str)
                    return "[NOKEY:" + token + "]";
                else
                    return Unescape(defstring);
            }

            // In missing-string mode, text found in the resources is wrapped as [T:text] and left
            // unescaped, which marks the strings that came from resources.
            if (_show_missing_str)
                return "[T:" + s + "]";

            return Unescape(s);
        }
        /// <summary>
        /// The resolved text becomes the format string, so any braces in resource text must be
        /// valid format items or string.Format throws.
        /// </summary>
        public static string LNG1(string token, string defstring, string param0)
        {
            return string.Format(LNG(token, defstring), param0);
        }
        public static string LNG2(string token, string defstring, string param0, string param1)
        {
            return string.Format(LNG(token, defstring), param0, param1);
        }
        public static string LNG3(string token, string defstring, string param0, string param1, string param2)
        {
            return string.Format(LNG(token, defstring), param0, param1, param2);
        }

        /// <summary>
        /// Turns the two-character sequences backslash-r and backslash-n, as stored in resource or
        /// default text, into real carriage return and line feed characters; e.g. a, backslash, n,
        /// b becomes a, a line break, then b.
        /// </summary>
        public static string Unescape(string str)
        {
            return str.Replace("\\r", "\r").Replace("\\n", "\n");
        }

        /// <summary>
        /// Finds the enum member named by the value's ToString and returns the key from its
        /// LanguageKeyAttribute, or an empty string when the member has none; LNG then falls back
        /// to the default text for an empty key.
        /// </summary>
        public static string GetLanguageKeyFromEnum(this System.Enum eValue)
        {
            System.Type myType = eValue.GetType();
            System.Reflection.MemberInfo[] myMemberInfo = myType.GetMember(eValue.ToString());
            object[] myAttributes = myMemberInfo[0].GetCustomAttributes(typeof(LanguageKeyAttribute), false);
            return (myAttributes.Length > 0) ? ((LanguageKeyAttribute)myAttributes[0]).key : "";
        }
        /// <summary>
        /// Uses the same member lookup as above, returning the LocaleIdAttribute id or 0 when the
        /// attribute is absent; 0 is not among the ids SwitchLanguage lists, so it selects the
        /// thread-culture fallback.
        /// </summary>
        public static int GetLocaleIdFromEnum(this System.Enum eValue)
        {
            System.Type myType = eValue.GetType();
            System.Reflection.MemberInfo[] myMemberInfo = myType.GetMember(eValue.ToString());
            object[] myAttributes = myMemberInfo[0].GetCustomAttributes(typeof(LocaleIdAttribute), false);
            return (myAttributes.Length > 0) ? ((LocaleIdAttribute)myAttributes[0]).lcid : 0;
        }

        /// <summary>
        /// Uses the member name as the default text, so an enum member with no key or no resource
        /// entry displays its identifier.
        /// </summary>
        public static String TranslateEnum(this System.Enum eValue)
        {
            string token = GetLanguageKeyFromEnum(eValue);
            return LNG(token, eValue.ToString());
        }
        /// <summary>
        /// Translates each member of T in the order Enum.GetValues returns them and compares the
        /// result with the input using exact string equality. Members that share a translation
        /// resolve to the first one, and no match returns defaultValue.
        /// </summary>
        public static T GetEnumFromTranslation<T>(string enumTranslation, T defaultValue) where T : System.Enum
        {
            T retVal = defaultValue;

            foreach (System.Enum enum0 in System.Enum.GetValues(typeof(T)))
            {
                string enumTrans = TranslateEnum(enum0);
                if (enumTrans == enumTranslation)
                {
                    retVal = (T)enum0;
                    break;
                }
            }

            return retVal;
        }
    }
}

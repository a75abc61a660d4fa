using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Web;

namespace GardeFen.DesignConfigAddin
{
    /// <summary>
    /// Safe operators for variables
    /// </summary>
    internal static class SafeUtil
    {
        #region "Number check"
        /// <summary>
        /// Safe double value parse that works with invariant culture
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        public static double ParseDbl(string s)
        {
            // Null or empty input yields 0, not NaN, so callers cannot tell "blank" from a parsed
            // zero.
            if (string.IsNullOrEmpty(s)) return 0;
            try
            {
                // Separator positions are taken once from the raw string, so the later
                // replacements act on the original layout. Example: "1.234,5" has dot=1, com=5, so
                // dots are dropped and the comma becomes the decimal point, giving 1234.5.
                int tic1 = s.LastIndexOf("'");
                int dot = s.LastIndexOf(".");
                int com = s.LastIndexOf(",");
                int space = s.LastIndexOf(" ");
                if (tic1 > -1)
                {
                    // Apostrophes are treated as thousands separators, so "1'234.5" parses as
                    // 1234.5.
                    s = s.Replace("'", "");
                }
                // When the dot comes after the comma, commas are thousands separators: "1,234.5"
                // becomes "1234.5".
                if (com > -1 && dot > com)
                {
                    s = s.Replace(",", "");
                }
                if (dot > -1 && com > dot)
                {
                    s = s.Replace(".", "");
                }
                // Any comma still present is taken as the decimal mark, so "1,5" becomes 1.5. A
                // lone comma with no dot, as in "1,234", also becomes 1.234, not 1234.
                if (com > -1)
                {
                    s = s.Replace(",", ".");
                }
                if (space > -1)
                {
                    s = s.Replace(" ", "");
                }

                double val;
                if (double.TryParse(s, NumberStyles.Number | NumberStyles.AllowExponent, CultureInfo.InvariantCulture,
                    out val))
                {
                    return val;
                }
            }
            catch (Exception)
            {
                return 0;
            }
            // Text that fails to parse returns NaN. Only empty input or a thrown exception returns
            // 0.
            return double.NaN;
        }

        /// <summary>
        /// Checks if string is parsed without errors to double
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        public static bool CanParseDbl(string s)
        {
            // Empty input counts as parseable, matching ParseDbl returning 0 for it.
            if (string.IsNullOrEmpty(s)) return true;
            double val = ParseDbl(s);
            // ParseDbl gives NaN for text it cannot parse; any zero text, such as "0.0" or
            // "0,00", is accepted.
            if (double.IsNaN(val)) return false;
            return true;
        }

        /// <summary>
        /// Safe integer value parse that works with invariant culture
        /// </summary>
        /// <param name="s"></param>
        /// <param name="defvalue"></param>
        /// <returns></returns>
        public static int ParseInt(object s, int defvalue = 0)
        {
            if (s == null) return defvalue;
            if (s is int) return (int)s;
            // Non-int objects go through ToString, which uses the current culture. So a double
            // such as 1.5 may not produce invariant text.
            return ParseInt(s.ToString(), defvalue);
        }

        /// <summary>
        /// Safe integer value parse that works with invariant culture
        /// </summary>
        /// <param name="s"></param>
        /// <param name="defvalue"></param>
        /// <returns></returns>
        public static int ParseInt(string s, int defvalue = 0)
        {
            if (string.IsNullOrEmpty(s)) return defvalue;
            try
            {
                int val;
                // NumberStyles.Number allows group separators and signs but no exponent, so
                // "1,000" gives 1000 and "1e3" gives the default.
                if (int.TryParse(s, NumberStyles.Number,
                    CultureInfo.InvariantCulture, out val))
                {
                    return val;
                }
            }
            catch (Exception)
            {
                return defvalue;
            }

            return defvalue;
        }

        /// <summary>
        /// Checks if string is parsed without errors to int32
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        public static bool CanParseInt(string s)
        {
            // Empty input counts as parseable, even though ParseInt returns the default value for
            // it.
            if (string.IsNullOrEmpty(s)) return true;
            if (int.TryParse(s, NumberStyles.Number, CultureInfo.InvariantCulture, out _))
            {
                return true;
            }
            return false;
        }
        #endregion

        #region "Boolean check"
        /// <summary>
        /// Safe bool value parse that works with invariant culture
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        public static bool ParseBool(string s)
        {
            if (string.IsNullOrEmpty(s)) return false;
            try
            {
                // Input is trimmed and lower-cased, so " YES " is true. "-1" is accepted as true,
                // and anything not listed is false.
                switch (s.Trim().ToLowerInvariant())
                {
                    case "true":
                    case "t":
                    case "yes":
                    case "1":
                    case "on":
                    case "-1":
                        return true;
                }
            }
            catch (Exception)
            {
                return false;
            }
            return false;
        }
        #endregion

        #region "Enum parse"
        /// <summary>
        /// Safe parse of enumerate from string
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="s"></param>
        /// <param name="defvalue"></param>
        /// <returns></returns>
        public static T ParseEnum<T>(this string s, T defvalue)
            where T : struct, Enum
        {
            T value = defvalue;
            if (!string.IsNullOrEmpty(s))
            {
                // On failure, TryParse sets value to default(T), so defvalue is restored for an
                // unknown name. Matching is case-sensitive, and numeric strings are
                // accepted even if undefined.
                if (!Enum.TryParse(s, out value)) value = defvalue;
            }
            return value;
        }
        #endregion

        #region "Conversions"
        /// <summary>
        /// Conversion from double to string formatted to general and with invariant culture
        /// It will replace , with . when double uses float point instead of ,
        /// </summary>
        /// <param name="d"></param>
        /// <returns></returns>
        public static string ValToStr(double d)
        {
            // The "G" format with invariant culture always uses '.' as the decimal mark and may
            // use exponent notation, e.g. 1E-05.
            return d.ToString("G", CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Add quote qround string if missing
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        public static string AddQuote(string s)
        {
            // A single '"' both starts and ends with a quote, so it is returned unchanged. A null
            // s throws.
            if (!(s.StartsWith("\"") && s.EndsWith("\"")))
            {
                return "\"" + s + "\"";
            }
            return s;
        }

        /// <summary>
        /// Remove quote around string if presente
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        public static string RemoveQuote(string s)
        {
            if (s.StartsWith("\"") && s.EndsWith("\""))
            {
                // For a single '"', Length-2 is -1, so Substring throws.
                return s.Substring(1, s.Length - 2);
            }
            return s;
        }

        /// <summary>
        /// Remove quote around string if presente. Also convert Csv quotes to real value 
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        public static string RemoveQuoteEx(string s)
        {
            if (s.StartsWith("\"") && s.EndsWith("\""))
            {
                //Csv export escape: Csv replaces with ""
                return s.Substring(1, s.Length - 2).Replace("\"\"", "\"");
            }
            return s;
        }

        /// <summary>
        /// Add elipse at the end of long string like "Something very long ..." if passed strings is longer then maxchars
        /// </summary>
        /// <param name="s"></param>
        /// <param name="maxchars"></param>
        /// <returns></returns>
        public static string TrimWithEllipsis(string s, int maxchars)
        {
            if (string.IsNullOrEmpty(s)) return "";
            if (s.Length <= maxchars) return s;
            // The result can be up to maxchars+4 characters long, because " ..." is appended after
            // the cut.
            return s.Substring(0, maxchars) + " ...";
        }
        #endregion

        #region "Strings"

        /// <summary>
        /// Make string unique to the other string in the array
        /// </summary>
        /// <param name="values"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public static bool MakeUniqueValue(IEnumerable<string> values, ref string value)
        {
            // Returns false and leaves value untouched if it is already unique. An empty value
            // passing this check would make value[length-1] throw.
            if (!values.Contains(value)) return false;

            string newValue = value + "_2";
            int length = value.Length;
            // A trailing digit is bumped instead of appending "_2": "Part1" becomes "Part2". A
            // trailing '9' becomes "10".
            char lastchar = value[length - 1];
            if (char.IsNumber(lastchar))
            {
                newValue = value.Substring(0, length - 1) + (int.Parse(lastchar.ToString()) + 1).ToString();
            }
            // Recursion repeats until no clash remains. The result of the inner call is written
            // back through newValue.
            MakeUniqueValue(values, ref newValue);
            value = newValue;
            return true;
        }

        /// <summary>
        /// Compare two value rounded to number of decimals
        /// </summary>
        /// <param name="value1"></param>
        /// <param name="value2"></param>
        /// <param name="numDigits"></param>
        public static bool IsSameRoundedValue(double value1, double value2, int numDigits)
        {
            // Uses Math.Round's default banker's rounding, so 2.5 and 3.5 both round to even
            // digits.
            return Math.Round(value1, numDigits) == Math.Round(value2, numDigits);
        }
        
        /// <summary>
        /// Returns true if string were renamed
        /// </summary>
        /// <param name="oldName"></param>
        /// <param name="newName"></param>
        /// <returns></returns>
        public static bool IsStringRenamed(string oldName, string newName)
        {
            if (string.IsNullOrEmpty(oldName)) return false;
            if (string.IsNullOrEmpty(newName)) return false;
            // Comparison is ordinal and case-sensitive, so a case-only change counts as a rename.
            if (oldName==newName) return false;
            return true;
        }

        /// <summary>
        /// Returns true if strings are the same.
        /// Its upcase, locale independent comparison
        /// </summary>
        /// <param name="string1"></param>
        /// <param name="string2"></param>
        /// <returns></returns>
        public static bool IsSameString(this string string1, string string2)
        {
            //Both are empty
            if (string.IsNullOrEmpty(string1) && string.IsNullOrEmpty(string2)) return true;
            // After the empty check, null and "" are still equal, but null against a non-empty
            // string is not.
            if (string1 == null || string2 == null) return false;

            //Ignore case:
            if (string1.Equals(string2, StringComparison.InvariantCultureIgnoreCase)) return true;

            return false;
        }

        /// <summary>
        /// Returns true if strings are the same. String2 can have wildcards
        /// Its upcase, locale independent comparison
        /// </summary>
        /// <param name="string1"></param>
        /// <param name="string2"></param>
        /// <returns></returns>
        public static bool IsSameString(string string1, string string2, bool UseWillcard)
        {
            //Both are empty
            if (string.IsNullOrEmpty(string1) && string.IsNullOrEmpty(string2)) return true;
            // null and "" compare equal. Wildcards apply only to string2, and only when
            // UseWillcard is set.
            if (string1 == null || string2 == null) return false;

            //Ignore case:
            if (string1.Equals(string2, StringComparison.InvariantCultureIgnoreCase)) return true;

            //Compare with wildcard
            if (UseWillcard && (string2.Contains("*") || string2.Contains("?")))
            {
                return IsSameStringWithWillcard(string1, string2);
            }

            return false;
        }

        public static bool IsSameStringWithWillcard(string strBase, string strLike)
        {
            // The whole of strBase must match, because the pattern is anchored with ^ and $.
            return System.Text.RegularExpressions.Regex.IsMatch(strBase,
                LikeToRegular(strLike), System.Text.RegularExpressions.RegexOptions.IgnoreCase);
        }

        static string LikeToRegular(string value)
        {
            // Wildcards are swapped for placeholders before Regex.Escape, so '?' and '*' are not
            // escaped. Literal "_§_" or "_%_" in the input would be read as wildcards too.
            value = value.Replace("?", "_§_").Replace("*", "_%_");
            return "^" + System.Text.RegularExpressions.Regex.Escape(value).Replace("_§_", ".").Replace("_%_", ".*") + "$";
        }

        /// <summary>
        /// Returns true if string has * or ?
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        public static bool HasWillcards(string str)
        {
            if (string.IsNullOrEmpty(str)) return false;
            if (str.Contains("*") || str.Contains("?")) return true;
            return false;
        }


        /// <summary>
        /// Returns invariant versions of string if value is double
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public static string CSafeStr(object obj)
        {
            if (obj is double) return ValToStr((double)obj);
            // Other types use the current culture, so float and decimal may use a comma decimal
            // mark.
            return Convert.ToString(obj);
        }

        /// <summary>
        /// Escape value for html usage
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string ValEscapeHtml(string value)
        {
            return HttpUtility.HtmlEncode(value);
        }

        /// <summary>
        /// Escape double quotes for JS code string
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string ValEscapeJS(string value)
        {
            // Backslashes are not escaped, only double quotes.
            if (!value.Contains("\"")) return value;
            return value.Replace("\"", "\\\"");
        }

        /// <summary>
        /// If is integer number - appends the given string
        /// </summary>
        /// <param name="value"></param>
        /// <param name="appendStr"></param>
        /// <returns></returns>
        public static string AppendIfNumeric(string value, string appendStr)
        {
            if (string.IsNullOrEmpty(value)) return string.Empty;
            // Empty input returns empty here before CanParseInt, which would otherwise report
            // true.
            if (CanParseInt(value)) return value + appendStr;
            return value;
        }

        /// <summary>
        /// convert integer into letter like Excel column index
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string IntToLetters(int value)
        {
            string result = string.Empty;
            // Uses 1-based bijective base 26: 1 gives "A", 26 gives "Z", 27 gives "AA". Zero or
            // negative input gives "".
            while (--value >= 0)
            {
                result = (char)('A' + value % 26) + result;
                value /= 26;
            }
            return result;
        }

        /// <summary>
        /// Split string into left and right part of string
        /// </summary>
        /// <param name="str"></param>
        /// <param name="sepChars"></param>
        /// <param name="leftPart"></param>
        /// <param name="rightPart"></param>
        /// <returns></returns>
        public static bool Split(string str, string sepChars, out string leftPart, out string rightPart)
        {
            leftPart = str;
            rightPart = "";
            // The string splits at the first occurrence of any one of the characters, with at most
            // two parts. So "a=b=c" split on "=" gives "a" and "b=c".
            string[] split = str.Split(sepChars.ToCharArray(), 2);
            if (split.Length<2) return false;
            leftPart = split[0];
            rightPart = split[1];
            return true;
        }

        /// <summary>
        /// Returns true if string contains separation characters
        /// </summary>
        /// <param name="str"></param>
        /// <param name="sepChars"></param>
        /// <returns></returns>
        public static bool HasSplitChars(string str, string sepChars)
        {
            if (string.IsNullOrEmpty(str)) return false;
            if (string.IsNullOrEmpty(sepChars)) return false;
            string[] split = str.Split(sepChars.ToCharArray(), 2);
            return split.Length>1;
        }
        #endregion
    }
}

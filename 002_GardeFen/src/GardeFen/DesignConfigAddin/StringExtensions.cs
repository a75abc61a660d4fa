/*
 * Extension helpers that search, cut and trim strings, matching text with ordinal case-insensitive
 * comparison. SafeContains and SafeEqual turn a null source into false through a lifted
 * comparison. The Left/Right helpers return the whole source when no separator is found.
 */
using System;

namespace GardeFen.DesignConfigAddin
{
    /// <summary>
    /// String helpers
    /// </summary>
    static class StringExtensions
    {
        /// <summary>
        /// Test if string toCheck is contained within this instance ignoring case.
        /// </summary>
        /// <param name="source"></param>
        /// <param name="toCheck"></param>
        /// <returns></returns>
        public static bool SafeContains(this string source, string toCheck)
        {
            // A null source gives null >= 0, which is false. An empty toCheck matches at index 0,
            // so it returns true. A null toCheck makes IndexOf throw.
            return source?.IndexOf(toCheck, StringComparison.OrdinalIgnoreCase) >= 0;
        }


        /// <summary>
        /// Returns true at the first element that matches. An empty array returns false.
        /// </summary>
        public static bool SafeContains(this string source, string[] toCheck)
        {
            foreach (string str in toCheck)
            {
                if (source.SafeContains(str)) return true;
            }
            return false;
        }

        /// <summary>
        /// Separators are tried in array order, not by where they occur. For "a-b_c" with {"_",
        /// "-"}, "_" is found first at index 3, giving "c", or "_c" with IncludeSep.
        /// </summary>
        public static string SafeRight(this string source, string[] strSplit, bool IncludeSep)
        {
            //Remove left
            foreach (string s in strSplit)
            {
                int pos = source.IndexOf(s, StringComparison.OrdinalIgnoreCase);
                if (pos >= 0)
                {
                    if (IncludeSep)
                    {
                        return source.Substring(pos);
                    }
                    return source.Substring(pos + s.Length);
                }
            }
            return source;
        }

        public static string SafeRight(this string source, string strSplit, bool IncludeSep)
        {
            int pos = source.IndexOf(strSplit, StringComparison.OrdinalIgnoreCase);
            if (pos >= 0)
            {
                if (IncludeSep)
                {
                    return source.Substring(pos);
                }
                else
                {
                    return source.Substring(pos + strSplit.Length);
                }
            }
            return source;
        }

        /// <summary>
        /// Array order decides here too. For "a-b_c" with {"_", "-"}, the result is "a-b", or
        /// "a-b_" with IncludeSep.
        /// </summary>
        public static string SafeLeft(this string source, string[] strSplit, bool IncludeSep)
        {
            //Remove right
            foreach (string s in strSplit)
            {
                int pos = source.IndexOf(s, StringComparison.OrdinalIgnoreCase);
                if (pos >= 0)
                {
                    if (IncludeSep)
                    {
                        return source.Substring(0, pos + s.Length);
                    }
                    return source.Substring(0, pos);
                }
            }
            return source;
        }

        /// <summary>
        /// Without braces, the if/else below is the only body of the pos check, so a miss falls
        /// through to return source.
        /// </summary>
        public static string SafeLeft(this string source, string strSplit, bool IncludeSep)
        {
            int pos = source.IndexOf(strSplit, StringComparison.OrdinalIgnoreCase);
            if (pos >= 0)
                if (IncludeSep)
                {
                    return source.Substring(0, pos + strSplit.Length);
                }
                else
                {
                    return source.Substring(0, pos);
                }
            return source;
        }

        /// <summary>
        /// Only trailing control characters are removed. "ab\r\n" becomes "ab" while interior ones
        /// stay, and input made only of control characters becomes "".
        /// </summary>
        public static string StripNonPrintableCharacters(this string input)
        {
            if (string.IsNullOrEmpty(input)) return string.Empty;
            int i = input.Length - 1;
            while (i >= 0 && char.IsControl(input[i]))
            {
                i--;
            }
            return input.Substring(0, i + 1);
        }

        public static bool SafeEqual(this string source, string toCheck)
        {
            if (string.IsNullOrEmpty(source) && string.IsNullOrEmpty(toCheck)) return true;
            // Apart from the both-empty case, this is a containment test, not equality.
            // "abc".SafeEqual("B") is true, and an empty toCheck matches any non-null source.
            return source?.IndexOf(toCheck, StringComparison.OrdinalIgnoreCase) >= 0;
        }
    }
}

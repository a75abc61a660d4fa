/*
 * Turns a camel-case identifier into space-separated words by inserting a space before each
 * upper-case letter that follows a lower-case one; for example, "CenterOfGravity" becomes "Center
 * Of Gravity".
 */
using System;
using System.Linq;
using System.Text;

namespace PartCompare
{
    public static class StringExtensions
    {
        public static string CamelCaseToOrdinaryString(this string s)
        {
            if (string.IsNullOrEmpty(s))
            {
                return s;
            }

            var builder = new StringBuilder();

            foreach (var c in s)
            {
                if (builder.Length == 0)
                {
                    if (char.IsUpper(c) && !s.StartsWith(c.ToString()))
                    {
                        builder.Append(' ');
                    }
                }
                else if (char.IsUpper(c) && !char.IsWhiteSpace(builder.ToString()[builder.Length - 1]) &&
                         char.IsLower(builder.ToString().Last()))
                {
                    builder.Append(' ');
                }

                builder.Append(c);
            }

            return builder.ToString();
        }
    }
}

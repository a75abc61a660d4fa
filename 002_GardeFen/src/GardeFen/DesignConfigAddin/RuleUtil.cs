using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;

namespace GardeFen.DesignConfigAddin
{
    /// <summary>
    /// RuleUtil place for common methods for DesignConfigurator Rule Data Structure
    /// </summary>
    static class RuleUtil
    {
        /// <summary>
        /// Create a compatible Variable name out of a text string
        /// </summary>
        /// <param name="varRef"></param>
        /// <returns></returns>
        public static string Variabilize(this string varRef)
        {
            // Null and empty input both give an empty string, which also guards the
            // first-character index below.
            if (string.IsNullOrEmpty(varRef)) return "";

            varRef = varRef.Trim();

            // A leading digit gets the V_ prefix, for example "3 Hole" becomes "V_3_Hole". The
            // check runs after the trim, so leading spaces do not hide the digit.
            if ("0123456789".Contains(varRef[0]))
            {
                varRef = "V_" + varRef;
            }

            // Each listed character becomes an underscore, so different inputs can map to one
            // name, for example "A-B" and "A.B" both become "A_B". Characters not listed pass
            // through unchanged.
            varRef = varRef.Replace(" ", "_");
            varRef = varRef.Replace(":", "_");
            varRef = varRef.Replace(@"\", "_");
            varRef = varRef.Replace("/", "_");
            varRef = varRef.Replace("(", "_");
            varRef = varRef.Replace(")", "_");
            varRef = varRef.Replace("[", "_");
            varRef = varRef.Replace("]", "_");
            varRef = varRef.Replace("<", "_");
            varRef = varRef.Replace(">", "_");
            varRef = varRef.Replace("{", "_");
            varRef = varRef.Replace("}", "_");
            varRef = varRef.Replace(".", "_");
            varRef = varRef.Replace("+", "_");
            varRef = varRef.Replace("-", "_");
            varRef = varRef.Replace("=", "_");

            varRef = varRef.Replace("\"", "_");
            varRef = varRef.Replace("'", "_");
            varRef = varRef.Replace("!", "_");
            varRef = varRef.Replace("#", "_");
            varRef = varRef.Replace(",", "_");
            varRef = varRef.Replace("°", "_");

            return varRef;
        }

        /// <summary>
        /// Given the file data type, return a string containing the correct data type name used in GardeFen system.
        /// </summary>
        /// <param name="dataType">The input data type enum</param>
        /// <returns></returns>
        public static string GetRDType(InputField.EFieldDataType dataType)
        {
            switch (dataType)
            {
                case InputField.EFieldDataType.@double: return "double";
                case InputField.EFieldDataType.@string: return "string";
                case InputField.EFieldDataType.boolean: return "boolean";
                case InputField.EFieldDataType.integer: return "integer";
                default:
                    return "";
            }
        }

        public static object ConvertToDotNetType(string value, InputField.EFieldDataType dataType)
        {
            switch (dataType)
            {
                case InputField.EFieldDataType.@double:
                    // Empty input becomes a boxed int 0, not a double, so callers that unbox by
                    // type must allow for both.
                    if (string.IsNullOrEmpty(value)) return 0;
                    return SafeUtil.ParseDbl(value);
                case InputField.EFieldDataType.integer:
                    if (string.IsNullOrEmpty(value)) return 0;
                    return SafeUtil.ParseInt(value);
                case InputField.EFieldDataType.boolean:
                    return SafeUtil.ParseBool(value);
                case InputField.EFieldDataType.@string:
                    // Null is turned into an empty string only for string fields. The default case
                    // returns null unchanged.
                    return value ?? "";
                default:
                    return value;
            }
        }

        /// <summary>
        /// Determines whether a designconfiguratorXML Text element is an Html or not.
        /// Rule has the flexibility to have Text as a Text projected to browser without modificatoin.
        /// </summary>
        /// <param name="text">DesignConfigurator XML Text</param>
        /// <returns></returns>
        public static bool IsHtmlText(this string text)
        {
            if (string.IsNullOrEmpty(text)) return false;
            else
                // An empty Html will be passed from DesignConfigurator
                if (text.StartsWith("<") && text.EndsWith(">")) return true;
            return false;
        }

        public static Dictionary<string, string> GetCurrentValuesAsString(Dictionary<string, WebFormFieldState> formState)
        {
            // Throws if formState is null. Keys are copied as they are.
            return formState.ToDictionary(k => k.Key, v => v.Value.CurrentValue);
        }

        /// <summary>
        /// If Reference string starts with !, # or {F, Return the appropriate enum, if it refers to a file, return by_file_extension
        /// </summary>
        /// <param name="exp"></param>
        /// <returns></returns>
        public static E_ReferenceType GetReferenceTypeByRef(string exp)
        {
            if (string.IsNullOrEmpty(exp)) return E_ReferenceType.By_Empty;
            if (exp == "BY_EXP") return E_ReferenceType.By_Exp;
            if (exp.StartsWith("!")) return E_ReferenceType.By_FOA;
            if (exp.StartsWith("#")) return E_ReferenceType.By_ALT;
            if (exp.StartsWith("{F")) return E_ReferenceType.By_RES;
            if (!string.IsNullOrEmpty(Path.GetExtension(exp))) return E_ReferenceType.By_File;
            return E_ReferenceType.By_Unknown;
        }

        public enum E_ReferenceType
        {
            By_Empty,
            By_Exp,
            By_FOA,
            By_ALT,
            By_RES,
            By_File,
            By_Unknown
        }

        public static string CleanReferenceName(string text)
        {
            // Null and whitespace input are returned unchanged. Otherwise everything from the
            // first @ on is cut off, for example "Part@2" becomes "Part".
            if (string.IsNullOrWhiteSpace(text)) return text;
            return text.Split('@')[0];
        }
    }
}

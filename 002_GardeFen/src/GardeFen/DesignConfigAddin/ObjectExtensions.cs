/*
 * Provides loose type tests for boxed values and a readable type name for COM objects. The integer
 * and numeric checks accept the built-in boxed types directly. For any other value they format it
 * with the invariant culture and try to parse the text. TypeName asks the COM type library for the
 * object's name through a private IDispatch declaration, and falls back to the CLR type name for
 * objects that do not implement it.
 */
using System;
using System.Globalization;
using System.Runtime.InteropServices;

namespace GardeFen.DesignConfigAddin
{
    /// <summary>
    /// General object helpers
    /// </summary>
    static class ObjectExtensions
    {
        public static bool SafeIsInteger(object obj)
        {
            if (obj == null) return false;
            switch (obj)
            {
                case sbyte _:
                case byte _:
                case short _:
                case ushort _:
                case int _:
                case uint _:
                case long _:
                case ulong _:
                    return true;
                default:
                    {
                        // Fallback for strings, decimals, floating values and other types.
                        // NumberStyles.Any allows a decimal point with only zero fractional digits
                        // and thousands separators, so 3.0 becomes "3" and passes, "1,000" passes,
                        // and 3.5 fails. Text outside the int range fails even when it is
                        // integral.
                        string sValue = Convert.ToString(obj, CultureInfo.InvariantCulture);
                        return int.TryParse(sValue, NumberStyles.Any, NumberFormatInfo.InvariantInfo, out _);
                    }
            }
        }

        public static bool SafeIsNumeric(object obj)
        {
            if (obj == null) return false;
            switch (obj)
            {
                case sbyte _:
                case byte _:
                case short _:
                case ushort _:
                case int _:
                case uint _:
                case long _:
                case ulong _:
                case float _:
                case double _:
                case decimal _:
                    return true;
                default:
                    {
                        // Strings such as "1e3" or " 2.5 " pass here. Text that cannot be parsed,
                        // including a boxed bool's "True", returns false.
                        string sValue = Convert.ToString(obj, CultureInfo.InvariantCulture);
                        return double.TryParse(sValue, NumberStyles.Any, NumberFormatInfo.InvariantInfo, out _);
                    }
            }
        }

        /// <summary>
        /// Get readable name for COM object - SolidEdge uses "_" before name
        /// </summary>
        /// <param name="comObject"></param>
        /// <returns></returns>
        public static string TypeName(this object comObject)
        {
            var disp = comObject as IDispatch;
            if (disp == null)
            {
                return comObject.GetType().Name;
            }
            // Asks for the first type info with LCID 1033 (en-US). A member id of -1 below
            // requests the documentation of the type itself rather than of one of its members.
            var pTypeInfo = disp.GetTypeInfo(0, 1033);
            pTypeInfo.GetDocumentation(-1,
                out var strName,
                out _,
                out _,
                out _);

            string sName = strName;
            if (sName[0] == '_') //Remove _ for SolidEdge
            {
                sName = sName.Substring(1);
            }
            return sName;
        }


        /// <summary>
        /// The interface derives from IUnknown but carries the IDispatch IID. Its methods therefore
        /// map by vtable position. GetTypeInfoCount must stay declared first even though nothing
        /// calls it, or GetTypeInfo would bind to the wrong slot.
        /// </summary>
        [ComImport]
        [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
        [Guid("00020400-0000-0000-C000-000000000046")]
        private interface IDispatch
        {
            int GetTypeInfoCount();

            [return: MarshalAs(UnmanagedType.Interface)]
            System.Runtime.InteropServices.ComTypes.ITypeInfo GetTypeInfo(
                [In, MarshalAs(UnmanagedType.U4)] int iTInfo,
                [In, MarshalAs(UnmanagedType.U4)] int lcid);

            void GetIDsOfNames(
                [In] ref Guid riid,
                [In, MarshalAs(UnmanagedType.LPArray)]
            string[] rgszNames,
                [In, MarshalAs(UnmanagedType.U4)] int cNames,
                [In, MarshalAs(UnmanagedType.U4)] int lcid,
                [Out, MarshalAs(UnmanagedType.LPArray)]
            int[] rgDispId);
        }
    }
}

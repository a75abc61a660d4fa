/*
 * Opens the local machine hive in the 64-bit or 32-bit view that matches the operating system,
 * optionally descends to a subkey, and reads one value. GetRegistryValue builds on
 * GetRegistryKey(path), which builds on the base key.
 */
using System;
using Microsoft.Win32;

    namespace SEholeXML
{
    class RegistryHelpers
    {
        public static RegistryKey GetRegistryKey()
        {
            return GetRegistryKey(null);
        }

        public static RegistryKey GetRegistryKey(string keyPath)
        {
            var reg_key = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine,
                Environment.Is64BitOperatingSystem ? RegistryView.Registry64 : RegistryView.Registry32);

            if (String.IsNullOrEmpty(keyPath))
            {
                return reg_key;
            }
            else
            {
                // This returns null when the subkey does not exist.
                return reg_key.OpenSubKey(keyPath);
            }

        }

        public static object GetRegistryValue(string keyPath, string keyName)
        {
            RegistryKey reg_key = GetRegistryKey(keyPath);
            return reg_key.GetValue(keyName);
        }
    }
}

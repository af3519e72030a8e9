using System;
using Microsoft.Win32;

namespace QuaneRo
{
    /// <summary>
    /// Utility functions to read and write registry settings
    /// </summary>
    public class RegEdit
    {
        /// <summary>
        /// Writes a registry value
        /// </summary>
        public static bool SaveSetting(string key, string name, object Value)
        {
            // key must be a full path starting with a root hive name such as HKEY_CURRENT_USER,
            // and a missing key is created. The registry type follows the runtime type, so a boxed
            // int is stored as a DWORD. Errors go to the console and return false.
            try
            {
                Registry.SetValue(key, name, Value);
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine("The process failed: {0}", ex.ToString());
                return false;
            }
        }

        /// <summary>
        /// Writes a registry value
        /// </summary>
        public static bool SaveSetting(string key, string name, int Value)
        {
            try
            {
                // Stored as a string so the GetSetting overloads, which cast to string, can read
                // it back. An int passed as object to the other overload becomes a DWORD, which
                // they cannot read and replace with the default.
                Registry.SetValue(key, name, Value.ToString());
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine("The process failed: {0}", ex.ToString());
                return false;
            }
        }

        /// <summary>
        /// Reads a registry value
        /// </summary>
        public static string GetSetting(string key, string ValueName, string defaultval)
        {
            try
            {
                // Registry.GetValue returns the default only for a missing value in an existing
                // key; a missing key gives null. A non-string value fails the cast and falls to
                // the catch.
                string strValue = (string)Registry.GetValue(key, ValueName, defaultval);
                // if there is no such key you'll get null instead of default
                if (strValue == null) strValue = defaultval;
                return strValue;
            }
            catch (Exception ex)
            {
                Console.WriteLine("The process failed: {0}", ex.ToString());
                return defaultval;
            }
        }

        /// <summary>
        /// Reads a registry value
        /// </summary>
        public static int GetSetting(string key, string ValueName, int ndefaultval)
        {
            string strValue;
            int n = 0;
            try
            {
                strValue = (string)Registry.GetValue(key, ValueName, ndefaultval.ToString());
                // if there is no such key you'll get null instead of default
                if (strValue == null) n = ndefaultval;
                else
                {
                    // Non-numeric text also returns the default.
                    if (!int.TryParse(strValue, out n)) return ndefaultval;
                }
                return n;
            }
            catch (Exception ex)
            {
                Console.WriteLine("The process failed: {0}", ex.ToString());
                return ndefaultval;
            }
        }

        /// <summary>
        /// Deletes a key in current user hive
        /// </summary>
        /// <param name="keyName">Key name</param>
        public static void DeleteCurrentUserKey(string keyName)
        {
            try
            {
                // Fails if the key has subkeys or does not exist, and every failure is ignored.
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKey(keyName);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Deletes a value in a subkey in current user hive
        /// </summary>
        /// <param name="keyName">Key name</param>
        /// <param name="value">Value name</param>
        public static void DeleteCurrentUserSetting(string keyName, string value)
        {
            try
            {
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(keyName, true))
                {
                    if (key != null)
                    {
                        // DeleteValue throws when the value is absent, and that is ignored like
                        // any other failure.
                        key.DeleteValue(value);
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Delete a setting
        /// </summary>
        public static bool DeleteSetting(string key, string name)
        {
            try
            {
                // key is relative to HKEY_CURRENT_USER here, unlike the full paths the Save and
                // Get methods take. A missing key returns true; a missing value throws and returns
                // false.
                RegistryKey MyReg = Registry.CurrentUser.OpenSubKey(key, true);
                if (MyReg != null) MyReg.DeleteValue(name);
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine("The process failed: {0}", ex.ToString());
                return false;
            }
        }

    }
}

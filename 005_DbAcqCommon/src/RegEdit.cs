/*
 * Static helpers for the Windows registry that report failure instead of throwing. Reads and
 * writes take a full key path that starts with a hive name, while the two deletes take a path
 * under HKEY_CURRENT_USER. Errors are printed to the console and turned into false or the caller's
 * default.
 */
using System;
using Microsoft.Win32;

namespace DbAcqCommon
{
    public class RegEdit
    {
        /// <summary>
        /// Registry.SetValue creates the key if it is missing and picks the value kind from the
        /// object's runtime type.
        /// </summary>
        public static bool SaveSetting(string key, string name, object Value)
        {
            try
            {
                Registry.SetValue(key, name, Value);
                return true;
            }
            catch (System.Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
                return false;
            }
        }

        /// <summary>
        /// Stores the integer as text, for example 42 as "42". The int GetSetting overload parses
        /// it back.
        /// </summary>
        public static bool SaveSetting(string key, string name, int Value)
        {
            try
            {
                Registry.SetValue(key, name, Value.ToString());
                return true;
            }
            catch (System.Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
                return false;
            }
        }

        public static string GetSetting(string key,string ValueName, string defaultval)
        {                        
            try
            {
                // Registry.GetValue returns null when the key itself doesn't exist, hence the null
                // check. A value of another kind, such as a DWORD, makes the string cast throw,
                // and the catch returns the default.
                string s = (string)Registry.GetValue(key, ValueName, defaultval);
                if (s == null)
                    s = defaultval;
                return s;
            }
            catch (System.Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
                return defaultval;
            }

            
        }

        public static int GetSetting(string key, string ValueName, int ndefaultval)
        {
            string s;
            int n = 0;
            try
            {
                 s = (string)Registry.GetValue(key, ValueName, ndefaultval.ToString());
                if (s == null)
                    n = ndefaultval;
                else
                {
                    // Text that isn't an integer, such as "" or "12a", yields the caller's default
                    // rather than 0.
                    if (!int.TryParse(s, out n))
                        return ndefaultval;
                
                }
                return n;
                
            }
            catch (System.Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
                return ndefaultval;
            }


        }


        public static void DeleteCurrentUserSetting(string keyName, string value)
        {
            try
            {
                

                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(keyName, true))
                {
                    if (key != null)
                    {
                        // DeleteValue throws when the value doesn't exist. The empty catch
                        // swallows that and every other error.
                        key.DeleteValue(value);
                    }
                }
            }
            catch
            { 
            
            }
        }

        public static bool DeleteSetting(string key, string name)
        {
            try
            {
               RegistryKey rk = Registry.CurrentUser.OpenSubKey(key, true);
               if (rk != null)
                rk.DeleteValue(name);
                // A missing key counts as success, while a missing value throws and returns false.
                return true;
            }
            catch (System.Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
                return false;
            }
        }
    }
}

/*
 * Static helpers over Microsoft.Win32.Registry that catch every exception. Failures are printed to
 * the console, or dropped silently by the Delete helpers, and reported as false or as the supplied
 * default. SaveSetting and GetSetting take a full key path beginning with a root hive name. The
 * Delete methods take paths relative to HKEY_CURRENT_USER.
 */
using System;
using Microsoft.Win32;

namespace QuaneRo
{
    public class RegEdit
    {
        public static bool SaveSetting(string key, string name , object Value)
        {
           try
               {
                   Registry.SetValue(key, name, Value);
                   return true;
               }

               catch (Exception e)
               {
                   Console.WriteLine("The process failed: {0}", e.ToString());
               }
               return false ;
        
        }

        /// <summary>
        /// Stores the int as a string value, which the int GetSetting parses back; 42 is saved as
        /// "42".
        /// </summary>
        public static bool SaveSetting(string key, string name, int Value)
        {
            try
            {
                Registry.SetValue(key, name, Value.ToString ());
                return true;
            }

            catch (Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
            }
            return false;

        }
        public static string GetSetting(string key, string ValueName, string defaultval)
        {
            try
            {
                // A missing key makes GetValue return null, which is mapped to the default. A
                // value not stored as a string, such as a DWORD, makes the cast throw, and the
                // catch returns defaultval.
                String registryValue = (string)Registry.GetValue(key, ValueName, defaultval);
                if (registryValue == null) registryValue = defaultval;
                return registryValue;
            }
            catch (Exception e)
            {

                Console.WriteLine("The process failed: {0}", e.ToString());
                return defaultval;
            }
        }

        public static int GetSetting(string key, string ValueName, int ndefaultval)
        {
            string registryValue;
            int nval = 0;
            try
            {
                // Text that does not parse, such as "12x", returns ndefaultval, and so does a
                // non-string value through the cast exception.
                registryValue = (string)Registry.GetValue(key, ValueName, ndefaultval.ToString ());
                if (registryValue == null) nval = ndefaultval;
                else
                {
                    if (!int.TryParse(registryValue, out nval)) return ndefaultval;
                }
                return nval;
            }
            catch (Exception e)
            {

                Console.WriteLine("The process failed: {0}", e.ToString());
                return ndefaultval;
            }
        }



        public static void DeleteCurrentUserSubKeyTree(string keyName)
        {
            try
            {
                Registry.CurrentUser.DeleteSubKeyTree(keyName);
            }
            catch { }
        }

        public static void DeleteCurrentUserKey(string keyName)
        {
            try
            {
                // DeleteSubKey throws when the key has subkeys or does not exist, and the empty
                // catch hides both cases. DeleteCurrentUserSubKeyTree removes subkeys as well.
                Registry.CurrentUser.DeleteSubKey(keyName);
            }
            catch { }
        }

        public static void DeleteCurrentUserSetting(string keyName, string value)
        {
            try
            {
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(keyName, true))
                {
                    if (key != null)
                    {
                        key.DeleteValue(value);

                    }
                }
            }
            catch { }
        }

        /// <summary>
        /// Returns true when the key does not exist. It returns false when the key exists without
        /// the named value, because DeleteValue throws for a missing value.
        /// </summary>
        public static bool DeleteSetting (string key, string name)
        {
            try 
            {
                RegistryKey setting = Registry.CurrentUser.OpenSubKey (key, true);
                if (setting != null) setting.DeleteValue (name);
                return true;
            }
            catch (Exception e)
            {

                Console.WriteLine("The process failed: {0}", e.ToString());
                return false;
            }
        }


    }

}

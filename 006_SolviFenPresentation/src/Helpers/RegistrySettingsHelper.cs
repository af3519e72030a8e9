/*
 * Writes and reads single registry values by full key path, and writes any exception to the
 * console instead of passing it to the caller. Integers are stored as strings and parsed back on
 * read, so the int overloads of SaveSetting and GetSetting work as a pair. Reads fall back to the
 * caller's default whenever the value is absent, unreadable or of the wrong type.
 */
using System;
using Microsoft.Win32;

namespace SolviFen.Presentation.Helpers
{
    public static class RegistrySettingsHelper
    {
        /// <summary> 
        /// Sets the specified value. 
        /// </summary> 
        /// <param name="key">Full registry key path, for example: [HKEY_LOCAL_MACHINE\key]</param> 
        /// <param name="name">Name of the value to store.</param> 
        /// <param name="Value">Data to be stored.</param> 
        public static void SaveSetting(string key, string name, object Value)
        {
            try
            {
                Registry.SetValue(key, name, Value);
            }
            catch (Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
            }
        }

        public static void SaveSetting(string key, string name, int Value)
        {
            try
            {
                // Writes the text form, e.g. 42 becomes the string value "42", which the int
                // GetSetting parses back.
                Registry.SetValue(key, name, Value.ToString());
            }
            catch (Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
            }
        }

        public static string GetSetting(string key, string ValueName, string defaultval)
        {
            try
            {
                // Registry.GetValue returns null when the key itself is missing and the default
                // when only the value name is missing; a stored value that is not a string makes
                // the cast throw, which lands in the catch and returns the default.
                string strVal = (string)Registry.GetValue(key, ValueName, defaultval);
                if (strVal == null)
                {
                    strVal = defaultval;
                }

                return strVal;

            }
            catch (Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
                return defaultval;
            }
        }

        public static int GetSetting(string key, string ValueName, int ndefaultval)
        {
            try
            {
                string strVal = (string)Registry.GetValue(key, ValueName, ndefaultval.ToString());
                int result = 0;
                if (strVal == null)
                {
                    result = ndefaultval;
                }
                else if (!Int32.TryParse(strVal, out result))
                    return ndefaultval;

                return result;

            }
            catch (Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
                return ndefaultval;
            }
        }
    }
}

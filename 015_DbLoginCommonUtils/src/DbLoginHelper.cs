/*
 * Provides a helper that opens a file through the operating-system shell, plus string extension
 * methods that test whether text parses as a given type. Each Is*Value method calls that type's
 * Parse, discards the parsed value, and turns any exception (null, bad format or overflow) into
 * false. Numeric parsing uses the current culture.
 */
using System;
using System.Diagnostics;
namespace DbLogin.CommonUtils
{
    /// <summary>
    /// Utilities for DbLogin features
    /// </summary>
    public static class DbLoginHelper
    {
        /// <summary>
        /// Executes the process.
        /// </summary>
        /// <param name="fileName">Name of the file.</param>
        public static void ExecuteProcess(string fileName)
        {
            // With UseShellExecute, a document or URL opens in its associated program. ErrorDialog
            // shows a system error dialog if the file cannot be started. The method returns
            // without waiting for the process.
            Process p = new Process();
            ProcessStartInfo processStartInfo = new ProcessStartInfo(fileName);
            processStartInfo.UseShellExecute = true;
            processStartInfo.ErrorDialog = true;
            p.StartInfo = processStartInfo;
            p.Start();
        }

        /// <summary>
        /// char.Parse accepts exactly one character, so "ab" and "" return false.
        /// </summary>
        public static bool IsCharValue(this string value)
        {
            try
            {
                char.Parse(value);
                return true;
            }
            catch
            {
                return false;
            }
        }

        public static bool IsLongValue(this string value)
        {
            try
            {
                long.Parse(value);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// The range is -32768 to 32767, so "40000" overflows and returns false.
        /// </summary>
        public static bool IsShortValue(this string value)
        {
            try
            {
                short.Parse(value);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// The range is 0 to 255, so "256" and "-1" return false.
        /// </summary>
        public static bool IsByteValue(this string value)
        {
            try
            {
                byte.Parse(value);
                return true;
            }
            catch
            {
                return false;
            }
        }

        public static bool IsDoubleValue(this string value)
        {
            try
            {
                double.Parse(value);
                return true;
            }
            catch
            {
                return false;
            }
        }

        public static bool IsFloatValue(this string value)
        {
            try
            {
                float.Parse(value);
                return true;
            }
            catch
            {
                return false;
            }
        }

        public static bool IsDecimalValue(this string value)
        {
            try
            {
                decimal.Parse(value);
                return true;
            }
            catch
            {
                return false;
            }
        }

        public static bool IsIntValue(this string value)
        {
            try
            {
                int.Parse(value);
                return true;
            }
            catch
            {
                return false;
            }
        }

        public static bool IsBoolValue(this string value)
        {
            try
            {
                // "1" and "0" are mapped to "true" and "false" first. bool.Parse then accepts
                // "true" or "false" in any letter case, so "yes" returns false.
                if (value == "1")
                {
                    value = "true";
                }
                if (value == "0")
                {
                    value = "false";
                }
                bool.Parse(value);
                return true;
            }
            catch
            { 
                return false; 
            }
        }
        private static bool FromString(string str)
        {
            // Enum.Parse matches BooleanAliases names case-sensitively, so "Vrai" gives 1 and then
            // true, and "Faux" gives 0 and then false.
            return Convert.ToBoolean(Enum.Parse(typeof(BooleanAliases), str));
        }
        
    }
}

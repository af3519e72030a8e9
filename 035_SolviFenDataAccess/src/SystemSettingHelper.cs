/*
 * Provides access to client settings, temp file names and fax date fields for the data access
 * classes. The AccessMode argument chooses where a setting lives. PublicProfile uses values in
 * sections under SolviFenConstants.DbClientRegistryPath through the private GetSetting,
 * SaveSetting and DeleteSetting. PrivateProfile uses the INI functions wrapped from
 * Win32.Kernel32. READ_REGISTRY_ONLY is handled only by string reads. PublicProfile reads write
 * the default back when a value is missing, so a read can change the registry. The public
 * overloads that take a RegistryKey work on any key the caller opens, such as the FaxAdmin layout.
 * The parse methods split FAX_TIME and FAX_DATE strings into integer parts.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using SolviFen.BusinessEntities;
using SolviFen.BusinessEntities.Enum;
using Microsoft.Win32;

namespace SolviFen.DataAccess
{
    // Summary: Helper for modify system setting
    public static class SystemSettingHelper
    {
        #region kernel32 Method

        /// <summary>
        /// These INI calls read and write a file by path. They are used only when a caller passes
        /// AccessMode.PrivateProfile.
        /// </summary>
        // A null file is win.ini, as in Win32.
        private static bool WritePrivateProfileString(string strSection, string strKeys, string strToWrite, string filePath) { return Win32.Kernel32.WritePrivateProfileString(strSection, strKeys, strToWrite, filePath ?? "win.ini"); }
        /// <summary>
        /// Fills strReturnedValue with up to size characters and returns the Win32 result.
        /// </summary>
        private static int GetPrivateProfileString(string strSection, string strKeys, string strDefault, StringBuilder strReturnedValue, int size, string filePath) { return Win32.Kernel32.GetPrivateProfileString(strSection, strKeys, strDefault, strReturnedValue, size, filePath ?? "win.ini"); }
        /// <summary>
        /// The Win32 call returns the default when the key is absent.
        /// </summary>
        private static int GetPrivateProfileInt(string strSection, string strKeys, int strDefault, string filePath) { return Win32.Kernel32.GetPrivateProfileInt(strSection, strKeys, strDefault, filePath ?? "win.ini"); }
        /// <summary>
        /// Used with a prefix and a nonzero unique number, as the overlay and temp file callers do,
        /// so each distinct number gives a distinct name in the given directory.
        /// </summary>
        public static int GetTempFileName(string lpPathName,string lpPrefixString,int uUnique,StringBuilder lpTempFileName) { return Win32.TempFiles.GetTempFileName(lpPathName, lpPrefixString, uUnique, lpTempFileName); }
        public static int GetShortPathName(string lpszLongPath, StringBuilder lpszShortPath, int cchBuffer) { return Win32.TempFiles.GetShortPathName(lpszLongPath, lpszShortPath, cchBuffer); }

        #endregion kernel32 Method

        // Summary: Return the client temporary directory, creating it when missing
        public static string AllocateTemporaryDirectory()
        {
            // auto create the temp directory if not existed
            string clientTempDirectory = System.IO.Path.GetTempPath() + "DbClient";
            // Path.GetTempPath ends with a separator, so the result is <temp>\DbClient. The
            // existence check makes repeated calls cheap.
            if (!Directory.Exists(clientTempDirectory))
            {
                Directory.CreateDirectory(clientTempDirectory);
            }
            return clientTempDirectory;
        }

        /// <summary>
        /// Returns a temp file name in the DbClient directory. fileKeyWord is the prefix and index
        /// is the unique number, held in a buffer of 256 characters.
        /// </summary>
        public static string GetTemporaryFile(int index, string fileKeyWord)
        {
            StringBuilder sReturnData = new StringBuilder(256);
            string clientTempDirectory = AllocateTemporaryDirectory();
            GetTempFileName(clientTempDirectory, fileKeyWord, index, sReturnData);
            return sReturnData.ToString();
        }

        #region Define DbClientSetting
        /// <summary>
        /// Writes all eight client defaults to the registry on every call, overwriting any value
        /// already stored under these sections and keys.
        /// </summary>
        public static void WriteDbClientIniSettings()
        {
            WriteDbClientSetting("PHONE", "DEFAULTPB", AccessMode.PublicProfile, Application.StartupPath + @"\Phonebk.pbg", null);
            WriteDbClientSetting("PHONE", "CurrentPBFolder", AccessMode.PublicProfile, Application.StartupPath, null);
            WriteDbClientSetting("faxopt", "fax_resoultion", AccessMode.PublicProfile, "1", null);
            WriteDbClientSetting("faxopt", "fax_priority", AccessMode.PublicProfile, "5", null);
            WriteDbClientSetting("faxopt", "server_mail", AccessMode.PublicProfile, "0", null);
            WriteDbClientSetting("faxopt", "fax_mail", AccessMode.PublicProfile, "0", null);
            WriteDbClientSetting("faxopt", "fax_copy", AccessMode.PublicProfile, "0", null);
            WriteDbClientSetting("program", "phone_book_resolve", AccessMode.PublicProfile, "1", null);
        }
        #endregion Define DbClientSetting

        // Summary: Gets an integer value.
        #region GetDbClientSettingInt
        public static int GetDbClientSettingInt(string section, string key, AccessMode accessMode, int? defaultInt = null, string configFile = null)
        {
            StringBuilder sReturnData = new StringBuilder(256);
            // A null default becomes 0, and that value is both returned on fallback and stored for
            // a missing PublicProfile value.
            int devInt = (defaultInt.HasValue ? defaultInt.Value : 0);
            int result = devInt;
            if (accessMode == AccessMode.PublicProfile)
            {
                // For example, a first read of program\phone_book_resolve with default 1 stores
                // "1" and returns it. A stored value that is not numeric makes Convert.ToInt32
                // throw FormatException.
                string sValue = GetSetting(section, key, devInt.ToString());
                // An empty stored string leaves the default in place.
                if (!string.IsNullOrEmpty(sValue))
                {
                    result = Convert.ToInt32(sValue);
                }
            }
            else if (accessMode == AccessMode.PrivateProfile)
            {
                // Any mode other than these two, including READ_REGISTRY_ONLY, returns the
                // default.
                result = GetPrivateProfileInt(section, key, devInt, configFile);
            }
            return result;
        }
        #endregion GetDbClientSettingInt

        // Summary: Gets a string value
        #region GetDbClientSettingString
        public static string GetDbClientSettingString(string section, string key, AccessMode accessMode, string defaultSetting = "", string configFile = null)
        {
            string result = string.Empty;
            StringBuilder sReturnData = new StringBuilder(256);
            // A null default becomes an empty string, so every branch returns a non-null string
            // when the stored value is a string.
            if (string.IsNullOrEmpty(defaultSetting))
                defaultSetting = "";
            if (accessMode == AccessMode.PublicProfile)
            {
                result = GetSetting(section, key, defaultSetting);
            }
            else if (accessMode == AccessMode.PrivateProfile)
            {
                GetPrivateProfileString(section, key, defaultSetting, sReturnData, 256, configFile);
                // An empty INI result is treated as missing and replaced by the default.
                result = (string.IsNullOrEmpty(sReturnData.ToString()) ? defaultSetting : sReturnData.ToString());
            }
            else if (accessMode == AccessMode.READ_REGISTRY_ONLY)
            {
                // This branch only opens the section, read-only, and never creates it or writes a
                // default. A missing section gives the default.
                RegistryKey subKey = SolviFenConstants.DbClientRegistryPath.OpenSubKey(section);
                result = (subKey == null ? defaultSetting : (string)subKey.GetValue(key, defaultSetting));
            }
            // An unrecognised mode returns string.Empty.
            return result;
        }
        #endregion GetDbClientSettingString

        // Summary: Delete a setting in config
        #region DeleteDbClientSetting
        public static bool DeleteDbClientSetting(string section, string key, AccessMode accessMode, string configFile = null)
        {
            bool result = false;
            string passClear = null;

            // PublicProfile removes the registry value and reports true. The private DeleteSetting
            // throws ArgumentException when the section exists but the value does not.
            if (accessMode == AccessMode.PublicProfile)
            {
                DeleteSetting(section, key);
                result = true;
            }
            else if (accessMode == AccessMode.PrivateProfile)
            {
                // Writing a null string through WritePrivateProfileString removes the key from the
                // INI section. The return value is the Win32 success flag.
                result = WritePrivateProfileString(section, key, passClear, configFile);
            }
            return result;
        }
        #endregion DeleteDbClientSetting

        // Summary: Write a new setting to config file
        #region WriteDbClientSetting
        public static bool WriteDbClientSetting(string section, string key, AccessMode accessMode, string strSetting = "", string configFile = null)
        {
            bool ingWriteSetting = false;
            // PublicProfile always reports true because SaveSetting returns nothing. Modes other
            // than the two handled here write nothing and return false.
            if (accessMode == AccessMode.PublicProfile)
            {
                SaveSetting(section, key, strSetting);
                ingWriteSetting = true;
            }
            else if (accessMode == AccessMode.PrivateProfile)
            {
                ingWriteSetting = WritePrivateProfileString(section, key, strSetting, configFile);
            }
            return ingWriteSetting;
        }
        #endregion WriteDbClientSetting

        // Summary: Gets a string value specified by the user.
        public static string GetSetting(RegistryKey registryKey, string section, string key, string defaultSetting)
        {
            // Returns the value as a string, or null when the key is null or the section or value
            // is missing, whatever defaultSetting holds. Callers such as ColumnPropertyDAC rely on
            // Convert to turn that null into a number.
            if (registryKey != null)
            {
                RegistryKey fileReg = registryKey;
                RegistryKey subKey = fileReg.OpenSubKey(section, true);
                if (subKey != null)
                {
                    return (string)subKey.GetValue(key);
                }
            }
            return null;
        }

        // Summary: Write a setting
        public static void WriteSetting(RegistryKey registryKey, string section, string key, string defaultSetting)
        {
            RegistryKey subKey = registryKey.OpenSubKey(section, true);
            if (subKey == null)
            {
                subKey = registryKey.CreateSubKey(section);
            }
            subKey.SetValue(key, defaultSetting);
        }

        // Summary: Delete a registry key and its subkeys, if any. 
        public static void DeleteSetting(RegistryKey registryKey, string key)
        {
            if (registryKey != null)
            {
                // Passing false means a missing subkey is ignored rather than raising an
                // exception. All nested subkeys are removed with it.
                registryKey.DeleteSubKeyTree(key, false);
            }
        }

        // Summary: Gets a string value specified by the user.
        #region private
        /// <summary>
        /// Ham thay the chuc nang cua ham GetPrivateProfileString
        /// No lam viec voi reg thu cua nguoi dung, no se tu dong tao reg neu reg nay khong ton tai
        /// </summary>
        /// <param name="section">vi du: PHONE</param>
        /// <param name="key">DEFAULTPB</param>
        /// <param name="defaultSetting">default value, vi du empty string</param>
        /// <returns></returns>
        private static string GetSetting(string section, string key, string defaultSetting)
        {
            RegistryKey dbClient = SolviFenConstants.DbClientRegistryPath;

            // The section is opened writable, or created, so that the default can be stored when
            // the value is absent.
            RegistryKey subKey = dbClient.OpenSubKey(section, true);
            if (subKey == null)
            {
                subKey = dbClient.CreateSubKey(section);
            }
            bool hasKey = false;
            string[] keys = subKey.GetValueNames();
            // The value names are compared with ==, so the match here is ordinal and
            // case-sensitive.
            foreach (string item in keys)
            {
                if (item == key)
                {
                    hasKey = true;
                    break;
                }
            }
            if (!hasKey)
            {
                // Storing the default makes later reads, and other processes reading the registry,
                // see the same value that this call returns.
                subKey.SetValue(key, defaultSetting);
            }
            return (string)(subKey.GetValue(key, defaultSetting));
        }

        private static void DeleteSetting(string section, string key)
        {
            RegistryKey dbClient = SolviFenConstants.DbClientRegistryPath;
            RegistryKey subKey = dbClient.OpenSubKey(section, true);
            if (subKey != null)
            {
                // DeleteValue without a throwOnMissing argument raises ArgumentException when the
                // value is absent. A missing section is skipped.
                subKey.DeleteValue(key);
            }
        }

        private static void SaveSetting(string section, string key, string strSetting)
        {
            RegistryKey dbClient = SolviFenConstants.DbClientRegistryPath;

            RegistryKey subKey = dbClient.OpenSubKey(section, true);
            // The section is created when it is missing, so a first write succeeds on a fresh
            // registry.
            if (subKey == null)
            {
                subKey = dbClient.CreateSubKey(section);
            }
            subKey.SetValue(key, strSetting);
        }

        #endregion private

        #region Fax date and time parsing
        /// <summary>
        /// Convert string time format into hour value
        /// </summary>
        /// <param name="time">FAX_TIME: HH:mm</param>
        /// <returns>Hour Value</returns>
        public static int ParseFaxHour(string time)
        {
            int hour = 0;
            if (!string.IsNullOrEmpty(time))
            {
                int indext = time.IndexOf(":");
                int.TryParse(time.Substring(0, indext), out hour);
            }
            return hour;
        }

        /// <summary>
        /// Convert string time format into minute value
        /// </summary>
        /// <param name="time">FAX_TIME: HH:mm</param>
        /// <returns>Minute Value</returns>
        public static int ParseFaxMinute(string time)
        {
            int minute = 0;
            if (!string.IsNullOrEmpty(time))
            {
                int indext = time.IndexOf(":");
                // For example, "09:30" gives the substring "30", so the result is 30. Without a
                // colon the index is -1, so the whole string is parsed.
                int.TryParse(time.Substring(indext + 1), out minute);
            }
            return minute;
        }

        /// <summary>
        /// Convert string date format into day value
        /// </summary>
        /// <param name="date">FAX_DATE: dd/MM/yy</param>
        /// <returns>Day Value</returns>
        public static int ParseFaxDay(string date)
        {
            int day = 0;
            if (!string.IsNullOrEmpty(date))
            {
                System.DateTime result;
                // The string must match dd/MM/yy exactly, or ParseExact throws FormatException.
                // ParseFaxMonth and ParseFaxYear repeat the same parse to get their own field.
                result = DateTime.ParseExact(date, "dd/MM/yy", System.Globalization.CultureInfo.InvariantCulture);
                day = result.Day;
            }
            return day;
        }
        /// <summary>
        /// Convert string date format into month value
        /// </summary>
        /// <param name="date">FAX_DATE: dd/MM/yy</param>
        /// <returns>Month Value</returns>
        public static int ParseFaxMonth(string date)
        {
            int month = 0;
            if (!string.IsNullOrEmpty(date))
            {
                System.DateTime result;
                result = DateTime.ParseExact(date, "dd/MM/yy", System.Globalization.CultureInfo.InvariantCulture);
                month = result.Month;
            }
            return month;
        }

        public static int ParseFaxYear(string date)
        {
            int year = 0;
            if (!string.IsNullOrEmpty(date))
            {
                System.DateTime result;
                // The two-digit year is expanded to four digits by the invariant culture's
                // calendar, so the result is a full year and not the stored yy value.
                result = DateTime.ParseExact(date, "dd/MM/yy", System.Globalization.CultureInfo.InvariantCulture);
                year = result.Year;
            }
            return year;
        }

        #endregion Fax date and time parsing
    }
}

using System;
using Microsoft.Win32;

namespace ZALBEREN.Infrastructure.Common.RegistryUtils
{
    /// <summary>
    /// Names of the values kept under RegistryHelper's base key.
    /// </summary>
    public static class RegKey
    {
        public const string RK_SERVERNAME = "ServerName";
        public const string RK_SERVERPORT = "ServerPort";
    }

    /// <summary>
    /// Reads and writes the DbLogin settings; subKey is relative to the base key ("" for the base
    /// key itself).
    /// </summary>
    public static class RegistryHelper
    {
        private const string BaseKey = @"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin";

        private static string FullKey(string subKey)
        {
            return string.IsNullOrEmpty(subKey) ? BaseKey : BaseKey + @"\" + subKey;
        }

        public static string GetSettingString(string subKey, string name, string defaultValue)
        {
            object value = Registry.GetValue(FullKey(subKey), name, defaultValue);
            return value == null ? defaultValue : value.ToString();
        }

        /// <summary>
        /// Values are stored as text by SaveSetting; text that is not a number gives the default.
        /// </summary>
        public static int GetSettingInt(string subKey, string name, int defaultValue)
        {
            int result;
            return int.TryParse(GetSettingString(subKey, name, null), out result) ? result : defaultValue;
        }

        public static void SaveSetting(string subKey, string name, string value)
        {
            Registry.SetValue(FullKey(subKey), name, value);
        }
    }
}

// Stand-in for the ODBC installer call of ODBCCP32.DLL (SQLConfigDataSource): data sources are kept
// where unixODBC keeps them, odbc.ini in the folder ODBCSYSINI names (system DSNs; default /etc) or
// ~/.odbc.ini (user DSNs), one section per DSN with the driver and the given attributes.
using System;
using System.IO;

namespace Win32
{
    public static class Odbccp32
    {
        public const int ODBC_ADD_DSN = 1, ODBC_CONFIG_DSN = 2, ODBC_REMOVE_DSN = 3,
            ODBC_ADD_SYS_DSN = 4, ODBC_CONFIG_SYS_DSN = 5, ODBC_REMOVE_SYS_DSN = 6;

        /// <summary>Attributes are "key=value" pairs each ended by a null character. Returns 1 on success, 0 on failure.</summary>
        public static int SQLConfigDataSource(int hwndParent, int fRequest, string lpszDriver, string lpszAttributes)
        {
            if (fRequest < ODBC_ADD_DSN || fRequest > ODBC_REMOVE_SYS_DSN || string.IsNullOrEmpty(lpszDriver)) return 0;
            string dsn = null;
            foreach (string pair in (lpszAttributes ?? "").Split('\0'))
                if (pair.StartsWith("DSN=", StringComparison.OrdinalIgnoreCase)) dsn = pair.Substring(4);
            if (string.IsNullOrEmpty(dsn)) return 0;
            bool system = fRequest >= ODBC_ADD_SYS_DSN;
            string file = system ? Path.Combine(Environment.GetEnvironmentVariable("ODBCSYSINI") ?? "/etc", "odbc.ini")
                : Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".odbc.ini");
            if (fRequest == ODBC_REMOVE_DSN || fRequest == ODBC_REMOVE_SYS_DSN)
                return Kernel32.WritePrivateProfileString(dsn, null, null, file) ? 1 : 0;
            if (!Kernel32.WritePrivateProfileString(dsn, "Driver", lpszDriver, file)) return 0;
            foreach (string pair in lpszAttributes.Split('\0'))
            {
                int eq = pair.IndexOf('=');
                if (eq > 0 && !pair.StartsWith("DSN=", StringComparison.OrdinalIgnoreCase))
                    Kernel32.WritePrivateProfileString(dsn, pair.Substring(0, eq), pair.Substring(eq + 1), file);
            }
            return 1;
        }
    }
}

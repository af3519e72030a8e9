// Stand-in for the licence calls of winkey.dll (OpenLicense, CheckActivation, ReadLicenseKey,
// CloseLicense), with their signatures. It can verify no key, so it refuses every licence: a missing
// file does not open (0), an existing one is reported invalid, and no licence value is ever read.
using System.IO;
using System.Text;

namespace WinKey
{
    public static class LicenseFile
    {
        public const int DBK_INVALID_LICENSE = 2;
        static int lastHandle;

        /// <summary>A handle for an existing file, 0 when it cannot be opened.</summary>
        public static int OpenLicense(string name)
        {
            return File.Exists((name ?? "").Replace('\\', Path.DirectorySeparatorChar)) ? ++lastHandle : 0;
        }

        public static int CheckActivation(int handle) { return DBK_INVALID_LICENSE; }

        public static int ReadLicenseKey(int handle, string name, StringBuilder buffer, int bufferLen)
        {
            buffer.Length = 0;
            return 0;
        }

        public static int CloseLicense(int handle, string name) { return 0; }
    }
}

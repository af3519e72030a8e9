// Stand-in for the kernel32 temp-file and short-path calls (GetTempFileName, GetShortPathName): the
// same signatures and return values, on managed file calls. There are no 8.3 names here, so a
// short path is the long path.
using System;
using System.IO;
using System.Text;

namespace Win32
{
    public static class TempFiles
    {
        /// <summary>
        /// Names path\PPPhhhh.TMP from the first three characters of the prefix and the unique
        /// number in hex. A unique number of 0 takes the first free number and creates the file.
        /// Returns the number used, or 0 when the folder is missing.
        /// </summary>
        public static int GetTempFileName(string lpPathName, string lpPrefixString, int uUnique, StringBuilder lpTempFileName)
        {
            if (string.IsNullOrEmpty(lpPathName) || !Directory.Exists(lpPathName.Replace('\\', Path.DirectorySeparatorChar)))
                return 0;
            string folder = lpPathName.Replace('\\', Path.DirectorySeparatorChar);
            string prefix = (lpPrefixString ?? "").Length > 3 ? lpPrefixString.Substring(0, 3) : (lpPrefixString ?? "");
            int unique = uUnique & 0xFFFF;
            bool create = unique == 0;
            string name = null;
            for (int n = create ? Environment.TickCount & 0xFFFF : unique; name == null; n = (n + 1) & 0xFFFF)
            {
                if (n == 0) continue;
                string candidate = Path.Combine(folder, prefix + n.ToString("X") + ".TMP");
                if (!create) name = candidate;
                else
                {
                    try { using (new FileStream(candidate, FileMode.CreateNew)) { } name = candidate; unique = n; }
                    catch (IOException) { }
                }
            }
            lpTempFileName.Length = 0;
            lpTempFileName.Append(name);
            return unique;
        }

        /// <summary>Copies the path when it exists and fits; returns its length, the size needed, or 0 when missing.</summary>
        public static int GetShortPathName(string lpszLongPath, StringBuilder lpszShortPath, int cchBuffer)
        {
            string path = (lpszLongPath ?? "").Replace('\\', Path.DirectorySeparatorChar);
            if (!File.Exists(path) && !Directory.Exists(path))
                return 0;
            if (lpszLongPath.Length >= cchBuffer)
                return lpszLongPath.Length + 1;
            lpszShortPath.Length = 0;
            lpszShortPath.Append(lpszLongPath);
            return lpszLongPath.Length;
        }
    }
}

// Stand-in for the kernel32 call GetLongPathName: the same signature and return values, on managed file
// calls. There are no 8.3 names here, so the long path of an existing path is the path itself.
using System.IO;
using System.Text;

namespace Win32
{
    public static class LongPaths
    {
        /// <summary>Copies the path when it exists and fits; returns its length, the size needed, or 0 when missing.</summary>
        public static int GetLongPathName(string lpszShortPath, StringBuilder lpszLongPath, int cchBuffer)
        {
            string path = (lpszShortPath ?? "").Replace('\\', Path.DirectorySeparatorChar);
            if (!File.Exists(path) && !Directory.Exists(path))
                return 0;
            if (lpszShortPath.Length >= cchBuffer)
                return lpszShortPath.Length + 1;
            lpszLongPath.Length = 0;
            lpszLongPath.Append(lpszShortPath);
            return lpszShortPath.Length;
        }
    }
}

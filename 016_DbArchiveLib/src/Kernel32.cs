using System;
using System.Runtime.InteropServices;
using System.Text;


namespace DbArchiveLib
{
    /// <summary>
    /// C# implementation of Win32 API GetShortPathName and GetLongPathName.
    /// </summary>
      public class Kernel32
      {
          /// <summary>
          /// CharSet.Auto selects the Unicode entry points on current Windows.
          /// </summary>
          [DllImport("kernel32.dll", SetLastError = true, CharSet = CharSet.Auto)]
          static extern uint GetShortPathName(
                 [MarshalAs(UnmanagedType.LPTStr)] string lpszLongPath,
                 [MarshalAs(UnmanagedType.LPTStr)] StringBuilder pszShortPath,
                 uint cchBuffer);

          static uint GetLongPathName(
                 string lpszShortPath,
                 StringBuilder lpszLongPath,
                 uint cchBuffer) { return (uint)Win32.LongPaths.GetLongPathName(lpszShortPath, lpszLongPath, (int)cchBuffer); }
         /// <summary>
         /// Convert a long path name to an equivalent short path name.
         /// </summary>
         /// <param name="longName">Name of 'long' file.</param>
         /// <returns>Name of equivalent 'short' file.</returns>
         public static string ToShortPathName(string longName)
         {
             // The buffer holds the input length plus a terminator. The API's return value is not
             // checked, so the result is whatever the buffer holds after the call.
             StringBuilder shortNameBuffer = new StringBuilder(longName.Length + 1);
             // Convert.ToUInt16 throws OverflowException above 65535, so inputs longer than 65534
             // characters fail here.
             uint bufferSize = Convert.ToUInt16(shortNameBuffer.Capacity);
             GetShortPathName(longName, shortNameBuffer, bufferSize);
             return shortNameBuffer.ToString();
         }
         /// <summary>
         /// Converts a short path name to an equivalent long path name
         /// </summary>
         /// <param name="shortName">Name of 'short' file.</param>
         /// <returns>Name of equivalent 'long' file.</returns>
         public static string ToLongPathName(string shortName)
         {
             StringBuilder longNameBuffer = new StringBuilder(1024);
             uint bufferSize = Convert.ToUInt16(longNameBuffer.Capacity);
             // The return value is ignored. A failed or longer result leaves whatever the
             // 1024-character buffer holds.
             GetLongPathName(shortName, longNameBuffer, bufferSize);
             return longNameBuffer.ToString();
         }
     }
}

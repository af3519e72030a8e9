using System;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;

namespace DbArchiveLib
{
    /// <summary>
    /// The DbDeposit tool logs tag and document deposit activity to platform-specific sources.
    /// </summary>
    public class LogDbDeposit
    {
        /// <summary>
        /// The DbDeposit tool uses this method to write messages to the configured platform-specific log.
        /// </summary>
        public static void Write(string strmsg, int id, int type)
        {
            DateTime lDate = System.DateTime.Now;
            string sDate = lDate.ToShortDateString();
            string sTime = lDate.ToLongTimeString();
            // Read from the registry on every call. 1 means event log, 2 means temp file, 3 means
            // both. A missing value gives 1, and any other value means console only.
            int logmode = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "logmode", 1); // Use the Windows event viewer, by default
            if (logmode == 1 || logmode == 3) // Windows Event viewer
                EventViewer.WriteWindowsEvent(strmsg, "DbDeposit", id, type);
            if (logmode == 2 || logmode == 3) //Temp file
            {
                // Types 1 and 2 go to "error", type 4 goes to "access", and other types (8, 16)
                // get no temp file.
                if (type == 1 || type == 2) // error or warning
                    LogFile.WriteEventToTempFile("error", "DbDeposit", strmsg);
                else if (type == 4) // information
                    LogFile.WriteEventToTempFile("access", "DbDeposit", strmsg);
            }
            Console.WriteLine(sDate + " " + sTime + " " + strmsg);
        }
    }
}

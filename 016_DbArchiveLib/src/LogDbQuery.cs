/*
 * Sends one message to the Windows event log, a temp log file or both, according to the logmode
 * registry value (1 when absent). The message is always echoed to the console with date and time.
 */
using System;
using System.Diagnostics;

namespace DbArchiveLib
{
	// Logging All Events to Windows & Temp File
	public class LogDbQuery
	{
		// Log a String Message of Specific Event and Type
		public static void Write(string strmsg, int id, int type )
		{
			DateTime currentTime = DateTime.Now;
			string writeTime = currentTime.ToShortDateString();
			string writeTimeToDay = currentTime.ToLongTimeString();
			// The setting is read on every call, so each message follows its current value.
			int logMode = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbQuery\\Settings", "logmode", 1);

			if(logMode == (int)ETraceMode.TraceToWindows || logMode == (int)ETraceMode.TraceToBoth)
				EventViewer.WriteWindowsEvent(strmsg, "DbQuery", id, type);
			// In file mode, Error and Warning go to the "error" log and Information to the
			// "access" log; other types are not written to the file.
			if(logMode == (int)ETraceMode.TraceToTempFile || logMode == (int)ETraceMode.TraceToBoth)
				if(type==(int)EventLogEntryType.Error || type ==(int)EventLogEntryType.Warning)
					LogFile.WriteEventToTempFile("error", "DbQuery", strmsg);
				else if(type==(int)EventLogEntryType.Information)
					LogFile.WriteEventToTempFile("access", "DbQuery", strmsg);

			Console.WriteLine(writeTime+" "+writeTimeToDay+" "+strmsg);
		}
	}
}

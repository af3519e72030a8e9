using System;
using System.Diagnostics;

namespace DbCapCommon
{
    /// <summary>
    /// Writes to the Windows event viewer (Application log), as DbArchiveLib.EventViewer does.
    /// </summary>
    public class EventViewer
    {
        /// <param name="type">1 - error, 2 - warning, 4 - information, 8 - success, 16 - failure</param>
        public static void WriteWindowsEvent(string evt, string ssource, int id, int type)
        {
            try
            {
                if (!EventLog.SourceExists(ssource))
                {
                    EventLog.CreateEventSource(ssource, "Application");
                }
                EventLog.WriteEntry(ssource, evt, (EventLogEntryType)type, id);
            }
            catch (Exception)
            {
                // Only fixed text is written to the temp log. The original message is not kept.
                string strfile = FileHandler.GetTempFileName("error", ".log", ssource);
                if (strfile != null)
                    Globals.LogMessageToFile(strfile, DateTime.Now + " Error occurred writing system event");
            }
        }
    }

    /// <summary>
    /// Event ids of the server service's events.
    /// </summary>
    public enum WindowsEventCodeEnum
    {
        SERVICE_FAILED_TO_START = 1,
        SERVICE_FAULT_ERROR = 2,
        SERVICE_CLOSE = 3,
        SERVICE_CLOSING = 4,
        SERVICE_STOPPING = 5
    }

    /// <summary>
    /// Entry types of the server service's events: configuration failures are errors, status
    /// changes information.
    /// </summary>
    public enum WindowsEventLogCategoryEnum
    {
        DEBUG_CONFIG_LOGGING = 1,
        SERVICE_STATUS_LOGGING = 4
    }

    /// <summary>
    /// Action levels of Globals.LogServerEvent.
    /// </summary>
    public enum LogLevelEnum
    {
        LEVEL_STANDARD = Globals.LogLevel1
    }
}

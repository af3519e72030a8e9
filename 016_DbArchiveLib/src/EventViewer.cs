using System;
using System.Diagnostics;

namespace DbArchiveLib
{
   /// <summary>
   /// Client tools that wish to write to the Windows event viewer can use this class.
   /// </summary>
   public class EventViewer
   {
      /// <summary>
      /// Client tools that wish to write to the Windows event viewer can use this method.
      /// </summary>
      /// <param name="evt">The text of the message to be written.</param>
      /// <param name="ssource">The name of the application generating the message e.g. DbArchive</param>
      /// <param name="id">The message id. If this does't reference a definition in the message file for the event source, a warning is posted in the viewer.</param>
      /// <param name="type">1 - error, 2 - warning, 4 - information, 8 - success, 16 - failure</param>
      public static void WriteWindowsEvent(string evt, string ssource, int id, int type)
      {
         try
         {
            // Checking for or registering an event source can throw, for example without
            // administrator rights. Any failure is caught below.
            if (!EventLog.SourceExists(ssource))
            {
               EventLog.CreateEventSource(ssource, "Application");
            }
            // type is cast unchecked. A value outside EventLogEntryType throws and falls through
            // to the catch.
            EventLog.WriteEntry(ssource, evt, (EventLogEntryType)type, id);
         }
         catch(Exception)
         {
             // Only fixed text is written to the temp log. The original message is not kept.
             LogFile.WriteEventToTempFile("error", "DbArchive", "Error occurred writing system event");
         }
      }
   }
}

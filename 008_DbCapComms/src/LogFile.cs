/*
 * Appends timestamped lines to log files, either to a named file or to one that
 * DbCapCommon.FileHandler places in a temporary folder. Failures are reported on the console and
 * as a false return.
 */
using System;
using System.IO;
using System.Security.Principal;

namespace DbCapComms
{
   public class LogFile
   {
      public static bool WriteEventToTempFile(string fileprefix,
          string foldertitle, string msg)
      {
         string fileid = DbCapCommon.FileHandler.GetTempFileName(fileprefix, 
            ".log", foldertitle);
         // A null path means no temp file could be allocated, so nothing is written.
         if (fileid == null) {
            Console.WriteLine("Unable to write to " + fileprefix + ".log");
            return false;
         }
         WriteEvent(fileid, msg);
         return true;
      }

      /// <summary>
      /// appends a timestamped message to the given log file
      /// </summary>
      public static bool WriteEvent(string FileName, string msg)
      {
         DateTime dt = DateTime.Now;
         string strdate = dt.ToShortDateString();
         string strtime = dt.ToLongTimeString();
         try {
             // Date and time use the current culture's short date and long time formats.
             // AppendAllText creates the file when it is missing.
             string str = strdate + " " + strtime + " " + msg + "\r\n";
             File.AppendAllText(FileName, str);
             return true;
         }
         catch (Exception ex) {
             string err = "Error writing to log file " + FileName + "\n" + ex.Message;
             Console.WriteLine(err);
             return false;
         }
      }
   }
}

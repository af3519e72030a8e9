using System;

namespace DbArchiveLib
{
    /// <summary>
    /// Client tools that wish to log calling activity in a log file can use this class.
    /// </summary>
    public class LogFile
    {
        /// <summary>
        /// Create a log file in the temp folder, if it doesn't already exist, and append a message to it.
        /// </summary>
        /// <param name="fileprefix">Filename prefix for the log file. File name output will be prefix.log.</param>
        /// <param name="foldertitle">The name of the folder to save new log files.</param>
        /// <param name="msg">The message text to be written to the log file.</param>
        /// <returns>True if write successful</returns>
        public static bool WriteEventToTempFile(string fileprefix, string foldertitle, string msg)
        {
            // A null path means no log file could be placed. Nothing is written and false is
            // returned.
            string tempfilename = FileHandler.GetTempFileName(fileprefix, ".log", foldertitle);
            if (tempfilename == null)
            {
                Console.WriteLine("Unable to write to " + fileprefix + ".log");
                return false;
            }
            else
            {
                // The result of WriteEvent is ignored, so true is returned even when the append
                // fails.
                WriteEvent(tempfilename, msg);
                return true;
            }
        }
        /// <summary>
        /// The static method appends a time-stamped message to the specified log file.
        /// </summary>
        /// <param name="FileName">The name of the log file to write to.</param>
        /// <param name="msg">The message to be written out to the log file.</param>
        /// <returns>True if the write was successful.</returns>
        public static bool WriteEvent(string FileName, string msg)
        {
            DateTime lDate = System.DateTime.Now;
            string sDate = lDate.ToShortDateString();
            string sTime = lDate.ToLongTimeString();
            string logmsg;
            string errmsg;
            try
            {
                // Each line is the local short date, the long time, then the message, ending with
                // CRLF so that lines stay separate when the file is opened in Windows tools.
                logmsg = sDate + " " + sTime + " " + msg + "\r\n";
                // AppendAllText creates the file when it is missing, but not its folder.
                System.IO.File.AppendAllText(FileName, logmsg);
                return true;
            }
            catch (Exception e)
            {
                errmsg = "Error writing to log file " + FileName + "\n" + e.Message;
                Console.WriteLine(errmsg);
                return false;
            }
        }
    }
}

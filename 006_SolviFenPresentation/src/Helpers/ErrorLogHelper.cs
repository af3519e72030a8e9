/*
 * Records an exception either as an entry in the Windows Application event log or as a text block
 * appended to LogFile.txt in the application's startup folder, unless the LoggingEnabled app
 * setting turns logging off. ErrorRoutine is the entry point: it checks the setting through
 * CheckLoggingEnabled, then either writes the event-log entry or calls CustomErrorRoutine.
 * CustomErrorRoutine makes sure the log folder and file exist, using CheckDirectory and
 * GetLogFilePath, before WriteErrorLog appends the block. All state is static; the path and the
 * setting are read once, when the class is first used. Exceptions raised while ErrorRoutine logs
 * come back as a false return rather than being thrown.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;
using System.Diagnostics;
using System.Configuration;

namespace SolviFen.Presentation.Helpers
{
    public class ErrorLogHelper
    {
        private static string logFilePath = Path.Combine(Application.StartupPath, "LogFile.txt");
        /// <summary>
        /// Read once at type initialization, so a config change made while the program runs is not
        /// seen.
        /// </summary>
        private static string loggingStatusConfig = ConfigurationManager.AppSettings["LoggingEnabled"];
        /// <summary>
        /// Reassigned on each WriteErrorLog call, so after a call it refers to the last writer
        /// opened.
        /// </summary>
        private static StreamWriter sw = null;

        public ErrorLogHelper()
        {

        }

        /// <summary>
        /// write exception into event log or log file
        /// </summary>
        /// <param name="bLogType"></param>
        /// <param name="objException"></param>
        public static bool ErrorRoutine(bool bLogType, Exception objException)
        {
            try
            {
                // get app settings
                bool bLogEnabled = false;

                bLogEnabled = CheckLoggingEnabled();
                // When logging is off this returns true, so callers cannot tell a skipped log from
                // a written one.
                if (!bLogEnabled)
                {
                    return true;
                }

                //is error need to insert event log?
                if (bLogType)
                {
                    string strEventSource = "Error DbCapture";
                    // Registering a new event source usually needs administrative rights; if it
                    // throws here, the outer catch returns false.
                    if (!EventLog.SourceExists(strEventSource))
                    {
                        EventLog.CreateEventSource(strEventSource, "Application");
                    }

                    EventLog logError = new EventLog();
                    logError.Source = strEventSource;
                    // Only the exception message goes to the event log; the stack trace and other
                    // details are written only on the file route.
                    logError.WriteEntry(objException.Message, EventLogEntryType.Error);
                }
                else
                {
                    if (!CustomErrorRoutine(objException))
                    {
                        return false;
                    }
                }

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Review error log handling mode by using config in web.config/app.config
        /// if key not exist, logging is enabled
        /// </summary>
        /// <returns></returns>
        private static bool CheckLoggingEnabled()
        {
            // A missing or empty key enables logging. "0" disables it and "1" enables it. Any
            // other text, such as "true" or " 1", disables it because the match is exact.
            if (String.IsNullOrEmpty(loggingStatusConfig))
            {
                return true;
            }

            if (loggingStatusConfig.Equals("0")) return false;
            if (loggingStatusConfig.Equals("1")) return true;

            return false;
        }

        private static bool CustomErrorRoutine(Exception objException)
        {
            string _logFilePath = string.Empty;
            // On the empty-path route, GetLogFilePath may return an empty string. WriteErrorLog
            // then fails to open it and returns false.
            if (logFilePath.Equals(string.Empty))
            {
                _logFilePath = GetLogFilePath();
            }
            else
            {
                if (!File.Exists(logFilePath))
                {
                    if (!CheckDirectory(logFilePath))
                    {
                        return false;
                    }
                    else
                    {
                        // Opening with OpenOrCreate and closing at once leaves an empty file in
                        // place without changing an existing one.
                        FileStream fs = new FileStream(logFilePath, FileMode.OpenOrCreate, FileAccess.ReadWrite);
                        fs.Close();
                    }
                }
                _logFilePath = logFilePath;
            }

            bool bRet = true;
            if (!WriteErrorLog(_logFilePath, objException))
            {
                bRet = false;
            }
            return bRet;
        }

        private static bool WriteErrorLog(string strPathName, Exception objException)
        {
            bool bRet = false;

            try
            {
                // The true argument appends, so each call adds an eight-line block ending in the
                // ^^ separator line.
                sw = new StreamWriter(strPathName, true);
                sw.WriteLine("Source\t\t: " + objException.Source.ToString().Trim());
                // If Source, TargetSite or StackTrace is null, for example on an exception that
                // was never thrown, the dereference throws. The catch then closes the writer and
                // returns false, and the lines already written stay in the file.
                sw.WriteLine("Method\t\t: " + objException.TargetSite.Name.ToString());
                sw.WriteLine("Date\t\t: " + DateTime.Now.ToShortDateString());
                sw.WriteLine("Time\t\t: " + DateTime.Now.ToLongTimeString());
                sw.WriteLine("Computer\t: " + System.Net.Dns.GetHostName().ToString());
                sw.WriteLine("Error\t\t: " + objException.Message.ToString().Trim());
                sw.WriteLine("Stack Trace\t: " + objException.StackTrace.ToString().Trim());
                sw.WriteLine("^^-------------------------------------------------------------------^^");
                sw.Flush();
                sw.Close();
                bRet = true;
            }
            catch (Exception)
            {
                // Closing here releases the file handle even when writing failed partway.
                if (sw != null) sw.Close();
                bRet = false;
            }

            return bRet;
        }

        private static string GetLogFilePath()
        {
            string _logFilePath = string.Empty;
            try
            {
                #region check for setup config file
                if (File.Exists(logFilePath))
                {
                    //if already exists, directly assign it
                    _logFilePath = logFilePath;
                }
                else
                {
                    //if file not exist, check directory is exist or not
                    //if path not exist, create new directory and log file.
                    //if can't create new dir, return empty
                    if (!CheckDirectory(logFilePath))
                    {
                        return string.Empty;
                    }

                    //create file
                    FileStream fs = new FileStream(logFilePath, FileMode.OpenOrCreate, FileAccess.ReadWrite);
                    fs.Close();

                    _logFilePath = logFilePath;
                }
                #endregion
            }
            catch (Exception)
            {
                return string.Empty;
            }

            return _logFilePath;
        }

        private static bool CheckDirectory(string strLogPath)
        {
            try
            {
                // Example: for "C:\App\LogFile.txt", iPos is 6 and the folder is "C:\App". A path
                // without a backslash gives -1, Substring throws, and the method returns false.
                int iPos = strLogPath.Trim().LastIndexOf("\\");
                string strPathDir = strLogPath.Trim().Substring(0, iPos);
                if (!Directory.Exists(strPathDir))
                {
                    Directory.CreateDirectory(strPathDir);
                }

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}

/*
 * Wraps calls on DbLoginIf into string-returning helpers for the session ID, guest check, current
 * user name and user data fields. Each string call hands DbLoginIf a StringBuilder whose capacity
 * matches the size it passes, then treats a nonzero return as failure. On failure the field and
 * name helpers log and return an empty string, GetSID logs but still returns whatever the buffer
 * holds, and IsGuestUser returns the raw code unlogged. LogError stamps a message with local date
 * and time and writes it as a warning to the Application event log and to the console.
 */
using System;
using System.Text;
using System.Diagnostics;

namespace SyriRia
{
    /// <summary>
    /// Wrapper to DbLogin routines.  
    /// </summary>
    
    static class DbLoginFcnWrap
    {
        // DbLogin SID a unique key to identify user and source
        public static string GetSID()
        {
            // The same size goes to the constructor and to GetSIDStr, so the callee's limit and
            // the buffer capacity agree at 64.
            int bufsize = 64;
            StringBuilder sid = new StringBuilder(bufsize);
            int ercode;

            ercode = DbLoginIf.GetSIDStr(sid, bufsize);
            if (ercode != 0)
                LogError("GetSID failed with error code " + ercode);

            return sid.ToString();
        }
        
        // Check if current user is a guest user
        public static int IsGuestUser()
        {
            int retcode = 0;

            // The code is returned unchanged, with no error logging, and interpreting it is left
            // to the caller.
            retcode = DbLoginIf.DbCSIsGuestUser();
            return retcode;
        }

        // On current user get user data field across all environment and application
        public static string GetUserDataField(string envname, string appname, string name, int nlen)
        {
            // nlen serves as both the buffer capacity and the size passed to DbLoginIf; a failed
            // call gives an empty string rather than partial buffer content.
            StringBuilder buf = new StringBuilder(nlen);
            int ercode = 0;

            ercode = DbLoginIf.DbCSGetCurUserFieldEx(envname, appname, name, buf, nlen);
            if (ercode != 0)
            {
                LogError("GetUserDataField failed, env:" + envname +  
                         " app:" + appname + " field:" + name + ", error code " + ercode);
                return "";
            }
            return buf.ToString();
        }

        // On current user get user data field on current environment and application  
        public static string GetUserDataField(string name, int nlen)
        {
            StringBuilder buf = new StringBuilder(nlen);
            int ercode = DbLoginIf.DbCSGetCurUserField(name, buf, nlen);
            if (ercode != 0)
            {
                LogError("GetUserDataField failed on field " + name + " , error code " + ercode);
                return "";
            }
            return buf.ToString();
        }

        // Get current user name
        public static string GetUserName()
        {
            int ercode = 0;
            String retstr;
            int fline1_len = 128;
            StringBuilder fline1 = new StringBuilder(fline1_len);
            int fline2_len = 128;
            StringBuilder fline2 = new StringBuilder(fline2_len);
            int fline3_len = 128;
            StringBuilder fline3 = new StringBuilder(fline3_len);

            // Three 128-character buffers are filled, but only the first line is returned as the
            // user name.
            ercode = DbLoginIf.DbCSGetCurUserDetails(fline1, fline1_len, fline2, fline2_len, fline3, fline3_len);
            if (ercode != 0)
            {
                LogError("DbLogin get current user details failed, error code " + ercode);
                return "";
            }
            retstr = fline1.ToString();
            return retstr;
        }
        
        // Log error
        private static void LogError(string msg)
        {
            // Date and time are formatted with the current culture, so the stamp layout varies
            // with regional settings.
            DateTime dt = System.DateTime.Now;
            string currentdate = dt.ToShortDateString();
            string currenttime = dt.ToLongTimeString();
            string t = currentdate + " " + currenttime + " " + msg;

            // Log to Windows event 
            WriteWindowsEvent(t, 0, (int)EventLogEntryType.Warning);
            // Log to Console
            System.Console.WriteLine(t);
        }

        // Write to Windows event
        public static void WriteWindowsEvent(string evt, int id, int type)
        {
            string src = "DbLoginLib";
            try
            {
                // Creating the source when it is absent can throw, for instance without sufficient
                // rights. The catch below swallows this and any write failure, so logging never
                // throws to the caller.
                if (false == EventLog.SourceExists(src))
                    EventLog.CreateEventSource(src, "Application");

                // The int type is cast back to EventLogEntryType; LogError passes Warning with
                // event id 0.
                EventLog.WriteEntry(src, evt, (EventLogEntryType)type, id);
            }
#pragma warning disable 168
            catch (Exception x) 
#pragma warning restore 168
            {
            }
        }
    }
}

using System.Runtime.InteropServices;

namespace DbWebQViewer
{
    /// <summary>
    /// Managed interface to email routines
    /// </summary>
    public class MapiIf
    {
        public const int MAPI_E_SUCCESS = 0;
        public const int MAPI_E_USER_ABORT = 1;

        /// <summary>
        /// Sends through dbmapi.dll (its stand-in in stubs/DbMapi).
        /// </summary>
        public static int MailSend(string name, string address, string subject, string message, string files, int numfiles)
        {
            return DbMapi.DbMapiDll.MailSend(name, address, subject, message, files, numfiles);
        }

    }
}

using System.Runtime.InteropServices;

namespace DbWebQViewer
{
    /// <summary>
    /// Managed interface to email routines
    /// </summary>
    public class MapiIf
    {
        /// <summary>
        /// Strings are marshalled as ANSI, the DllImport default. The DLL is loaded on the first
        /// call, so a missing file fails only then.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("dbmapi.dll")]
        public extern static int MailSend(string name, string address, string subject, string message, string files, int numfiles);

    }
}

/*
 * Runs an external fax program hidden, with a fixed command line, blocks until it exits, and then
 * can purge a working folder. The constructor fixes the program and arguments. Folder and
 * DeleteFiles must be set before Send for the cleanup step to happen.
 */
using System.Diagnostics;
using DbArchiveLib;

namespace DbWebQViewer
{
    /// <summary>
    /// Fax client process
    /// </summary>
    public class FaxSendClient
    {
        private string m_title = "";
        private string m_appname = "";
        private string m_arguments = "";
        private string m_folder = "";
        /// <summary>
        /// Off by default, so Send leaves the folder's files in place unless a caller turns this
        /// on.
        /// </summary>
        private bool m_deletefiles = false;

        public string Folder
        {
            set
            {
                m_folder = value;
            }
            get
            {
                return m_folder;
            }
        }

        public bool DeleteFiles
        {
            set
            {
                m_deletefiles = value;
            }
            get
            {
                return m_deletefiles;
            }
        }

        /// <summary>
        /// Default constructor
        /// </summary>
        /// <param name="title">Display name</param>
        /// <param name="appname">Application name</param>
        /// <param name="arguments">Command line arguments</param>
        public FaxSendClient(string title, string appname, string arguments)
        {
            m_title = title;
            m_appname = appname;
            m_arguments = arguments;
        }

        /// <summary>
        /// Send fax process
        /// </summary>
        public void Send()
        {
            ProcessStartInfo info = new ProcessStartInfo();
            // No console window and no shell, so FileName must name an executable directly rather
            // than a document to open.
            info.CreateNoWindow = true;
            info.UseShellExecute = false;
            info.FileName = m_appname;
            info.Arguments = m_arguments;
            using (Process ps = Process.Start(info))
            {
                // Blocks the calling thread until the fax program ends, so the purge below cannot
                // remove files the program is still reading.
                ps.WaitForExit();
            }
            // delete files if requried
            if (!m_deletefiles) return;
            // Cleanup needs both DeleteFiles true and a non-empty Folder; otherwise Send returns
            // with the files kept.
            if (string.IsNullOrEmpty(m_folder)) return;
            FileHandler.PurgeFolder(m_folder);
        }
    }
}

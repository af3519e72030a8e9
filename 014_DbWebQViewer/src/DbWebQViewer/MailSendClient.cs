/*
 * Holds one message's recipient, text and attachment list. Send hands them to MapiIf.MailSend and
 * then purges Folder, but only when DeleteFiles is true and Folder is set.
 */
using DbArchiveLib;

namespace DbWebQViewer
{
    /// <summary>
    /// Email client process: sends the attachments through MAPI, then deletes them if required.
    /// </summary>
    public class MailSendClient
    {
        private string m_title = "";
        private string m_name = "";
        private string m_address = "";
        private string m_subject = "";
        private string m_message = "";
        private string m_attachments = "";
        private int m_count = 0;

        public string Folder { get; set; }

        public bool DeleteFiles { get; set; }

        public MailSendClient(string title, string name, string address, string subject, string message, string attachments, int count)
        {
            m_title = title;
            m_name = name;
            m_address = address;
            m_subject = subject;
            m_message = message;
            m_attachments = attachments;
            m_count = count;
        }

        public void Send()
        {
            MapiIf.MailSend(m_name, m_address, m_subject, m_message, m_attachments, m_count);
            if (!DeleteFiles) return;
            // Purging happens only after MailSend returns, and a null or empty Folder leaves the
            // files in place even with DeleteFiles set.
            if (string.IsNullOrEmpty(Folder)) return;
            FileHandler.PurgeFolder(Folder);
        }
    }
}

// Stand-in for dbmapi.dll's MailSend, which hands a message with attachments to the user's MAPI mail
// client. Here the message is written as a MIME file (.eml, attachments in base64) to the mail drop
// folder that the DBMAPI_MAILDROP environment variable names, else <local application data>/DbMapi/maildrop;
// a mail client picks it up from there. Files: CRLF-separated paths, the first numfiles of them attached.
// Results are MAPI codes: 0 success, 2 failure (drop folder not writable), 11 attachment not found.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace DbMapi
{
    public static class DbMapiDll
    {
        public const int SUCCESS_SUCCESS = 0, MAPI_E_FAILURE = 2, MAPI_E_ATTACHMENT_NOT_FOUND = 11;

        public static string MailDrop
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("DBMAPI_MAILDROP");
                if (string.IsNullOrEmpty(folder))
                    folder = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "DbMapi"), "maildrop");
                return folder;
            }
        }

        private static string Header(string text)
        {
            foreach (char c in text ?? "")
                if (c > 127)
                    return "=?utf-8?B?" + Convert.ToBase64String(Encoding.UTF8.GetBytes(text)) + "?=";
            return (text ?? "").Replace("\r", " ").Replace("\n", " ");
        }

        public static int MailSend(string name, string address, string subject, string message, string files, int numfiles)
        {
            List<string> attachments = new List<string>((files ?? "").Split(new[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries));
            if (numfiles < attachments.Count)
                attachments.RemoveRange(Math.Max(numfiles, 0), attachments.Count - Math.Max(numfiles, 0));
            foreach (string file in attachments)
                if (!File.Exists(file))
                    return MAPI_E_ATTACHMENT_NOT_FOUND;
            string boundary = "----=_DbMapi_" + Guid.NewGuid().ToString("N");
            StringBuilder mail = new StringBuilder();
            mail.Append("From: ").Append(Environment.UserName).Append("@").Append(Environment.MachineName).Append("\r\n");
            if (!string.IsNullOrEmpty(address))
                mail.Append("To: ").Append(string.IsNullOrEmpty(name) || name == address ? "" : "\"" + Header(name) + "\" ").Append("<").Append(Header(address)).Append(">\r\n");
            mail.Append("Subject: ").Append(Header(subject)).Append("\r\n");
            mail.Append("Date: ").Append(DateTime.Now.ToString("ddd, dd MMM yyyy HH:mm:ss ", System.Globalization.CultureInfo.InvariantCulture))
                .Append(DateTime.Now.ToString("zzz").Replace(":", "")).Append("\r\n");
            mail.Append("X-Unsent: 1\r\nMIME-Version: 1.0\r\nContent-Type: multipart/mixed; boundary=\"").Append(boundary).Append("\"\r\n\r\n");
            mail.Append("--").Append(boundary).Append("\r\nContent-Type: text/plain; charset=utf-8\r\nContent-Transfer-Encoding: base64\r\n\r\n");
            mail.Append(Convert.ToBase64String(Encoding.UTF8.GetBytes(message ?? ""), Base64FormattingOptions.InsertLineBreaks)).Append("\r\n");
            try
            {
                foreach (string file in attachments)
                {
                    mail.Append("--").Append(boundary).Append("\r\nContent-Type: application/octet-stream; name=\"").Append(Header(Path.GetFileName(file)))
                        .Append("\"\r\nContent-Transfer-Encoding: base64\r\nContent-Disposition: attachment; filename=\"").Append(Header(Path.GetFileName(file))).Append("\"\r\n\r\n");
                    mail.Append(Convert.ToBase64String(File.ReadAllBytes(file), Base64FormattingOptions.InsertLineBreaks)).Append("\r\n");
                }
                mail.Append("--").Append(boundary).Append("--\r\n");
                Directory.CreateDirectory(MailDrop);
                File.WriteAllText(Path.Combine(MailDrop, DateTime.Now.ToString("yyyyMMddHHmmssfff") + "_" + Guid.NewGuid().ToString("N").Substring(0, 8) + ".eml"), mail.ToString());
                return SUCCESS_SUCCESS;
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
            {
                return MAPI_E_FAILURE;
            }
        }
    }
}

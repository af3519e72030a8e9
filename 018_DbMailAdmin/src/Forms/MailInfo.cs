/*
 * Holds one mail message's addresses, subject, body text, received time, sent flag, attachment,
 * log header and picture. Each property reads and writes its own backing field with no checks.
 * Unlike GeneralInfo, the strings start as null, ReceivedDate as DateTime.MinValue and SentStatus
 * as false.
 */
using System;
using System.Drawing;

namespace DbMailAdmin.Forms
{
    public class MailInfo
    {
        string _To;
        string _From;
        string _Cc;
        string _Bcc;
        string _Attachment;
        string _Subject;
        string _Information;
        DateTime _ReceivedDate;
        bool _SentStatus;
        /// <summary>
        /// This is a public field and also the backing store of LogMailHeader, so a write through
        /// either one is seen by both.
        /// </summary>
        public LogHeader _LogHeader;
        /// <summary>
        /// The class keeps only a reference to the Bitmap and never disposes it, so the caller
        /// decides how long it lives.
        /// </summary>
        Bitmap _picture;

        public string To
        {
            get { return _To; }
            set { _To = value; }
        }

        public string From
        {
            get { return _From; }
            set { _From = value; }
        }

        public string Cc
        {
            get { return _Cc; }
            set { _Cc = value; }
        }

        public string Bcc
        {
            get { return _Bcc; }
            set { _Bcc = value; }
        }

        public string Subject
        {
            get { return _Subject; }
            set { _Subject = value; }
        }

        public string Information
        {
            get { return _Information; }
            set { _Information = value; }
        }

        public DateTime ReceivedDate
        {
            get { return _ReceivedDate; }
            set { _ReceivedDate = value; }
        }

        public bool SentStatus
        {
            get { return _SentStatus; }
            set { _SentStatus = value; }
        }

        public string Attachment
        {
            get { return _Attachment; }
            set { _Attachment = value; }
        }

        public LogHeader LogMailHeader
        {
            get { return _LogHeader; }
            set { _LogHeader = value; }
        }

        public Bitmap Picture
        {
            get { return _picture; }
            set { _picture = value; }
        }
    }
}

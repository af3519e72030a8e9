/*
 * Holds the [smtp] settings with their default values and turns them into ini text through
 * ToString. Every property is a plain get and set without checks, so any value, including a
 * negative port or a null string, is kept and written as is.
 */
namespace DbMailAdmin.Forms
{
    public class SmtpInfo
    {
        private string _MailHost = string.Empty;
        private int _MailPort = 25;
        private int _RetryCount = 5;
        private int _RetrySleep = 5;
        private int _Timeout = 30;
        private string _AuthMethod = string.Empty;
        private string _AuthUsername = string.Empty;
        private string _AuthPassword = string.Empty;
        private int _Base64Lines = 20;
        private string _DefaultMimeType = string.Empty;

        /// <summary>
        /// Sets the same values as the field initializers, except that DefaultMimeType changes from
        /// empty to application/octet-stream. A new instance therefore starts with port 25,
        /// RetryCount 5, RetrySleep 5, Timeout 30 and 20 Base64 lines.
        /// </summary>
        public SmtpInfo()
        {
            this._MailHost = string.Empty;
            this._MailPort = 25;
            this._RetryCount = 5;
            this._RetrySleep = 5;
            this._Timeout = 30;
            this._AuthMethod = string.Empty;
            this._AuthUsername = string.Empty;
            this._AuthPassword = string.Empty;
            this._Base64Lines = 20;
            this._DefaultMimeType = ConstantData.MIMETYPEDEFAULTVALUE;
        }

        public string MailHost
        {
            get { return _MailHost; }
            set { _MailHost = value; }
        }

        public int MailPort
        {
            get { return _MailPort; }
            set { _MailPort = value; }
        }

        public int RetryCount
        {
            get { return _RetryCount; }
            set { _RetryCount = value; }
        }

        public int RetrySleep
        {
            get { return _RetrySleep; }
            set { _RetrySleep = value; }
        }

        public int Timeout
        {
            get { return _Timeout; }
            set { _Timeout = value; }
        }

        public string AuthMethod
        {
            get { return _AuthMethod; }
            set { _AuthMethod = value; }
        }
        public string AuthUsername
        {
            get { return _AuthUsername; }
            set { _AuthUsername = value; }
        }
        public string AuthPassword
        {
            get { return _AuthPassword; }
            set { _AuthPassword = value; }
        }

        public int Base64Lines
        {
            get { return _Base64Lines; }
            set { _Base64Lines = value; }
        }

        public string DefaultMimeType
        {
            get { return _DefaultMimeType; }
            set { _DefaultMimeType = value; }
        }


        /// <summary>
        /// Writes "[smtp]" followed by ten key=value lines joined by CRLF, with no line break after
        /// the last. For a new instance the second line is "MailHost=" and the third "MailPort=25".
        /// AuthPassword is written as the text it holds, and a null string property prints as an
        /// empty value.
        /// </summary>
        public override string ToString()
        {
            return string.Format("{0}\r\n{1}={2}\r\n{3}={4}\r\n{5}={6}\r\n{7}={8}\r\n{9}={10}\r\n{11}={12}\r\n{13}={14}\r\n{15}={16}\r\n{17}={18}\r\n{19}={20}", ConstantData.SECTIONSMTP, ConstantData.MAILHOST, this.MailHost, ConstantData.MAILPORT, this.MailPort, ConstantData.RETRYCOUNT, this.RetryCount, ConstantData.RETRYSLEEP, this.RetrySleep, ConstantData.TIMEOUT, this.Timeout, ConstantData.AUTHMETHOD, this.AuthMethod, ConstantData.AUTHUSERNAME, this.AuthUsername, ConstantData.AUTHPASSWORD, this.AuthPassword, ConstantData.BASE64LINES, this.Base64Lines, ConstantData.DEFAULTMINETYPE, this.DefaultMimeType);
        }

    }
}

namespace DbMailAdmin.Forms
{
	// NOTE: Entries separated by spaces are not set

	// SqlMail Reporting Parameters:
	// 
	// LogFile                  =sqlmail.log
	// MailAdminSuccesses       =0
	// LogSuccesses             =0
	// DefaultReportTo          =
	// ConfirmScript            =
	// 
	//
	//	[Reporting]
    //  LogFile                 = dbmail.log
    //- MailAdminSuccesses      = 1
    //- LogSuccesses            = 0
    //  DefaultReportTo         =
    //  ConfirmScript           = DbMailConfirm.bat
	public class ReportingInfo
	{
		private string _LogFile = string.Empty;			// The path/file to the log file500 <- external gateway
		private int _MailAdminSuccesses = 0;
		private int _LogSuccesses = 0;
		private string _DefaultReportTo = string.Empty;	// Used as a reply to if no reply to is specified <- dbmail default ... read further
		private string _ConfirmScript = string.Empty;	// DbMailConfirm.bat, Used in advanced script mode ...read more

		/// <summary>
		/// A fresh instance holds empty strings and zero counters. Reading starts from these, so
		/// keys absent from the file keep these values.
		/// </summary>
		public ReportingInfo()
		{
			_LogFile = string.Empty;
			_MailAdminSuccesses = 0;
			_LogSuccesses = 0;               // WARNING if this is set to 1 then LogFile must be set as well
			_DefaultReportTo = string.Empty;
			_ConfirmScript = string.Empty;   // DBConfirm.bat, Don't set this if running advanced script
		}

		public string LogFile
		{
			get
			{
				return _LogFile;
			}
			set
			{
				_LogFile = value;
			}
		}
		public int MailAdminSuccesses
		{
			get
			{
				return _MailAdminSuccesses;
			}
			set
			{
				_MailAdminSuccesses = value;
			}
		}
		public int LogSuccesses
		{
			get
			{
				return _LogSuccesses;
			}
			set
			{
				_LogSuccesses = value;
			}
		}
		public string DefaultReportTo
		{
			get
			{
				return _DefaultReportTo;
			}
			set
			{
				_DefaultReportTo = value;
			}
		}
		public string ConfirmScript
		{
			get
			{
				return _ConfirmScript;
			}
			set
			{
				_ConfirmScript = value;
			}
		}

		/// <summary>
		/// Keys are written with no spaces around "=", so "LogFile=dbmail.log" reads back as
		/// "dbmail.log". Empty properties produce lines such as "DefaultReportTo=", which reading
		/// skips.
		/// </summary>
		public override string ToString()
		{
			string format = "{0}\r\n{1}={2}\r\n{3}={4}\r\n{5}={6}\r\n{7}={8}\r\n{9}={10}";
			object[] args = { "[Reporting]", "LogFile", LogFile, "MailAdminSuccesses", MailAdminSuccesses, "LogSuccesses", LogSuccesses,
							  "DefaultReportTo", DefaultReportTo, "ConfirmScript", ConfirmScript };
			return string.Format( format, args );
		}
	}
}

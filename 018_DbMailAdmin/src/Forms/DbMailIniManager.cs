/*
 * Holds a DbMail INI configuration as four section objects (general, reporting, SMTP, MAPI) and
 * converts between them and INI text. GetDbMailIni reads a stream line by line and passes every
 * line to each of four private parsers. The parsers fill fresh section objects, which replace the
 * held ones only once the stream is exhausted. SetDbMailIni copies caller values property by
 * property into the held objects. ToString joins each section's own ToString output with CRLF to
 * produce file text. The four section objects are the only state, and the public setters can
 * replace them wholesale.
 */
using System;
using System.IO;
using System.Windows.Forms;

namespace DbMailAdmin.Forms
{
	/// <summary>
	/// This class is used to store the DbMail INI file so that it can be easily managed.
	/// </summary>
	internal class DbMailIniManager
	{
		/// <summary>
		/// The constructor fills all four fields with default objects, so the getters return
		/// non-null values unless a setter assigns null.
		/// </summary>
		private GeneralInfo _generalInfo = null;
		private ReportingInfo _reportingInfo = null;
		private SmtpInfo _smtpInfo = null;
		private MapiInfo _mapiInfo = null;

		/// <summary>
		/// Default constructor for this class.
		/// </summary>
		public DbMailIniManager()
		{
			_generalInfo = new GeneralInfo();
			_reportingInfo = new ReportingInfo();
			_smtpInfo = new SmtpInfo();
			_mapiInfo = new MapiInfo();
		}

		/// <summary>
		/// This Property is used to store the GeneralInfo class.
		/// </summary>
		public GeneralInfo GeneralInfo
		{
			get
			{
				return _generalInfo;
			}
			set
			{
				_generalInfo = value;
			}
		}
		/// <summary>
		/// This Property is used to store the ReportingInfo class.
		/// </summary>
		public ReportingInfo ReportingInfo
		{
			get
			{
				return _reportingInfo;
			}
			set
			{
				_reportingInfo = value;
			}
		}
		/// <summary>
		/// This Property is used to store the SmtpInfo class.
		/// </summary>
		public SmtpInfo SmtpInfo
		{
			get
			{
				return _smtpInfo;
			}
			set
			{
				_smtpInfo = value;
			}
		}
		/// <summary>
		/// This Property is used to store the MapiInfo class.
		/// </summary>
		public MapiInfo MapiInfo
		{
			get
			{
				return _mapiInfo;
			}
			set
			{
				_mapiInfo = value;
			}
		}

		/// <summary>
		/// Keys are matched by substring, so a key may appear anywhere in the line, and a later
		/// matching line overwrites an earlier one. The value is everything after the first '=',
		/// untrimmed. For example, 'Administrator=sa' gives 'sa'. 'Administrator=' fails the length
		/// test (13 + 1 is not less than 14) and leaves the field unchanged.
		/// </summary>
		private void GetGeneralInfo(string line, ref GeneralInfo general)
		{
			int value = 0;

			if ( line.Contains( "Delivery" ))
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					general.Delivery = ( line.Substring( value ).Equals( string.Empty ) ) ? "SMTP" : line.Substring( value + 1 );
			}

			if ( line.Contains( "Administrator" ))
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					general.Administrator = line.Substring( value + 1 );
			}

			if ( line.Contains( "DefaultFrom" ) )
			{
				// Reassigning line means the checks after this one see the shortened text. The
				// line holds at least 11 characters here, so Substring(2) cannot throw.
				line = line.Substring( 2 ); // ignore NetNotify!!!
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					general.DefaultFrom = line.Substring( value + 1 );
			}

			if ( line.Contains( "DefaultReplyTo" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					general.DefaultReplyTo = line.Substring( value + 1 );
			}

			if ( line.Contains( "AddressBook" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					general.AddressBook = line.Substring( value + 1 );
			}

			if ( line.Contains( "DefaultNotify" ) )
			{
				value = line.IndexOf( "=" );
				// Int32.Parse throws on non-numeric text such as 'DefaultNotify=yes', and the
				// exception propagates out of GetDbMailIni.
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					general.DefaultNotify = ( line.Substring( value ).Equals( string.Empty ) ) ? 0 : Int32.Parse( line.Substring( value + 1 ) );
			}
		}
		/// <summary>
		/// Same pattern as the general parser. The two success flags go through Int32.Parse, so a
		/// non-numeric value throws.
		/// </summary>
		private void GetReportingInfo(string line, ref ReportingInfo reporting)
		{
			int value = 0;

			if ( line.Contains( "LogFile" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					reporting.LogFile = line.Substring( value + 1 );
			} 

			if ( line.Contains( "MailAdminSuccesses" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					reporting.MailAdminSuccesses = Int32.Parse( line.Substring( value + 1 ) );
			} 

			if ( line.Contains( "LogSuccesses" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					reporting.LogSuccesses = Int32.Parse( line.Substring( value + 1 ) );
			} 

			if ( line.Contains( "DefaultReportTo" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					reporting.DefaultReportTo = line.Substring( value + 1 );
			}

			if ( line.Contains( "ConfirmScript" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					reporting.ConfirmScript = line.Substring( value + 1 );
			}
		}
		/// <summary>
		/// Each check is independent, so one line whose text contains several key names can set
		/// several fields, and a 'Timeout' test fires on any line containing that word.
		/// </summary>
		private void GetSmtpInfo(string line, ref SmtpInfo smtp)
		{
			int value = 0;

			if ( line.Contains( "MailHost" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					smtp.MailHost = line.Substring( value + 1 );
			}

			if ( line.Contains( "MailPort" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					smtp.MailPort = ( line.Substring( value ).Equals( string.Empty ) ) ? 25 : Int32.Parse( line.Substring( value + 1 ) );
			}

			if ( line.Contains( "RetryCount" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					smtp.RetryCount = ( line.Substring( value ).Equals( string.Empty ) ) ? 5 : Int32.Parse( line.Substring( value + 1 ) );
			}

			if ( line.Contains( "RetrySleep" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					smtp.RetrySleep = ( line.Substring( value ).Equals( string.Empty ) ) ? 5 : Int32.Parse( line.Substring( value + 1 ) );
			}

			if ( line.Contains( "Timeout" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1) && ( ( value + 1 ) < line.Length ) )
					smtp.Timeout = ( line.Substring( value ).Equals( string.Empty ) ) ? 30 : Int32.Parse( line.Substring( value + 1 ) );
			}

			if ( line.Contains( "AuthMethod" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					smtp.AuthMethod = ( line.Substring( value ).Equals( string.Empty ) ) ? "NONE" : line.Substring( value + 1 );
			}

			if ( line.Contains( "AuthUsername" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					smtp.AuthUsername = line.Substring( value + 1 );
			}

			if ( line.Contains( "AuthPassword" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					smtp.AuthPassword = line.Substring( value + 1 );
			}

			if ( line.Contains( "Base64Lines" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					smtp.Base64Lines = ( line.Substring( value ).Equals( string.Empty ) ) ? 20 : Int32.Parse( line.Substring( value + 1 ) );
			}

			if ( line.Contains( "DefaultMimeType" ) )
			{
				value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					smtp.DefaultMimeType = ( line.Substring( value ).Equals( string.Empty ) ) ? "application/octet-stream" : line.Substring( value + 1 );
			}
		}
		/// <summary>
		/// Only the Profile key is read for the MAPI section.
		/// </summary>
		private void GetMapiInfo(string line, ref MapiInfo mapi)
		{
			if ( line.Contains( "Profile" ) )
			{
				int value = line.IndexOf( "=" );
				if ( ( value != -1 ) && ( ( value + 1 ) < line.Length ) )
					mapi.Profile = line.Substring( value + 1 );
			}
		}

		/// <summary>
		/// This method uses a stream to read the DbMail INI file into this class.
		/// </summary>
		/// <param name="stream"></param>
		public void GetDbMailIni( StreamReader stream )
		{
			// Parsing goes into new local objects, so keys absent from the stream keep constructor
			// defaults rather than the values held before.
			string line = string.Empty;
			GeneralInfo gi = new GeneralInfo();
			ReportingInfo ri = new ReportingInfo();
			SmtpInfo si = new SmtpInfo();
			MapiInfo mi = new MapiInfo();

			// Every line, including section headers, comments and blank lines, goes to all four
			// parsers. Section boundaries play no part in matching.
			while (( line = stream.ReadLine() ) != null )
			{
				GetGeneralInfo( line, ref gi );
				GetReportingInfo( line, ref ri );
				GetSmtpInfo( line, ref si );
				GetMapiInfo( line, ref mi );
			}

			// The held sections are replaced only after the whole stream parses, so an exception
			// mid-read leaves the previous configuration intact.
			GeneralInfo = gi;
			ReportingInfo = ri;
			SmtpInfo = si;
			MapiInfo = mi;
		}
		/// <summary>
		/// Values are copied into the held object rather than storing the argument, so later
		/// changes to the caller's object do not reach this manager. A null argument or held
		/// section throws NullReferenceException.
		/// </summary>
		private void SetGeneralInfo(GeneralInfo general)
		{
			GeneralInfo.AddressBook = general.AddressBook;
			GeneralInfo.Administrator = general.Administrator;
			GeneralInfo.DefaultFrom = general.DefaultFrom;
			GeneralInfo.DefaultNotify = general.DefaultNotify;
			GeneralInfo.DefaultReplyTo = general.DefaultReplyTo;
			GeneralInfo.Delivery = general.Delivery;
		}

		private void SetReportingInfo(ReportingInfo reporting)
		{
			ReportingInfo.ConfirmScript = reporting.ConfirmScript;
			ReportingInfo.DefaultReportTo = reporting.DefaultReportTo;
			ReportingInfo.LogFile = reporting.LogFile;
			ReportingInfo.LogSuccesses = reporting.LogSuccesses;
			ReportingInfo.MailAdminSuccesses = reporting.MailAdminSuccesses;
		}
		private void SetSmtpInfo(SmtpInfo smtp)
		{
			SmtpInfo.AuthMethod = smtp.AuthMethod;
			SmtpInfo.AuthPassword = smtp.AuthPassword;
			SmtpInfo.AuthUsername = smtp.AuthUsername;
			SmtpInfo.Base64Lines = smtp.Base64Lines;
			SmtpInfo.DefaultMimeType = smtp.DefaultMimeType;
			SmtpInfo.MailHost = smtp.MailHost;
			SmtpInfo.MailPort = smtp.MailPort;
			SmtpInfo.RetryCount = smtp.RetryCount;
			SmtpInfo.RetrySleep = smtp.RetrySleep;
			SmtpInfo.Timeout = smtp.Timeout;
		}
		private void SetMapiInfo(MapiInfo mapi)
		{
			MapiInfo.Profile = mapi.Profile;
		}

		/// <summary>
		/// This method sets the contents of the DbMailIniManager class.
		/// </summary>
		/// <param name="general"></param>
		/// <param name="reporting"></param>
		/// <param name="smtp"></param>
		/// <param name="mapi"></param>
		public void SetDbMailIni( GeneralInfo general, ReportingInfo reporting, SmtpInfo smtp, MapiInfo mapi)
		{
			// Each helper copies into the existing section objects, so references handed out
			// earlier by the getters see the new values.
			SetGeneralInfo(general);
			SetReportingInfo(reporting);
			SetSmtpInfo(smtp);
			SetMapiInfo(mapi);
		}

		/// <summary>
		/// This method formats the contents of the DbMailIniManager class into an formatted DbMail string.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			// Each section's ToString supplies its own bracketed header and key=value lines; this
			// only joins the four blocks with CRLF.
			string format = "{0}\r\n{1}\r\n{2}\r\n{3}";
			object[] args = { GeneralInfo.ToString(), ReportingInfo.ToString(), SmtpInfo.ToString(), MapiInfo.ToString() };
			return string.Format( format, args );
		}
	}
}

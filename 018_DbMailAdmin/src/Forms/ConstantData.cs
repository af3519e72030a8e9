/*
 * Shared string and number constants for the admin forms: menu and toolbar keys, the one-letter
 * tags that mark lines in the mail log, and month abbreviations for log dates. It also holds ini
 * section and key names with default values, an email pattern, default file paths and the FTP
 * scheme. LogFileManager matches log lines and months against these values, SmtpInfo and MapiInfo
 * use the section and key names to write ini text, and Common uses FTP to build request addresses.
 * Because they are const, their values are copied into each calling assembly when it is compiled.
 */
namespace DbMailAdmin.Forms
{
    public class ConstantData
    {
        #region Constant value
        /// <summary>
        /// Define toolbar button
        /// </summary>
        public const string MAIN_MENU_KEY = "mnuStandardMenu";
        public const string MAIN_TOOLBAR_KEY = "tbrMainToolButton";

        /// <summary>
        /// Defind menu value  in DbMailAdmin
        /// </summary>
        public const string FILE_MENU_KEY = "mniFile";
        public const string VIEW_MENU_KEY = "mniView";
        public const string CONFIGURE_MENU_KEY = "mniConfigure";
        public const string HELP_MENU_KEY = "mniHelp";
        public const string NEW_MENU_KEY = "mniNew";
        public const string OPEN_MENU_KEY = "mniOpen";
        public const string SAVE_MENU_KEY = "mniSave";
        public const string SAVE_AS_MENU_KEY = "mniSaveAs";
        public const string EXIT_MENU_KEY = "mniExit";
        public const string VIEW_DETAIL_MENU_KEY = "mniViewDetail";
        public const string TOOLBAR_SHOW_MENU_KEY = "mniToolbarShow";
        public const string STATUS_BAR_SHOW_MENU_KEY = "mniStatusBarShow";
        public const string SHOW_OK_MENU_KEY = "mniShowOk";
        public const string SHOW_FAIL_MENU_KEY = "mniShowFail";
        public const string CONFIGURE_DBMAIL_ADMIN_MENU_KEY = "mniConfigureDbMail";
        public const string EDIT_INI_MENU_KEY = "mniEditIni";
        public const string ABOUT_MENU_KEY = "mniAbout";

        /// <summary>
        /// Define the tool button of DbMail
        /// </summary>
        public const string NEW_TOOL_BUTTON_KEY = "btnNew";
        public const string OPEN_TOOL_BUTTON_KEY = "btnOpen";
        public const string SAVE_TOOL_BUTTON_KEY = "btnSave";
        public const string SHOW_OK_TOOL_BUTTON_KEY = "btnShowOk";
        public const string SHOW_FAIL_TOOL_BUTTON_KEY = "btnShowFail";
        public const string VIEW_DETAIL_TOOL_BUTTON_KEY = "btnViewDetail";
        public const string CONFIGURE_DBMAIL_TOOL_BUTTON_KEY = "btnConfigureDBMail";
        public const string EDIT_INI_TOOL_BUTTON_KEY = "btnEditIni";
        public const string ABOUT_TOOL_BUTTON_KEY = "btnAbout";

        /// <summary>
        /// These are the first characters of mail log lines as read by LogFileManager.ListMail. '+'
        /// opens a record and carries the header, '-' closes it, and '!' lines (and lines starting
        /// with a space) add information. F, C, B, T, A and S give sender, copy, blind copy,
        /// recipient, attachment and subject, with the value taken from the third character on.
        /// </summary>
        public const string PLUS = "+";
        public const string MINUS = "-";
        public const string EXCLAMATION = "!";
        public const string MAIL_FROM = "F";
        public const string MAIL_CC = "C";
        public const string MAIL_BCC = "B";
        public const string MAIL_TO = "T";
        public const string ATTACHMENT_FILE = "A";
        public const string MAIL_SUBJECT = "S";
        /// <summary>
        /// Key/value separator of ini lines, as in "MailPort=25".
        /// </summary>
        public const string EQUAL = "=";

        public const string ENCODEB64 = "B64:";
        public const string DOUBLEDOT = ":";

        /// <summary>
        /// Three-letter month names that LogFileManager.GetMonth maps to 1 to 12; the comparison is
        /// exact and case-sensitive, so "jan" or "June" maps to 0.
        /// </summary>
        public const string JANUARY = "Jan";
        public const string FEBRUARY = "Feb";
        public const string MARCH = "Mar";
        public const string APRIL = "Apr";
        public const string MAY = "May";
        public const string JUN = "Jun";
        public const string JULY = "Jul";
        public const string AUGUST = "Aug";
        public const string SEPTEMBER = "Sep";
        public const string OCTOBER = "Oct";
        public const string NOVEMBER = "Nov";
        public const string DECEMBER = "Dec";
        /// <summary>
        /// Define the constant value
        /// </summary>
        public const string DBMAIL_LOCATION = "DbMail Location";
        public const string INI_FILE_NAME = "INI File Name";
        public const string KEY_FILE_NAME = "Key File Name";
        public const string LOG_FILE_NAME = "Log File Name";
        public const string UNIX_PASSWORD = "Unix Password";
        public const string UNIX_SERVER = "Unix Server";
        public const string UNIX_USERNAME = "Unix Username";
        public const string WIN32_SERVER = "Win32 Server";

        /// <summary>
        /// Path fragment with both a leading and a trailing backslash, so it goes between two other
        /// path parts without extra separators.
        /// </summary>
        public const string SECTION_SETTINGS = @"\Settings\";

        /// <summary>
        /// Ini section headers with their brackets; SmtpInfo and MapiInfo write [smtp] and [MAPI]
        /// as the first line of their text.
        /// </summary>
        public const string SECTIONGENERAL = "[General]";
        public const string SECTIONREPORTING = "[Reporting]";
        public const string SECTIONSMTP = "[smtp]";
        public const string SECTIONMAPI = "[MAPI]";

        /// <summary>
        /// Define the key
        /// </summary>
        public const string DELIVERY = "Delivery";
        public const string ADMINISTRATOR = "Administrator";
        public const string DEFAULTFROM = "DefaultFrom";
        public const string DEFAULTREPLYTO = "DefaultReplyTo";
        public const string ADDRESSBOOK = "AddressBook";
        public const string DEFAULTNOTIFY = "DefaultNotify";
        public const string LOGFILE = "LogFile";
        public const string MAILADMINSUCCESSES = "MailAdminSuccesses";
        public const string LOGSUCCESSES = "LogSuccesses";
        public const string DEFAULTREPORTTO = "DefaultReportTo";
        public const string CONFIRMSCRIPT = "ConfirmScript";
        public const string MAILHOST = "MailHost";
        public const string MAILPORT = "MailPort";
        public const string RETRYCOUNT = "RetryCount";
        public const string RETRYSLEEP = "RetrySleep";
        public const string TIMEOUT = "Timeout";
        public const string AUTHMETHOD = "AuthMethod";
        public const string AUTHUSERNAME = "AuthUsername";
        public const string AUTHPASSWORD = "AuthPassword";
        public const string BASE64LINES = "Base64Lines";
        public const string DEFAULTMINETYPE = "DefaultMimeType";
        
        // Value Mail
        public const string PROFILE = "Profile";
        public const string STOREASBASE64 = "StoreAsBase64";

        /// <summary>
        /// Named values for the AuthMethod and Delivery keys.
        /// </summary>
        public const string AUTHMETHODNONEVALUE = "NONE";
        public const string AUTHMETHODLOGINVALUE = "LOGIN";
        public const string DELIVERYMETHODSMTPVALUE = "SMTP";
        public const string DELIVERYMETHODMAPIVALUE = "MAPI";
        /// <summary>
        /// Also the MIME type that the SmtpInfo constructor assigns to DefaultMimeType.
        /// </summary>
        public const string MIMETYPEDEFAULTVALUE = "application/octet-stream";
        /// <summary>
        /// Numeric defaults equal to the literals SmtpInfo uses for its fields; SmtpInfo does not
        /// read these constants, so changing them here leaves its defaults as they are.
        /// </summary>
        public const int MAILPORTDEFAULTVALUE = 25;
        public const int RETRYCOUNTDEFAULTVALUE = 5;
        public const int RETRYSLEEPDEFAULTVALUE = 5;
        public const int TIMEOUTDEFAULTVALUE = 30;
        public const int BASE64LINESDEFAULTVALUE = 20;

        public const string EMAIL_PATERN = @"^([a-zA-Z0-9_\-\.]+)@[a-zA-Z0-9-]+(\.[a-zA-Z0-9-]+)*(\.[a-zA-Z0-9]{1,9999})$";

        public const string TXTMAILADDRESS = "txtMailAddress";
        public const string TXTMAILFROM = "txtMailFrom";
        public const string TXTREPLYTO = "txtReplyTo";
        public const string TXTSENDCOPYTO = "txtSendCopyTo";
        public const string TXTBASE64 = "txtBase64";

        /// <summary>
        /// Default ini and log locations; PATHINI_WIN has no drive letter, so Windows resolves it
        /// against the root of the current drive.
        /// </summary>
        public const string PATHINI_LOCAL = @"C:\Windows\dbmail.ini";
        public const string PATHINI_WIN = @"\WINNT\dbmail.ini";
        public const string PATHINI_UNIX = "/usr/dbmail/dbmail.ini";
        public const string PATHLOGFILE = @"c:\dbmail.log";

        public const string POPUP = "PopupToolUIElement";
        public const string BUTTONTOOL = "ButtonToolUIElement";
        public const string TITLEMESSAGEBOX = "DbMailAdmin";
        public const string DOCKAREA = "UltraToolbarsDockAreaUIElement";
        public const string TOOLBARUIELEMENT = "ToolbarUIElement";
        public const string TEXTUIELEMENT = "TextUIElement";

        /// <summary>
        /// Scheme that Common prepends to FTP addresses that lack it.
        /// </summary>
        public const string FTP = "ftp://";
        /// <summary>
        /// Composite format string: string.Format(TEMP_FILE, @"C:\Temp") gives
        /// "C:\Temp\dbmail.ini".
        /// </summary>
        public const string  TEMP_FILE = @"{0}\dbmail.ini";
        public const string EXLOG = ".log";

        /// <summary>
        /// Contains the environment token %Programfiles%, which stays literal text until passed
        /// through Environment.ExpandEnvironmentVariables.
        /// </summary>
        public const string PATH_ICONDEFAULT = @"%Programfiles%\elvira\Contoso\DbMailAdmin\DbMailAdmin.exe";
        /// <summary>
        /// Registry subkey path relative to a hive, ending in a backslash.
        /// </summary>
        public const string PATH_REGISTRY_ICON =@"Software\Classes\Applications\DbMailAdmin.exe\";
        #endregion Constant value
    }
}

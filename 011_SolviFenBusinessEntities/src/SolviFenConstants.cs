/*
 * Gathers the application's shared values in one static class. Its settable static properties act
 * as process-wide state. Its string constants name ini sections and keys, registry paths and Fax
 * property names, and header texts are fetched from MessageFactory on each read. The static
 * properties start at null, false or 0 and have no locking, so the last assignment wins and
 * readers see defaults until something sets them. Header properties such as TO_NAME pair with
 * *_KEY constants such as TO_NAME_KEY: one gives the column's display text, the other the Fax
 * property it shows.
 */
using System;
using ZALBEREN.Globalization;
using SolviFen.BusinessEntities.Enum;
using Microsoft.Win32;

namespace SolviFen.BusinessEntities
{
    public static class SolviFenConstants
    {
        /// <summary>
        /// An int, while COMMS_SERVERS_PORT_DEFAULT holds the text 31419, so these are two separate
        /// defaults.
        /// </summary>
        public const int DEFAULT_PORT = 31415;
        
        public const string DBWORK = "dbwork";
        public const string SERVER_FILES_TARGER_ID = "DbClient";
        public const string FAX_EXECUTE_FILENAME = "SolviFen.exe";
        public const string DEFAULT_PBG_NAME = "Phonebk.pbg";
        /// <summary>
        /// Ints 1 and 0 for places that take a number instead of a bool.
        /// </summary>
        public const int TRUE = 1;
        public const int FALSE = 0;
        public const string EMPTY = "";

        /// <summary>
        /// Each header property calls MessageFactory.GetString with a fixed resource name on every
        /// read. The text is whatever that lookup returns at that moment; nothing is stored here.
        /// </summary>
        public static string SUCCESSFULL_ENTITIES
        {
            get { return MessageFactory.GetString("Successful_Entities"); }
        }
        
        public static string FAILED_ENTITIES
        {
            get { return MessageFactory.GetString("Failed_Entities"); }
        }
        
        public static string WAITING_ENTITIES
        {
            get { return MessageFactory.GetString("Waiting_Entities"); }
        }
        public static string INCOMPLETE_ENTITIES
        {
            get { return MessageFactory.GetString("Incomplete_Entities"); }
        }
        
        public static string ACTIVE_ENTITIES
        {
            get { return MessageFactory.GetString("Active_Entities"); }
        }
        
        public static string CANCELLED_ENTITIES
        {
            get { return MessageFactory.GetString("Cancelled_Entities"); }
        }

        /// <summary>
        /// Both stay null until assigned, so code that joins paths onto them needs them set first.
        /// </summary>
        public static string HomeDir { get; set; }           //Home
        public static string WorkDir { get; set; }           //Work dir

        /// <summary>
        /// Bools here but strings in FaxSetting (ManualEnableFax, ManualEnableArchive); nothing in
        /// this class copies between them.
        /// </summary>
        public static bool GlobalManualEnableFax { get; set; }
        public static bool GlobalManualEnableArchive { get; set; }

        public static bool GlobalFaxImage { get; set; }
        public static bool GlobalArchiveImage { get; set; }

        public static bool AdministrationMode { get; set; }

        public static OperationMode OperationMode { get; set; }

        /// <summary>
        /// hServer, ServerVersionNo and DllVersionNo are plain ints, 0 until set; nothing here
        /// checks them against DBCS_VERSIONNO_EXPECTED.
        /// </summary>
        public static int hServer { get; set; }
        public static int ServerVersionNo { get; set; }
        public static int DllVersionNo { get; set; }

        public static bool EditNodeNumber { get; set; }

        public static string NodeIdentify { get; set; }

        /// <summary>
        /// Null until assigned. Unlike SolviFenRegistryPath, each of these holds one RegistryKey that
        /// every reader shares.
        /// </summary>
        public static RegistryKey DbArchiveRegistryPath { get; set; }

        public static RegistryKey DbClientRegistryPath { get; set; }

        /// <summary>
        /// Not cached: every read calls Registry.CurrentUser.CreateSubKey, which opens the subkey
        /// for writing, creates it if absent and returns a new RegistryKey. Each caller owns the
        /// key it gets and should dispose it; reading the property twice gives two handles.
        /// </summary>
        public static RegistryKey SolviFenRegistryPath
        {
            get { return Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\Northwind Soft\SolviFen"); }
        }

        public static string FaxSendTitle { get; set; }
        public static string FaxRequestId { get; set; }

        

        /// <summary>
        /// Null until assigned. The Server held here is one object shared by every caller, so
        /// changing its fields changes it for all.
        /// </summary>
        public static Server DefaultServer { get; set; }

        #region File Extensions

        /// <summary>
        /// Upper-case with the leading dot; a case-sensitive comparison against a lower-case
        /// extension such as .req will not match.
        /// </summary>
        public const string FILE_EXTENSION_RFX = ".RFX";
        public const string FILE_EXTENSION_REQ = ".REQ";

        #endregion

       
        
        public static string REQUEST_ID
        {
            get { return MessageFactory.GetString("Request_ID"); }
        }
        
        public static string TO_NAME
        {
            get { return MessageFactory.GetString("To_Name"); }
        }

        public static string FAX_SUBJECT
        {
            get { return MessageFactory.GetString("Subject"); }
        }

        public static string DATE_SENT
        {
            get { return MessageFactory.GetString("Date"); }
        }

        public static string FAX_STATUS
        {
            get { return MessageFactory.GetString("Status"); }
        }

        /// <summary>
        /// Uses NUM_PAGES_KEY as the resource name, so the resource looked up is the Fax property
        /// name Pages. FAX_PRIORITY, FAX_PRINTER and COMPANY_NAME do the same with their *_KEY
        /// constants, so changing any of those keys also changes the text looked up.
        /// </summary>
        public static string NUM_PAGES
        {
            get { return MessageFactory.GetString(NUM_PAGES_KEY); }
        }

        public static string FROM_NAME
        {
            get { return MessageFactory.GetString("From_Name"); }
        }

        public static string USER_NAME
        {
            get { return MessageFactory.GetString("User_Name"); }
        }

        public static string FAX_COVER_SHEET
        {
            get { return MessageFactory.GetString("Cover_Sheet"); }
        }

        public static string FAX_PRIORITY
        {
            get { return MessageFactory.GetString(FAX_PRIORITY_KEY); }
        }

        public static string FAX_GROUP
        {
            get { return MessageFactory.GetString("Fax_Group"); }
        }

        public static string FAX_PRINTER
        {
            get { return MessageFactory.GetString(FAX_PRINTER_KEY); }
        }

        public static string COMPANY_NAME
        {
            get { return MessageFactory.GetString(COMPANY_NAME_KEY); }
        }

        public static string TO_FAX_NO
        {
            get { return MessageFactory.GetString("Fax_Number"); }
        }

        public static string FAX_QUEUE
        {
            get { return MessageFactory.GetString("Fax_Queue"); }
        }

        public const string COVERT = "COVERT";
        public const string ADMIN = "ADMIN";

        //Text Constants

        public const string TRANSFER_QUEUE = "Transfer Queue";
        public const string ARCHIVE = "Archive";
        public const string FAX_REPROTING = "Reporting";
        public const string FAX_REPORT_FAILED = "ReportFail";
        public const string FAX_REPORT_OK = "ReportOK";

        /// <summary>
        /// These *_KEY values are matched as strings, so the compiler does not catch a Fax property
        /// renamed without its key here.
        /// </summary>
        public const string REQUEST_ID_KEY = "FaxId";
        public const string TO_NAME_KEY = "ToName";
        public const string FROM_NAME_KEY = "FromName";

        /// <summary>
        /// Points at Fax.Phone, not Fax.ContactNo; its header TO_FAX_NO reads the Fax_Number
        /// resource.
        /// </summary>
        public const string TO_FAX_NO_KEY = "Phone";

        public const string FAX_STATUS_KEY = "FaxStatus";
        public const string NUM_PAGES_KEY = "Pages";

        public const string USER_NAME_KEY = "UserName";
        public const string FAX_PRIORITY_KEY = "Priority";
        public const string FAX_SUBJECT_KEY = "FaxSubject";
        /// <summary>
        /// DisplayFaxTime is read-only and computed, so this column shows DateTime.MinValue for a
        /// fax whose time parts don't form a valid date.
        /// </summary>
        public const string DATE_SENT_KEY = "DisplayFaxTime";
        public const string COMPANY_NAME_KEY = "Company";
        public const string FAX_GROUP_KEY = "FaxGroup";
        public const string FAX_PRINTER_KEY = "Printer";
        public const string FAX_COVER_SHEET_KEY = "CoverFile";


        public const string SELECT_DOC_TYPE_PROMPT = "Select Document Type";

        //If it is a re-send operation

        public const string RESUBMITED_FAX = "Resubmitted Fax";


        //Constants

        public const string MODEM_DEFAULT = "default (G)";
        /// <summary>
        /// Three characters long. StringHelper.FindModemString and ExtractModemName compare the
        /// last three characters of a modem name with it in upper case. MODEM_DEFAULT ends in it,
        /// so ExtractModemName turns default (G) into default.
        /// </summary>
        public const string MODEM_IDENTITY = "(G)";

        public const string ALLOW_FAX_AND_ARCHIVE = "Fax and Archive";
        public const string ALLOW_FAX_ONLY = "Fax Only";
        public const string ALLOW_ARCHIVE_ONLY = "Archive Only";

        public const string QUEUE_REFRESH_OFF = "Off";
        public const string QUEUE_REFRESH_15S = "15 secs";
        public const string QUEUE_REFRESH_30S = "30 secs";
        public const string QUEUE_REFRESH_1M = "1 min";
        public const string QUEUE_REFRESH_10M = "10 mins";
        public const string QUEUE_REFRESH_30M = "30 mins";
        public const string QUEUE_REFRESH_1H = "1 hour";

        public const string QUALITY_NORMAL = "(normal)";
        public const string QUALITY_FINE = "(fine)";
        public const string PRIORITY_HIGH = "(high)";
        public const string PRIORITY_LOW = "(low)";

        public const string FAX_ADMIN = "FaxAdmin";

        public const string SETTINGS = "Settings";
        /// <summary>
        /// Joined at compile time with a single backslash, giving Settings\FaxAdmin.
        /// </summary>
        public const string SETTINGS_FAX_ADMIN = SETTINGS + @"\" + FAX_ADMIN;
        public const string SETTINGS_ADMIN_NUM_COLS = "NumCols";
        /// <summary>
        /// A string.Format pattern: string.Format(SETTINGS_COLUMN_FORMAT, 2) gives Column2. The
        /// Size, Name, Visible and Position keys below match ColumnProperty's members.
        /// </summary>
        public const string SETTINGS_COLUMN_FORMAT = "Column{0}";
        public const string SETTINGS_COLUMN_SIZE = "Size";
        public const string SETTINGS_COLUMN_NAME = "Name";
        public const string SETTINGS_COLUMN_VISIBLE = "Visible";
        public const string SETTINGS_COLUMN_POSITION = "Position";

        public const string FILEIDS = "FILEIDS";
        public const string FILEIDS_PRINTDRV = "PRINTDRV";
        public const string FILEIDS_CAN = "CAN";
        public const string FILEIDS_REQ = "REQ";
        public const string FILEIDS_MST = "MST";
        public const string FILEIDS_RSB = "RSB";

        public const string APPLICATION_STARTUP = "Application Startup";
        public const string APPLICATION_STARTUP_INVOKE = "Invoke";

        public const string DBCLIENT_MAIN = "Main";
        
        public const string DBCLIENT_MAIN_DBA_SERVER_IMCOMPATIBLE_FLAG = "DbAServer_Incompatible_Flag";

        /// <summary>
        /// Keys under the DbArchive section. Their values ServerName, ServerPort, UserName,
        /// Password, DocumentType and Lookup equal ArchiveSetting's property names.
        /// </summary>
        public const string DBARCHIVE = "DbArchive";
        public const string DBARCHIVE_SERVER_NAME = "ServerName";
        public const string DBARCHIVE_SERVER_PORT = "ServerPort";
        public const string DBARCHIVE_USERNAME = "UserName";
        public const string DBARCHIVE_PASSWORD = "Password";
        public const string DBARCHIVE_DOCUMENT_TYPE = "DocumentType";
        public const string DBARCHIVE_LOOKUP = "Lookup";

        //DbClient.Ini
        public const string INI_FILE = "dbclient.ini";
        public const string GROUP = "GROUP";
        public const string SPB = "SPB";

        public const string DEFAULT_SERVER = "Default Server";

        /// <summary>
        /// Name, Port, Handle and Connected differ from most of Server's property names
        /// (ServerName, ServerPort, ServerConnected), so they can't all be matched to Server by
        /// name.
        /// </summary>
        public const string DEFAULT_SERVER_NAME = "Name";
        public const string DEFAULT_SERVER_PORT = "Port";
        public const string DEFAULT_SERVER_HANDLE = "Handle";
        public const string DEFAULT_SERVER_CONNECTED = "Connected";

        public const string DEFAULT_SERVER_INCOMPATIBLE_FLAG = "Server_Incompatible_Flag";



        public const string MSG_VERSION = "1.1";

        public const string DBCS_ACCESS_ALL_FAXES = "Pp0123456789CxXfF+-EL";
        public const int DBCS_VERSIONNO_EXPECTED = 257;
        public const int DBCS_FAXPERMS_ADMIN = 1;

        /// <summary>
        /// Consecutive negative codes from -100 to -103; a new code needs a value outside this run
        /// to stay distinct.
        /// </summary>
        public const int DBCSERROR_FAX_DBSERVER = -100;
        public const int DBCSERROR_FAX_TRANSFER = -101;
        public const int DBCSERROR_FAX_RENAME = -102;
        public const int DBCSERROR_FAX_DELETE = -103;

        public const int NUM_ATTEMPTS = 5;



        //==================
        //[general]
        public const string GENERAL = "general";
        /// <summary>
        /// Keys inside the general section. GENERAL_MANUAL_ENABLE_FAX and
        /// GENERAL_MANUAL_ENABLE_ARCHIVE are the keys named in the field comments behind
        /// FaxSetting's ManualEnableFax and ManualEnableArchive.
        /// </summary>
        public const string GENERAL_USERNAME = "UserName";
        public const string GENERAL_HOME_DIR_ENTRY = "home_dir";
        public const string GENERAL_FAX_EXECUTABLE_PATH = "fax_executable_path";
        public const string GENERAL_NODE = "node";
        public const string GENERAL_PDRV_RAISE_ADMIN = "PDRV_Raise_Admin";
        public const string GENERAL_MANUAL_ENABLE_FAX = "ManualEnableFax";
        public const string GENERAL_MANUAL_ENABLE_ARCHIVE = "ManualEnableArchive";
        public const string GENERAL_BARCHIVEIMAGE = "bArchiveImage";
        public const string GENERAL_BFAXIMAGE = "bFaxImage";

        //[Phone]
        public const string PHONE = "PHONE";
        public const string PHONE_DEFAULT_PB = "DEFAULTPB";
        public const string PHONE_CURRENT_PB_FOLDER = "CurrentPBFolder";

        //[Client.ini] - Fax Queue
        public const string FAX_QUEUE_REFRESH_RATE = "Refresh Rate";
        public const string FAX_QUEUE_DISPLAY_FILTER = "Display Filter";

        //[faxopt]
        public const string FAX_OPT = "faxopt";
        /// <summary>
        /// Keys inside the faxopt section. fax_from, fax_phone, fax_priority, fax_mail, fax_copy,
        /// server_mail, default_modem and the last_faxed_* pair are the keys named in FaxSetting's
        /// field comments.
        /// </summary>
        public const string FAX_OPT_FAX_FROM = "fax_from";
        public const string FAX_OPT_FAX_PHONE = "fax_phone";
        public const string FAX_OPT_FAX_RESOULTION = "fax_resoultion";
        public const string FAX_OPT_FAX_PRIORITY = "fax_priority";
        public const string FAX_OPT_FAX_MAIL = "fax_mail";
        public const string FAX_OPT_FAX_COPY = "fax_copy";
        public const string FAX_OPT_SERVER_MAIL = "server_mail";
        public const string FAX_OPT_DEFAULT_COVER = "default_cover";
        public const string FAX_OPT_DEFAULT_MODEM = "default_modem";
        public const string FAX_OPT_LAST_FAXED_COVER = "last_faxed_cover";
        public const string FAX_OPT_LAST_FAXED_MODEM = "last_faxed_modem";

        //[program]
        public const string PROGRAM = "program";
        public const string PROGRAM_PHONE_BOOK_RESOLVE = "phone_book_resolve";
        public const string PROGRAM_PHONE_BOOK_QUERY = "phone_book_query";

        //[Editors]
        public const string EDITORS = "EDITORS";
        /// <summary>
        /// Keys inside the EDITORS section; EDITORS_IMAGE is the key named in the comment on
        /// FaxSetting's image editor field.
        /// </summary>
        public const string EDITORS_IMAGE = "IMAGE_EDITOR";
        public const string EDITORS_EDIT_OVERLAY = "EDIT_OVERLAY";

        //[comms]
        public const string COMMS = "comms";
        public const string COMMS_NUMSERVERS = "NumServers";
        /// <summary>
        /// Joined at compile time, giving comms\Server.
        /// </summary>
        public const string COMMS_SERVERS = COMMS + @"\" + "Server";
        public const string COMMS_SERVERS_NAME = "ServerName";
        public const string COMMS_SERVERS_PORT = "ServerPort";
        /// <summary>
        /// Stored as text, so a caller must parse it before putting it into the int
        /// Server.ServerPort.
        /// </summary>
        public const string COMMS_SERVERS_PORT_DEFAULT = "31419";
    }
}

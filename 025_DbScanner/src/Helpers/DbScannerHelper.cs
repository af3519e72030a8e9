/*
 * Holds the scanner's process-wide settings and session state as static members, and wires
 * startup, login and archive connection together. CheckInitializeParameters feeds the command line
 * through GetParameter into the Parameters dictionary, reads it back with ParseParameter, fills
 * the main form and runs it. Registry-backed settings are loaded into the static fields and
 * written back by the Save methods, with a one-time migration from a legacy key. Authentication
 * through m_dblilogon sets m_username and m_currEnvironment and clears the cached user XML and
 * admin level, which GetUserXML and GetUserAdminLevel refill on demand. ConnectDbArchiveServer
 * logs on with the SID from that same login object, so a successful authentication has to come
 * first.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.IO;
using System.Xml;
using System.Text.RegularExpressions;
using System.Collections.Specialized;
using System.Runtime.InteropServices;

using DbScanner.BusinessEntities;

using ZALBEREN.Infrastructure.Common.MessageBoxEx;

using DbLoginLib;
using SyriRia;
using DBQuery.Common;
using DBQuery.BusinessEntity;
using DBQuery.BusinessLogic;

using SkinSoft.VisualStyler;

using DbCapCommon;

namespace DbScanner.Helpers
{
    public static partial class DbScannerHelper
    {
        #region Definition

        public const string FirstTimeInvoked = "FirstTimeInvoked";
        public const string ApplicationName = "DbScanner";
        /// <summary>
        /// Legacy per-user key; LoadCurUserRegistrySettings reads it only while the Release2 value
        /// under the current settings key is 0 and a non-empty BatchScanningFolder is found here.
        /// </summary>
        public const string OLD_HKEY_CURRENT_USER = @"HKEY_CURRENT_USER\Software\VB and VBA Program Settings\DbArchive\Main";
        public const string HKEY_CURRENT_USER = @"HKEY_CURRENT_USER\Software\Version One\DbScanner";
        public const string HKEY_LOCAL_MACHINE = @"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbArchive\Main";

        public const string EncryptionLevel = "EncryptionLevel";
        public const string EncryptionWarning = "EncryptionWarning";
        public const string PasswordMin = "0";
        public const string ForceAdjustDocs = "ForceAdjustDocs";
        public const string MakePageDocHeader = "MakePageDocHeader";
        
        /// <summary>
        /// Passed as the fallback for BatchDeletedFolder on both the legacy and the current load
        /// path.
        /// </summary>
        public const string DefaultBatchDeletedFolder = @"d:\dbarchive\deleted";
        private const string DB_CS_ARCHIVE_DLL = "DbCSArchive.dll";
        
        // Field/Column Names
        public const string BATCH_TABLE_NAME = "Batch";
        public const string DOCUMENT_TABLE_NAME = "Document";
        public const string PAGE_TABLE_NAME = "Page";
        public const string PROFILE_TABLE_NAME = "Profile";
        public const string DESTINATION_TABLE_NAME = "Destination";

        public const string PROFILE_ID_F = "ProfileId";
        public const string DESTINATION_ID_F = "DestinationId";
        public const string BATCH_ID_F = "BatchId";
        public const string DOCUMENT_ID_F = "DocumentId";
        public const string PAGE_ID_F = "PageId";
        public const string NAME_F = "Name";
        public const string STATUS_F = "Status";
        public const string SCAN_DATE_TIME_F = "ScanDateTime";
        public const string NUM_OF_DOC_F = "NumOfDoc";
        public const string NUM_OF_PAGE_F = "NumOfPage";
        public const string DESTINATIONS_F = "Destinations";
        public const string REFER_OBJECT_F = "ReferObject";

        /// <summary>
        /// Page side codes; the combined code is the two single codes joined by a slash.
        /// </summary>
        public const string FRONT_PAGE_TYPE = "F";
        public const string BACK_PAGE_TYPE = "B";
        public const string FRONT_AND_BACK_PAGE_TYPE = "F/B";

        public const string NEW_BATCH = "NEW BATCH";
        public const string NEW_DOC = "NEW DOC";
        public const string PREFIX_DOC = "Doc";

        /// <summary>
        /// Both day counts stay 0 until LoadCurUserRegistrySettings assigns them from the registry.
        /// </summary>
        public static int DaysRemoveDeletedBatch = 0;
        public static int DaysRemoveExportedBatch = 0;
        public static int DbCapturePort;
        /// <summary>
        /// Loaded on both registry paths and written back by SaveCurUserRegistrySettings.
        /// </summary>
        public static int LastNumOfDocEntered = 0;
        public static int MakeThumbnailSizes = 0;
        public static bool MoveDeletedImages;
        public static int ShowTagData = 0;
        public static int ShowThumbnails = 0;
        public static int ShowFrontAndBackSide = 0;
        /// <summary>
        /// Kept in the registry as an integer: nonzero loads as true, and it is saved as 1 or 0.
        /// </summary>
        public static bool ValidationStation = false;

        /// <summary>
        /// Set by both authentication overloads; used as the key prefix for the per-user scan
        /// profile values on save and passed to DbCSGetUserXML.
        /// </summary>
        public static string m_username;
        /// <summary>
        /// Taken from the login object after a granted session and inserted as one step of the
        /// XPath in GetUserAdminLevel.
        /// </summary>
        public static string m_currEnvironment;

        /// <summary>
        /// Replaced by a new Session on every GrantDbArchiveSession call, then filled with document
        /// types by GetServerDocumentTypes.
        /// </summary>
        public static DBQuery.BusinessEntity.Session _session;
        /// <summary>
        /// Assigned only when the SID logon reports a valid status.
        /// </summary>
        public static Server Server;
        public static int _serverVersionNo;
        /// <summary>
        /// Holds the return of GrantDbArchiveSession, which is 0 whenever the connect or the logon
        /// status fails.
        /// </summary>
        public static int _hServer;    // connection identifier
        public static string _serverName;
        public static int _serverPort;
        public static string _username;

        private static string m_runningEvn;       // pilot or development or live environment
        public static ProfilesLog m_profilesLog;
        /// <summary>
        /// Null until GetParameter runs; ParseParameter reads it without a null check, so
        /// GetParameter has to be called first.
        /// </summary>
        private static StringDictionary Parameters;         // parameters through the command line
        /// <summary>
        /// Receives the raw connection handle right after the connect, so it can hold a nonzero
        /// handle even when the logon status later fails and _hServer is set to 0.
        /// </summary>
        public static int m_handleServer;
        public static string m_ActiveScanSource = null;

        #endregion

        #region (-) Declaration of the RC5 API
        /// <summary>
        /// Private pass-through wrappers: each call goes unchanged to RC5.Rc5Api and its integer
        /// result is returned as is.
        /// </summary>
        private static int RC5Create(string passPhrase, int bufLen) { return RC5.Rc5Api.RC5Create(passPhrase, bufLen); }
        private static int RC5Destroy(int rc5) { return RC5.Rc5Api.RC5Destroy(rc5); }
        private static int RC5CreateTestPattern(int rc5, string fileName) { return RC5.Rc5Api.RC5CreateTestPattern(rc5, fileName); }
        private static int RC5VerifyTestPattern(int rc5, string fileName) { return RC5.Rc5Api.RC5VerifyTestPattern(rc5, fileName); }
        private static int RC5EncryptFile(int rc5, string inpFile, string outFile) { return RC5.Rc5Api.RC5EncryptFile(rc5, inpFile, outFile); }
        private static int RC5DecryptFile(int rc5, string inpFile, string outFile) { return RC5.Rc5Api.RC5DecryptFile(rc5, inpFile, outFile); }
        #endregion

        #region (-) Declaration of the DbCSArchive.dll API
        /// <summary>
        /// Pass-through wrappers to DbCSArchive.ArchiveClient; the StringBuilder arguments are
        /// handed on for the call to write text into.
        /// </summary>
        private static int _TestFieldValidEx(int rfs, int n, string fieldValue, int useDisplayNames, StringBuilder buf) { return DbCSArchive.ArchiveClient.TestFieldValidEx(rfs, n, fieldValue, useDisplayNames, buf); }
        public static int GetCachedDocumentTypeN(int n) { return DbCSArchive.ArchiveClient.GetCachedDocumentTypeN(n); }
        public static int DbCSGetDocumentTypeName(int typeHandle, StringBuilder buffer, int bufferLen) { return DbCSArchive.ArchiveClient.DbCSGetDocumentTypeName(typeHandle, buffer, bufferLen); }
        public static int DbCSLookup(int connection, string resultFileName, string tagBuffer, int cmd) { return DbCSArchive.ArchiveClient.DbCSLookup(connection, resultFileName, tagBuffer, cmd); }
        public static int DbCSHasServerDefFile(int connection, string tableName) { return DbCSArchive.ArchiveClient.DbCSHasServerDefFile(connection, tableName); }
        #endregion

        #region (-) Properties
        public static int iNextBatchNumber
        {
            // Post-increment: every read hands out the current number and advances it, so reading
            // it twice from 5 gives 5 then 6 and leaves 7; the setter assigns without advancing.
            get { return mNextBatchNumber++; }
            set { mNextBatchNumber = value; }
        }
        #endregion
        private static DbScanner.BusinessEntities.DocumentSets _globalDocumentSetList;
        private static DbScanner.BusinessEntities.DocumentSets _localDocumentSetList;

        #region (-) Registry.Get/Save.Settings
        /// <summary>
        /// Reads six values whose names are the login name plus an underscore, so login user1 reads
        /// user1_ScanProfile1, user1_ScanSource1 and so on from the current settings key.
        /// </summary>
        public static void LoadCurUserSourceProfileSettings(string loginName)
        {
            ScanProfile1 = RegEdit.GetSetting(DbScannerSetting, loginName + "_ScanProfile1", "");
            ScanSource1 = RegEdit.GetSetting(DbScannerSetting, loginName + "_ScanSource1", "");
            ScanProfile2 = RegEdit.GetSetting(DbScannerSetting, loginName + "_ScanProfile2", "");
            ScanSource2 = RegEdit.GetSetting(DbScannerSetting, loginName + "_ScanSource2", "");
            DefaultScanProfile = RegEdit.GetSetting(DbScannerSetting, loginName + "_DefaultScanProfile", "");
            DefaultScanSource = RegEdit.GetSetting(DbScannerSetting, loginName + "_DefaultScanSource", "");

            // Fallback per slot: only when both the profile and the source of a slot are empty are
            // the shared unprefixed values read; if either one is set the pair stays as read, and
            // the default profile and source get no fallback.
            if (ScanProfile1 == "" && ScanSource1 == "")
            {
                ScanProfile1 = RegEdit.GetSetting(DbScannerSetting, "ScanProfile1", "");
                ScanSource1 = RegEdit.GetSetting(DbScannerSetting, "ScanSource1", "");
            }
            if (ScanProfile2 == "" && ScanSource2 == "")
            {
                ScanProfile2 = RegEdit.GetSetting(DbScannerSetting, "ScanProfile2", "");
                ScanSource2 = RegEdit.GetSetting(DbScannerSetting, "ScanSource2", "");
            }
        }

        /// <summary>
        /// Picks one of two sources: the legacy key when migration has not happened yet and it
        /// holds data, otherwise the current key; the two paths assign different sets of fields.
        /// </summary>
        public static void LoadCurUserRegistrySettings()
        {
            // SaveCurUserRegistrySettings writes Release2 as 1, so a 0 here means settings have
            // not been saved under the current key yet.
            if (RegEdit.GetSetting(DbScannerSetting, "Release2", 0) == 0)
            {
                // first step to migrate old DbArchive Reg to new 
                BatchScanningFolder = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "BatchScanningFolder", "");
                // An empty legacy BatchScanningFolder is taken as no legacy data, and loading
                // falls through to the current key.
                if (BatchScanningFolder != "")
                {
                    BatchDeletedFolder = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "BatchDeletedFolder", DefaultBatchDeletedFolder);
                    BatchExportToDbArchiveFolder = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "BatchExportToDbArchiveFolder", "");
                    BatchExportToDbCaptureFolder = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "BatchExportToDbCaptureFolder", "");
                    BatchExportedToDbArchiveFolder = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "BatchExportedToDbArchiveFolder", "");
                    BatchExportedToDbCaptureFolder = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "BatchExportedToDbCaptureFolder", "");
                    BatchPrefix = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "BatchPrefix", "ODC");
                    BatchScanningFolder = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "BatchScanningFolder", "");
                    DaysRemoveDeletedBatch = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "DaysRemoveDeletedBatch", 0);
                    DaysRemoveExportedBatch = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "DaysRemoveExportedBatch", 0);
                    ShowScanProfileOnStartup = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "ShowScanProfileOnStartup", "false");
                    DbArchivePort = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "DbArchivePort", 31417);
                    DbArchiveServer = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "DbArchiveServer", "");
                    DbCapturePort = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "DbCapturePort", 0);
                    DbCaptureServer = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "DbCaptureServer", "");
                    DefaultFileImportFolder = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "DefaultFileImportFolder", "");
                    DefaultScanSource = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "DefaultScanSource", "");
                    EnableRC5Encryption = false;   // set default first, save it at the end of the application
                    LastNumOfDocEntered = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "LastNumOfDocEntered", 0);
                    MakeGroupBy = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "GroupBy", 0);
                    MakeThumbnailSizes = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "ThumbnailSizes", 0);
                    // Boolean.Parse accepts only True or False in any letter case and throws
                    // FormatException on anything else; the save side writes bool.ToString, which
                    // always satisfies it.
                    MoveDeletedImages = Boolean.Parse(RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "MoveDeletedImages", "true"));
                    NextBatchNumber = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "NextBatchNumber", 0);
                    ShowTagData = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "ShowTagData", 1);
                    // The value name ShowThumnails is spelled the same in load and save; changing
                    // only one side would lose the stored value.
                    ShowThumbnails = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "ShowThumnails", 1);
                    ShowFrontAndBackSide = RegEdit.GetSetting(OLD_HKEY_CURRENT_USER, "ShowFrontAndBackSide", 0);
                    // Migrated values are held only in memory until SaveCurUserRegistrySettings
                    // writes them to the current key along with Release2. This path leaves
                    // ValidationStation, ProductVersion, DefaultScanProfile and both profile and
                    // source slots at their prior values.
                    return;
                }
            }

            // default, DeletedBatchFolder, keep the same even new installed
            BatchDeletedFolder = RegEdit.GetSetting(DbScannerSetting, "BatchDeletedFolder", DefaultBatchDeletedFolder);

            BatchExportToDbArchiveFolder = RegEdit.GetSetting(DbScannerSetting, "BatchExportToDbArchiveFolder", "");
            BatchExportToDbCaptureFolder = RegEdit.GetSetting(DbScannerSetting, "BatchExportToDbCaptureFolder", "");
            BatchExportedToDbArchiveFolder = RegEdit.GetSetting(DbScannerSetting, "BatchExportedToDbArchiveFolder", "");
            BatchExportedToDbCaptureFolder = RegEdit.GetSetting(DbScannerSetting, "BatchExportedToDbCaptureFolder", "");
            BatchPrefix = RegEdit.GetSetting(DbScannerSetting, "BatchPrefix", "ODC");
            BatchScanningFolder = RegEdit.GetSetting(DbScannerSetting, "BatchScanningFolder", "");
            DaysRemoveDeletedBatch = RegEdit.GetSetting(DbScannerSetting, "DaysRemoveDeletedBatch", 0);
            DaysRemoveExportedBatch = RegEdit.GetSetting(DbScannerSetting, "DaysRemoveExportedBatch", 0);
            ShowScanProfileOnStartup = RegEdit.GetSetting(DbScannerSetting, "ShowScanProfileOnStartup", "false");
            DbArchivePort = RegEdit.GetSetting(DbScannerSetting, "DbArchivePort", 31417);
            DbArchiveServer = RegEdit.GetSetting(DbScannerSetting, "DbArchiveServer", "");
            DbCapturePort = RegEdit.GetSetting(DbScannerSetting, "DbCapturePort", 0);
            DbCaptureServer = RegEdit.GetSetting(DbScannerSetting, "DbCaptureServer", "");
            DefaultFileImportFolder = RegEdit.GetSetting(DbScannerSetting, "DefaultFileImportFolder", "");
            DefaultScanProfile = RegEdit.GetSetting(DbScannerSetting, "DefaultScanProfile", "");
            DefaultScanSource = RegEdit.GetSetting(DbScannerSetting, "DefaultScanSource", "");
            EnableRC5Encryption = false;   // set default first, save it at the end of the application
            LastNumOfDocEntered = RegEdit.GetSetting(DbScannerSetting, "LastNumOfDocEntered", 0);
            MakeGroupBy = RegEdit.GetSetting(DbScannerSetting, "GroupBy", 0);
            MakeThumbnailSizes = RegEdit.GetSetting(DbScannerSetting, "ThumbnailSizes", 0);
            MoveDeletedImages = Boolean.Parse(RegEdit.GetSetting(DbScannerSetting, "MoveDeletedImages", "true"));
            NextBatchNumber = RegEdit.GetSetting(DbScannerSetting, "NextBatchNumber", 0);
            ShowTagData = RegEdit.GetSetting(DbScannerSetting, "ShowTagData", 1);
            ShowThumbnails = RegEdit.GetSetting(DbScannerSetting, "ShowThumnails", 1);
            ShowFrontAndBackSide = RegEdit.GetSetting(DbScannerSetting, "ShowFrontAndBackSide", 0);
            // Any nonzero stored value turns the flag on.
            ValidationStation = (RegEdit.GetSetting(DbScannerSetting, "ValidationStation", 0) == 0) ? false : true;

            // Read back here; the save side always overwrites it with the running
            // Application.ProductVersion.
            ProductVersion = RegEdit.GetSetting(DbScannerSetting, "ProductVersion", "");
            // These shared slot values overwrite whatever was loaded before, so
            // LoadCurUserSourceProfileSettings must run after this method for per-user values to
            // take effect.
            ScanProfile1 = RegEdit.GetSetting(DbScannerSetting, "ScanProfile1", "");
            ScanSource1 = RegEdit.GetSetting(DbScannerSetting, "ScanSource1", "");
            ScanProfile2 = RegEdit.GetSetting(DbScannerSetting, "ScanProfile2", "");
            ScanSource2 = RegEdit.GetSetting(DbScannerSetting, "ScanSource2", "");
            DefaultScanProfile = RegEdit.GetSetting(DbScannerSetting, "DefaultScanProfile", "");
            DefaultScanSource = RegEdit.GetSetting(DbScannerSetting, "DefaultScanSource", "");
        }

        /// <summary>
        /// Mirror of LoadCurUserSourceProfileSettings; a null login name concatenates as empty,
        /// giving names such as _ScanProfile1.
        /// </summary>
        public static void SaveCurUserSourceProfileSettings(string loginName)
        {
            RegEdit.SaveSetting(DbScannerSetting, loginName + "_ScanProfile1", ScanProfile1);
            RegEdit.SaveSetting(DbScannerSetting, loginName + "_ScanSource1", ScanSource1);
            RegEdit.SaveSetting(DbScannerSetting, loginName + "_ScanProfile2", ScanProfile2);
            RegEdit.SaveSetting(DbScannerSetting, loginName + "_ScanSource2", ScanSource2);
            RegEdit.SaveSetting(DbScannerSetting, loginName + "_DefaultScanProfile", DefaultScanProfile);
            RegEdit.SaveSetting(DbScannerSetting, loginName + "_DefaultScanSource", DefaultScanSource);
        }
        /// <summary>
        /// Writes every setting to the current key: booleans as their ToString text,
        /// ValidationStation as 1 or 0, plus the Release2 marker and product version, then the
        /// per-user slot copy.
        /// </summary>
        public static void SaveCurUserRegistrySettings()
        {
            RegEdit.SaveSetting(DbScannerSetting, "BatchDeletedFolder", BatchDeletedFolder);
            RegEdit.SaveSetting(DbScannerSetting, "BatchExportToDbArchiveFolder", BatchExportToDbArchiveFolder);
            RegEdit.SaveSetting(DbScannerSetting, "BatchExportToDbCaptureFolder", BatchExportToDbCaptureFolder);
            RegEdit.SaveSetting(DbScannerSetting, "BatchExportedToDbArchiveFolder", BatchExportedToDbArchiveFolder);
            RegEdit.SaveSetting(DbScannerSetting, "BatchExportedToDbCaptureFolder", BatchExportedToDbCaptureFolder);
            RegEdit.SaveSetting(DbScannerSetting, "BatchPrefix", BatchPrefix);
            RegEdit.SaveSetting(DbScannerSetting, "BatchScanningFolder", BatchScanningFolder);
            RegEdit.SaveSetting(DbScannerSetting, "DaysRemoveDeletedBatch", DaysRemoveDeletedBatch);
            RegEdit.SaveSetting(DbScannerSetting, "DaysRemoveExportedBatch", DaysRemoveExportedBatch);
            RegEdit.SaveSetting(DbScannerSetting, "ShowScanProfileOnStartup", ShowScanProfileOnStartup);
            RegEdit.SaveSetting(DbScannerSetting, "DbArchivePort", DbArchivePort);
            RegEdit.SaveSetting(DbScannerSetting, "DbArchiveServer", DbArchiveServer);
            RegEdit.SaveSetting(DbScannerSetting, "DbCapturePort", DbCapturePort);
            RegEdit.SaveSetting(DbScannerSetting, "DbCaptureServer", DbCaptureServer);
            RegEdit.SaveSetting(DbScannerSetting, "DefaultFileImportFolder", DefaultFileImportFolder);
            RegEdit.SaveSetting(DbScannerSetting, "DefaultScanProfile", DefaultScanProfile);
            RegEdit.SaveSetting(DbScannerSetting, "DefaultScanSource", DefaultScanSource);
            RegEdit.SaveSetting(DbScannerSetting, "ScanProfile1", ScanProfile1);
            RegEdit.SaveSetting(DbScannerSetting, "ScanSource1", ScanSource1);
            RegEdit.SaveSetting(DbScannerSetting, "ScanProfile2", ScanProfile2);
            RegEdit.SaveSetting(DbScannerSetting, "ScanSource2", ScanSource2);
            RegEdit.SaveSetting(DbScannerSetting, "EnableRC5Encryption", EnableRC5Encryption.ToString());
            RegEdit.SaveSetting(DbScannerSetting, "LastNumOfDocEntered", LastNumOfDocEntered);
            RegEdit.SaveSetting(DbScannerSetting, "GroupBy", MakeGroupBy);
            RegEdit.SaveSetting(DbScannerSetting, "ThumbnailSizes", MakeThumbnailSizes);
            RegEdit.SaveSetting(DbScannerSetting, "MoveDeletedImages", MoveDeletedImages.ToString());
            RegEdit.SaveSetting(DbScannerSetting, "NextBatchNumber", NextBatchNumber);
            RegEdit.SaveSetting(DbScannerSetting, "ShowTagData", ShowTagData);
            RegEdit.SaveSetting(DbScannerSetting, "ShowThumnails", ShowThumbnails);
            RegEdit.SaveSetting(DbScannerSetting, "ShowFrontAndBackSide", ShowFrontAndBackSide);
            RegEdit.SaveSetting(DbScannerSetting, "ValidationStation", ValidationStation ? 1 : 0);
            // Marks migration as done, so later loads no longer look at the legacy key.
            RegEdit.SaveSetting(DbScannerSetting, "Release2", 1);
            RegEdit.SaveSetting(DbScannerSetting, "ProductVersion", Application.ProductVersion);

            // The slot and default values end up stored twice, once shared and once under the
            // m_username prefix.
            SaveCurUserSourceProfileSettings(m_username);
        }
        #endregion

        /// <summary>
        /// Replaces each character from Path.GetInvalidFileNameChars with an underscore; on Windows
        /// "a/b:c" becomes "a_b_c". Path separators are in that set, so the result is a single
        /// name, and a null input throws.
        /// </summary>
        public static string GetSafeFileName(string s)
        {
            string safeFileName = s;

            char[] invalidChars = Path.GetInvalidFileNameChars();
            foreach (char c in invalidChars)
            {
                safeFileName = safeFileName.Replace(c, '_');
            }
            return safeFileName;
        }

        public static bool IsIPAddressValid(string address)
        {
            System.Net.IPAddress ip;

            // Only strings containing a dot are parsed: "server01" or "::1" return true unchecked,
            // while "myhost.local" fails the parse and returns false; a null address throws.
            return (address.Contains(".")) ? System.Net.IPAddress.TryParse(address, out ip) : true;
        }

        public static bool IsValidationStation()
        {
            return ValidationStation;
        }

        public static void CloseDbCaptureSession()
        {
            // Any message from closing the remote session is discarded.
            string msg = "";
            if (m_remoteClient != null)
            {
                // The remote session is closed before the WCF channel it may use.
                ClientIf.TryCloseSession(m_remoteClient, ref msg);
            }
            CloseWCFConnection(m_wcfconnection);
            // Clearing the field makes a repeated call skip the WCF close, since
            // CloseWCFConnection ignores null.
            m_wcfconnection = null;
        }
        private static void CloseWCFConnection(wcfClientService objwcfconnection)
        {
            if (objwcfconnection != null)
            {
                objwcfconnection.Close();
            }
        }

        /// <summary>
        /// Builds the main form and fills its login fields from the command line, or with no
        /// arguments only server and port from the machine-wide login key. Application.Run then
        /// blocks until the form closes.
        /// </summary>
        public static void CheckInitializeParameters(string[] args)
        {
            frmMain formMain = new frmMain();
            if (args.Length > 0)
            {
                // Must come before ParseParameter, which reads the Parameters dictionary this call
                // builds.
                GetParameter(args);

                string server, port, username, password, profileName, batchDir;

                ParseParameter(out server, out port, out username, out password, out profileName, out batchDir);

                formMain.userlogin = username;
                formMain.servername = server;
                formMain.serverport = port;
                formMain.userpassword = password;
                formMain.initProfile = profileName;
            }
            else
            {
                formMain.servername = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerName", "localhost");
                formMain.serverport = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerPort", "32000");
            }
            
            Application.Run(formMain);
        }
        /// <summary>
        /// Maps -s to server and -o to port, both falling back to the machine-wide login key; -u,
        /// -p, -d and -b stay empty when absent.
        /// </summary>
        public static void ParseParameter(out string server, out string port, out string username, out string password, out string profileName, out string batchDir)
        {
            server = "";
            port = "";
            username = "";
            password = "";
            profileName = "";
            batchDir = "";

            // GetParameter stores a leading dash only for the space-separated form, so "-s host"
            // is found here while "-s=host" is stored under "s" and is not; StringDictionary keys
            // are case-insensitive.
            if (Parameters.ContainsKey("-s"))
            {
                server = Parameters["-s"];
            }
            else
            {
                server = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerName", "localhost");
            }
            if (Parameters.ContainsKey("-o"))
            {
                port = Parameters["-o"];
            }
            else
            {
                port = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerPort", "32000");
            }
            if (Parameters.ContainsKey("-u"))
            {
                username = Parameters["-u"];
            }
            if (Parameters.ContainsKey("-p"))
            {
                password = Parameters["-p"];
            }
            if (Parameters.ContainsKey("-d"))
            {
                profileName = Parameters["-d"];
            }
            if (Parameters.ContainsKey("-b"))
            {
                batchDir = Parameters["-b"];
            }
        }
        public static void GetParameter(string[] args)
        {
            // Each call starts a new dictionary, so values from an earlier call are discarded.
            Parameters = new StringDictionary();
            // Splits on one or two leading dashes or on an equals sign, at most three parts:
            // "host" gives 1 part, "-s" gives "" and "s", and "-s=host" gives "", "s" and "host".
            Regex Spliter = new Regex(@"^-{1,2}|=", RegexOptions.IgnoreCase | RegexOptions.Compiled);
            // Strips one optional quote at each end, so "'abc'" and "\"abc" both become abc.
            Regex Remover = new Regex(@"^['""]?(.*?)['""]?$", RegexOptions.IgnoreCase | RegexOptions.Compiled);
            string Parameter = null;
            string[] Parts;
            int position = 1;

            // Valid parameters forms:
            // {-,--}param{ ,=}((",')value(",'))
            // Examples: 
            // -param1 value1 --param2 --param3="Test-:-work" 
            //   -param4=happy -param5 '--=nice=--'
            foreach (string Each in args)
            {
                // Look for new parameters (- or --) and a
                // possible enclosed value (=)                 
                Parts = Spliter.Split(Each, 3);

                // The part count picks the case: 1 is a bare value, 2 is a parameter name alone, 3
                // is a name with an attached value.
                switch (Parts.Length)
                {
                    // Found a value (for the last parameter 
                    // found (space separator))
                    case 1:
                        // A bare value after a pending parameter is stored under the dash-prefixed
                        // name; if that key already exists the value is dropped, so the first
                        // occurrence wins, and the pending name is cleared either way.
                        if (Parameter != null)
                        {
                            // This checks the dash-prefixed key while the flag cases use the bare
                            // name, so "-x a" and a lone "-x" end up as two separate entries.
                            if (!Parameters.ContainsKey("-" + Parameter))
                            {
                                Parts[0] =
                                    Remover.Replace(Parts[0], "$1");

                                Parameters.Add("-" + Parameter, Parts[0]);
                            }
                            Parameter = null;
                        }
                        else
                        {
                            // no parameter waiting for a value: keep it as a positional argument
                            Parameters.Add(string.Format("${0}", position++), Parts[0]);
                        }
                        break;

                    // Found just a parameter
                    case 2:
                        // The last parameter is still waiting. With no value,
                        // set it to true.                     
                        if (Parameter != null)
                        {
                            // A pending name that got no value becomes the flag "true" under its
                            // bare name, unless already present.
                            if (!Parameters.ContainsKey(Parameter))
                                Parameters.Add(Parameter, "true");
                        }
                        Parameter = Parts[1];
                        break;

                    // Parameter with enclosed value
                    case 3:
                        // The last parameter is still waiting.
                        // With no value, set it to true.                         
                        if (Parameter != null)
                        {
                            if (!Parameters.ContainsKey(Parameter))
                                Parameters.Add(Parameter, "true");
                        }
                        // The new name becomes pending only briefly: with an attached value it is
                        // stored at once and cleared below.
                        Parameter = Parts[1];
                        // Remove possible enclosing characters (",')
                        if (!Parameters.ContainsKey(Parameter))
                        {
                            Parts[2] = Remover.Replace(Parts[2], "$1");
                            Parameters.Add(Parameter, Parts[2]);
                        }
                        // Done with this parameter. 
                        Parameter = null;
                        break;
                }
            }
            // In case a parameter is still waiting
            if (Parameter != null)
            {
                // A parameter at the very end of the arguments is still pending and becomes a true
                // flag.
                if (!Parameters.ContainsKey(Parameter))
                    Parameters.Add(Parameter, "true");
            }
        }

        public static bool UseDbLogin()
        {
            // Always true, so any caller branching on it takes the login path.
            return true;
        }
        /// <summary>
        /// Connects to the server and port from the machine-wide login key, then asks for a session
        /// with empty user name and password; a failure at either step shows an error box and
        /// returns false.
        /// </summary>
        public static bool DbLIAuthenticationProcess()
        {
            bool result = false;
            string msg = "";
            string server = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerName", "localhost");

            string port = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerPort", "32000");

            // The numeric flag arguments are passed to the login library as they stand.
            result = m_dblilogon.Connect(server, port, 0x00000201 | 0x20000000, 0x40000000, ref msg);
            if (!result)
            {
                MessageBoxEx.ShowErrorMessage("DbLogin Authenticate", msg);
                return false;
            }

            if (!m_dblilogon.GrantSession("", "", null, true, ref msg))
            {
                // A refused session with an empty message returns false without any box.
                if (msg != "")
                {
                    MessageBoxEx.ShowErrorMessage(msg, "DbLogin Authenticate");
                }
                return false;
            }
            // A new identity is in force, so the cached admin level and user XML are reset here
            // and refetched on the next request.
            m_username = m_dblilogon.GetUserName();
            m_userAdminLevel = 0;
            userXML = "";
            m_currEnvironment = m_dblilogon.GetCurEvn();

            return true;
        }
        /// <summary>
        /// Resets the same two caches as a successful login, without logging on again, so the next
        /// GetUserAdminLevel and GetUserXML calls query afresh.
        /// </summary>
        public static void ClearUserCacheStuff()
        {
            m_userAdminLevel = 0;
            userXML = "";
        }
        /// <summary>
        /// Overload taking explicit credentials and endpoint instead of the registry; its connect
        /// flags differ from the parameterless overload, and success resets the same caches.
        /// </summary>
        public static bool DbLIAuthenticationProcess(string server, string port, string username, string password)
        {
            bool result = false;
            string msg = "";

            result = m_dblilogon.Connect(server, port, 0x00000201 | 0x20000000, 0x40000000 | 0x00000200 | 1, ref msg);
            if (!result)
            {
                MessageBoxEx.ShowErrorMessage(msg, "DbLogin Authenticate");
                return false;
            }

            if (!m_dblilogon.GrantSession(username, password, null, true, ref msg))
            {
                if (msg != "")
                {
                    MessageBoxEx.ShowErrorMessage(msg, "DbLogin Authenticate");
                }
                return false;
            }
            m_username = m_dblilogon.GetUserName();
            m_userAdminLevel = 0;
            userXML = "";
            m_currEnvironment = m_dblilogon.GetCurEvn();

            return true;
        }

        /// <summary>
        /// Returns the cached XML when it is non-empty; otherwise queries the login library and
        /// caches the text only on success, so a failed or empty fetch is retried on every call.
        /// </summary>
        public static string GetUserXML()
        {
            StringBuilder userlist = new StringBuilder(32000);
            // Starts at the 32000-character capacity; the call updates it by ref with the length
            // it needs.
            int buflen = userlist.Capacity;

            if (userXML != "")
            {
                return userXML;
            }

            try
            {
                int result = -1;

                result = SyriRia.DbLoginIf.DbCSGetUserXML(m_username, userlist, ref buflen);
                // One retry with a buffer of the reported length; a second failure falls through
                // to the empty result.
                if (result == 13)  // STATUS_INSUFFICIENT_BUFFER
                {
                    userlist = new StringBuilder(buflen);
                    result = SyriRia.DbLoginIf.DbCSGetUserXML(m_username, userlist, ref buflen);
                }

                if (result == 0)  // STATUS_SUCCESS
                {
                    userXML = userlist.ToString();
                }
                else
                {
                    userXML = "";
                }

                return userXML;
            }
            catch
            {
                // Any exception from the native call also yields an empty string, which keeps the
                // cache unset.
                userXML = "";
                return userXML;
            }
        }
        /// <summary>
        /// A level of 0 counts as not loaded, so users whose level is 0 or missing cause the XML to
        /// be parsed again on every call.
        /// </summary>
        public static int GetUserAdminLevel()
        {
            if (m_userAdminLevel != 0)
            {
                return m_userAdminLevel;
            }

            try
            {
                XmlDocument doc = new XmlDocument();
                string strXml = GetUserXML();

                XmlNode childNode;
                // Empty XML makes LoadXml throw, a missing USER root makes the next
                // SelectSingleNode throw on null, and a non-numeric level makes int.Parse throw;
                // the catch swallows each, and the method returns the current cached value, 0
                // unless set before.
                doc.LoadXml(strXml);
                XmlNode rootNode = doc.SelectSingleNode("USER");
                // With environment LIVE this selects
                // USERDATA//LIVE//DbScanner//DbScannerAdminLevel, where // allows any number of
                // levels between the named nodes.
                string WhereString = "USERDATA//" + m_currEnvironment + "//DbScanner//DbScannerAdminLevel";
                childNode = rootNode.SelectSingleNode(WhereString);
                if (childNode != null)
                {
                    string returnNodeValue = childNode.InnerText;
                    m_userAdminLevel = int.Parse(returnNodeValue);
                }
            }
            catch { }
            return m_userAdminLevel;
        }

        #region (-) Browse.Folder
        static public string SourceFolder
        {
            get
            {
                // Mono has no common program files folder (""): the full path then lies under the
                // working folder, and a rooted path keeps its backslashes working there.
                string source = Path.GetFullPath(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles),
                                            @"Version One Shared\ScanSources"));

                // Recomputed on each read, with no check that the folder exists.
                return source;
            }
        }

        static public string SilentModeExportDir
        {
            get
            {
                // Built by plain string concatenation with a backslash, not Path.Combine, and the
                // folder is not created here.
                string volTemp;
                volTemp = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
                volTemp += "\\ExportTemp";
                return volTemp;
            }
        }

        static public string SourceTarget
        {
            get
            {
                // The roaming application data folder itself, read on each access.
                return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
            }
        }
        #endregion

        public static string ActiveScanSource
        {
            get { return m_ActiveScanSource; }
            set { m_ActiveScanSource = value; }
        }
        public static Boolean ColourPermitted
        {
            // Constant true, so colour is never refused through this property.
            get { return true; }
        }

        // connect to DbArchive server
        public static bool ConnectDbArchiveServer()
        {
            // A fresh Server is filled by GetServerDetails; failure there or a zero handle from
            // the session grant leaves isConnectDbArchive false.
            Server server = new Server();

            if (!GetServerDetails(ref server))
            {
                isConnectDbArchive = false;
                return false;
            }

            // The grant returns 0 both when the connect fails and when the logon status is
            // rejected.
            _hServer = GrantDbArchiveSession(server);
            if (_hServer == 0)
            {
                isConnectDbArchive = false;
                return false;
            }

            isConnectDbArchive = true;
            return true;
        }
        /// <summary>
        /// Order matters: a new session object, the connect, the SID logon with the login object's
        /// SID, then the document types; the SID comes from m_dblilogon, so authentication must
        /// already have succeeded.
        /// </summary>
        private static int GrantDbArchiveSession(Server server)
        {
            int connection = 0;
            string username = string.Empty;
            int token = 0;

            _session = new DBQuery.BusinessEntity.Session();

            connection = _serverBC.DbCSConnect(server);
            // Recorded before the zero check, so a failed connect also leaves m_handleServer at 0.
            m_handleServer = connection;
            if (connection == 0)
            {
                return 0;
            }

            int status = 0; // STATUS_FIRST_LOGON_USER == 1;
            string sid = m_dblilogon.GetSID();

            // The status is returned through the ref argument and decides below whether the logon
            // counts.
            token = DBCSArchiveLib.DbCSSIDLogon(connection, sid, ref status);

            // The version and token are stored even when the status check below then rejects the
            // logon.
            _serverVersionNo = ServerVersionIdentify(connection);
            _session.Username = username;   // take any value, doesn't matter
            _session.Token = token;

            // Only on a valid status are the user name, connected flag and an empty DocumentTypes
            // set and the server kept; the document types must exist before GetServerDocumentTypes
            // fills them.
            if (ValidLoginStatus(status))
            {
                server.UserName = m_dblilogon.GetUserName();
                server.Connected = 1;
                _session.DocumentTypes = new DocumentTypes();
                Server = server;

                GetServerDocumentTypes(connection);
            }
            else
            {
                return 0;
            }

            return connection;
        }


        public static int ServerVersionIdentify(int server)
        {
            // Pass-through to the server component; the integer is stored as _serverVersionNo.
            return _serverBC.DbCSServerVersion(server);
        }
        public static void GetServerDocumentTypes(int server)
        {
            DBQuery.BusinessEntity.Session temp = _session;

            // Build receives the session by ref and its resulting reference is written back, so if
            // Build replaces the object _session points at the new one.
            _sessionBC.Build(server, ref temp);

            _session = temp;
        }
    }
}

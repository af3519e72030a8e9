/*
 * Entry point for a document deposit tool that runs either as a Windows Forms application or as a
 * command-line depositor with no UI. Main normalizes and logs the arguments with any -p value
 * masked, initializes localization resources, and optionally loads a tag file whose name is
 * written into the -d document type switch. It then picks a mode from the -i switch. The silent
 * path signs in through a DbLogin session when the settings registry enables it, connects to the
 * archive server using switches or saved registry values, and deposits a BLOB file either directly
 * or through a deposit set built for a selected document type. Settings that succeed are saved
 * back under the per-user key, and a negative exit code marks the step that failed.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DbArchiveLib;
using DbLoginLib;
using ZALBEREN.Globalization;
using SyriRia;

namespace DbDeposit
{
    static class Program
    {
        /// <summary>
        /// Per-user settings. The server, port, SID and document type are read from here when
        /// switches are absent and written back after a successful connection or document type
        /// selection. RegEdit takes the full path including the hive prefix.
        /// </summary>
        private const string SettingsRegKey = "HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings";
        /// <summary>
        /// Machine-wide location of the DbLogin server address, read only by
        /// DbLIAuthenticationProcess.
        /// </summary>
        private const string DbLoginRegKey = "HKEY_LOCAL_MACHINE\\Software\\ElviRa\\DbLogin";

        [STAThread]
        static void Main(string[] args)
        {
            // Arguments are normalized before any switch is read, so every later GetSwitch call
            // sees the revised array.
            Command.ReviseArgs(ref args);
            string TagFile = Command.GetSwitch(args, "-t", true);
            string sIKSwitch = Command.GetSwitch(args, "-i", true);
            // In this file, level 4 is used for progress messages and level 2 for errors. The
            // number before the level distinguishes individual messages.
            LogDbDeposit.Write("DbDeposit version:" + System.Windows.Forms.Application.ProductVersion, 1000, 4);

            // The masked copy is used only for logging. The original args, still holding the
            // password, go on to SilentMode.
            string argstr = Command.ToString(MaskSecrets(args));
            if (argstr != null)
                LogDbDeposit.Write("Command line args:" + argstr, 1001, 4);
            else
                LogDbDeposit.Write("No additional command line args" + argstr, 1001, 4);



            // Environment and resource setup runs before either mode starts, so the form and the
            // silent path both find localized resources ready.
            Globals.PrinterDriverEnvConfigure();

            UIFactory.SetLocalization();
            UIFactory.Instance.InitializeResource();

            MessageFactory.Instance.InitializeResource();


            string TagFileName = "";
            TagContainer Tags = new TagContainer();
            if (TagFile != null)
            {
                // A tag file that fails to load is only logged. Execution continues, and
                // TagFileName, filled through ref, identifies the file in the message.
                if (Tags.Read(TagFile, ref TagFileName) == false)
                    LogDbDeposit.Write("Error load tags, " + TagFileName, 1002, 2);
                // A non-empty tag container name replaces any existing -d switch or is appended as
                // one. For example, a name "Invoice" yields the argument "-dInvoice", which
                // SilentMode later reads as the document type.
                if (Tags.Name != null && Tags.Name != "")
                {
                    EditArgs(ref args, "-d", Tags.Name);
                }
            }             

            // Mode selection. With no arguments, no -i, or -i1, the form opens. With -i0, the
            // deposit runs silently and its result becomes the process exit code. Any other -i
            // value, such as -i2, runs silently and opens the form when the result is negative.
            if (args == null || args.Length == 0 || sIKSwitch == null || sIKSwitch == "1")
            {
                WinAppMode(args);
            }
            else if(sIKSwitch == "0")
            {
                Environment.ExitCode = SilentMode(ref args);
            }
            else
            {
                // The exit code is set even when the form is opened afterwards, so a failed silent
                // attempt stays visible to the calling process.
                int Result = Environment.ExitCode = SilentMode(ref args);
                if (Result < 0)
                    WinAppMode(args);
            }
        }

        static string[] MaskSecrets(string[] args)
        {
            if (args == null)
                return null;
            // The array is cloned so masking never alters the arguments used for the deposit.
            string[] masked = (string[])args.Clone();
            for (int i = 0; i < masked.Length; i++)
            {
                // Any argument longer than two characters that starts with -p is masked. For
                // example, "-psecret" becomes "-p****", while a bare "-p" is logged unchanged.
                if (masked[i] != null && masked[i].Length > 2 && masked[i].StartsWith("-p", StringComparison.Ordinal))
                    masked[i] = "-p****";
            }
            return masked;
        }

        static void WinAppMode(string[] args)
        {
            // Visual styles and text rendering must be configured before the first form is
            // created, which is why these calls come first.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Microsoft.Win32.RegistryKey key;
            // CreateSubKey opens the key or creates it, so repeated launches overwrite the same
            // TaskbarGroupIcon value.
            key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(
                "Software\\Classes\\Applications\\DbDeposit.exe\\");
            key.SetValue("TaskbarGroupIcon", "%Programfiles%\\Elvira\\DbDeposit Client\\DbDeposit.exe");
            IxtaBex.ApplyStyling("DbDeposit.Properties.skin", true);
            // Blocks until the main form closes. The arguments are passed on so the form can use
            // the same switches.
            Application.Run(new Form1(args));
        }

        /// <summary>
        /// Deposits without any UI and returns 0 on success or a negative code on failure: -1
        /// sign-in, -2 to -4 server settings, -5 connection, -9 deposit, -10 no BLOB file, -11 document list,
        /// -100 lookup. -6 to -8 are returned only in batch mode.
        /// </summary>
        static int SilentMode(ref string[] args)
        {
            // The session is ended on the success and deposit-failure returns below. Its SID stays
            // empty when DbLogin is disabled.
            Session dblogin = new Session();
            string dblogin_sid = string.Empty;

            DbArchiveLib.DbDeposit d = new DbArchiveLib.DbDeposit();

            DbArchiveLib.DocumentType doctype = null;
            var servername = Command.GetSwitch(args, "-s", true);
            var serverport = Command.GetSwitch(args, "-o", true);

            var username = Command.GetSwitch(args, "-u", true);
            var password = Command.GetSwitch(args, "-p", true);
            // Unlike the other switches, -sidmode is read with false as the third argument, and
            // its value is not used later in this method.
            string dbloginstr = Command.GetSwitch(args, "-sidmode", false);
            var tagsfilename = Command.GetSwitch(args, "-t", true);

            var doc_type_name = Command.GetSwitch(args, "-d", true);

            var blobfile = Command.GetSwitch(args, "-b", true);

            string silent = Command.GetSwitch(args, "-i", true);
            bool batchmode = false;

            String trace_source = Command.GetSwitch(args, "-g", true);
            if (trace_source == null)
                trace_source = d.SourceDetails("Command line, silent mode.");

            // A missing or non-numeric -x value leaves erasefilesby at 0, so no files are erased.
            string erasefilesswitch = Command.GetSwitch(args, "-x", true);
            int erasefilesby = 0;
            if(!(int.TryParse(erasefilesswitch, out erasefilesby)))
            {
                erasefilesby = 0;
            }

            // Batch mode is set by -i1 or -i2. It changes the failure handling below: batch runs
            // return an error code where non-batch runs fall back to a direct deposit.
            if (silent == "1" || silent == "2")
                batchmode = true;

            // When -b is absent, the BLOB file is taken from an FE: switch instead.
            if (blobfile == null)
                blobfile = Command.GetSwitch(args, "FE:", true);

            // Authentication happens before the server settings are checked, so a sign-in failure
            // returns -1 even when the server name is also missing.
            if (UseDbLogin())
            {
                if (!DbLIAuthenticationProcess(username, password, dblogin, ref dblogin_sid))
                {
                    LogDbDeposit.Write("Unable to authenticate user " + username, 1, 2);
                    return -1;
                }
            }

            // A missing switch falls back to the saved registry value. Only an empty saved value
            // is an error.
            if (servername == null)
            {
                servername = DbArchiveLib.RegEdit.GetSetting(SettingsRegKey, "servername", "");
                if (servername == "")
                {
                    LogDbDeposit.Write("Missing server name", 2, 2);
                    return -2;
                }
            }
            if (serverport == null)
            {
                serverport = DbArchiveLib.RegEdit.GetSetting(SettingsRegKey, "serverport", "");
                if (serverport == "")
                {
                    LogDbDeposit.Write("Missing server port", 3, 2);
                    return -3;
                }
            }
            // The port must parse as an integer, whether it came from -o or from the registry. For
            // example, "80a" returns -4.
            int serverportint = 0;
            if (!(int.TryParse(serverport, out serverportint)))
            {
                LogDbDeposit.Write("Illegal port specification", 4, 2);
                return -4;
            }

            int serverreply = 0;

            int con = d.RemoteConnect(servername, serverportint);
            int dblogsid = DbCSArchiveLib.DbCSSIDLogon(con, dblogin_sid, ref serverreply);
            // Failure is judged after the SID logon call. Either a zero connection handle or a
            // non-zero server reply returns -5, and the library's own error message is logged in
            // preference to the generic one.
            if (con == 0 || serverreply != 0)
            {
                if (d.LastErrorMessage != "")
                {
                    LogDbDeposit.Write(d.LastErrorMessage, 16, 2);
                }
                else
                {
                    LogDbDeposit.Write("Unable to connect to server " + servername + " port " + serverportint.ToString(), 5, 2);
                    
                }

                return -5;
            }
            Console.WriteLine(d.Connection);
            // Server and port are persisted only after a successful connection, so a bad switch
            // never overwrites a working saved value.
            DbArchiveLib.RegEdit.SaveSetting(SettingsRegKey, "servername", servername);
            DbArchiveLib.RegEdit.SaveSetting(SettingsRegKey, "serverport", serverportint.ToString());

            d.SID = dblogsid;
            DbArchiveLib.RegEdit.SaveSetting(SettingsRegKey, "SID", d.SID.ToString());

            // The -d value, possibly injected from the tag file by Main, serves as the document
            // type name.
            string TagName = doc_type_name;

            if (blobfile == null)
            {
                LogDbDeposit.Write("Missing BLOB file", 10, 2);
                DbArchiveIF.DbCSFELogMessage(d.Connection, trace_source, "Missing BLOB file");
                return -10;
            }

            string BLOBTypeSwitch = Command.GetSwitch(args, "-y", true);

            // The BLOB type defaults to 2. A -y value is first looked up as a type name, where 0
            // means not recognized, and then parsed as a number. For example, an unrecognized
            // "-yabc" keeps 2, while "-y7" gives 7 if 7 is not itself a recognized name.
            int BLOBType = 2;
            if (BLOBTypeSwitch != null)
            {
                int MBC = DbArchiveIF.GetBLOBTypeFromString(BLOBTypeSwitch);
                if (MBC == 0)
                {
                    if (int.TryParse(BLOBTypeSwitch, out MBC))
                    {
                        BLOBType = MBC;
                    }
                }
                else
                    BLOBType = MBC;
            }

            bool DefFileUsedWithDocType = true;
            // -v0 turns off the query and definition file step. When it is combined with non-batch
            // mode, the method deposits directly and never looks up the document type.
            string NoQueryUse = Command.GetSwitch(args, "-v", true);
            if (NoQueryUse == "0")
                DefFileUsedWithDocType = false;
            
            int PostDepositOperations = 0;

            // A direct deposit uses only the BLOB file, the tag file name and the BLOB type, with
            // no document type.
            if(batchmode == false && DefFileUsedWithDocType == false)
            {
                string ErrorMessage = null;

                if (!d.DepositDirect(blobfile, tagsfilename, BLOBType, trace_source, erasefilesby, true, ref ErrorMessage))
                {
                    LogDbDeposit.Write("Direct deposit. " + ErrorMessage, 15, 2);
                    DbArchiveIF.DbCSFELogMessage(d.Connection, trace_source, "Direct deposit. " + ErrorMessage);
                    if (UseDbLogin())
                    {
                        dblogin.EndSession();
                    }
                    return -9;
                }

                LogDbDeposit.Write("Deposit process has completed", 15, 4);

                if (UseDbLogin())
                {
                    dblogin.EndSession();
                }
       
                return 0;
            }

            // The three checks below do not stop early. Each failure overwrites
            // PostDepositOperations, so the last failing step's code (-6, -7 or -8) is the one
            // reported.
            if (TagName == null)
            {
                LogDbDeposit.Write("Missing tag file, unable to attain document type in order to perform additional operations.", 30, 2);
                PostDepositOperations = -6;
            }

            int rv = d.RemoteGetDocumentTypes();
            if (rv == 0)
            {
                LogDbDeposit.Write("Failed to retrieve DbArchive document types", 7, 2);
                PostDepositOperations = -7;
            }

            doctype = d.SelectDocumentType(TagName);
            if (doctype == null)
            {
                LogDbDeposit.Write("Unable to select DbArchive document type " + TagName, 8, 2);
                PostDepositOperations = -8;
            }

            // If any check failed, a non-batch run still deposits directly without a document
            // type. A batch run returns the failure code without depositing.
            if (PostDepositOperations < 0)
            {
                if (batchmode == false)
                {
                    string ErrorMessage = null;

                    if (!d.DepositDirect(blobfile, tagsfilename, BLOBType, trace_source, erasefilesby, true, ref ErrorMessage))
                    {
                        LogDbDeposit.Write("Direct deposit. " + ErrorMessage, 15, 2);
                        DbArchiveIF.DbCSFELogMessage(d.Connection, trace_source, "Direct deposit. " + ErrorMessage);
                        if (UseDbLogin())
                        {
                            dblogin.EndSession();
                        }
                        return -9;
                    }

                    LogDbDeposit.Write("Deposit process has completed", 15, 4);

                    if (UseDbLogin())
                    {
                        dblogin.EndSession();
                    }

                    return 0;
                }
                else
                {
                    return PostDepositOperations;
                }
            }

            // The document type is remembered only after it has been selected successfully.
            DbArchiveLib.RegEdit.SaveSetting(SettingsRegKey, "DocTypeName", TagName);

            // This replaces the value derived from -v with one decided by Globals for this
            // document type and the arguments.
            DefFileUsedWithDocType = Globals.DefFileUsedWithDocType(args, d, TagName);

            DocumentDeposit docsvr = null;

            List<string> Files = new List<string>();
            Files.Add(blobfile);

            // The deposit set holds a single file, the BLOB file, together with the tag file and
            // the selected document type.
            docsvr =  d.CreateDepositSet(tagsfilename, doctype, Files);

            docsvr.BLOBType = BLOBType;

            // For BLOB types 255 and 257, the BLOB file is loaded as a document list. A negative
            // result returns -11.
            if (BLOBType == 255 || BLOBType == 257)
            {
                string ErrorMessage = null;
                if (docsvr.SetDocumentList(blobfile, ref ErrorMessage) < 0)
                {
                    LogDbDeposit.Write("Load document list. " + ErrorMessage, 25, 2);
                    DbArchiveIF.DbCSFELogMessage(d.Connection, trace_source, "Load document list. " + ErrorMessage);
                    return -11;
                }
            }

            bool retstat;

            // The lookup is considered successful only when it returns true and Status is 1. On
            // failure, a batch run returns -100, while a non-batch run logs the error and
            // continues to validation and deposit.
            if (DefFileUsedWithDocType == true)
            {
                retstat = docsvr.ExexcuteQueryTransaction();
                if (retstat == false || docsvr.Status != 1)
                {
                    if (retstat == false)
                    {
                        DbArchiveIF.DbCSFELogMessage(d.Connection, trace_source, docsvr.LastErrorMessage);
                        LogDbDeposit.Write(docsvr.LastErrorMessage, 11, 2);
                    }
                    else
                    {
                        string ErrTag = "Lookup process reported an error.";
                        if (docsvr.StatusMessage != "")
                        {
                            ErrTag += "\nReason:" + docsvr.StatusMessage;
                        }
                        LogDbDeposit.Write(ErrTag, 12, 2);
                        DbArchiveIF.DbCSFELogMessage(d.Connection, trace_source, ErrTag);

                    }
                    if (batchmode == true)
                    {
                        return -100;
                    }
                }

                // A validation failure (false, or Status 0) is only logged. Execution falls
                // through to the deposit either way.
                retstat = docsvr.ValidateData();
                if (retstat == false || docsvr.Status == 0)
                {
                    if (retstat == false)
                    {
                        LogDbDeposit.Write(docsvr.LastErrorMessage, 13, 2);
                        DbArchiveIF.DbCSFELogMessage(d.Connection, trace_source, docsvr.LastErrorMessage);
                    }
                    else
                    {
                        string ErrTag = "Data failed validation.";
                        if (docsvr.StatusMessage != "")
                        {
                            ErrTag += "\nReason:" + docsvr.StatusMessage;
                        }
                        LogDbDeposit.Write(ErrTag, 14, 2);
                        DbArchiveIF.DbCSFELogMessage(d.Connection, trace_source, ErrTag);
                    }
                }
            }


            // Any non-zero deposit result returns -9 after ending the session. The failure is not
            // logged here.
            if (docsvr.Deposit(trace_source, true) != 0)
            {
                if (UseDbLogin())
                {
                    dblogin.EndSession();
                }
                return -9;
            }

            // Originals are erased only after a successful deposit, and only for a positive -x value.
            if (erasefilesby > 0)
                docsvr.DeleteFiles(erasefilesby);

            LogDbDeposit.Write("Deposit process has completed", 15, 4);

            if (UseDbLogin())
            {
                dblogin.EndSession();
            }
            return 0;
        }

        /// <summary>
        /// Replaces the first argument that starts with strswitch and is longer than it, or appends
        /// one when none exists. For example, {"-tf.xml"} with "-d" and "X" becomes {"-tf.xml",
        /// "-dX"}. A bare "-d" is not matched, so a second entry is appended.
        /// </summary>
        static void EditArgs(ref string[] args, string strswitch, string value)
        {
            int i = 0;
            int j = -1;
            foreach (string s in args)
            {
                if (strswitch.Length < s.Length && s.Substring(0, strswitch.Length) == strswitch)
                {
                    j = i;
                    break;
                }
                i++;
            }
            if (j < 0)
            {
                j = args.Length;
                // Array.Resize creates a new array and assigns it through ref, which is why the
                // caller's variable must be passed by reference.
                Array.Resize<string>(ref args, args.Length + 1);
            }
            args[j] = strswitch+value;
            return;
        }


        /// <summary>
        /// Connects the given session to the DbLogin server and grants a session for the user. On
        /// success, the session SID is written to dbLoginSID and the session is left open for the
        /// caller to end. On failure, the error is logged and dbLoginSID is left unchanged.
        /// </summary>
        private static bool DbLIAuthenticationProcess(string username, string password, Session m_dblilogon, ref string dbLoginSID)
        {
            bool result;
            
            //  Get the DbLogin serer IP address and port number from the registry.
            string serverName = SyriRia.RegEdit.GetSetting(DbLoginRegKey, "ServerName", "localhost");
            // Without registry values, the server defaults to localhost on port 32000.
            string serverPort = SyriRia.RegEdit.GetSetting(DbLoginRegKey, "ServerPort", "32000");

            //  Establish a session with the DbLogin server.
            string ErrorMessage = "";

            result = m_dblilogon.Connect(serverName, serverPort, 0x604, 0x302, ref ErrorMessage);
            if (!result)
            {
                LogDbDeposit.Write(ErrorMessage, 8, 2);
                return false;
            }

            //  Authenticate the user.
            if (!m_dblilogon.GrantSession(username, password, null, false, ref ErrorMessage))
            {
                LogDbDeposit.Write(ErrorMessage, 8, 2);
                return false;
            }

            // The SID is read only after the grant succeeds. SilentMode passes it to the archive
            // server's SID logon.
            dbLoginSID = m_dblilogon.GetSID();
            return true;
        }

        /// <summary>
        /// Reads the registry on every call. A missing value counts as "1", so DbLogin is enabled
        /// unless the setting holds some other value.
        /// </summary>
        private static bool UseDbLogin()
        {
            string strDbLogin = SyriRia.RegEdit.GetSetting(SettingsRegKey, "DbLogin", "1");

            bool result = false;
            if (strDbLogin == "1") { result = true; }
            return result;
        }

    }
}

/*
 * Starts the program and connects it to the fax server. Main checks the license, loads fax and
 * archive availability into SolviFenConstants, turns the command line into an operation mode,
 * checks the fax DLL version, then opens the admin, send or options window. ServerConnect checks
 * the server version, may show a compatibility warning or a user login loop, and stores the handle
 * and admin rights. DbLIAuthenticationProcess opens a DbLogin session and then runs ConnectServer;
 * closing the send loop or the admin window ends that session. State is static and shared, so
 * SetEnvironmentFromCMDLine must run before the Load methods read the mode.
 */
using System;
using System.Windows.Forms;
using SolviFen.BusinessEntities;
using SolviFen.BusinessEntities.Enum;
using SolviFen.BusinessLogic;
using ZALBEREN.Globalization;
using Microsoft.Win32;
using Infragistics.Win.AppStyling;
using System.Configuration;
using SkinSoft.VisualStyler;
using DbLoginLib;
using SyriRia;

namespace SolviFen.Presentation.Helpers
{
    public static class SolviFenViewHelper
    {
        //DbLogin DLL Object
       public static DbLoginLib.Session m_dblilogon = new DbLoginLib.Session();

        #region Private Variables

        /// <summary>
        /// Read once, when the class is first used. A missing setting gives 0, and text that is not
        /// a number throws at that point. ServerConnect and ServerDisconnect compare it with
        /// UserPassword.CheckEnable to decide whether a server user logon and logoff are needed.
        /// </summary>
        private static int _userPassword = Convert.ToInt32(System.Configuration.ConfigurationManager.AppSettings["UserPassword"]);
        private static ServerBC _serverBC = new ServerBC();
        private static FaxSettingBC _faxSettingBC = new FaxSettingBC();

        /// <summary>
        /// Store the FaxRequestFileSource
        /// </summary>
        private static string _faxRequestFileSource;
        /// <summary>
        /// LoadFaxAdmin runs its message loop on this single instance, while LoadFaxSend builds a
        /// separate admin view of its own.
        /// </summary>
        public static FaxAdminView mainView = new FaxAdminView();

        #endregion

        #region DbLogin Function
        // Check Is to Invoke DbLogin Authentication
        public static bool UseDbLogin()
        {
            //Check whether DbLogin Authetication is turned on
            string dbLoginSetting = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\Version One\\SolviFen\\Settings",
                                                       "DbLogin", "1");
            // Only the exact text "1" turns DbLogin on; any other value, such as "true" or "0",
            // leaves it off.
            bool returnVal = false;
            if (dbLoginSetting == "1")
            {
                returnVal = true;
            }
            return returnVal;
        }
        #endregion

        #region Authentication process

        //authenticate with DbLogin
        public static string strerrmsg = "";

        public static bool DbLIAuthenticationProcess()
        {
            bool status = false;
            string server = RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\Software\\Version One\\DbLogin", 
                                              "ServerName", "localhost");
            string port = RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\Software\\Version One\\DbLogin",
                                              "ServerPort", "32000");

            // strerrmsg is shared and passed by reference, so after a failure it holds the message
            // the session returned. That message is shown, and the method stops before any login
            // window appears.
            status = m_dblilogon.Connect(server, port, 1024, 512, ref strerrmsg);
            if (status != true)
            {
                MessageBoxEx.ShowErrorMessage(strerrmsg, "DbLogin Authenticate");
                return false;
            }
            
            //Authenticate and login displaying DbLogin Window
            status = m_dblilogon.GrantSession("", "", null, true, ref strerrmsg);
            // A failed grant with an empty message returns false without a dialog. Only a granted
            // session goes on to LoggedIn, which connects to the fax server.
            if (status != true)
            {
                if(strerrmsg != "") 
                    MessageBoxEx.ShowErrorMessage(strerrmsg, "DbLogin Authenticate");
                return false;
            }
            LoggedIn();
            return true;
        }

        #endregion

        public static bool Main(string[] args)
        {
            #region Evaluation Licensing

            // An invalid license and demonstration mode both stop start-up with the same warning
            // and a false result. This happens before any registry or server work.
            bool isLicenseValid = LicenseHelper.LicenseValidation();

            if (!isLicenseValid)
            {
                MessageBoxEx.ShowWarningMessage(
                    MessageFactory.GetString("License_ApplicationInvalid"));
                return false;
            }

            if (LicenseHelper.DemonstrationMode)
            {
                MessageBoxEx.ShowWarningMessage(
                    MessageFactory.GetString("License_ApplicationInvalid"));
                return false;
            }

            #endregion

            // CreateSubKey opens the per-user keys named in the application configuration and
            // creates them if absent. The open keys are kept in SolviFenConstants for later use.
            SolviFenConstants.DbClientRegistryPath = Registry.CurrentUser.CreateSubKey(ConfigurationManager.AppSettings["DbClientRegistryPath"]);
            SolviFenConstants.DbArchiveRegistryPath = Registry.CurrentUser.CreateSubKey(ConfigurationManager.AppSettings["DbArchiveRegistryPath"]);
            string manualEnableFax = _faxSettingBC.GetManualEnableFax();
            // Convert.ToBoolean turns a null string into false and throws FormatException for any
            // text other than true or false.
            SolviFenConstants.GlobalManualEnableFax = Convert.ToBoolean(manualEnableFax);
            string manualEnableArchive = _faxSettingBC.GetManualEnableArchive();
            SolviFenConstants.GlobalManualEnableArchive = Convert.ToBoolean(manualEnableArchive);

            // Fallback for when neither feature is both available and enabled: fax is forced on
            // and archive off. Example: fax image false, with archive image true but manually
            // disabled, ends with fax true and archive false. If archive were available and
            // enabled, nothing would change, and the archive-only branch below could apply.
            if (!SolviFenConstants.GlobalFaxImage || !SolviFenConstants.GlobalManualEnableFax)
            {// if Neither Archive or Fax is available. Enable Fax by default
                if (!SolviFenConstants.GlobalArchiveImage || !SolviFenConstants.GlobalManualEnableArchive)
                {
                    SolviFenConstants.GlobalFaxImage = true;
                    SolviFenConstants.GlobalManualEnableFax = true;

                    SolviFenConstants.GlobalArchiveImage = false;
                    SolviFenConstants.GlobalManualEnableArchive = false;
                }
            }

            _faxSettingBC.UpdateRegistryWithClientPathAndNode(Application.StartupPath);
            _faxSettingBC.SetClientDirectoryStructureGlobals(Application.StartupPath);
            Server server = _serverBC.GetDefaultServer();

            SetEnvironmentFromCMDLine(args);

            SolviFenConstants.DllVersionNo = DllVersionIdentify();

            // A negative DLL version ends start-up; DllVersionIdentify shows a message only for
            // -1. Any non-negative version other than the V6 format asks the user whether to
            // continue, and declining also ends start-up.
            if (SolviFenConstants.DllVersionNo < 0)
                return false;

            if (SolviFenConstants.DllVersionNo != (int)ImageFormatVersion.cdfvV6FormatAll1)
                if (DLLCompatibilityWarningAbort())
                    return false;

            // Admin mode opens only the options dialog when archive is on and fax is off;
            // otherwise it runs the fax admin window.
            if (SolviFenConstants.OperationMode == OperationMode.LaunchFaxAdmin)
            {
                if (SolviFenConstants.GlobalArchiveImage && !SolviFenConstants.GlobalFaxImage)
                {
                    LoadArchiveAdmin();
                }
                else
                {
                    LoadFaxAdmin();
                }
            }
            else if (SolviFenConstants.OperationMode == OperationMode.LaunchFaxSend)
            {
                // Send mode connects only when fax is available and enabled, and then opens the
                // send view only if the connection succeeds. Without fax it opens the send view
                // with no connection. Console mode instead refuses with a warning when fax is off.
                if (SolviFenConstants.GlobalFaxImage && SolviFenConstants.GlobalManualEnableFax)
                {
                    if (ServerConnect(server))
                        LoadFaxSend();
                }
                else
                {
                    LoadFaxSend();
                }
            }
            else if (SolviFenConstants.OperationMode == OperationMode.OperatorConsole)
            {
                if (SolviFenConstants.GlobalFaxImage && SolviFenConstants.GlobalManualEnableFax)
                {
                    if (ServerConnect(server))
                        LoadFaxSend();
                }
                else
                {
                    MessageBoxEx.ShowWarningMessage(
                        MessageFactory.GetString("FaxingNotEnable"),
                        MessageFactory.GetString("DbClient"));
                }
            }
            
            // True is returned even when the connection failed or no window opened. False is
            // returned only for the license, DLL or user aborts above.
            return true;
        }
        #region Command Line Function
        /// <summary>
        /// Arguments are joined in upper case, each after a space, so a prefix that is found always
        /// has an index above zero; the tests below therefore mean "present anywhere". Values are
        /// then taken by position from the original args, with the first three characters cut and
        /// case kept. Example: rq:C:\req.txt fe:12 ti:Invoice gives " RQ:C:\REQ.TXT FE:12
        /// TI:INVOICE", which yields request file C:\req.txt, request id 12, title Invoice and
        /// LaunchFaxSend.
        /// </summary>
        private static void SetEnvironmentFromCMDLine(string[] args)
        {
            // No arguments supplied; may be invoked by outside application
            if (args == null || (args != null && args.Length == 0))
            {
                // A null or empty array selects admin mode with the default title.
                InvokeFaxAdmin();
                return;
            }

            if (args.Length > 0)
            {
                string commandLine = string.Empty;
                int titleIndex = 0;
                int fileExtractIndex = 0;
                int requestTitleIndex = 0;

                foreach (string arg in args)
                {
                    commandLine = commandLine + " " + arg.ToUpper();
                }

                if (commandLine.Contains("RQ:"))
                {
                    fileExtractIndex = commandLine.IndexOf("FE:");
                    requestTitleIndex = commandLine.IndexOf("TI:");

                    // With FE: and TI: present, args[0] to args[2] are read as request file,
                    // request id and title, so each must exist and be at least three characters
                    // long. With RQ: alone, only args[0] is read and console mode is chosen.
                    if (fileExtractIndex > 0 && requestTitleIndex > 0)
                    {
                        _faxRequestFileSource = args[0].Substring(3);
                        SolviFenConstants.FaxRequestId = args[1].Substring(3);
                        SolviFenConstants.FaxSendTitle = args[2].Substring(3);

                        SolviFenConstants.OperationMode = OperationMode.LaunchFaxSend;
                    }
                    else
                    {
                        _faxRequestFileSource = args[0].Substring(3);
                        SolviFenConstants.OperationMode = OperationMode.OperatorConsole;
                    }
                }
                else if (commandLine.Contains("FE:"))
                {
                    titleIndex = commandLine.IndexOf("TI:");
                    // FE: with TI: reads the id from args[0] and the title from args[1]. FE:
                    // without TI:, or no known prefix at all, falls back to admin mode.
                    if (titleIndex >= 0)
                    {
                        SolviFenConstants.FaxRequestId = args[0].Substring(3);
                        SolviFenConstants.FaxSendTitle = args[1].Substring(3);
                        SolviFenConstants.OperationMode = OperationMode.LaunchFaxSend;
                    }
                    else
                    {
                        InvokeFaxAdmin();
                        return;
                    }
                }
                else
                {
                    InvokeFaxAdmin();
                }
            }
        }

        private static void InvokeFaxAdmin()
        {
            // Admin mode clears the request id and uses the localized send title, overwriting any
            // values set earlier.
            SolviFenConstants.FaxSendTitle = MessageFactory.GetString("FaxSendView_Title");
            SolviFenConstants.FaxRequestId = "";
            SolviFenConstants.OperationMode = OperationMode.LaunchFaxAdmin;
        }

        #endregion

        #region Load Instanace of Module Main Form

        public static void LoadFaxSend()
        {
            // Service mode is used only for LaunchFaxSend; OperatorConsole and every other mode
            // get the console send mode.
            FaxSendView faxSendView = new FaxSendView();
            if (SolviFenConstants.OperationMode == OperationMode.LaunchFaxSend)
            {
                faxSendView.FaxSendMode = FaxSendMode.Service;
            }
            else
            {
                faxSendView.FaxSendMode = FaxSendMode.OperatorConsole;
            }
            // The request file is passed only when it exists. A missing file shows an error, but
            // the send view still opens without it. This field is set only by the RQ: command-line
            // branch.
            if (!string.IsNullOrEmpty(_faxRequestFileSource))
            {
                if (System.IO.File.Exists(_faxRequestFileSource))
                {
                    faxSendView.RequestFileInput = _faxRequestFileSource;
                }
                else
                {
                    MessageBoxEx.ShowErrorMessage(
                        string.Format(MessageFactory.GetString("FaxSendView_RequestFileNotFound"),
                                      _faxRequestFileSource));
                }
            }
			// The send view is shown first. The second admin window stays hidden until
			// SolviFenAppContext swaps it in. Application.Run blocks until the context ends, and
			// ThreadExit then ends the DbLogin session.
			SolviFenAppContext appContext = new SolviFenAppContext(new FaxAdminView(), faxSendView);
            appContext.ThreadExit += new EventHandler(appContext_ThreadExit);
            Application.Run(appContext);
        }

        #region Close Current Session

        private static void appContext_ThreadExit(object sender, EventArgs e)
        {
            // Ends the DbLogin session when the send view's message loop exits, whichever window
            // closed it.
            m_dblilogon.EndSession();
        }

        #endregion

        public static void LoadArchiveAdmin()
        {
            // The dialog is modal, so the method continues only after the user closes it. Archive
            // logoff runs only if the dialog left settings with document types, and no message
            // loop is started on this path.
            var form = new OptionsView();
            form.bFaxImage = SolviFenConstants.GlobalFaxImage;
            form.bArchiveImage = SolviFenConstants.GlobalArchiveImage;
            form.ShowDialog();

            if (form.ArchiveSetting != null && form.ArchiveSetting.DocumentTypes != null)
            {
                var _archiveSettingBC = new ArchiveSettingBC();
                _archiveSettingBC.Logoff(form.ArchiveSetting);
            }
        }

        public static void LoadFaxAdmin()
        {
            // Application.Run blocks until mainView closes, and the FormClosed handler then ends
            // the DbLogin session.
            mainView.Shown += mainView_Shown;
            mainView.FormClosed += mainView_FormClosed;
            Application.Run(mainView);
        }

        static void mainView_Shown(object sender, EventArgs e)
        {
        }

        //Called after user changes has been persisted. Use DBLogin code
        //here if needed
        public static void LoggedIn()
        {
            ConnectServer();
        }

        private static void mainView_FormClosed(object sender, FormClosedEventArgs e)
        {
            //DbLogin Logoff User. The User needs to Login to access the application again
            m_dblilogon.EndSession(); 
        }

        private static void ConnectServer()
        {
            // Reloads the stored default server on each call. A ServerConnected value of 0 opens
            // the configuration dialog modally. Its OnServerDataUpdated handler replaces
            // DefaultServer, so the ServerConnect below uses the data entered there, or the stored
            // server if the event never fires.
            SolviFenConstants.DefaultServer = _serverBC.GetDefaultServer();

            //if ServerConnected flag = 0, configuration is not specified.
            if (SolviFenConstants.DefaultServer.ServerConnected == 0)
            {
                ConfigurationView configView = new ConfigurationView(
                    SolviFenConstants.DefaultServer.ServerName,
                    SolviFenConstants.DefaultServer.ServerPort.ToString(),
                    EventMode.System);
                
                configView.OnServerDataUpdated += new ServerDataUpdated(configView_OnServerDataUpdated);
                configView.ShowDialog();
                configView.Activate();
            }

            if (ServerConnect(SolviFenConstants.DefaultServer))
            {
                // Only after a successful connect is the server written back to the registry and
                // the queue filter refreshed. On failure, ServerConnect has already shown its own
                // message.
                _serverBC.UpdateRegistyWithServerConnect(SolviFenConstants.DefaultServer);
                _faxSettingBC.UpdateQueueFilter();

                    int firstInvoke = _faxSettingBC.GetFirstTimeInvoke();
                    // A first-time value of 0 is updated, the default fax settings are written,
                    // and then the options dialog opens with node-number editing turned on.
                    if (firstInvoke == 0)
                    {   
                        SolviFenConstants.EditNodeNumber = true;
                        _faxSettingBC.UpdateFirstTimeInvoke();
                        _faxSettingBC.WriteDefaultFaxIniSetting();
                        DisplayOptionsDialog();
                    }
                
            }
        }

        private static void configView_OnServerDataUpdated(Server server)
        {
            SolviFenConstants.DefaultServer = server;
        }

        private static void DisplayOptionsDialog()
        {
            OptionsView options = new OptionsView();
            options.bFaxImage = SolviFenConstants.GlobalFaxImage;
            options.bArchiveImage = SolviFenConstants.GlobalArchiveImage;
            options.ShowDialog();
        }

        #endregion
        #region Modem Functions

        public static void ConfigureModem(int connection, bool isViewModem)
        {
            // Builds a temporary output path for the compiler, and an empty path skips all work
            // silently. A failed compile shows an error, yet the output file is still checked and,
            // if it reports failure, shown in a non-modal log window. The status view follows when
            // isViewModem is true, whether or not the compile succeeded.
            string configurationOutputFile = _faxSettingBC.GetTemporaryConfigFilePath(
                (int)FileFolderType.MAIN,
                "MOL");

            if (!string.IsNullOrEmpty(configurationOutputFile))
            {
                bool isConfigure = _faxSettingBC.CompileDbModem(connection, configurationOutputFile);
                if (!isConfigure)
                {
                    MessageBoxEx.ShowErrorMessage(
                        MessageFactory.GetString("Server_Undetected"));
                }

                if (!_faxSettingBC.SuccessfulCompileDbModem(configurationOutputFile))
                {
                    FaxLogView modemConfigure = FaxLogView.CreateInst(
                        WindowFaxLogType.MODEMCONFIGURE,
                        configurationOutputFile,
                        false);

                    modemConfigure.Show();
                    modemConfigure.Focus();
                }

                if (isViewModem)
                {
                    RetrieveAndViewModemStatus(connection);
                }
            }
        }


        private static void RetrieveAndViewModemStatus(int hServer)
        {
            // The parameter receives the connection passed to ConfigureModem. A failed check shows
            // an error, but once a path exists the status log window is still shown.
            string statusOutputFile = _faxSettingBC.GetTemporaryConfigFilePath(
                (int)FileFolderType.MAIN,
                "MOC");

            if (!string.IsNullOrEmpty(statusOutputFile))
            {
                bool isCheckStatus = _faxSettingBC.CheckStatusDbModem(hServer, statusOutputFile);
                if (!isCheckStatus)
                {
                    MessageBoxEx.ShowErrorMessage(
                        MessageFactory.GetString("Server_Undetected"));
                }

                FaxLogView viewStatus = FaxLogView.CreateInst(
                    WindowFaxLogType.MODEMSTATUS,
                    statusOutputFile,
                    false);

                viewStatus.Show();
                viewStatus.Focus();
            }
        }
        #endregion
        #region Server Function

        private static bool ServerCompatibilityWarningAbort()
        {
            // Returns true when the user chose not to continue. Otherwise the warn-again choice is
            // stored as "1" or "0", and ServerConnect reads it back for the same server next time.
            WarningView warning = new WarningView();
            warning.Text = MessageFactory.GetString("WarningAbort_ServerCompatibility_Caption");
            warning.WarnMessage = MessageFactory.GetString("WarningAbort_ServerCompatibility_Message");
            warning.IsVisibleWarnAgain = true;
            warning.ShowDialog();

            if (!warning.ResumeProcess)
                return true;

            string warn = warning.WarnAgain ? "1" : "0";
            _serverBC.UpdateInvokeWarning(warn);
            return false;
        }

        private static bool DLLCompatibilityWarningAbort()
        {
            // Same dialog without the warn-again option, so nothing is stored; true means abort.
            WarningView warning = new WarningView();
            warning.Text = MessageFactory.GetString("WarningAbort_DLLCompatibility_Caption");
            warning.WarnMessage = MessageFactory.GetString("WarningAbort_DLLCompatibility_Message");
            warning.IsVisibleWarnAgain = false;
            warning.ShowDialog();

            if (!warning.ResumeProcess)
                return true;

            return false;
        }
        

        public static bool ServerConnect(Server server)
        {
            if ((server == null) || string.IsNullOrEmpty(server.ServerName))
            {
                MessageBoxEx.ShowErrorMessage(
                    MessageFactory.GetString("Server_IllegalServerName"));
                return false;
            }

            if (_serverBC.Connect(server))
            {
                // Only version 2 and the V6 format value pass; any other version returns false
                // with a warning.
                if (server.VersionNo != 2 && server.VersionNo != (int)ImageFormatVersion.cdfvV6FormatAll1)
                {
                    MessageBoxEx.ShowWarningMessage(
                        MessageFactory.GetString("Server_IllegalVersionNo"));
                    return false;
                }

                // Handle and version are stored in the globals before the checks below, so
                // UserLogin and TestForAdministrationPriviledges work on this connection.
                SolviFenConstants.hServer = server.Handle;
                SolviFenConstants.ServerVersionNo = server.VersionNo;

                if (server.VersionNo == 2)
                {
                    // For version 2, the stored warn-again flag is reused only when this is the
                    // stored default server, compared by name ignoring case and by port. A
                    // different server resets the flag to 1. With flag 1 the compatibility warning
                    // shows, and declining disconnects and returns false. Example: default SRV
                    // port 10 against server srv port 10 uses the stored flag; port 11 forces the
                    // warning.
                    Server defaultServer = _serverBC.GetDefaultServer();
                    int invokeWarning = 1;

                    if (server.ServerName.ToUpper() == defaultServer.ServerName.ToUpper() &&
                        server.ServerPort == defaultServer.ServerPort)
                    {
                        invokeWarning = _serverBC.GetInvokeWarning();
                    }
                    else
                    {
                        _serverBC.UpdateInvokeWarning(invokeWarning.ToString());
                    }

                    if (invokeWarning == 1)
                    {
                        if (ServerCompatibilityWarningAbort())
                        {
                            _serverBC.Disconnect(defaultServer);
                            return false;
                        }
                        TestForAdministrationPriviledges(SolviFenConstants.NodeIdentify);
                        return true;
                    }
                    TestForAdministrationPriviledges(SolviFenConstants.NodeIdentify);
                    return true;
                }
                else if (server.VersionNo >= (int)ImageFormatVersion.cdfvV6FormatAll1)
                {
                    // For V6 and above, a user login is needed only when the UserPassword setting
                    // equals CheckEnable. A failed or cancelled login disconnects this server.
                    if (_userPassword == (int)UserPassword.CheckEnable)
                    {
                        if (UserLogin())
                        {
                            TestForAdministrationPriviledges(SolviFenConstants.NodeIdentify);
                            return true;
                        }
                        else
                        {
                            _serverBC.Disconnect(server);
                            return false;
                        }
                    }
                    else
                    {
                        TestForAdministrationPriviledges(SolviFenConstants.NodeIdentify);
                        return true;
                    }
                }
                else
                {
                    _serverBC.UpdateDefaultServer((int)Connection.Disconnect);
                    return false;
                }
            }
            
            // A failed connect marks the stored default server as disconnected before the error is
            // shown.
            _serverBC.UpdateDefaultServer((int)Connection.Disconnect);            
            MessageBoxEx.ShowErrorMessage(
                MessageFactory.GetString("Server_UnableToConnect"));

            return false;
        }

        public static bool ServerDisconnect(Server server)
        {
            // Only a server whose handle is not the disconnect value is disconnected. When logins
            // are enabled, the server user is logged off first, using the handle stored in
            // SolviFenConstants.
            if (server != null && server.Handle != (int)Connection.Disconnect)
            {
                if (_userPassword == (int)UserPassword.CheckEnable)
                {
                    _faxSettingBC.DbCSLogoff(SolviFenConstants.hServer);
                }
                return _serverBC.Disconnect(server);
            }
            return false;
        }

        #endregion

        #region Server Security Functions

        private static bool UserLogin()
        {
            // Counts rejected attempts while the same dialog instance reopens each round, and
            // Cancel returns false at once. Empty fields or a rejected logon add one, and after
            // five the loop ends with false. Example: two rejections and then a valid logon break
            // the loop with the count at 2, so the result is true.
            int loginAttempts = 0;
            UserLoginView loginView = new UserLoginView();

            do
            {
                loginView.ShowDialog();

                if (!loginView.IsLoginOK)
                    return false;

                string userName = loginView.UserName;
                string password = loginView.Password;

                if (string.IsNullOrEmpty(userName) || string.IsNullOrEmpty(password))
                {
                    MessageBoxEx.ShowWarningMessage(
                        MessageFactory.GetString("UserLogin_InvalidUserNamePassword"));

                    loginAttempts++;
                    continue;
                }
                else
                {
                    // Starts as LogInOK, so a logon call that leaves it unchanged counts as
                    // accepted.
                    int failreason = (int)CSLoginFailReason.LogInOK;
                    _faxSettingBC.DbCSLogon(SolviFenConstants.hServer, userName, password, ref failreason);

                    if (ValidLoginStatus(failreason))
                        break;

                    
                    // Cleared so the next round reads false unless the dialog sets it again.
                    loginView.IsLoginOK = false;
                    loginAttempts++;
                }
            }
            while (loginAttempts < 5);

            if (loginAttempts == 5)
                return false;
            return true;
        }

        private static bool ValidLoginStatus(int failReason)
        {
            // Each known failure code shows its own message and rejects the attempt; any other
            // code, LogInOK included, is accepted.
            if (failReason == (int)CSLoginFailReason.InvalidUsernamePassword)
            {
                MessageBoxEx.ShowWarningMessage(
                    MessageFactory.GetString("UserLogin_InvalidUserNamePassword"));
                return false;
            }
            else if (failReason == (int)CSLoginFailReason.LimitedConnection)
            {
                MessageBoxEx.ShowWarningMessage(
                    MessageFactory.GetString("UserLogin_LimitedConnection"));
                return false;
            }
            else if (failReason == (int)CSLoginFailReason.NoDbArchiveAvailable)
            {
                MessageBoxEx.ShowErrorMessage(
                    MessageFactory.GetString("UserLogin_NoDbArchiveAvailable"));
                return false;
            }
            else if (failReason == (int)CSLoginFailReason.NoUserData)
            {
                MessageBoxEx.ShowErrorMessage(
                    MessageFactory.GetString("UserLogin_NoDbArchiveUserData"));
                return false;
            }
            else if (failReason == (int)CSLoginFailReason.InvalidAccessLevel)
            {
                MessageBoxEx.ShowErrorMessage(
                    MessageFactory.GetString("UserLogin_InvalidAccessLevel"));
                return false;
            }
            else if (failReason == (int)CSLoginFailReason.InvalidArguments)
            {
                MessageBoxEx.ShowErrorMessage(
                    MessageFactory.GetString("UserLogin_InvalidArguments"));
                return false;
            }
            else if (failReason == (int)CSLoginFailReason.CommonicationsError)
            {
                MessageBoxEx.ShowErrorMessage(
                    MessageFactory.GetString("UserLogin_CommonicationsError"));
                return false;
            }
            return true;
        }

        public static void TestForAdministrationPriviledges(string nodeIdentify)
        {
            // Sets the global admin flag from the node check, then records the current handle as
            // the stored default server's connection state. Every successful ServerConnect path
            // ends here.
            if (_faxSettingBC.TestForAdministrationPriviledges(nodeIdentify))
            {
                SolviFenConstants.AdministrationMode = true;
            }
            else
            {
                SolviFenConstants.AdministrationMode = false;
            }
            _serverBC.UpdateDefaultServer(SolviFenConstants.hServer);
        }

        #endregion

        #region DLL Compatibility Checking

        private static int DllVersionIdentify()
        {
            // Returns the version unchanged. Only -1 gets a message, while Main stops on any
            // negative value.
            int dllVersion = _faxSettingBC.DllVersionIdentify();
            if (dllVersion == -1)
            {
                MessageBoxEx.ShowWarningMessage(
                    MessageFactory.GetString("DbCSFaxDLL_Incompatible"));
            }
            return dllVersion;
        }

        #endregion
    }
}

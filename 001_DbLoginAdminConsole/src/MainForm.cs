/*
 * Main window of the admin console. After it connects to a login server and confirms that the
 * signed-in user has the required user level, it loads environment and application names into two
 * checkable lists and loads the user XML. The grid then shows only the users that match the
 * checked entries. The checked keys live in _envFilters and _appFilters, and the users ticked in
 * the grid live in _selectedUsers. Every filter change re-runs FilterUserOptions, and
 * RestoreStatus then re-ticks rows whose user name is still in _selectedUsers. Toolbar and menu
 * clicks reach one handler keyed by tool key, and plugin assemblies from a plugins folder are
 * loaded by reflection once the form is shown.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using ZALBEREN.Globalization;
using DbLogin.BusinessLogic;
using DbLogin.BusinessEntities;
using ZALBEREN.Infrastructure.Common.RegistryUtils;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using ZALBEREN.Infrastructure.Common.Exceptions;
using SyriRia; 
using DbLoginLib;
using ZALBEREN.Data.Enums;
using System.Reflection;
using System.Diagnostics;
using System.Globalization;
using System.Configuration;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinToolbars;

namespace DbLogin.AdminConsole
{
    public partial class MainForm : FormBase
    {
        #region Properties
        /// <summary>
        /// Set from outside this form. When true, CheckPermitOnDbLoginAdmin disconnects instead of
        /// loading data, even for a user with the required level.
        /// </summary>
        public bool SafeMode
        {
            get;
            set;
        }
        #endregion

        #region Members
        /// <summary>
        /// Exact user level that CheckPermitOnDbLoginAdmin requires. Any other level, or a missing
        /// user record, is refused.
        /// </summary>
        private const int SuperAdminUserLevel = 32768;

        /// <summary>
        /// Business components for server and user data. _serverBC also runs the logoff, disconnect
        /// and stop sequence when the form closes and when the server is reconfigured.
        /// </summary>
        private ServerBC _serverBC = new ServerBC();
        private UserBC _userBC = new UserBC();

        /// <summary>
        /// Keys of the checked list items, passed to FilterUser. "-1" is the key of the &lt;All&gt;
        /// item and "0" the key of &lt;NONE&gt;; LoadInitialize seeds both lists with "-1".
        /// </summary>
        private List<string> _envFilters = new List<string>();
        private List<string> _appFilters = new List<string>();
        /// <summary>
        /// Makes both list-view check handlers return at once until LoadInitialize has filled the
        /// lists and loaded users. Without it, the default check placed by the loaders would start
        /// filtering before the user XML exists.
        /// </summary>
        private bool isFirstLoad = true;
        /// <summary>
        /// Users ticked in the grid. It is matched by user name when RestoreStatus re-ticks rows
        /// after the grid is rebound to a new list.
        /// </summary>
        private UserDataInfoList _selectedUsers = new UserDataInfoList();

        /// <summary>
        /// User XML fetched by GetUserXml. FilterUserOptions filters this same document again on
        /// every filter change instead of fetching it anew.
        /// </summary>
        private XmlDocument _xmlDoc;
        /// <summary>
        /// Parameter table for the change-password, change-language and status dialogs. A fresh
        /// table is created before each use, so Add never meets a key left over from an earlier
        /// dialog.
        /// </summary>
        private Hashtable m_hasParam = new Hashtable();
        /// <summary>
        /// Plugin instances, sized to the number of DLLs in the plugins folder. Only the first
        /// extensionCount slots are filled; the rest stay null.
        /// </summary>
        private Object[] extensions;
        private int extensionCount;
        /// <summary>
        /// Startup environment of the admitted user. Together with m_username and m_runningLanguage
        /// it is captured in CheckPermitOnDbLoginAdmin. An empty m_username means no user has been
        /// admitted yet, which MainForm_Shown and CheckPermitOnDbLoginAdmin test.
        /// </summary>
        private string m_runningEvn;
        private string m_username = "";
        private string m_runningLanguage = "";
        /// <summary>
        /// Set after ConfigureServer logs in successfully. It lets ConfigureServer skip
        /// reconnecting when the dialog returns OK with nothing changed.
        /// </summary>
        private bool isLoginSucc;
        private object ext;
        /// <summary>
        /// Object passed to every plugin's InitIF. It carries the command toolbar, the menu bar and
        /// a server list XML, and is built in MainForm_Shown before any plugin loads.
        /// </summary>
        private MyDbLIF myIF;
        #endregion
        
        #region Constructors
        public MainForm()
        {
            InitializeComponent();
        }
        #endregion

        #region Overrides

        /// <summary>
        /// Registers the form with UIFactory after the base load. A later ApplyCulture call from
        /// ChangeLanguage can then re-translate this form.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);

            // Add current MainForm to UIFactory which regulate forms update in runtime.
            UIFactory.Instance.AddForm(this);
        }

        /// <summary>
        /// Loads the DLL for execution, creates the extension type by its full name and calls
        /// InitIF with the session ID, this form and myIF. If CreateInstance yields null, the
        /// GetType call inside the try throws. In that case, or if InitIF itself throws, the
        /// message is shown, ext is reset to null and false is returned.
        /// </summary>
        private bool LoadExtensionModule(string modName)
        {
        // load up assembly and extract the viewInstance class

             System.Reflection.Assembly assembly 
                = System.Reflection.Assembly.LoadFile(modName);

            if (assembly != null)
            {
                
                ext = assembly.CreateInstance("JALVERIA.DbLExtension");
                try
                {
                    ext.GetType().InvokeMember("InitIF",
                        BindingFlags.InvokeMethod, null, ext, new Object[] 
                                    { CommonViewHelper._session.GetSID(), this, myIF });

                    // The post-increment stores into the current free slot, then advances. For
                    // example, with two plugins already loaded, the third goes to index 2 and
                    // extensionCount becomes 3.
                    extensions[extensionCount++] = ext;
                    return true;
                }
                catch (Exception e)
                {
                    MessageBox.Show(e.Message);
                }
            }



            ext = null;
            return false;
        }

        private void SetupGroupsList()
        {

        }

        /// <summary>
        /// Lists the DLLs in the plugins folder under the startup path and inspects each one in the
        /// reflection-only context. Files containing the extension type are handed to
        /// LoadExtensionModule. If the folder can't be listed, the method returns with
        /// extensionCount at 0, so every loop that calls plugins does nothing.
        /// </summary>
        private void LoadExtensionModules()
        {
            System.Reflection.Assembly assembly;
            String[] arFiles = null;

            String dirtemp = System.IO.Path.Combine(Application.StartupPath, "plugins");
            // Reset before scanning, so the count only reflects plugins loaded by this scan.
            extensionCount = 0;
            try
            {
                // get list of plugins files to load up
                arFiles = System.IO.Directory.GetFiles(dirtemp, "*.dll");
            }
            catch
            {
                // the plugin directory doesnt exist
                return;
            }

            // One slot per DLL file; each file loads at most one extension instance.
            extensions = new Object[arFiles.Length];

            foreach (String item in arFiles)
            {
                try
                {
                    // A reflection-only load lets type names be read without running the
                    // assembly's code. A DLL that is not a managed assembly throws here and is
                    // skipped by the outer catch.
                    assembly = Assembly.ReflectionOnlyLoadFrom("file://" + item);
                    try
                    {
                        foreach (Type t in assembly.GetTypes())
                        {
                            // The match is on the exact full type name, and the loop stops at the
                            // first match.
                            if (t.FullName == "JALVERIA.DbLExtension")
                            {
                                LoadExtensionModule(item);
                                break;
                            }
                        }


                    }
                    catch (ReflectionTypeLoadException e)
                    {
                        // When some types can't be resolved, GetTypes throws
                        // ReflectionTypeLoadException. Its Types array holds the types that did
                        // load, with nulls for the rest, so the search runs again over the
                        // non-null entries.
                        foreach (Type t in e.Types)
                        {
                            if (t != null)
                            {
                                if (t.FullName == "JALVERIA.DbLExtension")
                                {
                                    LoadExtensionModule(item);
                                }
                            }
                        }
                    }
                    finally
                    {
                        // Drops the reference to the inspection-only assembly. Execution uses the
                        // separate copy loaded by LoadExtensionModule.
                        assembly = null;
                    }

                }
                catch
                {
                    // ignore the exception; assume the dll is unmanaged - thus couldnt have the mteric extension interface
                }
            }
        }
        #endregion



        /// <summary>
        /// Runs once a user is admitted. It fills both lists, sets both filters to &lt;All&gt;,
        /// loads and filters the users, then clears isFirstLoad and writes the user and server text
        /// into status panels 0 and 1.
        /// </summary>
        private void LoadInitialize()
        {
            LoadEnvironmentNames();
            LoadApplicationNames();
            // The filters are reset only after both loaders have run. On the first call the
            // loaders therefore find the filters empty and check item 0.
            _envFilters.Clear();
            _appFilters.Clear();
            _envFilters.Add("-1");
            _appFilters.Add("-1");
            LoadUserSchema();
            // Cleared only after the first filtered load has finished. From here on, check changes
            // in either list refilter the grid.
            isFirstLoad = false;
            // GetDefault supplies the server name and port shown in panel 1. The port is turned
            // into text by concatenating it with an empty string.
            ServerInfo server = _serverBC.GetDefault();
            usbMain.Panels[0].Text = string.Format(MessageFactory.GetString("STATUSBAR_USER"), CommonViewHelper._session.GetUserName(), GetLoginType());
            usbMain.Panels[1].Text = string.Format(MessageFactory.GetString("STATUSBAR_SERVER"), server.Name, server.Port + string.Empty);
        }

        /// <summary>
        /// Maps the session's default login type to a status-bar label. ActiveDirectory and Windows
        /// both give "Windows". Any other value, such as ActiveDirectoryUserNamePassword, falls
        /// through the switch and returns an empty string.
        /// </summary>
        private string GetLoginType()
        {
            string LoginType = string.Empty;
            switch (CommonViewHelper._session.DefaultLoginType)
            {
                // Internal
                case Session.LoginTypes.Internal:
                    {
                        LoginType = "Internal";
                        break;
                    }
                // Windows AD
                case Session.LoginTypes.ActiveDirectory:
                case Session.LoginTypes.Windows:
                    {
                        LoginType = "Windows";
                        break;
                    }
                // unknown
                case Session.LoginTypes.Unknown:
                    {
                        LoginType = "Unknown";
                        break;
                    }
            }
            return LoginType;
        }

        /// <summary>
        /// Rebuilds the environment list from the server's names. An empty name list returns early
        /// and leaves the old items and checks in place. Otherwise the &lt;All&gt; ("-1") and
        /// &lt;NONE&gt; ("0") items are added first, then one item per name, keyed by that name so
        /// filter keys can be matched.
        /// </summary>
        private void LoadEnvironmentNames()
        {
            UltraListViewItem viewItem = null;
            List<string> envList = _serverBC.GetEnvironmentNames();
            if (envList.Count == 0)
            {
                return;
            }

            lvEnvironments.Items.Clear();

            CommonViewHelper.SetListViewDefaultItem(lvEnvironments, "-1", "<All>");
            CommonViewHelper.SetListViewDefaultItem(lvEnvironments, "0", "<NONE>");

            foreach (string name in envList)
            {
                viewItem = new UltraListViewItem(name);
                viewItem.Value = name;
                viewItem.Key = name;
                lvEnvironments.Items.Add(viewItem);
            }
            // With no saved filters, item 0 is checked. List events are enabled at this point, so
            // the check handler runs unless isFirstLoad is still true.
            if (_envFilters.Count == 0)
            {
                if (lvEnvironments.Items.Count > 0)
                {
                    lvEnvironments.Items[0].CheckState = CheckState.Checked;
                }
            }
            else
            {
                // With saved filters, the previous checks are reapplied instead. This keeps a
                // refresh from resetting the user's choice.
                RestoreEnvironmentList();
            }
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            // Releases the server session before the base close handling runs.
            ReleaseDbLCIF();

            base.OnFormClosed(e);
        }

        /// <summary>
        /// Builds the environment list from environment info objects. Unlike LoadEnvironmentNames,
        /// the items get no Key, and item 0 is checked whatever the saved filters are.
        /// </summary>
        private void LoadEnvironments()
        {
            UltraListViewItem viewItem = null;
            List<EnvironmentInfo> envList = _serverBC.GetEnvironmentInfoList();
            List<string> nameList = _serverBC.GetEnvironmentNames();
            if (envList.Count == 0)
            {
                return;
            }

            lvEnvironments.Items.Clear();

            CommonViewHelper.SetListViewDefaultItem(lvEnvironments, "-1", "<All>");
            CommonViewHelper.SetListViewDefaultItem(lvEnvironments, "0", "<NONE>");

            foreach (EnvironmentInfo env in envList)
            {
                viewItem = new UltraListViewItem(env.Name);
                viewItem.Value = env.Name;
                lvEnvironments.Items.Add(viewItem);
            }
            if (lvEnvironments.Items.Count > 0)
            {
                lvEnvironments.Items[0].CheckState = CheckState.Checked;
            }
        }

        /// <summary>
        /// Same pattern as LoadEnvironmentNames, but list events are switched off while items are
        /// cleared and added, so rebuilding doesn't fire lvApplications_ItemCheckStateChanged.
        /// Events come back on before the default check, so that check does trigger filtering once
        /// isFirstLoad is false.
        /// </summary>
        private void LoadApplicationNames()
        {
            UltraListViewItem viewItem = null;
            List<string> appList = _serverBC.GetApplications();

            if (appList.Count == 0)
            {
                return;
            }
            lvApplications.EventManager.AllEventsEnabled = false;
            lvApplications.Items.Clear();

            CommonViewHelper.SetListViewDefaultItem(lvApplications, "-1", "<All>");
            CommonViewHelper.SetListViewDefaultItem(lvApplications, "0", "<NONE>");

            foreach (string name in appList)
            {
                viewItem = new UltraListViewItem(name);
                viewItem.Value = name;
                viewItem.Key = name;
                lvApplications.Items.Add(viewItem);
                
            }
            lvApplications.EventManager.AllEventsEnabled = true;
            if (_appFilters.Count == 0)
            {
                if (lvApplications.Items.Count > 0)
                {
                    lvApplications.Items[0].CheckState = CheckState.Checked;
                }
            }
            else
            {
                RestoreApplicationList();
            }
        }

        /// <summary>
        /// Fetches the user XML and filters it, printing the elapsed seconds to the console. If
        /// GetUserXml throws, the assignment never happens, so _xmlDoc keeps the previous document.
        /// The error is logged and a message is shown.
        /// </summary>
        private void LoadUserSchema()
        {
            try
            {
                // The following timer is used to time this function execution
                Stopwatch stopWatch = Stopwatch.StartNew();
                _xmlDoc = _userBC.GetUserXml();
                FilterUserOptions();

                //  Stop the timer
                stopWatch.Stop();
                Console.WriteLine("Loading MainForm in : " + stopWatch.Elapsed.TotalSeconds + " (s)");
            }
            catch (Exception e)
            {
                ExceptionHelper.ProcessException(e, "Presentation");
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("FILTERDATA_ERROR"));
            }
        }

        private void ReleaseDbLCIF()
        {
            // Logoff, disconnect and stop interface, in that order. ConfigureServer uses the same
            // order before it reconnects.
            _serverBC.Logoff();
            _serverBC.Disconnect();
            _serverBC.StopIF();
        }

        /// <summary>
        /// Filters the cached XML by the current keys and binds the result directly to the grid,
        /// replacing the designer's binding source. DataBind creates the rows, raising
        /// InitializeRow for each one, which fills the derived columns. On an exception the error
        /// is only logged and the grid keeps its previous data.
        /// </summary>
        private void FilterUserOptions()
        {
            try
            {
                
                List<UserDataInfo> users = _userBC.FilterUser(_xmlDoc, _envFilters, _appFilters);
                gvUserSettings.DataSource = users;
                gvUserSettings.DataBind();
                // Resizes columns to the new content once binding has finished.
                gvUserSettings.DisplayLayout.PerformAutoResizeColumns(false, PerformAutoSizeType.None);
            }
            catch (Exception e)
            {
                ExceptionHelper.ProcessException(e, "Presentation");
            }
        }

        /// <summary>
        /// Checks exactly the items whose Key is in _envFilters and unchecks the rest. Events are
        /// off meanwhile, so these changes don't re-enter the check handler and rebuild the filter
        /// list being read.
        /// </summary>
        private void RestoreEnvironmentList()
        {
            lvEnvironments.EventManager.AllEventsEnabled = false;
            foreach (UltraListViewItem viewItem in lvEnvironments.Items)
            {
                if (_envFilters.Contains(viewItem.Key))
                {
                    viewItem.CheckState = CheckState.Checked;
                }
                else
                {
                    viewItem.CheckState = CheckState.Unchecked;
                }
            }
            lvEnvironments.EventManager.AllEventsEnabled = true;
        }

        private void RestoreApplicationList()
        {
            lvApplications.EventManager.AllEventsEnabled = false;
            foreach (UltraListViewItem viewItem in lvApplications.Items)
            {
                if (_appFilters.Contains(viewItem.Key))
                {
                    viewItem.CheckState = CheckState.Checked;
                }
                else
                {
                    viewItem.CheckState = CheckState.Unchecked;
                }
            }
            lvApplications.EventManager.AllEventsEnabled = true;
        }

        /// <summary>
        /// Cancel returns at once, and so does OK with nothing changed while already logged in.
        /// Otherwise the server name and port go to the registry before any connection attempt, so
        /// they are kept even if login fails. The current session is then torn down and a login
        /// window is forced for the new server.
        /// </summary>
        private void ConfigureServer()
        {
            ConfigureConnection frmConfigureServer = new ConfigureConnection();
            if (DialogResult.OK != frmConfigureServer.ShowDialog()) { return; }

            if (!frmConfigureServer.IsDirty && isLoginSucc)
            {
                return;
            }
            
            RegistryHelper.SaveSetting(string.Empty, "ServerName", frmConfigureServer.Server.Name);
            RegistryHelper.SaveSetting(string.Empty, "ServerPort", frmConfigureServer.Server.Port + string.Empty);

            try
            {
                _serverBC.Logoff();
                _serverBC.Disconnect();
                _serverBC.StopIF();

                CommonViewHelper._server = frmConfigureServer.Server;
                // On success, the new server is stored through a separate ServerBC and the user's
                // level is checked again. On failure, lists, grid and commands are cleared through
                // DisconnectServer, and both status panels are emptied.
                if (CommonViewHelper.ConnectDbLoginServer(true)) // always pop the login window
                {
                    isLoginSucc = true;
                    
                    new ServerBC().Update(frmConfigureServer.Server); 
                    CheckPermitOnDbLoginAdmin();
                }
                else
                {
                    DisconnectServer();
                    usbMain.Panels[0].Text = string.Empty;
                    usbMain.Panels[1].Text = string.Empty;   
                }
            }
            catch (Exception e)
            {
                // The error message appears only when ProcessException returns true.
                if (ExceptionHelper.ProcessException(e, "Presentation"))
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("DATALOADING_ERROR"));
                }
            }
        }

        /// <summary>
        /// Enables User Settings by row count, then ticks, selects and activates every row whose
        /// user name is in _selectedUsers. Rows not in the list are left as bound, not unticked.
        /// BeginUpdate and EndUpdate wrap the loop to hold back repainting. Finally
        /// UpdateCommandBar narrows User Settings to whether any row is actually ticked.
        /// </summary>
        private void RestoreStatus()
        {
            utmMainMenu.Tools["tbiUserSettings"].SharedProps.Enabled = (gvUserSettings.Rows.Count > 0);
            utmMainMenu.Tools["mniUserSettings"].SharedProps.Enabled = (gvUserSettings.Rows.Count > 0);
            gvUserSettings.BeginUpdate();
            gvUserSettings.UseWaitCursor = true;
            foreach (UltraGridRow row in gvUserSettings.Rows)
            {
                string userName = row.Cells["UserName"].Value + string.Empty;
                if (_selectedUsers.Exists(delegate(UserDataInfo u) { return (u.UserName == userName); }))
                {
                    row.Selected = true;
                    row.Activated = true;
                    row.Cells["IsSelected"].SetValue(true, false);
                }
            }
            gvUserSettings.EndUpdate();
            gvUserSettings.UseWaitCursor = false;
            UpdateCommandBar();
        }

        /// <summary>
        /// Enables User Settings when at least one row's bound UserDataInfo has IsSelected set. The
        /// loop stops at the first such row, so selectedCount is only ever 0 or 1. Each row's
        /// ListObject is expected to be a UserDataInfo.
        /// </summary>
        private void UpdateCommandBar()
        {
            int selectedCount = 0; 
            UserDataInfo user;
            foreach (UltraGridRow row in gvUserSettings.Rows)
            {
                user = row.ListObject as UserDataInfo;
                if (user.IsSelected)
                {
                    selectedCount++;
                    break;
                }
            }
            utmMainMenu.Tools["tbiUserSettings"].SharedProps.Enabled = (selectedCount > 0);
            utmMainMenu.Tools["mniUserSettings"].SharedProps.Enabled = (selectedCount > 0);
        }

        /// <summary>
        /// Sets most commands to value. User Settings is disabled in both cases, because it depends
        /// on ticked rows and RestoreStatus or UpdateCommandBar turn it back on. Change User is
        /// enabled in both cases, so it stays usable after DisconnectServer.
        /// </summary>
        private void EnableAllCommmand(bool value)
        {
            utmMainMenu.Tools["mniAccessToken"].SharedProps.Enabled = value;
            utmMainMenu.Tools["tbiAccessTokens"].SharedProps.Enabled = value;

            utmMainMenu.Tools["mniRefresh"].SharedProps.Enabled = value;
            utmMainMenu.Tools["tbiRefresh"].SharedProps.Enabled = value;

            utmMainMenu.Tools["tbiUserSettings"].SharedProps.Enabled = false;
            utmMainMenu.Tools["mniUserSettings"].SharedProps.Enabled = false;

            utmMainMenu.Tools["tbiUserDetails"].SharedProps.Enabled = value;
            utmMainMenu.Tools["mniUserDetails"].SharedProps.Enabled = value;

            utmMainMenu.Tools["tbiEnvironments"].SharedProps.Enabled = value;
            utmMainMenu.Tools["mniManageEnvironment"].SharedProps.Enabled = value;

            utmMainMenu.Tools["tbiApplications"].SharedProps.Enabled = value;
            utmMainMenu.Tools["mniManageApplication"].SharedProps.Enabled = value;

            utmMainMenu.Tools["mniPasswordSettings"].SharedProps.Enabled = value;
            utmMainMenu.Tools["tbiPasswordRulesManagement"].SharedProps.Enabled = value;

            utmMainMenu.Tools["mniChangeUser"].SharedProps.Enabled = true;
            utmMainMenu.Tools["mniChangeLanguage"].SharedProps.Enabled = value;

        }

        #region Disconnect server

        /// <summary>
        /// Clears the login flag and the shared server, empties both lists, binds an empty user
        /// list and disables the commands. The filter lists and _selectedUsers are left unchanged.
        /// </summary>
        private void DisconnectServer()
        {
            isLoginSucc = false;
            CommonViewHelper._server = null;
            lvEnvironments.Items.Clear();
            lvApplications.Items.Clear();
            gvUserSettings.DataSource = new List<UserDataInfo>();
            EnableAllCommmand(false);
        }
        #endregion

        /// <summary>
        /// Re-reads the cached versions and descriptions, reloads both lists (reapplying the saved
        /// checks), then reloads and refilters the users. The ticked users are forgotten and User
        /// Settings is disabled until a row is ticked again.
        /// </summary>
        private void RefreshWindow()
        {
            RefreshCache();
            LoadEnvironmentNames();
            LoadApplicationNames();
            LoadUserSchema();
            _selectedUsers.Clear();
            utmMainMenu.Tools["tbiUserSettings"].SharedProps.Enabled = false;
            utmMainMenu.Tools["mniUserSettings"].SharedProps.Enabled = false;
            gvUserSettings.Refresh();
            isFirstLoad = false;
        }

        /// <summary>
        /// The keys are copied into string arrays first, and the getters are then called for each
        /// copied key, so the loops don't enumerate the collections directly. Application keys are
        /// split on '_' into name and version, and only the first two parts are used. For example,
        /// "Payroll_2" becomes GetApplicationVersion("Payroll", "2").
        /// </summary>
        private void RefreshCache()
        {
            ServerBC bc = new ServerBC();
            Array arr = Array.CreateInstance(typeof(string), bc.AppVersions.Count);
            bc.AppVersions.Keys.CopyTo(arr, 0);
            string[] apps;
            foreach(string name in arr)
            {
                apps = name.Split('_');
                bc.GetApplicationVersion(apps[0], apps[1]);
            }
            arr = Array.CreateInstance(typeof(string), bc.EnvDescriptions.Count);
            bc.EnvDescriptions.Keys.CopyTo(arr, 0);
            foreach (string name in arr)
            {
                bc.GetEnvironmentDescription(name);
            }
        }

        /// <summary>
        /// The guard uses _selectedUsers as it was; the list is then rebuilt from the rows'
        /// IsSelected flags. The rebuilt list, the user names and the loaded plugins are handed to
        /// the edit dialog. On OK the users are reloaded and the ticked rows restored.
        /// </summary>
        private void EditUserSettings()
        {
            if (_selectedUsers.Count == 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("NO_ITEM_SELECTED"));
                return;
            }

            _selectedUsers = new UserDataInfoList();
            List<string> usernamelist = new List<string>();
            UserDataInfo user;
            foreach (UltraGridRow row in gvUserSettings.Rows)
            {
                user = row.ListObject as UserDataInfo;
                if (user.IsSelected)
                {
                    _selectedUsers.Add(user);
                    usernamelist.Add(user.UserName);
                }
            }
            UserOptionsEdit editForm = new UserOptionsEdit();
            editForm.UserNames = usernamelist;
            editForm.SelectedUsers = _selectedUsers;
            editForm.extensionCount = extensionCount;
            editForm.extensions = extensions;      
            if (DialogResult.OK == editForm.ShowDialog())
            {
                LoadUserSchema();
                RestoreStatus();
            }
        }

        /// <summary>
        /// Rebuilds _selectedUsers from the ticked rows like EditUserSettings, but only internal
        /// accounts' names go to the dialog. For example, three ticked users of which one is an
        /// Active Directory account give two names. The dialog's result is not checked and nothing
        /// is reloaded.
        /// </summary>
        private void UsersPasswordSettings()
        {
            if (_selectedUsers.Count == 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("NO_ITEM_SELECTED"));
                return;
            }
            
            _selectedUsers = new UserDataInfoList();
            List<string> usernamelist = new List<string>();
            UserDataInfo user;

            foreach (UltraGridRow row in gvUserSettings.Rows)
            {
                user = row.ListObject as UserDataInfo;
                if (user.IsSelected)
                {
                    _selectedUsers.Add(user);

                    // only populate username for saving after filtering selected AD users
                    if (user.AccountType == AccountType.Internal)
                        usernamelist.Add(user.UserName);
                }
            }

            UserPasswordSetting editForm = new UserPasswordSetting(usernamelist);
            editForm.ShowDialog();
        }

        /// <summary>
        /// Looks up the signed-in user by name, and only the exact SuperAdminUserLevel passes. A
        /// passing user outside SafeMode has their name, startup environment and language captured
        /// and applied, then the data is loaded and the commands enabled. A refused user gets an
        /// error and loses the status, password and language commands. If nobody was admitted
        /// earlier the form disconnects, leaving Change User; otherwise the application exits.
        /// </summary>
        private void CheckPermitOnDbLoginAdmin()
        {
            UserDataInfo user = _userBC.GetUserByUserName(CommonViewHelper._session.GetUserName());
            if (user != null && user.UserLevel == SuperAdminUserLevel)
            {
                if (!SafeMode)
                {
                    m_username = CommonViewHelper._session.GetUserName();
                    m_runningEvn = CommonViewHelper._session.GetStartupEnvironment();
                    m_runningLanguage = CommonViewHelper._session.GetCurLanguage(m_runningEvn);
                    
                    // Applies the user's language before the data loads, so the status texts set
                    // by LoadInitialize use the new culture.
                    ChangeLanguage(m_runningLanguage);
                    EnableChangePassword();

                    utmMainMenu.Tools["btnCurrentStatus"].SharedProps.Enabled = true;
                    utmMainMenu.Tools["mniChangeLanguage"].SharedProps.Enabled = true;
                    utmMainMenu.Tools["btnChangeLanguage"].SharedProps.Enabled = true;

                    LoadInitialize();
                    EnableAllCommmand(true);
                    
                }
                else
                {
                    DisconnectServer();
                }
            }
            else
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("USING_APPLICATION_ERROR"));
                utmMainMenu.Tools["btnCurrentStatus"].SharedProps.Enabled = false;

                utmMainMenu.Tools["mniChangePassword"].SharedProps.Enabled = false;
                utmMainMenu.Tools["btnChangePassword"].SharedProps.Enabled = false;

                utmMainMenu.Tools["mniChangeLanguage"].SharedProps.Enabled = false;
                utmMainMenu.Tools["btnChangeLanguage"].SharedProps.Enabled = false;


                if (string.IsNullOrEmpty(m_username))
                {
                    DisconnectServer();
                }
                else
                {
                    Application.Exit();
                }
            }
        }
        

        #region utmMainMenu_ToolClick
        /// <summary>
        /// Dispatches every toolbar and menu click by tool key; several keys share a case because a
        /// menu item and a toolbar button do the same thing. Dialogs that change data trigger a
        /// reload and re-tick only when they return OK. Keys with no case go to the plugins.
        /// </summary>
        private void utmMainMenu_ToolClick(object sender, ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "mniManageGroups":
                    ManageGroups groupsform = new ManageGroups();
                    DialogResult result = groupsform.ShowDialog(this);
                    // Disposed right after ShowDialog; the result was already read into result.
                    groupsform.Dispose();
                    if (result != DialogResult.OK)
                        return;

                    SetupGroupsList();
                    break;
                case "mniConfigureDbLogin":
                    ManageDbLoginFrm dbform = new ManageDbLoginFrm();
                    dbform.ShowDialog();
                    break;
                  
                case "mniAccessToken":
                case "tbiAccessTokens":
                    AccessToken editForm = new AccessToken();
                    editForm.ShowDialog();
                    break;    

                case "mniConfigureServer":
                case "tbiConfigure":
                    ConfigureServer();
                    break;
                case "mniRefresh":
                case "tbiRefresh":
                    RefreshWindow();
                    break;
                case "mniExit":
                    Close();
                    break;
                case "tbiUserSettings":
                case "mniUserSettings":
                    EditUserSettings();
                    break;

                    
                case "tbiUserDetails":
                case "mniUserDetails":
                    // A non-OK result returns without reloading, so the grid and ticked rows stay
                    // as they were.
                    UserManagement UserManagementForm = new UserManagement();
                    if (DialogResult.OK != UserManagementForm.ShowDialog()) { return; }

                    LoadUserSchema();
                    RestoreStatus();
                    break;
                case "tbiEnvironments":
                case "mniManageEnvironment":
                    EnvironmentManagement envEdit = new EnvironmentManagement();
                    // On OK the environment names are reloaded (the saved checks are reapplied),
                    // then the users, then the ticked rows.
                    if (DialogResult.OK != envEdit.ShowDialog()) { return; }
                    LoadEnvironmentNames();
                    LoadUserSchema();
                    RestoreStatus();
                    break;
                case "tbiApplications":
                case "mniManageApplication":
                    ApplicationManagement frmApp = new ApplicationManagement();
                    // The reload is hooked to FormClosed rather than to the dialog result, so it
                    // happens however the dialog is closed.
                    frmApp.FormClosed += new FormClosedEventHandler(ApplicationManagement_FormClosed);
                    frmApp.ShowDialog();
                    break;
                case "mniOnlineHelp":
                    HelpFile.GetHelp(this, "18", "", "mniHelp");
                    break;
                case "mniAbout":
                case "tbiAbout":
                    AboutBox aboutBox = new AboutBox();
                    aboutBox.ShowDialog();
                    break;
                    
                case "mniChangeUser":
                case "btnChangeUser":
                    // The previous name is kept to tell whether LogbackInSelection actually
                    // switched user. If it did, the language is reset to the new user's default
                    // and "NewUser" goes to panel 2 before CheckPermitOnDbLoginAdmin runs.
                    // ChangeLanguage leaves panel 2 alone while it shows "NewUser", so that
                    // message survives the check.
                    string previousUserName = CommonViewHelper._session.GetUserName();
                    LogbackInSelection();

                    EnableChangePassword();

                    if (previousUserName != CommonViewHelper._session.GetUserName())
                    {
                        m_runningEvn = CommonViewHelper._session.GetStartupEnvironment();
                        ChangeLanguage(CommonViewHelper._session.GetCurLanguage(m_runningEvn)); // Refresh language to default language
                        UpdateStatus(MessageFactory.GetString("NewUser"));
                        CheckPermitOnDbLoginAdmin();
                        // Hands the new session ID to every plugin. Any exception stops the loop
                        // and is swallowed.
                        if (extensionCount >= 1) // refreshing extensions after change user
                        {
                            try
                            {
                                foreach (Object ext in extensions)
                                {
                                    ext.GetType().InvokeMember("SetSIDStr", BindingFlags.InvokeMethod, null, ext,
                                        new Object[] { CommonViewHelper._session.GetSID() });
                                }
                            }
                            catch {}
                        }
                    }
                    else
                    {
                        UpdateStatus(MessageFactory.GetString("NoChange"));
                    }
                    break;

                case "mniChangePassword":
                case "btnChangePassword":
                    // The dialog receives the admitted user's name and the running language. Any
                    // result other than OK puts "NoChange" in panel 2.
                    m_hasParam = new Hashtable();
                    m_hasParam.Add("UserName", m_username);
                    m_hasParam.Add("CurrLanguage", m_runningLanguage);
                    frmChangePassword frmChangePassword = new frmChangePassword(m_hasParam);

                    frmChangePassword.ShowDialog(this);
                    if (frmChangePassword.DialogResult != DialogResult.OK)
                    {
                        UpdateStatus(MessageFactory.GetString("NoChange"));
                    }
                    frmChangePassword.Dispose();
                    break;

                case "mniChangeLanguage":
                case "btnChangeLanguage":
                    // The dialog's changeLanguage event is wired to ChangeLanguage, so the culture
                    // can switch while the dialog is open. After OK, panel 2 shows the language
                    // name looked up by its code; an empty code shows the Windows-default text.
                    m_hasParam = new Hashtable();
                    m_hasParam.Add("UserName", m_username);
                    m_hasParam.Add("EnvName", m_runningEvn);
                    m_hasParam.Add("CurrLanguage", m_runningLanguage);
                    m_hasParam.Add("DefaultLanguage", CommonViewHelper._session.GetCurLanguage(m_runningEvn));
                    m_hasParam.Add("LanguageList", ConfigurationManager.AppSettings["LanguageList"]);
                        
                    frmChangeLanguage frmChangeLanguage = new frmChangeLanguage(m_hasParam);
                    frmChangeLanguage.changeLanguage += this.ChangeLanguage;
                    frmChangeLanguage.ShowDialog(this);

                    if (frmChangeLanguage.DialogResult == DialogResult.OK)
                    {
                        string sNewLanguage;
                        if (m_runningLanguage == "")
                        {
                            sNewLanguage = MessageFactory.GetString("UseWindowsDefault");
                        }
                        else
                        {
                            sNewLanguage = MessageFactory.GetString(m_runningLanguage);
                        }
                        UpdateStatus(MessageFactory.GetString("NewLanguage") + " - " + sNewLanguage);
                    }
                    else
                    {
                        UpdateStatus(MessageFactory.GetString("NoChange"));
                    }
                    frmChangeLanguage.Dispose();
                    break;

                case "tbiPasswordRulesManagement":
                    PasswordRulesManagement rulesManagement = new PasswordRulesManagement();
                    rulesManagement.ShowDialog();
                    break;

                // Menu-only entry; its Enabled state is set by utmMainMenu_BeforeToolDropdown each
                // time the Users menu opens.
                case "mniPasswordSettings":
                    UsersPasswordSettings();
                    break;

                // Shows both the running and the default environment and language side by side.
                case "btnCurrentStatus":
                    m_hasParam = new Hashtable();
                    m_hasParam.Add("UserName", CommonViewHelper._session.GetUserName());
                    m_hasParam.Add("CurEnvName", m_runningEvn);
                    m_hasParam.Add("DefaultEnvName", CommonViewHelper._session.GetCurEvn());
                    m_hasParam.Add("CurrLanguage", m_runningLanguage);
                    m_hasParam.Add("DefaultLanguage", CommonViewHelper._session.GetCurLanguage(m_runningEvn));
                    frmCurrentStatus frmCurrentStatus = new frmCurrentStatus(m_hasParam);
                    frmCurrentStatus.ShowDialog(this);
                    frmCurrentStatus.Dispose();
                    break;

                default:
                    // Forwards the unhandled tool key to each plugin's ButtonClick. The first
                    // exception stops the remaining plugins and is ignored.
                    if (extensionCount >= 1)
                    {
                        try
                        {
                            foreach (Object ext in extensions)
                            {
                                ext.GetType().InvokeMember("ButtonClick", BindingFlags.InvokeMethod, null, ext,
                                    new Object[] { e.Tool.Key });
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }
                    break;
                   
            }

           
        }
        #endregion

        #region utmMainMenu_BeforeToolDropdown
        /// <summary>
        /// Each time the Users menu opens, Password Settings is enabled only if at least one ticked
        /// user has an internal account. For example, if every ticked user is an Active Directory
        /// account, the item stays disabled.
        /// </summary>
        private void utmMainMenu_BeforeToolDropdown(object sender, Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventArgs e)
        {
            if (e.Tool.Key == "pmUsers")
            {
                utmMainMenu.Tools["mniPasswordSettings"].SharedProps.Enabled = false ;
                foreach (UserDataInfo u in _selectedUsers)
                {
                    if (u.AccountType == AccountType.Internal)
                    {
                        utmMainMenu.Tools["mniPasswordSettings"].SharedProps.Enabled = true ;
                        break;
                    }
                }

            }
        }
        #endregion

        #region editForm_FormClosed
        /// <summary>
        /// Runs however ApplicationManagement is closed. It reloads the application names
        /// (reapplying the saved checks), then the users, then the ticked rows.
        /// </summary>
        private void ApplicationManagement_FormClosed(object sender, FormClosedEventArgs e)
        {
            LoadApplicationNames();
            LoadUserSchema();
            RestoreStatus();
        }

        private void editForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            LoadUserSchema();
            RestoreStatus();
        }
        #endregion

        #region lvEnvironments_ItemCheckStateChanged
        /// <summary>
        /// Keeps &lt;All&gt; exclusive. Changing the check on &lt;All&gt; unchecks every other
        /// item, and changing any other item unchecks &lt;All&gt;. Events are off during these
        /// changes so they don't re-enter this handler. The filter is then rebuilt from the checked
        /// items, and users are refiltered and re-ticked.
        /// </summary>
        private void lvEnvironments_ItemCheckStateChanged(object sender, Infragistics.Win.UltraWinListView.ItemCheckStateChangedEventArgs e)
        {
            if (isFirstLoad)
            {
                return;
            }

            _envFilters.Clear();
            lvEnvironments.EventManager.AllEventsEnabled = false;
            // Example: with <All> checked, checking "Test" unchecks <All> and gives filters
            // ["Test"]. Checking <All> again unchecks "Test" and gives ["-1"]. Unchecking <All>
            // itself leaves nothing checked and an empty filter list.
            if (e.Item.Key == "-1")
            {
                foreach (UltraListViewItem viewItem in lvEnvironments.Items)
                {
                    if (viewItem.Key != "-1")
                    {
                        viewItem.CheckState = CheckState.Unchecked;
                    }
                }
            }
            else
            {
                // Relies on an item keyed "-1" being present, as added by LoadEnvironmentNames.
                lvEnvironments.Items["-1"].CheckState = CheckState.Unchecked;
               
            }
            
            lvEnvironments.EventManager.AllEventsEnabled = true;
            foreach (UltraListViewItem viewItem in lvEnvironments.CheckedItems.All)
            {
                _envFilters.Add(viewItem.Key);
            }

            FilterUserOptions();
            RestoreStatus();
        }
        #endregion

        #region lvApplications_ItemCheckStateChanged
        /// <summary>
        /// Same exclusive-&lt;All&gt; rule and refilter sequence as the environment handler,
        /// applied to the application list and _appFilters.
        /// </summary>
        private void lvApplications_ItemCheckStateChanged(object sender, Infragistics.Win.UltraWinListView.ItemCheckStateChangedEventArgs e)
        {
            if (isFirstLoad)
            {
                return;
            }

            _appFilters.Clear();
            lvApplications.EventManager.AllEventsEnabled = false;
            if (e.Item.Key == "-1")
            {
                foreach (UltraListViewItem viewItem in lvApplications.Items)
                {
                    if (viewItem.Key != "-1")
                    {
                        viewItem.CheckState = CheckState.Unchecked;
                    }
                }
            }
            else
            {
                lvApplications.Items["-1"].CheckState = CheckState.Unchecked;
            }
            lvApplications.EventManager.AllEventsEnabled = true;
            foreach (UltraListViewItem viewItem in lvApplications.CheckedItems.All)
            {
                _appFilters.Add(viewItem.Key);
            }

            FilterUserOptions();
            RestoreStatus();
        }
        #endregion

        #region gvUserSettings_CellChange
        /// <summary>
        /// Handles only checkbox cells. The new state is read from the editor's CheckState, since
        /// the edit is still in progress, and written straight to the bound user's IsSelected.
        /// _selectedUsers is then rebuilt from every row's flag before the command bar is updated.
        /// </summary>
        private void gvUserSettings_CellChange(object sender, CellEventArgs e)
        {
            if (e.Cell.EditorResolved is CheckEditor)
            {
                CheckEditor editor = e.Cell.EditorResolved as CheckEditor;
                if (e.Cell.Row.ListObject != null)
                {
                    (e.Cell.Row.ListObject as UserDataInfo).IsSelected = (editor.CheckState == CheckState.Checked);
                }

                _selectedUsers = new UserDataInfoList();
                UserDataInfo user;
                foreach (UltraGridRow row in gvUserSettings.Rows)
                {
                    user = row.ListObject as UserDataInfo;
                    if (user.IsSelected)
                    {
                        _selectedUsers.Add(user);
                    }
                }
                UpdateCommandBar();
            }
        }
        #endregion

        #region gvUserSettings_InitializeRow
        private void gvUserSettings_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            if (e.ReInitialize)
            {
                return;
            }
            UserDataInfo user = e.Row.ListObject as UserDataInfo;
            if (user == null)
            {
                return;
            }
            e.Row.Cells["DisplayName"].Value = user.ForeName + " " + user.SurName;
            if (user.Environments.Count == 0)
            {
                e.Row.Cells["EnvironmentList"].Value = "<none>";
                e.Row.Cells["ApplicationList"].Value = "<none>";
                return;
            }
            if (user.Environments.Count == 1)
            {
                e.Row.Cells["EnvironmentList"].Value = user.Environments[0].Name;
                if (user.Environments[0].Applications.Count == 0)
                {
                    e.Row.Cells["ApplicationList"].Value = "<none>";
                    return;
                }
                if (user.Environments[0].Applications.Count > 0)
                {
                    e.Row.Cells["ApplicationList"].Value = user.Environments[0].Applications.ToString();
                    return;
                }
            }
            else
            {
                e.Row.Cells["EnvironmentList"].Value = user.Environments.ToString();
                int appCount = 0;
                int envCount = 0;
                string envName = string.Empty;
                string appName = string.Empty;
                foreach (EnvironmentInfo env in user.Environments)
                {
                    if ((env.Applications as List<ApplicationInfo>).Count > 0)
                    {
                        envCount++;
                    }
                    foreach (ApplicationInfo app in env.Applications)
                    {
                        appCount++;
                        appName = app.Name;
                        envName = env.Name;
                    }
                }
                if (appCount == 0)
                {
                    e.Row.Cells["ApplicationList"].Value = "<none>";
                    return;
                }
                if (appCount == 1)
                {
                    e.Row.Cells["ApplicationList"].Value = appName;
                    return;
                }
                if (envCount == 1)
                {
                    string appNames = string.Empty;
                    if (!string.IsNullOrEmpty(envName))
                    {
                        // Looks the environment up by name so all of its applications are listed,
                        // not just the last one remembered in the loop.
                        foreach (ApplicationInfo app in user.Environments[envName].Applications)
                        {
                            appNames += app.Name + ",";
                        }
                        if (appNames.Length > 0)
                        {
                            // Drops the trailing comma, turning "x,y," into "x,y".
                            appNames = appNames.Substring(0, appNames.Length - 1);
                        }
                    }
                    e.Row.Cells["ApplicationList"].Value = appNames;
                    return;
                }
                e.Row.Cells["ApplicationList"].Value = "<multiple>";
            }
        }
        #endregion

        #region gvUserSettings_InitializeLayout
        private void gvUserSettings_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
        }
        #endregion

        #region gvUserSettings_BeforeHeaderCheckStateChanged
        /// <summary>
        /// An Indeterminate request is turned into Unchecked and returns without touching the rows.
        /// Otherwise every row's IsSelected cell is set to the header's new state and
        /// _selectedUsers is rebuilt from the bound objects. Checking the header therefore ticks
        /// all rows, including ones filtered out of view.
        /// </summary>
        private void gvUserSettings_BeforeHeaderCheckStateChanged(object sender, BeforeHeaderCheckStateChangedEventArgs e)
        {
            bool selected = false;
            if (e.NewCheckState == CheckState.Indeterminate)
            {
                e.NewCheckState = CheckState.Unchecked;
                return;
            }
            selected = (e.NewCheckState == CheckState.Checked);
            _selectedUsers = new UserDataInfoList();
            UserDataInfo user;
            foreach (UltraGridRow row in gvUserSettings.Rows)
            {
                row.Cells["IsSelected"].SetValue(selected, false);
                user = row.ListObject as UserDataInfo;
                if (user.IsSelected)
                {
                    _selectedUsers.Add(user);
                }
            }
            UpdateCommandBar();
        }
        #endregion

        /// <summary>
        /// Double-clicking a row flips its tick, its selection and its activation together. The
        /// user is added to _selectedUsers unless a user with the same name is already listed, or
        /// removed when ticked before.
        /// </summary>
        private void gvUserSettings_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
        {
            UserDataInfo userData = e.Row.ListObject as UserDataInfo;
            if (userData == null)
            {
                return;
            }
            bool selected = userData.IsSelected;
            e.Row.Cells["IsSelected"].Value = !selected;
            e.Row.Selected = !selected;
            e.Row.Activated = !selected;
            if (!selected)
            {
                if (!_selectedUsers.Exists(delegate(UserDataInfo user) { return (user.UserName == userData.UserName); }))
                {
                    _selectedUsers.Add(userData);
                }
            }
            else
            {
                if (_selectedUsers.Exists(delegate(UserDataInfo user) { return (user.UserName == userData.UserName); }))
                {
                    _selectedUsers.Remove(userData);
                }
            }
            UpdateCommandBar();
        }

        /// <summary>
        /// Reacts only to clicks in the IsSelected column. It toggles the tick, selection and list
        /// membership the same way as a row double-click.
        /// </summary>
        private void gvUserSettings_ClickCell(object sender, ClickCellEventArgs e)
        {
            if (e.Cell.Column.Key.Equals("IsSelected"))
            {
                UserDataInfo userData = e.Cell.Row.ListObject as UserDataInfo;
                if (userData != null)
                {
                    bool selected = userData.IsSelected;
                    e.Cell.Row.Cells["IsSelected"].Value = !selected;
                    e.Cell.Row.Selected = !selected;
                    e.Cell.Row.Activated = !selected;
                    if (!selected)
                    {
                        if (!_selectedUsers.Exists(delegate(UserDataInfo user) { return (user.UserName == userData.UserName); }))
                        {
                            _selectedUsers.Add(userData);
                        }
                    }
                    else
                    {
                        if (_selectedUsers.Exists(delegate(UserDataInfo user) { return (user.UserName == userData.UserName); }))
                        {
                            _selectedUsers.Remove(userData);
                        }
                    }
                    UpdateCommandBar();
                }
            }
        }

        #region SaveFormState
        /// <summary>
        /// Left, top, width and height are saved only in the Normal state, so maximized or
        /// minimized bounds don't overwrite the restored ones. The window state itself is saved
        /// every time.
        /// </summary>
        protected override void SaveFormState()
        {
            if (WindowState == FormWindowState.Normal)
            {
                RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbLogin\MainForm", "Left", this.Left);
                RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbLogin\MainForm", "Top", this.Top);
                RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbLogin\MainForm", "Width", this.Width);
                RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbLogin\MainForm", "Height", this.Height);
            }

            RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbLogin\MainForm", "State", (int)this.WindowState);
        }
        #endregion

        #region LoadFormState
        /// <summary>
        /// Reads the saved bounds and state, falling back to 300, 100, 840 x 637 and Normal. The
        /// state is stored as an int and cast back to FormWindowState.
        /// </summary>
        protected override void LoadFormState()
        {
            this.Left = RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbLogin\MainForm", "Left", 300);
            this.Top = RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbLogin\MainForm", "Top", 100);
            this.Width = RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbLogin\MainForm", "Width", 840);
            this.Height = RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbLogin\MainForm", "Height", 637);
            this.WindowState = (FormWindowState)RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbLogin\MainForm", "State", (int)FormWindowState.Normal);
        }
        #endregion

        /// <summary>
        /// Applies the culture to every registered form and to the message lookup; an empty name
        /// gives the invariant culture. The same language as now only reports "NoChange", while a
        /// new one is recorded, reported and triggers a plugin tooltip reload. Either report is
        /// skipped while panel 2 shows "NewUser", so the Change User message stays.
        /// </summary>
        protected void ChangeLanguage(string LanguageName)
        {
            UIFactory.Instance.ApplyCulture(new CultureInfo(LanguageName));
            MessageFactory.Instance.ApplyCulture(new CultureInfo(LanguageName));

            if (LanguageName == m_runningLanguage)
            {
                if (usbMain.Panels[2].Text != MessageFactory.GetString("NewUser"))
                {
                    UpdateStatus(MessageFactory.GetString("NoChange"));                 
                }
            }
            else
            {
                m_runningLanguage = LanguageName;
                if (usbMain.Panels[2].Text != MessageFactory.GetString("NewUser"))
                {
                    UpdateStatus(MessageFactory.GetString("NewLanguage") + " - " + MessageFactory.GetString(m_runningLanguage));
                }
                ReloadExtensionTooltips();
            }
        }

        /// <summary>
        /// Runs the manual-intervention logon for the current user and language. DefaultEnv comes
        /// back by reference and carries the message text on failure. -2 shows that text, -3
        /// reports "NoChange", -1 shows any text and closes the form, 0 does nothing, and any other
        /// value adopts the session's new user and language. Exceptions are shown and logged.
        /// </summary>
        protected void LogbackInSelection()
        {
            string DefaultEnv = "";
            int allowed = GetAllowConnectionType();
            int Answer = 0;
            int SingleEnvironmentRunning = 0;
            try
            {
                string serverName = "";
                string serverPort = "";

                serverName = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerName", "");
                serverPort = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerPort", ""); ;
                CommonViewHelper._session.CurrLanguage = m_runningLanguage;
                int remoteStatus = CommonViewHelper._session.DbLIManualInterventionLogon(m_username, null, ref Answer, ref SingleEnvironmentRunning, ref DefaultEnv);
                if (remoteStatus == -2)
                {
                    MessageBoxEx.ShowErrorMessage(DefaultEnv, "DbLogin Authenticate");
                }
                else if (remoteStatus == -3)
                {
                    UpdateStatus(MessageFactory.GetString("NoChange"));
                }
                else if (remoteStatus == -1)
                {
                    if (DefaultEnv != "")
                    {
                        MessageBoxEx.ShowErrorMessage(DefaultEnv, "DbLogin Authenticate");
                    }
                    Close();
                }
                else if (remoteStatus != 0)
                {
                    m_username = CommonViewHelper._session.GetUserName();
                    m_runningLanguage = CommonViewHelper._session.GetCurLanguage(CommonViewHelper._session.GetCurEvn());
                }
                
            }
            catch (Exception e1)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Error_Connect_DbLogin_Server") + ": " + e1.Message, "DbLogin");
                ExceptionHelper.ProcessException(e1, "Presentation");
            }
        }
        
        /// <summary>
        /// Tests four flag bits and prints one line for each bit that is set. Only two of them add
        /// to the result: 1 for the Active Directory name/password box (8) and 2 for internal login
        /// (16). For example, 24 gives 3, while 6 gives 0 because the token (2) and AD user (4)
        /// bits add nothing.
        /// </summary>
        protected int GetAllowConnectionType()
        {
            const int DBLIF_ALLOWED_ADUSER_NAME_PWD_BOX = 8;
            const int DBLIF_ALLOWED_TOKEN = 2;
            const int DBLIF_ALLOWED_ADUSER = 4;
            const int DBLIF_ALLOWED_INTERNAL = 16;
            var connectType = 0;
            
            connectType = SyriRia.DbLoginIf.GetAllowedConnectionTypes();
            var Answer = 0;
            if ((connectType & DBLIF_ALLOWED_ADUSER_NAME_PWD_BOX) > 0)
            {
                Answer = Answer + 1;
                System.Console.WriteLine("AD user name password entry allowed");
            }

            if ((connectType & DBLIF_ALLOWED_ADUSER) > 0)
            {
                System.Console.WriteLine("AD user login allowed");
            }

            if ((connectType & DBLIF_ALLOWED_INTERNAL) > 0)
            {
                Answer = Answer + 2;
                System.Console.WriteLine("internal login allowed");
            }
            if ((connectType & DBLIF_ALLOWED_TOKEN) > 0)
            {
                System.Console.WriteLine("AD token allowed");
            }
            return Answer;
        }
        
        /// <summary>
        /// Password change is disabled for guest, Windows and Active Directory name/password
        /// logins, and enabled for every other login type.
        /// </summary>
        protected void EnableChangePassword()
        {
            if ((CommonViewHelper._session.IsGuestUser())
                || (CommonViewHelper._session.DefaultLoginType == Session.LoginTypes.Windows)
                || (CommonViewHelper._session.DefaultLoginType == Session.LoginTypes.ActiveDirectoryUserNamePassword))
            {
                utmMainMenu.Tools["mniChangePassword"].SharedProps.Enabled = false;
                utmMainMenu.Tools["btnChangePassword"].SharedProps.Enabled = false;
            }
            else
            {
                utmMainMenu.Tools["mniChangePassword"].SharedProps.Enabled = true;
                utmMainMenu.Tools["btnChangePassword"].SharedProps.Enabled = true;
            }
        }

        /// <summary>
        /// Rewrites the user and server panels from the current session and default server before
        /// setting panel 2. A message raised after a user or server change therefore appears next
        /// to fresh details. The session calls it through updateStatus.
        /// </summary>
        private void UpdateStatus(string strmsg)
        {
            ServerInfo server = _serverBC.GetDefault();
            usbMain.Panels[0].Text = string.Format(MessageFactory.GetString("STATUSBAR_USER"), CommonViewHelper._session.GetUserName(), GetLoginType());
            usbMain.Panels[1].Text = string.Format(MessageFactory.GetString("STATUSBAR_SERVER"), server.Name, server.Port + string.Empty);
            usbMain.Panels[2].Text = strmsg;
        }

        /// <summary>
        /// Hooks the session's status callback, then connects without a forced login prompt unless
        /// a user was already admitted. If the connection fails, the configuration dialog repeats
        /// until a connection succeeds; cancelling closes the form. Each attempt saves the server
        /// to the registry first. The groups list and its menu item are hidden together, and myIF
        /// is built before LoadExtensionModules because each InitIF call receives it.
        /// </summary>
        private void MainForm_Shown(object sender, EventArgs e)
        {

            CommonViewHelper._session.updateStatus += UpdateStatus;


            if (string.IsNullOrEmpty(m_username))
            {
                if (CommonViewHelper.ConnectDbLoginServer(false))
                {
                    CheckPermitOnDbLoginAdmin();
                }
                else
                {
                    //servernot running -- show the config dialog 
                    ConfigureConnection frm = new ConfigureConnection();
                    do
                    {
                        // The saved name and port are what ConnectDbLoginServer uses on the next
                        // attempt, so they are written before the loop test.
                        if (frm.ShowDialog() != DialogResult.OK) { Close(); return; }

                        RegistryHelper.SaveSetting(string.Empty, "ServerName", frm.Server.Name);
                        RegistryHelper.SaveSetting(string.Empty, "ServerPort", frm.Server.Port + string.Empty);
                    }
                    while (!CommonViewHelper.ConnectDbLoginServer(false));
                    CheckPermitOnDbLoginAdmin();
                }
            }
            else
            {
                CheckPermitOnDbLoginAdmin();
            }

            lvGroups.Visible = false;
            lvGroups.ViewSettingsDetails.ImageSize = Size.Empty;
            // Ties the Manage Groups menu item to the groups list's visibility, which is false
            // here, so the item is hidden.
            utmMainMenu.Tools["mniManageGroups"].SharedProps.Visible = lvGroups.Visible;
            if (lvGroups.Visible)
                SetupGroupsList();

            myIF = new MyDbLIF();
            myIF.tb = this.utmMainMenu.Toolbars["tbCommand"]; // pass the toolbar reference
            myIF.menu = this.utmMainMenu.Toolbars["utbTopMenu"];       // pass the menu bar reference
            myIF.serverListXML = SyriRia.DbLoginIf.GetAppServerListXML(CommonViewHelper._session.GetCurEvn(), "DbArchive");

            LoadExtensionModules();
        }

        private void gvUserSettings_KeyPress(object sender, KeyPressEventArgs e)
        {
        }

        #region event handlers
        /// <summary>
        /// The double-clicked group's user list decides which rows stay ticked. Members are put
        /// into a fresh _selectedUsers, and other rows are unselected and unticked. RestoreStatus
        /// then ticks and selects the members. Example: group {a,b} with rows a and c leaves a
        /// ticked and c unticked.
        /// </summary>
        private void lvGroups_ItemDoubleClick(object sender, Infragistics.Win.UltraWinListView.ItemDoubleClickEventArgs e)
        {
            DbLGroup group = e.Item.Value as DbLGroup;

            if (group == null)
                return;

            _selectedUsers = new UserDataInfoList();
            gvUserSettings.BeginUpdate();

            string username;
            foreach (UltraGridRow row in gvUserSettings.Rows)
            {
                username = row.Cells["UserName"].Value + string.Empty;
                if (group.userList.IndexOf(username)>=0)
                {
                    _selectedUsers.Add(row.ListObject as UserDataInfo);
                }
                else
                {
                    row.Selected = false;
                    row.Cells["IsSelected"].SetValue(false, false);
                }
            }
            gvUserSettings.EndUpdate();
            RestoreStatus();
        }
        #endregion

        /// <summary>
        /// Calls ReloadTooltip on the first extensionCount plugins. The first exception shows its
        /// message and the remaining plugins are skipped.
        /// </summary>
        private void ReloadExtensionTooltips()
        {
            try
            {
                for (int i = 0; i < extensionCount; i++)
                {
                    Object ext = extensions[i];
                    ext.GetType().InvokeMember("ReloadTooltip", BindingFlags.InvokeMethod, null, ext, null);
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
            }
        }
    }
}

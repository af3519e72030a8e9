/*
 * Edits per-application option values for one or more users, arranged as a tree of environments,
 * applications and options. OnLoad loads full user data for UserNames, derives _commonUser (what
 * the selected users share) and builds the tree and environment combo from it. Selecting a node
 * moves the environment and application combos, which rebind the grid to each option's distinct
 * values. Grid edits and the context-menu actions change the data in memory, set _isDirty and
 * rebuild the tree. SaveChanges then writes each selected user's entries back through UserBC.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common;
using ZALBEREN.Infrastructure.Common.Exceptions;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinToolTip;
using SyriRia;

using UserDataInfoList = DbLogin.BusinessEntities.UserDataInfoList;
using UserDataInfo = DbLogin.BusinessEntities.UserDataInfo;
using DbLogin.CommonUtils;
using Console = System.Console;

namespace DbLogin.AdminConsole {
    public partial class UserOptionsEdit:FormBase
    {
        /// <summary>
        /// Sentinel put first in an option's value list when the selected users hold more than one
        /// distinct value. While a cell shows it, AfterCellUpdate and UpdateTreeValues leave the
        /// option alone, so each user keeps their own value.
        /// </summary>
        private const string RETAIN_DIFFER_VALUE = "<Retain Differing Values>";
        /// <summary>
        /// True when more than one user name was given; set by LoadInitializeData. It picks the
        /// root node text, whether the tree lists raw option values or a per-option summary across
        /// users, the wording of the "nothing left to add" messages and whether the root node gets
        /// a user-name tooltip.
        /// </summary>
        private bool isMultiple;
        /// <summary>
        /// Tree key of the environment and application last focused, in the form tRoot_{env}_{app},
        /// such as tRoot_Live_Sales. RestoreSelectedNode reselects it after each rebuild, and
        /// UpdateTreeValues and gvOptions_ClickCell append _{option} to it to reach an option node.
        /// </summary>
        private string _curSelectedNodeKey = string.Empty;

        /// <summary>
        /// Set by in-memory changes so btnCancel_Click can offer to save. AddEnvironmentDialog and
        /// AddApplicationDialog copy the dialog's own flag into it, which can set it back to false.
        /// </summary>
        private bool _isDirty;
        /// <summary>
        /// Result of the last validated grid edit; a failed edit is marked on the row and is not
        /// written into any user's options.
        /// </summary>
        private bool _isValidateFailed;
        private string selectedApp = string.Empty;
        private string selectedAppVersion = string.Empty;
        /// <summary>
        /// Per-user data being edited, and the data SaveChanges writes back. LoadCommonUserOptions
        /// replaces the list the caller supplied with data loaded for UserNames.
        /// </summary>
        private UserDataInfoList _selectedUsers = new UserDataInfoList();
        /// <summary>
        /// The values the selected users share, as built by UserBC.GetCommonUserInformation,
        /// UserDataInfoList.GetCommon or the add-environment dialog. The tree, both combos and
        /// cboDefaultEnv are built from it, and edits are applied to it alongside each user so the
        /// display matches the per-user data.
        /// </summary>
        private UserDataInfo _commonUser;
        /// <summary>
        /// User names set by the caller before the form loads; their count decides single or
        /// multiple mode, and they are passed on to the add and copy dialogs.
        /// </summary>
        private List<string> _userNames = new List<string>();

        /// <summary>
        /// One entry per option shown in the grid, rebuilt by each BindingGridWithOptions call.
        /// gvOptions_InitializeRow and gvOptions_ClickCellButton read value lists from it by option
        /// name, and InitializeRow appends schema values to those same lists.
        /// </summary>
        private List<OptionValue> optValues = new List<OptionValue>();
        private UserBC _userBC = new UserBC();
        private ServerBC _serverBC = new ServerBC();
        private Constants Constants = new Constants();
        /// <summary>
        /// Schema of the application last bound, kept between bindings; BindingGridWithOptions and
        /// UpdateDetailValues create a new one only when the application name or version differs
        /// from its ApplicationName and Version. While it is null, AfterCellUpdate skips
        /// validation.
        /// </summary>
        private SchemaValidation _schemValidate = null;
        /// <summary>
        /// Application behind the current application combo item; gvOptions_InitializeRow treats
        /// opaque constraints only while it is set.
        /// </summary>
        private ApplicationInfo selectedApplication = null;
        /// <summary>
        /// Per-option constraints of _schemValidate, indexed by option name, with null for an
        /// option that has none. The ConstraintType values externalList, oneOf and opaque choose
        /// how InitializeRow and AfterCellUpdate handle a row.
        /// </summary>
        private ConstraintInfoList constraintList;

        /// <summary>
        /// Shared drop-down editor for the DefaultEnvironment row, filled once in OnLoad with the
        /// names of the common user's environments as both value and text.
        /// </summary>
        UltraComboEditor cboDefaultEnv;      
        /// <summary>
        /// Shared drop-down editor for the DefaultLanguage row; its values are LanguageDict keys
        /// and its texts the matching names, so the cell's Value holds a key such as fr-FR.
        /// </summary>
        UltraComboEditor cboDefaultLanguage;
        /// <summary>
        /// Maps stored language codes to display names, with UseWindowsDefault standing for an
        /// empty stored value. Lookups use the indexer, so every stored DefaultLanguage value must
        /// be one of these keys or empty, or tree building throws KeyNotFoundException.
        /// </summary>
        Dictionary<string, string> LanguageDict;

        /// <summary>
        /// Set by the caller before the form is shown; OnLoad reads it to load the users.
        /// </summary>
        public List<string> UserNames
        {
            get { return _userNames; }
            set { _userNames = value; }
        }

        /// <summary>
        /// list of users that are the distinct difference in the db to _commonUser
        /// </summary>
        public UserDataInfoList SelectedUsers
        {
            // Whatever the caller sets here is used for the single-user title in
            // LoadInitializeData and is then replaced in LoadCommonUserOptions by data loaded for
            // UserNames.
            get { return _selectedUsers; }
            set { _selectedUsers = value; }
        }

        /// <summary>
        /// Extension objects searched by FindExtension, which calls a GetName method on each by
        /// reflection.
        /// </summary>
        private object[] _extensions;
        private int _extensionCount;

        /// <summary>
        /// Number of entries of extensions that FindExtension searches; it is set separately from
        /// the array, so it must not exceed the array's length, and zero or less turns the lookup
        /// off.
        /// </summary>
        public int extensionCount
        {
            set { _extensionCount = value; }
            get { return _extensionCount; }
        }

        public object[] extensions
        {
            set { _extensions = value; }
            get { return _extensions; }
        }

        /// <summary>
        /// Only builds the controls; loading waits for OnLoad, so UserNames and the extension
        /// properties can be set between construction and showing.
        /// </summary>
        public UserOptionsEdit()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Loads in a fixed order: language map, form title, user data and common user,
        /// default-value editors, then the tree. Each step uses what the one before it produced,
        /// and an exception in any of them is logged and reported as a loading error before
        /// base.OnLoad runs.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            try
            {
                Cursor = Cursors.WaitCursor;
                Stopwatch sw = Stopwatch.StartNew();

                // Built before BuildTree, which looks up DefaultLanguage values in it, and before
                // cboDefaultLanguage, which lists its entries.
                LanguageDict = new Dictionary<string, string>();
                LanguageDict.Add("UseWindowsDefault","[Use Windows Default]");
                LanguageDict.Add("en-GB", "English");
                LanguageDict.Add("en-US", "United States");
                LanguageDict.Add("es-ES", "Spanish");
                LanguageDict.Add("fr-FR", "French");
                LanguageDict.Add("de-DE", "German");
                LanguageDict.Add("pt-PT", "Portuguese");

                // LoadInitializeData runs before LoadCommonUserOptions, so in single-user mode the
                // title reads the SelectedUsers list supplied by the caller, not the one loaded
                // here.
                LoadInitializeData();
                LoadCommonUserOptions();

                // The cast needs Environments to be a List<EnvironmentInfo>; deleted environments
                // are not filtered out here.
                cboDefaultEnv = new UltraComboEditor();
                foreach (EnvironmentInfo item in ((List<EnvironmentInfo>)this._commonUser.Environments))
                    cboDefaultEnv.Items.Add(item.Name, item.Name);

                cboDefaultLanguage = new UltraComboEditor();
                foreach (string item in this.LanguageDict.Keys)
                    this.cboDefaultLanguage.Items.Add(item, this.LanguageDict[item]);
                

                // Needs _commonUser and LanguageDict, both set above.
                BuildTree();

                sw.Stop();
                Console.WriteLine("Building User Option Edit form in : " +sw.Elapsed.TotalSeconds+" (s)");
                // Maps Enter while a cell is being edited to ExitEditMode, which
                // gvOptions_BeforePerformAction cancels and turns into a move to the next row's
                // Value cell.
                gvOptions.KeyActionMappings.Add(new GridKeyActionMapping(Keys.Enter, UltraGridAction.ExitEditMode, 0, UltraGridState.InEdit, SpecialKeys.All, 0));
                // Lets the errors that gvOptions_AfterCellUpdate sets with DataRow.SetColumnError
                // show on the cells.
                gvOptions.DisplayLayout.Override.SupportDataErrorInfo = Infragistics.Win.UltraWinGrid.SupportDataErrorInfo.CellsOnly;

                UIFactory.Instance.AddForm(this);

                Cursor = Cursors.Default;
            }
            catch (Exception exception)
            {
                // A failed load leaves the form open with whatever part of the data had been
                // loaded.
                ExceptionHelper.ProcessException(exception, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.DATALOADING_ERROR);
            }

            base.OnLoad(e);
        }


        /// <summary>
        /// Linear search over the first extensionCount entries, returning the first whose GetName
        /// result equals name exactly, or null for an empty name, a non-positive count or no match.
        /// Each object needs a public GetName method returning a string; otherwise InvokeMember
        /// throws, and GetExternalListValues calls this outside its try block.
        /// </summary>
        private object FindExtension(string name)
        {
            if (name == "")
            {
                return null;
            }

            if (extensionCount < 1)
            {
                return null;
            }

            for (int i = 0; i < extensionCount; i++)
            {
                string extName;
                object obj = extensions[i];
                extName = (string)obj.GetType().InvokeMember("GetName", BindingFlags.InvokeMethod, null, obj, new object[0]);
                if (extName == name)
                {

                    return obj;
                }
            }
            return null;
        }
        #region Public Methods

        /// <summary>
        /// Invoke add enviroment to application dialog
        /// </summary>
        private void AddEnvironmentDialog()
        {
            // Offers the server environments that the common user lacks or has only as deleted;
            // with none left it shows a message and returns. Example: the server has Live, Test
            // and Dev, the common user has Live and a deleted Test, so Test and Dev are offered.
            List<EnvironmentInfo> availableEnvinment = GetEnvironmentToAddList();

            if (availableEnvinment.Count == 0)
            {
                if (isMultiple)
                {
                    MessageBoxEx.ShowErrorMessage(Constants.ALL_USER_CONFIGURED);
                }
                else
                {
                    // Nodes[0] is the root, whose text is the user's full name in single-user
                    // mode.
                    MessageBoxEx.ShowErrorMessage(string.Format(Constants.ZERO_USER_CONFIGURED, tvSettings.Nodes[0].Text));
                }
                return;
            }

            // The dialog receives both the common user and the per-user list; on OK its
            // SelectedUserInfo becomes the new common user.
            AddEnvironmentDialog dialog = new AddEnvironmentDialog();
            dialog.UserNames = _userNames;
            dialog.SelectedUserInfo = _commonUser;
            dialog.SelectedUsers = _selectedUsers;
            dialog.EnvironmentToAdds = availableEnvinment;

            if (DialogResult.OK == dialog.ShowDialog())
            {
                // Maybe use for check changes
                _isDirty = dialog.IsDirty;

                // Clearing and pumping messages lets the emptied tree repaint before BuildTree,
                // which clears the nodes again itself.
                tvSettings.Nodes.Clear();
                Application.DoEvents();

                _commonUser = dialog.SelectedUserInfo;
                BuildTree();
            }
        }

        /// <summary>
        /// Returns the server environment list minus those the common user holds undeleted. When
        /// there is no common user or it has no environments, the whole server list is returned
        /// unchanged.
        /// </summary>
        private List<EnvironmentInfo> GetEnvironmentToAddList()
        {
            List<EnvironmentInfo> availableEnvList = new ServerBC().GetEnvironmentInfoList();
            List<string> displayedEnvironment = GetDisplayedEnvironments();

            List<EnvironmentInfo> returnList = new List<EnvironmentInfo>();

            if (_commonUser != null && _commonUser.Environments.Count > 0)
            {
                foreach (EnvironmentInfo item in availableEnvList)
                {
                    EnvironmentInfo commonEnv = _commonUser.Environments[item.Name];

                    if (commonEnv != null)
                    {
                        if (commonEnv.IsDeleted)
                        {
                            returnList.Add(item);
                        }
                    }
                    else
                    {
                        returnList.Add(item);
                    }
                }
            }
            else
            {
                return availableEnvList;
            }

            return returnList;
        }


        private List<string> GetDisplayedEnvironments()
        {
            return new List<string>();
        }
        /// <summary>
        /// Get Application to ride the dialog box
        /// </summary>
        private void AddApplicationDialog()
        {
            string selectedEnvName = string.Empty;

            if (tvSettings.SelectedNodes.Count == 0)
            {
                return;
            }

            // Acts only on an environment node (level 1), whose text is the environment name.
            // Applications already allocated to the common user there are left out, and with none
            // left the message names either all users or the single user.
            if (tvSettings.SelectedNodes[0].Level == 1)
            {
                selectedEnvName = tvSettings.SelectedNodes[0].Text;
                

                List<ApplicationInfo> applicationToChoose = GetApplicationToChoose(selectedEnvName);
                if (applicationToChoose.Count == 0)
                {
                    if (isMultiple)
                    {
                        MessageBoxEx.ShowErrorMessage(string.Format(Constants.ALL_USER_ALL_APPS_CONFIGURED_0, selectedEnvName));
                    }
                    else
                    {
                        MessageBoxEx.ShowErrorMessage(string.Format(Constants.PARAM0_APPNAME_CONFIGURED_IN_ALL_ENV_PARAM1, tvSettings.Nodes[0].Text, selectedEnvName));
                    }

                    return ;
                }

                AddApplicationDialog dialog = new AddApplicationDialog();
                dialog.TargetEnvironment = selectedEnvName;
                dialog.UserNames = _userNames;
                // True whenever any user is loaded, a single user included, unlike isMultiple,
                // which needs two or more names.
                dialog.IsMultipleUser = (_selectedUsers.Count > 0);
                dialog.SelectedUser = _commonUser;
                dialog.SelectedUsers = _selectedUsers;
                dialog.ApplicationToChoose = applicationToChoose;

                if (DialogResult.OK == dialog.ShowDialog())
                {
                    // The common user is recomputed from the per-user list rather than taken from
                    // the dialog, so the tree shows what the dialog left in each user's data.
                    _commonUser = _selectedUsers.GetCommon();
                    // Maybe use for check changes
                    _isDirty = dialog.IsDirty;

                    tvSettings.Nodes.Clear();
                    Application.DoEvents();
                    BuildTree();
                }
            }
        }

        /// <summary>
        /// Re-build common user information after added only the application that commonuser doesn't contain
        /// </summary>
        private void RebuildCommnonUser()
        {
            _commonUser = new UserBC().GetCommonUserInformation(_selectedUsers);
        }

        /// <summary>
        /// Returns schema-list applications that the environment hosts on the server, matched by
        /// name and version ignoring case and skipping deleted entries, and that the common user
        /// does not hold undeleted there. Example: the server environment hosts Sales 2.0 and Stock
        /// 1.1, the schema list has both, the user has Sales 2.0, so Stock 1.1 is returned. An
        /// environment missing on the server yields an empty list.
        /// </summary>
        private List<ApplicationInfo> GetApplicationToChoose(string envName)
        {
            List<ApplicationInfo> returnList = new List<ApplicationInfo>();

            EnvironmentInfo envInfo = new ServerBC().GetEnvironment(envName);
            
            if (envInfo == null)
                return returnList;
            
            // The caller passes a node text from the tree, which BuildTreeFromSelectedUser makes
            // from _commonUser's environment names, so the environment is present here.
            List<ApplicationInfo> allocatedApps = _commonUser.Environments[envName].Applications.TrimDeleted();
            List<ApplicationInfo> availabeSchemaList = new ServerBC().DbCSGetSchemaList();
            List<ApplicationInfo> existSchema = new List<ApplicationInfo>();
            
            foreach (ApplicationInfo appSchema in availabeSchemaList)
            {
                bool isSchemaExist = false;
                bool isAllocatecExisted = false;
                // appSchema.Version is lowered without a null check, so every schema-list entry
                // needs a version; an allocated entry with a null version simply fails to match.
                isSchemaExist = envInfo.Applications.Exists(delegate(ApplicationInfo app)
                     { return ((app.Name.ToLower() == appSchema.Name.ToLower()) && (!app.IsDeleted) && (app.Version != null && app.Version.ToLower() == appSchema.Version.ToLower())); });

                isAllocatecExisted = allocatedApps.Exists(delegate(ApplicationInfo app)
                    { return ((app.Name.ToLower() == appSchema.Name.ToLower()) && (!app.IsDeleted) && (app.Version != null && app.Version.ToLower() == appSchema.Version.ToLower())); });
                
                if (isSchemaExist && !isAllocatecExisted)
                {
                    returnList.Add(appSchema);
                }

            }
            
            return returnList;
        }

        /// <summary>
        /// Invoke copy selected node dialog
        /// </summary>
        private void CopyApplicationOptions()
        {
            string selectedApp = string.Empty;
            string selectedEnv = string.Empty;
            ApplicationInfo applicationToCopy = null;

            CopyApplicationOptions dialog = new CopyApplicationOptions();
            
            // UpdateContextMenu offers this action only on application nodes (level 2), the case
            // read here: the node text is the application, its parent's text the environment and
            // its Tag the ApplicationInfo.
            if (tvSettings.SelectedNodes[0].Level == 2)
            {
                selectedApp = tvSettings.SelectedNodes[0].Text;
                selectedEnv = tvSettings.SelectedNodes[0].Parent.Text;
                applicationToCopy= tvSettings.SelectedNodes[0].Tag as ApplicationInfo;
            }

            // Stops when every other undeleted server environment already hosts the application
            // and the common user has more than one environment. Example: server environments Live
            // and Test both host Sales, so copying Sales from Live is refused.
            if (IsAppPresentInAllEnvironment(selectedEnv, applicationToCopy) && (_commonUser.Environments.Count > 1))
            {
                MessageBoxEx.ShowInformationMessage(string.Format(Constants.CANNOT_COPY_APP_PARAM1_ALL_ENV, selectedApp + " " + applicationToCopy.Version));
                return;
            }

            // Candidate targets are server environments hosting this application, other than the
            // source.
            List<EnvironmentInfo> environmentsToCopy = GetAvailableEnvironmentForApplicationCopy(selectedEnv, applicationToCopy);

            if (environmentsToCopy.Count == 0) 
            {
                MessageBoxEx.ShowInformationMessage(string.Format(Constants.CANNOT_COPY_APP_PARAM1_ANY_ENV, selectedApp + " " + applicationToCopy.Version));
                return;
            }

            dialog.AvailableEnvironments = environmentsToCopy;

            if (DialogResult.OK == dialog.ShowDialog())
            {
                // Get environment wanted to copy
                EnvironmentInfo envToCopy = dialog.CopyToEnvironment;

                // Coppy option to all users
                CopyApplicationToEnvironment(selectedEnv, envToCopy, applicationToCopy, dialog.IsLeaveExisting);

                // Re-build tree
                BuildTree();

                // Set after the tree rebuild; the copies live only in memory until SaveChanges.
                _isDirty = true;
            }
        }
        /// <summary>
        /// True when each undeleted server environment other than focusedEnv hosts appToCopy, as
        /// ApplicationInfoList.IsExisted judges it, and also when there is no other environment.
        /// The first environment missing it ends the search.
        /// </summary>
        private bool IsAppPresentInAllEnvironment(string  focusedEnv, ApplicationInfo appToCopy)
        {
            bool present = true;
            
            List<EnvironmentInfo> allEnvList = new ServerBC().GetEnvironmentInfoList();
            foreach (EnvironmentInfo env in allEnvList)
            {
                if (env.Name != focusedEnv && !env.IsDeleted)
                {
                    if (!env.Applications.IsExisted(appToCopy))
                    {
                        present = false;
                        break; 
                    } 
                }
            }

            return present;
        }

        /// <summary>
        /// Applies the copy to the common user and then to each selected user. Per target: a
        /// missing environment is created holding the application; a missing application is added;
        /// a deleted one is replaced; an undeleted one is replaced only when isLeaveExisting is
        /// false. Replacements are flagged IsDirty and not IsNew.
        /// </summary>
        private void CopyApplicationToEnvironment(string sourceEnvName, EnvironmentInfo envToCopy, ApplicationInfo appToCopy, bool isLeaveExisting)
        {
            ApplicationInfo newApp = appToCopy.Copy();
            newApp.IsNew = true;           
            
            if (_commonUser.Environments[envToCopy.Name] != null)
            {               
                if (_commonUser.Environments[envToCopy.Name].Applications[appToCopy.Name] == null)
                {
                    _commonUser.Environments[envToCopy.Name].Applications.Add(newApp);
                }
                else
                {
                    newApp.IsNew = false;
                    newApp.IsDirty = true;

                    if (_commonUser.Environments[envToCopy.Name].Applications[appToCopy.Name].IsDeleted)
                    {
                        _commonUser.Environments[envToCopy.Name].Applications[appToCopy.Name] = newApp;
                    }
                    else if (!isLeaveExisting)
                    {
                        newApp.IsDeleted = false;
                        _commonUser.Environments[envToCopy.Name].Applications[appToCopy.Name] = newApp;
                    }

                }
            }
            else
            {
                EnvironmentInfo newEnv = new EnvironmentInfo();
                newEnv.IsNew = true;
                newEnv.Name = envToCopy.Name;
                newEnv.Description = envToCopy.Description;                
                newEnv.Applications.Add(appToCopy);

                _commonUser.Environments.Add(newEnv);
            }

            foreach (UserDataInfo user in _selectedUsers)
            {
                // Each user copies their own application entry from the source environment, so
                // per-user values are kept rather than the common values; every selected user must
                // have that environment and application, since the lookup has no null check.
                ApplicationInfo appCopy = user.Environments[sourceEnvName].Applications[appToCopy.Name].Copy();

                if (user.Environments[envToCopy.Name] != null)
                {
                    if (user.Environments[envToCopy.Name].Applications[appToCopy.Name] == null)
                    {
                        user.Environments[envToCopy.Name].Applications.Add(appCopy);
                    }
                    else
                    {
                        appCopy.IsNew = false;
                        appCopy.IsDirty = true;

                        if (user.Environments[envToCopy.Name].Applications[appToCopy.Name].IsDeleted)
                        {
                            user.Environments[envToCopy.Name].Applications[appToCopy.Name] = appCopy;
                        }
                        else if (!isLeaveExisting)
                        {
                            appCopy.IsDeleted = false;
                            user.Environments[envToCopy.Name].Applications[appToCopy.Name] = appCopy;
                        }

                    }
                }
                else
                {
                    EnvironmentInfo newEnv = new EnvironmentInfo();
                    newEnv.IsNew = true;
                    newEnv.Name = envToCopy.Name;
                    newEnv.Description = envToCopy.Description;
                    newEnv.Applications.Add(appCopy);

                    user.Environments.Add(newEnv);

                }

            }
        }
        /// <summary>
        /// Starts from the server environments that host appToCopy, skips the source by name
        /// ignoring case, reloads each candidate with GetEnvironment and keeps it if its
        /// application list contains appToCopy. Names are deduplicated by exact match, so Live and
        /// live would both stay.
        /// </summary>
        private List<EnvironmentInfo> GetAvailableEnvironmentForApplicationCopy(string sourceEnvName, ApplicationInfo appToCopy)
        {
            List<EnvironmentInfo> returnList = new List<EnvironmentInfo>();

            List<EnvironmentInfo> avaibleEnv = new ServerBC().GetEnvironmentByApplicationInfo(appToCopy);
            

            foreach (EnvironmentInfo env in avaibleEnv)
            {
                if (env.Name.ToLower() == sourceEnvName.ToLower())
                    continue;

                ApplicationInfoList allocatedAppInEnv = new ServerBC().GetEnvironment(env.Name).Applications;
                bool exist = false;
                
                exist = allocatedAppInEnv.IsExisted(appToCopy);

                if (exist)
                {
                    // Duplicate check
                    if (!returnList.Exists(delegate(EnvironmentInfo dEnv) { return dEnv.Name == env.Name; }))
                    {
                        returnList.Add(env);
                    }
                    
                }

            }

            return returnList;
        }

        

        /// <summary>
        /// Invoke Copy enviroment dialog
        /// </summary>
        private void CopyEnvironmentOptions()
        {
            CopyEnvironmentOptions dialog = new CopyEnvironmentOptions();
            dialog.UserNames = _userNames;
            dialog.SelectUserInfo = _commonUser;

            if (tvSettings.SelectedNodes.Count == 0)
            {
                return;
            }


            string focusedEnvName = string.Empty;
            // The focused environment comes from an environment node (level 1) and stays empty for
            // any other level; UpdateContextMenu offers this action only on level 1.
            if (tvSettings.SelectedNodes[0].Level == 1)
            {
                focusedEnvName = tvSettings.SelectedNodes[0].Text;
            }

            dialog.FocusedEnvName = focusedEnvName;

            if (DialogResult.OK == dialog.ShowDialog())
            {
                // Each selected user gets their own source applications filtered by the target
                // environment, then the common user gets its filtered applications. An existing
                // target is undeleted; with IsLeaveExisting only applications it lacks are added,
                // otherwise same-named ones are replaced too; a missing target is added as a new
                // environment.
                string targetEnvName = dialog.SelectedEnvironment;

                ApplicationInfoList focusedEnvApps = _commonUser.Environments[focusedEnvName].Applications;

                // Asks for confirmation when some user's applications would not all be carried
                // over; a No answer ends the copy with nothing changed.
                if (IsValidEnvironmentCopyData(focusedEnvName, targetEnvName))
                {
                    foreach (UserDataInfo item in _selectedUsers)
                    {
                        // Reads the user's in-memory source applications when present, so unsaved
                        // edits are copied too.
                        ApplicationInfoList listApps = GetApplicationWithinUserByEnvironment(item.UserName, focusedEnvName, targetEnvName);

                        EnvironmentInfo newEnv = new EnvironmentInfo();
                        newEnv.Name = targetEnvName;
                        newEnv.IsNew = true;
                        if (item.Environments[targetEnvName] != null)
                        {
                            item.Environments[targetEnvName].IsDeleted = false ;

                            if (dialog.IsLeaveExisting)
                            {
                                // Leave existing
                                foreach (ApplicationInfo app in listApps)
                                {
                                    if (item.Environments[targetEnvName].Applications[app.Name] == null)
                                    {
                                        item.Environments[targetEnvName].Applications.Add(app);
                                    }
                                }
                            }
                            else
                            {
                                
                                foreach (ApplicationInfo app in listApps)
                                {
                                    if (item.Environments[targetEnvName].Applications[app.Name] == null)
                                    {
                                        item.Environments[targetEnvName].Applications.Add(app);
                                    }
                                    else
                                    {
                                        item.Environments[targetEnvName].Applications[app.Name] = app;
                                    }
                                }
                            }
                        }
                        else
                        {
                            newEnv.Applications = listApps;
                            item.Environments.Add(newEnv);
                        }

                        

                    }

                    // Copy to commonuser
                    EnvironmentInfo user = new EnvironmentInfo();
                    user.IsNew = true;
                    user.IsDeleted = false;
                    user.Name = targetEnvName;

                    // The common user's source applications are filtered against the target
                    // environment the same way as each user's.
                    ApplicationInfoList listAppsCommon = _serverBC.GetApplicationsWithMasterContraints(targetEnvName,
                                                                        _commonUser.Environments[focusedEnvName].Applications);
                    if (_commonUser.Environments[targetEnvName] != null)
                    {
                        _commonUser.Environments[targetEnvName].IsDeleted = false;

                        if (dialog.IsLeaveExisting)
                        {
                            // Leave existing
                            foreach (ApplicationInfo app in listAppsCommon)
                            {
                                if (_commonUser.Environments[targetEnvName].Applications[app.Name] == null)
                                {
                                    _commonUser.Environments[targetEnvName].Applications.Add(app);
                                }
                            }
                        }
                        else
                        {
                            foreach (ApplicationInfo app in listAppsCommon)
                            {
                                if (_commonUser.Environments[targetEnvName].Applications[app.Name] == null)
                                {
                                    _commonUser.Environments[targetEnvName].Applications.Add(app);
                                }
                                else
                                {
                                    _commonUser.Environments[targetEnvName].Applications[app.Name] = app;
                                }
                            }
                            
                        }
                    }
                    else
                    {
                        user.Applications = listAppsCommon;
                        _commonUser.Environments.Add(user);
                    }

                    // Rebuilds from _commonUser; each user's copies wait for SaveChanges.
                    BuildTree();
                    _isDirty = true;
                }
            }
        }

        /// <summary>
        /// Get Application based on Environment
        /// </summary>
        /// <param name="userName"></param>
        /// <param name="sourceEnvName"></param>
        /// <param name="targetEnvName"></param>
        /// <returns></returns>
        private ApplicationInfoList GetApplicationWithinUserByEnvironment(string userName, string sourceEnvName, string targetEnvName)
        {
            
            // The user's applications as edited here; GetApplicationsWithMasterContraints copies them.
            ApplicationInfoList allocatedAppInTarget = null;
            // Uses the named user's in-memory source applications when the user is in
            // _selectedUsers and has that environment, the last match winning; otherwise it reads
            // that user's applications from the server. The result is then filtered against
            // targetEnvName.
            foreach (UserDataInfo user in _selectedUsers)
            {
                if (user.UserName == userName && user.Environments[sourceEnvName] != null)
                {
                    allocatedAppInTarget = user.Environments[sourceEnvName].Applications;
                }
            }
            if (allocatedAppInTarget == null)
            {
                allocatedAppInTarget = new ServerBC().GetApplicationsByUserAndEnvName(userName, sourceEnvName);
            }
            return new ServerBC().GetApplicationsWithMasterContraints(targetEnvName, allocatedAppInTarget);
        }

        /// <summary>
        /// Compares, per user, the source applications with what survives the target filter; the
        /// first missing one ends that user's check, and any miss leads to a single yes/no
        /// question. Example: a user has Sales and Stock in Test, Live only hosts Sales, so Stock
        /// is missing and the user is asked. Every selected user must have the source environment,
        /// read without a null check.
        /// </summary>
        private bool IsValidEnvironmentCopyData(string sourceEnvName, string targetEnvName)
        {
            bool continueProcess = true;

            foreach (UserDataInfo user in _selectedUsers)
            {
                ApplicationInfoList allocatedAppInTarget = GetApplicationWithinUserByEnvironment(user.UserName, sourceEnvName, targetEnvName);
                ApplicationInfoList listApps = user.Environments[sourceEnvName].Applications;

                foreach (ApplicationInfo app in listApps)
                {
                    if (!allocatedAppInTarget.IsExistedWithDeleted(app))
                    {
                        continueProcess = false;
                        break;
                    }
                }
            }
            if (!continueProcess)
            {
                DialogResult question = MessageBoxEx.ShowYesNoConfirmation(Constants.COPY_APPLICATION_MESSAGE);
                return question == DialogResult.Yes;
            }
            else
            {
                return true;
            }
        }
        #endregion

        /// <summary>
        /// remove specified environment node from tree
        /// set all user config environment to delete
        /// </summary>
        private void DeleteEnvironment()
        {
            string selectedEnv = string.Empty;
            string userName = string.Empty;

            if (tvSettings.SelectedNodes.Count == 0)
            {
                return;
            }

            // Acts only on an environment node. Deletion is a flag: IsDeleted is set on the common
            // user's and each user's entry, BuildTree hides flagged environments and SaveChanges
            // deletes them from the store.
            if (tvSettings.SelectedNodes[0].Level == 1)
            {
                selectedEnv = tvSettings.SelectedNodes[0].Text;
                userName = tvSettings.SelectedNodes[0].Parent.Tag.ToString();
                // An environment named live, in any case, is never deleted here.
                if (selectedEnv.ToLower().Equals("live"))
                {
                    MessageBoxEx.ShowErrorMessage(Constants.NOT_DELETE_ENV_LIVE);
                    return ;
                }

                if (DialogResult.No == MessageBox.Show(Constants.DELETE_CONFIRM, Constants.DBLOGIN_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                {
                    return;
                }

                // The node is removed at once; BuildTree below rebuilds the whole tree anyway.
                tvSettings.SelectedNodes[0].Remove();

                if (_commonUser.Environments[selectedEnv] != null)
                {
                    _commonUser.Environments[selectedEnv].IsDeleted = true;
                    _isDirty = true;
                }

                foreach (UserDataInfo item in _selectedUsers)
                {
                    if (item.Environments[selectedEnv] != null)
                    {
                        item.Environments[selectedEnv].IsDeleted = true;
                    }
                }

                
                BuildTree();
                _isDirty = true;
            }
        }

        /// <summary>
        /// remove specified application node from tree
        /// set application to delete from all user
        /// </summary>
        private void DeleteApplication()
        {
            string selectedApp = string.Empty;
            string selectedEnv = string.Empty;
            string userName = string.Empty;

            if (tvSettings.SelectedNodes.Count == 0)
            {
                return;
            }

            // Acts only on an application node; the application is removed by name through
            // ApplicationInfoList.Delete from the common user and from each user, every one of
            // whom must have the environment.
            if (tvSettings.SelectedNodes[0].Level == 2)
            {
                selectedApp = tvSettings.SelectedNodes[0].Text;
                selectedEnv = tvSettings.SelectedNodes[0].Parent.Text;

                // The DbLogin application, in any case, is refused.
                if (selectedApp.ToLower() == "dblogin")
                {
                    MessageBoxEx.ShowWarningMessage(Constants.DBLOGIN_NOT_DELETED);
                    return;
                }

                if (DialogResult.No == MessageBox.Show(Constants.DELETE_CONFIRM, Constants.DBLOGIN_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                {
                    return;
                }
            
                tvSettings.SelectedNodes[0].Remove();

                _commonUser.Environments[selectedEnv].Applications.Delete(selectedApp);

                foreach (UserDataInfo item in _selectedUsers)
                {
                    item.Environments[selectedEnv].Applications.Delete(selectedApp);
                }
            }

            // These two run for any selected level, including when nothing was deleted.
            BuildTree();
            _isDirty = true;
        }

        /// <summary>
        /// only handle crating the xml string for each user where there is environment data present in that user 
        /// is used (as well as overwriting environment config)
        /// if the user has no environments, is not in db
        /// </summary>
        private bool SaveChanges()
        {
            // Writes nothing while any grid row has a column error. Otherwise each user's
            // environments are written one by one; an exception stops the loop at that point,
            // reports a save error and returns false.
            if (!InputValid())
            {
                MessageBoxEx.ShowErrorMessage(Constants.DATA_CORRECTION_MESSAGE);
                return false;
            }

            try
            {
                // Only the per-user entries are written; _commonUser is not saved, so an edit
                // reaches the store only if it was also applied to each user.
                foreach (UserDataInfo user in _selectedUsers)
                {
                    
                    foreach(EnvironmentInfo env in user.Environments)
                    {
                        // env is directly set to delete field
                        if (env.IsDeleted)
                        {
                            // A flagged environment is removed whole and its applications are not
                            // written.
                            _userBC.DeleteEnvironmentFromUser(user.UserName, env.Name);
                        }
                        else
                        {
                            if (env.Applications.Count > 0)
                            {
                                // When every application in the environment is flagged deleted,
                                // DbLogin is first written as an empty <DbLogin/> element and then
                                // deleted, the same as for an environment with no applications.
                                if (CountActualApp(env) == 0)
                                {
                                    // Set DblogintoBlank
                                    _userBC.SetUserAppSettingsXML(user.UserName, env.Name, "DbLogin", "<DbLogin/>");
                                    _userBC.DeleteApplicationFromEnvironment(user.UserName, env.Name, "DbLogin");
                                }

                                // Every application is written, deleted ones included, and only
                                // afterwards are the deleted ones removed. Example: Test holds
                                // Sales (deleted) and Stock, giving writes for Sales and Stock,
                                // then a delete of Sales.
                                foreach (ApplicationInfo app in env.Applications)
                                {
                                    _userBC.SetUserAppSettingsXML(user.UserName, env.Name, app.Name, app.ToXml());
                                }

                                foreach (ApplicationInfo app in env.Applications)
                                {
                                    if (app.IsDeleted)
                                    {
                                        _userBC.DeleteApplicationFromEnvironment(user.UserName, env.Name, app.Name);
                                    }
                                }
                            }
                            else
                            {
                                // Set DblogintoBlank
                                _userBC.SetUserAppSettingsXML(user.UserName, env.Name, "DbLogin", "<DbLogin/>");
                                _userBC.DeleteApplicationFromEnvironment(user.UserName, env.Name, "DbLogin");
                            }
                        }

                    }

                }
            }
            catch (Exception exception)
            {
                ExceptionHelper.ProcessException(exception, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.SAVEDATA_ERROR);
                return false;
            }

           
            return true;
        }

        /// <summary>
        /// Check invalid row
        /// </summary>
        /// <returns></returns>
        private bool InputValid()
        {
            // Only the rows now bound are checked; rebinding to another application creates a new
            // DataTable, so errors marked on earlier rows no longer count.
            bool final = true;
            foreach (UltraGridRow row in gvOptions.Rows)
            {
                DataRowView rowView = row.ListObject as DataRowView;
                if (rowView.Row.GetColumnsInError().Length > 0)
                {
                    return false;
                }
            }
            return final;
        }

        private int CountActualApp(EnvironmentInfo env)
        {
            // Counts applications not flagged deleted; the result is zero for an empty list or one
            // holding only deleted entries, such as a list with Sales (deleted) alone.
            int num =0 ;
            foreach (ApplicationInfo app in env.Applications)
            {
                if (!app.IsDeleted)
                    num++;
            }
            return num;
        }
        /// <summary>
        /// Load start up data (title , top tree view)
        /// </summary>
        private void LoadInitializeData()
        {
            // With one name the window title and group caption use the user's fore and surname;
            // with several, fixed multiple-user texts; with none, neither is changed.
            isMultiple = _userNames.Count > 1;

            
            if (_userNames.Count == 1)
            {
                UserInfo user = _selectedUsers[0];
                Text = string.Format(Constants.EDITING_PARAM0_PARAM1, _userNames[0], user.ForeName + " " + user.SurName);
                selectedUserGroup.Text = user.ForeName + " " + user.SurName + " " + Constants.PARAM0_SELECT_OPTION;
            }
            else if (_userNames.Count > 1)
            {
                Text = Constants.EDIT_MULTIPLE_USER;
                selectedUserGroup.Text = Constants.MULTIPLE_USER;
            }
                        
        }
        
        private void LoadCommonUserOptions()
        {
            // A null result returns early and leaves _commonUser null; OnLoad then fails on its
            // next use of it and reports a loading error.
            _selectedUsers = _userBC.GetFullUserDataFromUserList(_userNames);
            
            if (_selectedUsers == null)
            {
                return;
            }

            _commonUser = _userBC.GetCommonUserInformation(_selectedUsers);
        }

        private void BuildTree()
        {

            // Rebuild order: tree nodes from _commonUser, then the previous selection by key, then
            // the environment combo's list of undeleted environments.
            BuildTreeFromSelectedUser();
            RestoreSelectedNode();
            LoadOptionSummary();

            
            
        }

        /// <summary>
        /// Update tree view display option when gridvalue changed
        /// </summary>
        /// <param name="optionName"></param>
        /// <param name="newValue"></param>
        private void UpdateTreeValues(string optionName, string newValue)
        {
            // Rewrites the text of the option node under the focused application after a grid
            // edit. Example: key tRoot_Live_Sales and option Theme with value Dark give node
            // tRoot_Live_Sales_Theme the text Theme - Dark. With no focus yet the key falls back
            // to the Live environment's DbLogin application.
            if (RETAIN_DIFFER_VALUE.Equals(newValue))
            {
                return;
            }

            if (_curSelectedNodeKey == "")
            {
                _curSelectedNodeKey = string.Format("tRoot_{0}_{1}", "Live", "DbLogin");
            }
            
            if (!string.Empty.Equals(_curSelectedNodeKey))
            {
                // appName out of focus now
                string newKey = _curSelectedNodeKey + "_" + optionName;

                UltraTreeNode nodeToRestore = tvSettings.GetNodeByKey(newKey);
                if (nodeToRestore != null)
                {
                    // DefaultLanguage arrives as a LanguageDict key and is shown by its name;
                    // fr-FR shows as French and UseWindowsDefault as [Use Windows Default].
                    if (optionName == "DefaultLanguage")
                        nodeToRestore.Text = String.Format("{0} - {1}", optionName, this.LanguageDict[newValue]);
                    else
                        nodeToRestore.Text = string.Format("{0} - {1}", optionName, newValue);
                }
            }
        }

        private void RestoreSelectedNode()
        {
            // Keys are made from names, so after a rebuild the same environment or application
            // node is found again; if it was deleted, nothing is selected.
            if (!string.Empty.Equals(_curSelectedNodeKey))
            {
                UltraTreeNode nodeToRestore = tvSettings.GetNodeByKey(_curSelectedNodeKey);
                if (nodeToRestore != null)
                {
                    nodeToRestore.Selected = true;
                }
            }
        }

        private void LoadOptionSummary()
        {
            string appName = string.Empty;
            // Binds uceEnvironments to the common user's undeleted environments, with Name passed
            // for both members.
            EnvironmentInfoList cbListSetource = new EnvironmentInfoList();

            foreach (EnvironmentInfo item in _commonUser.Environments)
            {
                if (!item.IsDeleted)
                    cbListSetource.Add(item);
            }
           
            CommonViewHelper.BindingToComboEditor(uceEnvironments, cbListSetource, "Name", "Name", true);
        }

        private void BuildTreeFromSelectedUser()
        {
            // Keys follow one pattern: root tRoot, environments tRoot_{env}, applications
            // tRoot_{env}_{app}, options tRoot_{env}_{app}_{option}; other methods rebuild these
            // keys from names. Deleted environments and applications are skipped. Environment and
            // application nodes carry their EnvironmentInfo and ApplicationInfo in Tag, and the
            // root carries the common user's UserName.
            tvSettings.Nodes.Clear();            
            UltraTreeNode parentNode = null;

            if (!isMultiple)
            {
                // A single user's root shows their full name; several users' root shows the common
                // user's UserName.
                parentNode = tvSettings.Nodes.Add("tRoot", _commonUser.ForeName + " " + _commonUser.SurName);
            }
            else
            {
                parentNode = tvSettings.Nodes.Add("tRoot", _commonUser.UserName);
            }

            parentNode.Tag = _commonUser.UserName;

            if (_commonUser.Environments.Count == 0) return;

            foreach (EnvironmentInfo env in _commonUser.Environments)
            {
                if (env.IsDeleted)
                    continue;

                UltraTreeNode addNode = parentNode.Nodes.Add(string.Format("{0}_{1}", parentNode.Key, env.Name), string.Format("{0}", env.Name));
                addNode.Tag = env;

                foreach (ApplicationInfo app in env.Applications)
                {
                    if (app.IsDeleted)
                        continue;

                    UltraTreeNode appNode = addNode.Nodes.Add(string.Format("{0}_{1}", addNode.Key, app.Name), string.Format("{0}", app.Name));
                    appNode.Tag = app;
                    // Single user: option texts come straight from the common user's values.
                    if (!isMultiple)
                    {
                        if (app.Options != null)
                        {
                            foreach (string key in app.Options.Keys)
                            {
                                string value = string.Empty;
                                // OpaqueSetting keeps an empty value, so its node reads
                                // OpaqueSetting - with no text after the dash.
                                if (key != "OpaqueSetting")
                                {
                                    if (key == "DefaultLanguage")
                                    {
                                        // An empty stored language maps to UseWindowsDefault, and
                                        // newline and carriage-return characters are stripped
                                        // before the lookup; for example fr-FR followed by a
                                        // newline shows as French.
                                        string tempStr = app.Options[key].Replace("\n\r","")=="" ?"UseWindowsDefault": app.Options[key].Replace("\n","");
                                        tempStr = tempStr.Replace("\r", "");
                                        value = this.LanguageDict[tempStr];                                        
                                    }
                                    else
                                    {
                                        value = app.Options[key];
                                    }
                                }
                                appNode.Nodes.Add(string.Format("{0}_{1}", appNode.Key, key), string.Format("{0} - {1}", key, value));
                            }
                        }
                    }
                    else
                    {
                        // Several users: each option shows its value when all users agree, or
                        // Constants.DIFFER_VALUES when they differ. Example: Theme is Dark for two
                        // users and Light for a third, so its node shows the differing-values
                        // text.
                        Options options = GetAllOptionValueInSelectedUser(env.Name, app.Name);

                        foreach (string key in options.Keys)
                        {
                            List<string> valueList = options[key];
                            string text = string.Empty;

                            if (valueList.Count == 1)
                            {
                                // An agreed OpaqueSetting leaves the node text empty, while
                                // differing OpaqueSetting values still show the differing-values
                                // text.
                                if (key != "OpaqueSetting")
                                {
                                    if (key == "DefaultLanguage")
                                    {
                                        text = string.Format("{0} - {1}", key, this.LanguageDict[valueList[0].Replace("\n", "") == "" ? "UseWindowsDefault" : valueList[0].Replace("\n", "")]);
                                    }
                                    else
                                    {
                                        text = string.Format("{0} - {1}", key, valueList[0]);
                                    }
                                }
                            }
                            else
                            {
                                text = string.Format("{0} - {1}", key, Constants.DIFFER_VALUES);
                            }

                            appNode.Nodes.Add(string.Format("{0}_{1}", appNode.Key, key), text);
                        }
                    }
                }
            }
            if (tvSettings.Nodes.Count > 0)
            {
                // Every level is expanded so option values are visible without clicks.
                tvSettings.Nodes[0].ExpandAll();
            }
        }

        /// <summary>
        /// Common for selected option in selected environment in selected usesr
        /// </summary>
        /// <param name="envName"></param>
        /// <param name="appName"></param>
        /// <param name="key"></param>
        /// <returns></returns>
        private bool IsSameValues(string envName, string appName, string key)
        {
            bool isSameValue = true;
            bool firstTime = true;
            string pivateValue = string.Empty;

            foreach (UserDataInfo user in _selectedUsers)
            {
                ApplicationInfo app= _commonUser.Environments[envName].Applications[appName];
                if (app.Options != null && app.Options.ContainsKey(key))
                {
                    if(firstTime)
                    {
                        pivateValue = app.Options[key].Replace("\n", "");
                        firstTime = false;
                    }
                    else
                    {
                        if(pivateValue != app.Options[key].Replace("\n", "")) 
                        {
                            return false;
                        }
                    }
                }
            }

            return isSameValue;
        }
        private Options GetAllOptionValueInSelectedUser(string envName, string appName)
        {
            // Gathers, per option name ignoring case, the distinct values the selected users hold
            // after removing newlines. Example: Dark, Dark followed by a newline, and Light give
            // Theme with Dark and Light. Users lacking the application are skipped, but each user
            // must have the environment, read without a null check.
            Options allOptions = new Options(StringComparer.InvariantCultureIgnoreCase);
            string optionValue;

            foreach (UserDataInfo user in _selectedUsers)
            {
                optionValue = string.Empty;
                ApplicationInfo app = user.Environments[envName].Applications[appName];

                if (app != null && app.Options != null)
                {
                    foreach (string key in app.Options.Keys)
                    {
                        optionValue = app.Options[key].Replace("\n", "");

                        if (!allOptions.ContainsKey(key))
                        {
                            allOptions[key] = new List<string>();
                        }

                        if (!allOptions[key].Contains(optionValue))
                        {
                            allOptions[key].Add(optionValue);
                        }
                    }
                }
            }

            return allOptions;
        }
        
        private void LoadUserOptions(string envName, string appName)
        {
            Options options= null;

            // Either name empty binds an empty grid instead of reading user data.
            if (!string.IsNullOrEmpty(envName) && !string.IsNullOrEmpty(appName))
            {
                options = GetOptionAllOptionValues(envName, appName);
            }
            else
            {
                options = new Options();
            }

            BindingGridWithOptions(options);
        }


        /// <summary>
        /// Unlike GetAllOptionValueInSelectedUser, it keeps values as stored, newlines included,
        /// and uses Options' default constructor rather than the case-insensitive comparer. A value
        /// counts as present when it matches an earlier one with newlines removed, so the first
        /// user's spelling wins: A followed by a newline, then A, keeps only the first.
        /// </summary>
        private Options GetOptionAllOptionValues(string envName, string appName)
        {
            string optionValue = string.Empty;
            Options optionVals = new Options();

            if ((envName != string.Empty) && (appName != string.Empty))
            {
                foreach (UserDataInfo user in _selectedUsers)
                {
                    ApplicationInfo app = user.Environments[envName].Applications[appName]; 

                    if (app != null && app.Options != null)
                    {
                        foreach (string key in app.Options.Keys)
                        {
                            if (!optionVals.ContainsKey(key))
                            {
                                optionVals[key] = new List<string>();
                            }
                            optionValue = app.Options[key];

                            if (!optionVals[key].Exists(delegate(string param) { return param.Replace("\n", "") == optionValue.Replace("\n","");  }))
                            {
                                optionVals[key].Add(optionValue);
                            }

                            
                        }
                    }
                }
            }
            
            return optionVals;
        }

        private void BindingGridWithOptions(Options opts)
        {
            // Turns the per-option value lists into optValues and a two-column DataTable, then
            // refreshes the schema cache before binding, so the constraints of this application
            // are in place when the new rows are initialized.
            optValues = new List<OptionValue>();

            if (opts != null)
            {
                foreach (string key in opts.Keys)
                {
                    OptionValue option = new OptionValue();
                    option.Name = key;
                    option.Values = new List<string>();
                    // With more than one distinct value the sentinel goes first, so the grid
                    // starts on it and leaves users' values as they are. Example: Dark and Light
                    // give <Retain Differing Values>, Dark, Light; a single Dark gives just Dark.
                    if (opts[key].Count > 1)
                    {
                        option.Values.Add(RETAIN_DIFFER_VALUE);
                    }

                    foreach (string str in opts[key])
                    {
                        option.Values.Add(str.Replace("\n", ""));
                    }
                    
                    optValues.Add(option);
                }
            }

            DataTable dt = new DataTable("UserOption");
            dt.Columns.Add("Name", typeof(string));
            dt.Columns.Add("Value", typeof(string));

            foreach (OptionValue opt in optValues)
            {
                dt.Rows.Add(new object[] { opt.Name, opt.Value });
            }

            if (uceApplications.SelectedItem != null)
            {
                ApplicationInfo tempApp = uceApplications.SelectedItem.ListObject as ApplicationInfo;
                selectedApplication = tempApp;
                string version = string.Empty;
                string appName = string.Empty;
                if (tempApp != null)
                {
                    appName = tempApp.Name;
                    // Carriage returns are removed from the version before it is compared with the
                    // cached schema or used to load one.
                    version = tempApp.Version.Replace("\r", "");
                    try
                    {
                        bool isSchemaExist = false;
                        if (_schemValidate != null)
                        {
                            // Reuses the cached schema when name and version both match exactly,
                            // case included.
                            isSchemaExist = ((appName == _schemValidate.ApplicationName) && (_schemValidate.Version == version));
                        }
                        if (isSchemaExist == false)
                        {
                            _schemValidate = new SchemaValidation(appName, version);
                            constraintList = _schemValidate.Constraints;
                        }
                    }
                    catch (System.Exception ex)
                    {

                    }
                }
            }
            gvOptions.SetDataBinding(dt, null);
        }

        private bool IsCommon(string envName, string appName)
        {
            bool status = false;
            try
            {
                status = (_commonUser.Environments[envName].Applications[appName] != null);
            }
            catch { }
            return status;
        }

        private ApplicationInfoList GetApplications()
        {
            ApplicationInfoList apps = new ApplicationInfoList();
            Dictionary<string, ApplicationInfo> apl = new Dictionary<string, ApplicationInfo>();

            return apps;
        }

        private EnvironmentInfoList GetEnvironments()
        {
            EnvironmentInfoList evns = new EnvironmentInfoList();
            Dictionary<string, ApplicationInfo> apl = new Dictionary<string, ApplicationInfo>();

            return evns;
        }

        private void BuildTreeFromNode(XmlNodeList userNodes)
        {
            UltraTreeNode parentNode = null;

            if (userNodes.Count == 1)
            {
                UserInfo userInfo = _userBC.ParseUserFromXmlNode(userNodes[0]);

                if (userInfo != null)
                {
                    parentNode = tvSettings.Nodes.Add(userInfo.UID, userInfo.ForeName + " " + userInfo.SurName);
                    parentNode.Tag = userInfo.UserName;

                    XmlNode userDataNode = userNodes[0].SelectSingleNode("USERDATA");
                    if (userDataNode != null)
                    {
                        BuildChildNode(ref parentNode, userDataNode.FirstChild);
                    }
                }
            }
            else if (userNodes.Count > 1)
            {
                parentNode = tvSettings.Nodes.Add("ROOT", string.Format("<{0}>", Constants.MULTIPLE_USER));
            }
        }

        #region Dynamically Build Xmlnode Method
        private List<XmlNode> GetIntersetTagFromNodes(XmlNodeList userNodes)
        {
            List<XmlNode> returnValue = new List<XmlNode>();

            string envName = string.Empty;
            string appName = string.Empty;
            bool isIntersetName = false;

            foreach (XmlNode node in userNodes)
            {
                XmlNode userDataNodes = node.SelectSingleNode("USERDATA");
                foreach (XmlNode childNode in userDataNodes.ChildNodes)
                {
                    if (IsEnvironmentInterset(childNode.Name, childNode.ChildNodes))
                    {
                        foreach (XmlNode subChildNode in childNode.FirstChild.ChildNodes)
                        {
                            if (IsApplicationInterset(subChildNode.Name, childNode.FirstChild.ChildNodes))
                            {
                                isIntersetName = true;
                            }
                        }
                    }

                    if (isIntersetName)
                    {
                        returnValue.Add(childNode);
                    }
                }

                
            }

            return returnValue;

        }

        private bool IsApplicationInterset(string appName, XmlNodeList xmlNodeList)
        {
            bool final = true;
            
            if (xmlNodeList == null)
            {
                return false;
            }

            foreach (XmlNode node in xmlNodeList)
            {
                if (node.Name.ToUpper() != appName.ToUpper())
                {
                    final = false;
                    break;
                }
            }

            return final;
        }

        private bool IsEnvironmentInterset(string envName, XmlNodeList xmlNodeList)
        {
            bool final = true;
            
            if (xmlNodeList == null)
            {
                return false;
            }

            foreach (XmlNode node in xmlNodeList)
            {
                if (node.Name.ToUpper() != envName.ToUpper())
                {
                    final = false;
                    break;
                }
            }

            return final;
        }


        private void BuildChildNode(ref UltraTreeNode curNode, XmlNode paramNode)
        {
            if (paramNode == null)
            {
                return;
            }

            // Max level reach
            if (curNode.Level == 3)
                return;

            UltraTreeNode newNode = curNode.Nodes.Add(string.Format("{0}_{1}", curNode.Key, paramNode.Name), paramNode.Name);

            BuildChildNode(ref newNode, paramNode.FirstChild);
            BuildChildNode(ref curNode, paramNode.NextSibling);

        }
        #endregion
        
        #region Update Context Menu Visible
        private void UpdateContextMenu(UltraTreeNode node)
        {
            // The root (level 0) offers Add Environment; an environment node offers copying and
            // deleting it and Add Application; an application node offers copying and deleting it.
            // Both branches below hide the two application-editor items, so this menu never shows
            // them.
            tbManager.Tools["tbiAddEnvironment"].SharedProps.Visible = (node.Level == 0);
            tbManager.Tools["tbiCopyEnvironment"].SharedProps.Visible = (node.Level == 1);
            tbManager.Tools["tbiDeleteEnvironment"].SharedProps.Visible = (node.Level == 1);

            tbManager.Tools["tbiAddApplication"].SharedProps.Visible = (node.Level == 1);
            tbManager.Tools["tbiCopyApplication"].SharedProps.Visible = (node.Level == 2);
            tbManager.Tools["tbiDeleteApplication"].SharedProps.Visible = (node.Level == 2);

            if(node.Level==2 && !node.Text.Equals("DbLogin",StringComparison.CurrentCultureIgnoreCase))
            {
                tbManager.Tools["tbiMakeUserAppAdmin"].SharedProps.Visible = false;
                tbManager.Tools["tbiRemoveUserAppAdmin"].SharedProps.Visible = false;
            }
            else
            {
                tbManager.Tools["tbiMakeUserAppAdmin"].SharedProps.Visible = false;
                tbManager.Tools["tbiRemoveUserAppAdmin"].SharedProps.Visible = false;
            }

        }
        #endregion

        private Dictionary<string, string> GetGridUpdated()
        {
            Dictionary<string, string> retNodes = new Dictionary<string, string>();
            string name, value;

            foreach (UltraGridRow row in gvOptions.Rows)
            {
                name = row.Cells["Name"].Value + string.Empty;
                value = row.Cells["Value"].Value + string.Empty;

                if (!RETAIN_DIFFER_VALUE.Equals(value))
                    retNodes[name] = value;
            }

            return retNodes;
        }

        private string GetUserNames()
        {
            // Joins each selected user's fore and surname with commas and drops the trailing
            // comma; two users give ForeA SurA,ForeB SurB, and no users an empty string.
            string names = string.Empty;
            foreach (UserDataInfo item in _selectedUsers)
            {
                names += item.ForeName + " " + item.SurName + ",";
            }
            if (names.Length > 0)
            {
                names = names.Substring(0, names.Length - 1);
            }

            return names;
        }
        
        #region UI Event
        private void uceApplications_SelectionChanged(object sender, EventArgs e)
        {            
            // Null combo values become empty strings, which LoadUserOptions turns into an empty
            // grid.
            LoadUserOptions(uceEnvironments.Value + string.Empty, uceApplications.Value + string.Empty) ;
        }

        private void uceEnvironments_SelectionChanged(object sender, EventArgs e)
        {

            if (uceEnvironments.SelectedItem != null)
            {
                // The application combo is bound to every application of the environment, deleted
                // ones included, unlike UpdateDetailValues, which trims deleted entries;
                // DisplayText serves as the key because the combo shows the environment name.
                CommonViewHelper.BindingToComboEditor(uceApplications, _commonUser.Environments[uceEnvironments.SelectedItem.DisplayText].Applications, "Name", "Name", true);
                LoadUserOptions(uceEnvironments.Value + string.Empty, uceApplications.Value + string.Empty);
            }
            
        }

        private void UserOptionsEdit_FormClosed(object sender, FormClosedEventArgs e)
        {
            this.DialogResult = DialogResult.OK;
        }
        
        
        #endregion

        #region UItoolBar TreeView 

        private void tbManager_BeforeToolDropdown(object sender, BeforeToolDropdownEventArgs e)
        {
            // Runs as pmOptions opens, so the items match the node selected at that moment,
            // including one just selected by a right-click in tvSettings_MouseDown; with no
            // selection the items keep their last visibility.
            UltraTreeNode node = null;

            if (tvSettings.SelectedNodes.Count == 0)
            {
                return;
            }

            node = tvSettings.SelectedNodes[0];

            switch (e.Tool.Key)
            {
                case "pmOptions":
                    {
                        UpdateContextMenu(node);
                    }
                    break;
            }

        }

        // The drop down items on the uiPanel are being handled in this event
        private void tbManager_ToolClick(object sender, ToolClickEventArgs e)
        {

            // Keys match the ButtonTool keys set up in InitializeComponent.
            switch (e.Tool.Key)
            {
                case "tbiAddEnvironment":
                    {
                        AddEnvironmentDialog();
                    }
                    break;
                case "tbiDeleteEnvironment":
                    {
                        DeleteEnvironment();
                    }
                    break;
                case "tbiCopyEnvironment":
                    {
                        CopyEnvironmentOptions();
                    }
                    break;
                case "tbiAddApplication":
                    {
                        AddApplicationDialog();
                    }
                    break;
                case "tbiDeleteApplication":
                    {
                        DeleteApplication();
                    }
                    break;
                case "tbiCopyApplication":
                    {
                        CopyApplicationOptions();
                    }
                    break;

                case "tbiMakeUserAppAdmin":
                    {
                        MakeUserAppAdmin();
                    }
                    break;
                case "tbiRemoveUserAppAdmin":
                    {
                        RemoveUserAppAdmin();
                    }
                    break;
            }
        }

        #endregion

        #region Top button 
        // Closing form
        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Unchanged data closes at once with Cancel. Changed data asks Yes/No/Cancel: Yes
            // closes only if SaveChanges succeeds, No closes without saving, and Cancel or a
            // failed save leaves the form open. As the form's CancelButton, this also runs on
            // Escape.
            if (_isDirty)
            {
                // The button's Cancel result would close the form whatever the answer.
                this.DialogResult = DialogResult.None;
                DialogResult result = System.Windows.Forms.MessageBox.Show(Constants.SAVE_CHANGE_CONFIRM,
                                                           Constants.DBLOGIN_TITLE,
                                                           MessageBoxButtons.YesNoCancel,
                                                           MessageBoxIcon.Question);

                if (DialogResult.Yes == result)
                {
                    if (SaveChanges())
                    {
                        this.DialogResult = DialogResult.OK;
                        this.Close();        
                    }
     
                }
                else if (DialogResult.No == result)
                {
                    this.DialogResult = DialogResult.Cancel;
                    this.Close();
                }
            }
            else
            {
                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }

        }

        // Save
        private void btnSave_Click(object sender, EventArgs e)
        {
            // A failed save keeps the form open, with SaveChanges having already shown why; as the
            // form's AcceptButton this can also be reached with Enter.
            if (SaveChanges())
            {
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }
        #endregion

        private void MakeUserAppAdmin()
        {
            // Works on the environment and application shown in the combos, not the tree
            // selection. It sets ApplicationAdmin to 1 on _commonUser only, removing any earlier
            // entry first so Add does not meet an existing key, then rebuilds the tree.
            string sel_env = uceEnvironments.Text;
            string sel_app = uceApplications.Text;

            if (_commonUser.Environments[sel_env].Applications[sel_app].Options.ContainsKey("ApplicationAdmin"))
                _commonUser.Environments[sel_env].Applications[sel_app].Options.Remove("ApplicationAdmin");
                

            _commonUser.Environments[sel_env].Applications[sel_app].Options.Add("ApplicationAdmin", "1");
            _commonUser.Environments[sel_env].Applications[sel_app].IsDirty = true;
            BuildTree();
        }

        private void RemoveUserAppAdmin()
        {
            // Removes ApplicationAdmin from the combos' application in _commonUser; when the
            // option is absent nothing changes and the tree is not rebuilt.
            string sel_env = uceEnvironments.Text;
            string sel_app = uceApplications.Text;

            if (_commonUser.Environments[sel_env].Applications[sel_app].Options.ContainsKey("ApplicationAdmin"))
            {
                _commonUser.Environments[sel_env].Applications[sel_app].Options.Remove("ApplicationAdmin");
                _commonUser.Environments[sel_env].Applications[sel_app].IsDirty = true;
                BuildTree();
            }
        }

        private void UpdateDetailValues(string envName, string appName)
        {
            // Moves the combos to the given environment and application, records the key for
            // RestoreSelectedNode, and refreshes the schema cache as BindingGridWithOptions does.
            // Returns at once when the common user has no such environment.
            EnvironmentInfo env = _commonUser.Environments[envName];
            if (env == null)
            {
                return;
            }

            if (env.IsDeleted)
            {
                // A deleted environment clears the environment combo's items.
                uceEnvironments.Items.Clear();
            }
            else
            {
                uceEnvironments.Value = envName;
                CommonViewHelper.BindingToComboEditor(uceApplications, _commonUser.Environments[envName].Applications.TrimDeleted(), "Name", "Name", true);

                if (uceApplications.Items.Count == 0)
                {
                    uceApplications.Items.Clear();
                    // With no undeleted application the grid is bound to an empty list.
                    gvOptions.DataSource = new List<OptionValue>();
                }
                else
                {
                    // An environment node gives an empty appName, so the first application of the
                    // environment is chosen; its index is taken from the full list, deleted
                    // entries included.
                    if (env.Applications.Count > 0 && (String.Empty.Equals(appName)))
                    {
                        appName = env.Applications[0].Name;
                    }

                    uceApplications.Value = appName;
                }
            }

            // Example: envName Test and appName Sales give tRoot_Test_Sales. If Test has no
            // application, appName stays empty and the key tRoot_Test_ matches no node.
            _curSelectedNodeKey = string.Format("tRoot_{0}_{1}", envName, appName);

            string version = string.Empty;
            string appNameLower = string.Empty;
            if (uceApplications.SelectedItem != null)
            {
                ApplicationInfo tempApp = uceApplications.SelectedItem.ListObject as ApplicationInfo;
                selectedApplication = tempApp;
                if (tempApp != null)
                {
                    appNameLower = tempApp.Name;
                    version = tempApp.Version.Replace("\r", "");
                    try
                    {
                        bool isSchemaExist = false;
                        if (_schemValidate != null)
                        {
                            isSchemaExist = ((appNameLower == _schemValidate.ApplicationName) && (_schemValidate.Version == version));
                        }
                        if (isSchemaExist == false)
                        {
                            _schemValidate = new SchemaValidation(appNameLower, version);
                            constraintList = _schemValidate.Constraints;
                        }
                    }
                    catch (System.Exception ex)
                    {

                    }
                }
            }
        }

        private void tvSettings_AfterSelect(object sender, SelectEventArgs e)
        {
            UltraTreeNode node = null;
            int level = -1;
            string envName = string.Empty;
            string appName = string.Empty;

            if (tvSettings.SelectedNodes.Count == 0)
            {
                return;
            }

            node = tvSettings.SelectedNodes[0];
            level = node.Level;

            // Level 1 gives the environment, level 2 the environment and application, level 3 (an
            // option) its application and environment; the root leaves both names empty.
            switch (level)
            {
                case 1:
                    envName = node.Text;
                    break;
                case 2:
                    envName = node.Parent.Text;
                    appName = node.Text;
                    break;
                case 3:
                    envName = node.Parent.Parent.Text;
                    appName = node.Parent.Text;
                    break;
            }

            UpdateDetailValues(envName, appName);
            HighLightGridItem(envName, appName);
        }

        /// <summary>
        /// Dynamically move the selection option on grid following the selected focus on option node
        /// </summary>
        /// <param name="envName"></param>
        /// <param name="appName"></param>
        private void HighLightGridItem(string envName, string appName)
        {
            string nodeKey = string.Empty;
            string optionName = string.Empty;

            if (tvSettings.SelectedNodes.Count == 0) { return; }
            nodeKey = tvSettings.SelectedNodes[0].Key;
            // Takes the text after the last underscore of the selected key: tRoot_Live_Sales_Theme
            // gives Theme, which is compared with each row's Name cell. Environment and
            // application nodes give their own names instead, and an option name containing an
            // underscore is compared only by its last part.
            optionName = nodeKey.Substring(nodeKey.LastIndexOf("_") + 1);

            UltraGridRow gvRowToSelect = null;
            foreach (UltraGridRow row in gvOptions.Rows)
            {
                if (optionName.Equals(row.Cells[0].Value))
                {
                    gvRowToSelect = row;
                    break;
                }
            }
            if (gvRowToSelect != null)
            {
                gvOptions.Selected.Rows.Clear();
                gvRowToSelect.Selected = true;
                gvRowToSelect.Activate();
            }
        }

        private void tvSettings_MouseDown(object sender, MouseEventArgs e)
        {
            // Only a right-click on the root, an environment or an application node opens the
            // menu; option nodes (level 3) and empty space do nothing. Selecting first makes
            // BeforeToolDropdown and the menu actions work on the clicked node.
            UltraTreeNode currentNode = tvSettings.GetNodeFromPoint(new Point(e.X, e.Y));

            if (currentNode == null)
            {
                return;
            }

            if (currentNode.Level > 2)
            {
                return;
            }

            if (e.Button == MouseButtons.Right)
            {
                currentNode.Selected = true;    
                tbManager.ShowPopup("pmOptions");
            }
        }

        private void tvSettings_MouseEnterElement(object sender, UIElementEventArgs e)
        {
            // Finds the node under the top-left corner of the hovered text element. The root shows
            // the selected users' names in multiple mode, an environment its Description and an
            // application its Version; any other element, or an empty text, hides the tooltip and
            // removes it from tvSettings.
            if (e.Element is NodeTextUIElement)
            {
                Rectangle rect = e.Element.Rect;
                Point pt = new Point(rect.X, e.Element.Rect.Y);
                UltraTreeNode node= tvSettings.GetNodeFromPoint(pt);
                if (node != null)
                {
                    string message = string.Empty;
                    if (node.Level == 0 && isMultiple)
                    {
                        message = GetUserNames();
                    }
                    else if (node.Level == 1)
                    {
                        EnvironmentInfo env = node.Tag as EnvironmentInfo;
                        if (env != null) message = env.Description;
                    }
                    else if(node.Level==2)
                    {
                        ApplicationInfo app = node.Tag as ApplicationInfo;
                        EnvironmentInfo env = node.Parent.Tag as EnvironmentInfo;
                        if (app != null) message = app.Version;
                    }

                    if (!string.IsNullOrEmpty(message))
                    {
                        UltraToolTipInfo toolTip = new UltraToolTipInfo(message, ToolTipImage.Default, "", DefaultableBoolean.True);
                        this.ttManager.SetUltraToolTip(tvSettings, toolTip);
                        this.ttManager.ShowToolTip(tvSettings);

                        UltraToolTipInfo toolTipInfo = this.ttManager.GetUltraToolTip(tvSettings);
                    }
                    else
                    {
                        ttManager.HideToolTip();
                        this.ttManager.SetUltraToolTip(tvSettings, null);
                    }
                }
            }
            else
            {
                ttManager.HideToolTip();

                this.ttManager.SetUltraToolTip(tvSettings, null);
            }
        }

        private void GetExternalListValues(List<string> optionValues, string envName, string appName, string paramName)
        {
            // Handles a TargetTypeName of the form JALVERIA.{extension}.{parameter}, the prefix
            // matched ignoring case: JALVERIA.Ext1.Region calls Ext1's GetAllowedParamValues with
            // the environment, the application, an empty string and Region. A missing prefix, no
            // dot or a leading dot, an unknown extension or an empty result leaves optionValues
            // unchanged.
            if (!paramName.StartsWith("JALVERIA.", StringComparison.CurrentCultureIgnoreCase))
                return;

            paramName = paramName.Remove(0, "JALVERIA.".Length);

            int pos = paramName.IndexOf('.');
            if(pos<1)
                return;

            string extensionName = paramName.Substring(0, pos);
            string callParamName= paramName.Remove(0, pos+1);

            object extension = this.FindExtension(extensionName);
            if (extension == null)
                return;

            try
            {
                string callResult = (string)extension.GetType().InvokeMember("GetAllowedParamValues", BindingFlags.InvokeMethod, null, extension,new object[]{envName, appName, "",callParamName});
                if (callResult == "")
                    return;

                // The result is a newline-separated list. With exactly one current value, items
                // equal to it are skipped so it stays first and unrepeated; otherwise every item
                // is appended.
                string[] callResultItems = callResult.Split('\n');
                if (optionValues.Count == 1)
                {
                    foreach (string strVal in callResultItems)
                    {
                        if (strVal != optionValues[0])
                            optionValues.Add(strVal);
                    }
                }
                else
                {
                    optionValues.AddRange(callResultItems);
                }
            }
            catch (Exception ex)
            {

            }


        }

        #region UltraGridEvent
        private void gvOptions_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            // Sets up each row's Value cell on first initialization only; rows being reinitialized
            // and rows without a bound object are left as they are. The option's value list from
            // optValues, extended from the schema, decides whether the cell is a drop-down, a
            // button or plain text.
            ValueList vList = new ValueList();
            
            if (e.Row.ListObject != null && !e.ReInitialize)
            {
                string optionName = e.Row.Cells["Name"].Text;
                // This is the same list object held in optValues, so values appended below also
                // show up in later GetOptionValues calls, such as in gvOptions_ClickCellButton.
                List<string> optionValues = this.GetOptionValues(optionName);
                int index = 0;
                bool isRetainOption = false;

                // DefaultEnvironment and DefaultLanguage use the shared combos built in OnLoad
                // instead of a per-row value list.
                if (optionName == "DefaultEnvironment")
                {
                    e.Row.Cells["Value"].EditorControl = this.cboDefaultEnv;
                    e.Row.Cells["Value"].Style = ColumnStyle.DropDownList;
                }
                else if (optionName == "DefaultLanguage")
                {
                    e.Row.Cells["Value"].EditorControl = this.cboDefaultLanguage;
                    e.Row.Cells["Value"].Style = ColumnStyle.DropDownList;
                }

                if ((constraintList != null) && (constraintList[optionName] != null) && (constraintList[optionName].ConstraintType == "externalList"))
                {
                    GetExternalListValues(optionValues,uceEnvironments.Text, uceApplications.Text,constraintList[optionName].TargetTypeName);
                }

                // A oneOf constraint adds each allowed value not yet present, compared exactly.
                // Example: current Dark with allowed Dark and Light gives Dark, Light.
                if ((constraintList != null) && (constraintList[optionName] != null) && (constraintList[optionName].ConstraintType == "oneOf"))
                {
                    foreach (string strVal in constraintList[optionName].AvailableValues)
                    {
                        if (optionValues.IndexOf(strVal) < 0)
                        {
                            optionValues.Add(strVal);
                        }
                    }
                }

                foreach (string value in optionValues)
                {
                    // Item data values are the indexes 0, 1, 2 and so on, and the display texts
                    // are the values, so the cell's Value holds an index and AfterCellUpdate reads
                    // Text instead.
                    vList.ValueListItems.Add(index++, value.Replace("\n", ""));
                }
                if (selectedApplication != null && constraintList != null && constraintList[optionName] != null && constraintList[optionName].ConstraintType == "opaque")
                {
                    isRetainOption = true;
                }
                // Opaque options get a read-only button showing a localized caption; clicking it
                // runs gvOptions_ClickCellButton.
                if (isRetainOption)
                {
                    e.Row.Cells["Value"].Style = ColumnStyle.Button;
                    e.Row.Cells["Value"].Activation = Activation.ActivateOnly;
                    e.Row.Cells["Value"].Value = MessageFactory.GetString("VIEW_OPAQUE_BUTTON");
                }
                else
                {
                        if (vList.ValueListItems.Count > 1)
                        {
                            e.Row.Cells["Value"].ValueList = vList;
                            // Index 0 selects the first item: the sentinel when users differ,
                            // otherwise the current value.
                            e.Row.Cells["Value"].Value = 0;
                        }
                        else if (vList.ValueListItems.Count == 1) 
                        {
                            if (optionName == "DefaultLanguage")
                            {
                                // An empty DefaultLanguage becomes the UseWindowsDefault key so
                                // the language combo shows its entry.
                                e.Row.Cells["Value"].Value = (optionValues[0] == "") ? "UseWindowsDefault" : optionValues[0];
                            }
                            else
                            {
                                e.Row.Cells["Value"].Value = optionValues[0];
                            }
                        }
                }

                // Passwords can be selected but not edited here.
                if (optionName == "Passwords")
                {
                    e.Row.Cells["Value"].Activation = Activation.NoEdit;
                }
            }
        }

        

        private List<string> GetOptionValues(string optionName)
        {
            // Matches the option name ignoring case and returns the stored list itself, or null
            // when no entry matches.
            foreach (OptionValue opt in optValues)
            {
                if (opt.Name.ToLower() == optionName.ToLower())
                {
                    return opt.Values;
                }
            }

            return null;
        }

        private void gvOptions_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            // Returns when the band has no columns. The Name column can be activated but not
            // edited; the Value column is editable, always shows cell buttons and shows data
            // errors.
            if (e.Layout.Bands[0].Columns.Count == 0 )
            {
                return;
            }

            e.Layout.Bands[0].Columns["Name"].Header.Caption = Constants.OPTION_CAPTION;
            e.Layout.Bands[0].Columns["Name"].CellActivation = Activation.ActivateOnly;

            e.Layout.Bands[0].Columns["Value"].Header.Caption = Constants.VALUE_CAPTION;
            e.Layout.Bands[0].Columns["Value"].ButtonDisplayStyle = Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always;
            e.Layout.Bands[0].Columns["Value"].CellActivation = Activation.AllowEdit;
            e.Layout.Bands[0].Columns["Value"].SupportDataErrorInfo = DefaultableBoolean.True;
        }

        private void gvOptions_AfterCellUpdate(object sender, CellEventArgs e)
        {

            // Applies an edited value to _commonUser and to each selected user after validation
            // against the schema, then updates the tree text. Only updates of the active cell are
            // handled, so values set in code on cells that are not active are ignored.
            string envName = string.Empty;
            string appName = string.Empty;
            string optionName = string.Empty;
            string value = string.Empty;

            if (!e.Cell.Activated)
            {
                return;
            }
            else
            {
                // Both combos must have a selection, since they name the environment and
                // application being edited.
                if (uceEnvironments.SelectedItem == null)
                {
                    return;
                }

                if (uceApplications.SelectedItem == null)
                {
                    return;
                }
            }

            optionName = e.Cell.Row.Cells["Name"].Value + string.Empty;
            
            string tmpOption = e.Cell.Row.Cells[0].Value + string.Empty;
            if (tmpOption == "OpaqueSetting")
            {
                return;
            }

            if (e.Cell.Value.Equals(RETAIN_DIFFER_VALUE))
            {
                return;
            }

            if (_schemValidate != null)
            {
                // Validation runs only once a schema is loaded and skips DefaultLanguage, whose
                // choices come from LanguageDict. An externalList value must be among the
                // extension's values; other options go through ValidateSchema.
                _isValidateFailed = false;

                if (optionName != "DefaultLanguage")
                {
                    if (e.Cell.Row.Cells[0].Value == DBNull.Value)
                    {
                        return;
                    }

                    Object cellText = e.Cell.Text;
                    string errorMessage = string.Empty;

                    if ((constraintList[optionName] != null) && (constraintList[optionName].ConstraintType == "externalList"))
                    {

                        List<string> optionValues = new List<string>();
                        GetExternalListValues(optionValues, uceEnvironments.Text, uceApplications.Text, constraintList[optionName].TargetTypeName);

                        if (optionValues.IndexOf((string)cellText) < 0)
                        {errorMessage = Constants.FIELD_INVALID;
                            _isValidateFailed = true;
                        }
                    }
                    else if (!_schemValidate.ValidateSchema(optionName, cellText + string.Empty))
                    {
                        errorMessage = Constants.FIELD_INVALID;
                        _isValidateFailed = true;
                    }

                    DataRowView dataRow = e.Cell.Row.ListObject as DataRowView;
                    // An empty message clears an earlier error on the Value column; a set error
                    // makes InputValid block saving.
                    dataRow.Row.SetColumnError(1, errorMessage);
                }
            }

            if (_isValidateFailed)
            {
                return;
            }


            envName = uceEnvironments.Value + string.Empty;
            appName = uceApplications.Value + string.Empty;

            if (_commonUser.Environments[envName].Applications[appName].Options != null && (!_isValidateFailed))
            {
                value = (e.Cell.Text + string.Empty).Replace("\n", "");
                // Boolean schema fields store 1 and 0: True becomes 1 and FALSE becomes 0,
                // ignoring case; other texts pass through unchanged.
                if (_schemValidate != null && _schemValidate.Fields != null && _schemValidate.Fields[optionName] != null && _schemValidate.Fields[optionName].TypeName == "Boolean")
                {
                    if (value.ToLower() == "true")
                    {
                        value = "1";
                    }
                    else if (value.ToLower() == "false")
                    {
                        value = "0";
                    }
                }
                if (RETAIN_DIFFER_VALUE != value)
                {
                    if (optionName == "DefaultLanguage")
                    {
                        // For DefaultLanguage the cell value is the LanguageDict key, such as
                        // "fr-FR", not the shown text. The "UseWindowsDefault" key is stored as an
                        // empty value.
                        value = (e.Cell.Value + string.Empty).Replace("\n", "");
                        _commonUser.Environments[envName].Applications[appName].Options[optionName] = (value == "UseWindowsDefault") ? "" : value;
                    }
                    else
                    {
                        _commonUser.Environments[envName].Applications[appName].Options[optionName] = value;
                    }

                    _isDirty = true;
                }
            }

            // The same value goes to every selected user, overwriting differing values; each user
            // must have this environment and application, read without a null check.
            foreach (UserDataInfo user in _selectedUsers)
            {
                if (user.Environments[envName].Applications[appName].Options != null && RETAIN_DIFFER_VALUE != value)
                {
                    if (optionName == "DefaultLanguage")
                    {
                        value = (e.Cell.Value + string.Empty).Replace("\n", "");
                        user.Environments[envName].Applications[appName].Options[optionName] = (value == "UseWindowsDefault") ? "" : value;
                    }
                    else
                    {
                        user.Environments[envName].Applications[appName].Options[optionName] = value;
                    }

                    _isDirty = true;

                }
            }

            // For DefaultLanguage the value here is the key, so UpdateTreeValues can map it to a
            // name; fr-FR shows as French.
            UpdateTreeValues(optionName, value);
        }

        private void gvOptions_BeforePerformAction(object sender, BeforeUltraGridPerformActionEventArgs e)
        {
            // Enter (mapped to ExitEditMode in OnLoad) and Tab are cancelled and replaced by a
            // move to the next row's Value cell in edit mode; on the last row nothing happens.
            // Shift+Tab moves to the same column of the previous row without entering edit mode.
            // Every ExitEditMode passing through PerformAction is cancelled, not only those from
            // Enter.
            UltraGrid grid = (UltraGrid)sender;
            
            switch (e.UltraGridAction)
            {
                case UltraGridAction.ExitEditMode:
                    {
                        e.Cancel = true;
                        
                        if (grid.ActiveRow.HasNextSibling())
                        {
                            
                            UltraGridRow nextRow = grid.ActiveRow.GetSibling(SiblingRow.Next);
                            grid.ActiveCell = nextRow.Cells["Value"];
                            grid.PerformAction(UltraGridAction.EnterEditMode, false, false);
                        }
                    }
                    break;
                case UltraGridAction.NextCellByTab:
                    {
                        e.Cancel = true;
                        
                        if (grid.ActiveRow.HasNextSibling())
                        {
                            UltraGridRow nextRow = grid.ActiveRow.GetSibling(SiblingRow.Next);
                            grid.ActiveCell = nextRow.Cells["Value"];
                            grid.PerformAction(UltraGridAction.EnterEditMode, false, false);
                        }
                    }
                    break;
                case UltraGridAction.PrevCellByTab:
                    {
                        e.Cancel = true;
                        if (grid.ActiveRow.HasPrevSibling())
                        {
                            UltraGridRow priorRow = grid.ActiveRow.GetSibling(SiblingRow.Previous);
                            grid.ActiveCell = priorRow.Cells[grid.ActiveCell.Column];
                        }                        
                    }
                    break;
            }
            
        }

        private void gvOptions_ClickCellButton(object sender, CellEventArgs e)
        {
            // Opens a modal viewer holding the first stored value of the clicked option as
            // characters; when the option has no values the viewer gets no content.
            OpaqueSettingView viewer = new OpaqueSettingView();
            string selectedOption = e.Cell.Row.Cells["Name"].Value + string.Empty;
            if (this.GetOptionValues(selectedOption).Count > 0)
            {
                viewer.Content = GetOptionValues(selectedOption)[0].ToCharArray();
            }
            viewer.SettingName = selectedOption;
            viewer.ShowDialog();
        }

        private void gvOptions_ClickCell(object sender, ClickCellEventArgs e)
        {
            // Keeps the tree in step with the grid: node tRoot_{env}_{app}_{option} is selected
            // with tree events turned off, so tvSettings_AfterSelect does not run
            // UpdateDetailValues and HighLightGridItem for it. It also updates _curSelectedNodeKey
            // for later rebuilds.
            string envName = string.Empty;
            string appName = string.Empty;
            string optionName = string.Empty;
            string value = string.Empty;

            

            optionName = e.Cell.Row.Cells["Name"].Value + string.Empty;
            envName = uceEnvironments.Value + string.Empty;
            appName = uceApplications.Value + string.Empty;

            _curSelectedNodeKey = string.Format("tRoot_{0}_{1}", envName, appName);

            if (!string.Empty.Equals(_curSelectedNodeKey))
            {
                // appName out of focus now
                string newKey = _curSelectedNodeKey + "_" + optionName;

                UltraTreeNode nodeToRestore = tvSettings.GetNodeByKey(newKey);

                tvSettings.EventManager.AllEventsEnabled = false;
                tvSettings.ActiveNode = nodeToRestore;
                nodeToRestore.Selected = true;
                tvSettings.EventManager.AllEventsEnabled = true;
            }
        }

        #endregion

        #region Release Event
        protected override void Dispose(bool disposing)
        {
            // Disposes the components container, which holds the toolbars and tooltip managers
            // created with it in InitializeComponent.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        private void UserOptionsEdit_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview lets the form see F1 from any control; the help call gets a fixed topic
            // argument and the key's name, and the key is marked handled.
            if (e.KeyCode == Keys.F1)
            {
                string str = e.KeyCode.ToString();
                HelpFile.GetHelp(this, "18", "", str);
                e.Handled = true;
            }
        }
    }
}

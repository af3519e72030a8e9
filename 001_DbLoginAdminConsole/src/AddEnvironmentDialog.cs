/*
 * Adds one environment to a group of selected users in memory, using one of three modes: add an
 * empty environment, copy applications from an environment the selected users already have, or
 * copy the applications another user has. Before showing the dialog, the caller sets UserNames,
 * SelectedUsers, SelectedUserInfo and EnvironmentToAdds. OnLoad binds the target combo, and the
 * two option-set handlers set _selectedType and reload the combos that depend on it. btnAdd_Click
 * validates the input, then branches on _selectedType to change the Environments collections of
 * every SelectedUsers entry and of SelectedUserInfo. It then sets IsDirty and closes with OK, so
 * callers read the changed objects back from these properties. An exception is logged and shown in
 * a message box, and the dialog stays open.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using ZALBEREN.Infrastructure.Common;
using ZALBEREN.Globalization;

using DbLogin.BusinessLogic;
using AD = ZALBEREN.Infrastructure.Common.Exceptions.ExceptionHelper;
using MsgBox = ZALBEREN.Infrastructure.Common.MessageBoxEx.MessageBoxEx;

namespace DbLogin.AdminConsole
{
    public partial class AddEnvironmentDialog : FormBase
    {
        #region Property

        /// <summary>
        /// Must be set before the dialog loads, because OnLoad reads Count. More than one name
        /// enables chkLeaveExisting, and the list is passed to GetUserExpectSelectedListNew when
        /// candidate users are loaded.
        /// </summary>
        public List<string> UserNames { get; set; }
        /// <summary>
        /// Each add branch also writes the new environment here. In the
        /// copy-from-existing-environment path this property is replaced by
        /// SelectedUsers.GetCommon(), so callers must read it back rather than keep their old
        /// reference.
        /// </summary>
        public DbLogin.BusinessEntities.UserDataInfo SelectedUserInfo { get; set; }
        /// <summary>
        /// These user objects are changed in place by every add branch. IsEnvironmentDeleted and
        /// GetEnvironmentInCommon also read their environments.
        /// </summary>
        public DbLogin.BusinessEntities.UserDataInfoList SelectedUsers { get; set; }
        /// <summary>
        /// Set to true only just before the dialog closes with OK.
        /// </summary>
        public bool IsDirty { get; set; }
        /// <summary>
        /// Reads false when the box is checked but disabled, which happens when only one user name
        /// was supplied.
        /// </summary>
        public bool IsLeaveExisting {
            get
            {
                bool returnValue = false;
                if (chkLeaveExisting.Enabled && chkLeaveExisting.Checked)
                {
                    returnValue = true;
                }
                return returnValue;
            }
        }
        /// <summary>
        /// Bound to the target combo with Name as both display and value; its ListObject items are
        /// cast back to EnvironmentInfo in LoadAnotherUser and btnAdd_Click.
        /// </summary>
        public List<DbLogin.BusinessEntities.EnvironmentInfo> EnvironmentToAdds { get; set; }

        #endregion

        #region Member

        private ServerBC _serverBC = new ServerBC();
        private UserBC _userBC = new UserBC();
        /// <summary>
        /// An empty value means no copy option has been chosen, and Add then creates an empty
        /// environment. The option-set handlers set it to "CopyExisting" or "CopyFromUser", the
        /// same strings as the designer items' Tag values.
        /// </summary>
        private string _selectedType = string.Empty;
        /// <summary>
        /// Supplies the NO_USER_HAS_APP message text shown by ValidateInput.
        /// </summary>
        private DbLogin.CommonUtils.Constants Constants = new DbLogin.CommonUtils.Constants();

        #endregion

        #region Constructors

        public AddEnvironmentDialog()
        {
            InitializeComponent();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Binding the target combo selects index 0, which raises SelectionChanged. _selectedType
        /// is still empty at that point, so the handler loads nothing until a copy option is
        /// chosen.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            LoadEnvironmentToAdd();
            chkLeaveExisting.Enabled = UserNames.Count > 1;
            UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }

        /// <summary>
        /// With an empty EnvironmentToAdds nothing is selected, so btnAdd_Click returns at once.
        /// </summary>
        private void LoadEnvironmentToAdd()
        {
            uceEnvironmentToAdd.DataSource = this.EnvironmentToAdds;
            uceEnvironmentToAdd.DisplayMember = "Name";
            uceEnvironmentToAdd.ValueMember = "Name";
            if (uceEnvironmentToAdd.Items.Count > 0)
            {
                uceEnvironmentToAdd.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// In case users have the same environment with different applications
        /// system will load only applications are in common.
        /// </summary>
        private void LoadAnotherUser()
        {
            // There is nothing to compare against until a target environment is selected.
            if (uceEnvironmentToAdd.SelectedItem == null) return;

            this.Cursor = Cursors.WaitCursor;

            DbLogin.BusinessEntities.EnvironmentInfo env = uceEnvironmentToAdd.SelectedItem.ListObject as DbLogin.BusinessEntities.EnvironmentInfo;
            // Refreshes env before its Applications list is used below to match against the
            // candidates' applications.
            _serverBC.RefreshApplicationVersionNew(env);
            List<DbLogin.BusinessEntities.UserDataInfo> searchResult = new UserBC().GetUserExpectSelectedListNew(this.UserNames, env);
            List<DbLogin.BusinessEntities.UserDataInfo> result = new List<DbLogin.BusinessEntities.UserDataInfo>();
            bool isAdd; bool isExisted;
            // isAdd starts true and is set false by any environment checked without a match; the
            // loop stops at the first match. A user is therefore kept only when they have no
            // environments, or when their first environment is not marked deleted and shares an
            // application with env. Example: environments [A with no shared app, B with one] gives
            // A setting isAdd false, then B breaks the loop, and the user is not kept.
            foreach (DbLogin.BusinessEntities.UserDataInfo user in searchResult)
            {
                isAdd = true;
                foreach (DbLogin.BusinessEntities.EnvironmentInfo userEnv in user.Environments)
                {
                    isExisted = false;
                    // An environment marked deleted in SelectedUsers counts as having no match.
                    if (!IsEnvironmentDeleted(user, userEnv))
                    {
                        foreach (DbLogin.BusinessEntities.ApplicationInfo userApp in userEnv.Applications)
                        {
                            bool isExists = env.Applications.IsExisted(userApp);
                            if (isExists)
                            {
                                isExisted = true;
                                break;
                            }
                        }
                    }
                    if (isExisted) break;
                    else isAdd = false;
                }
                if (isAdd) result.Add(user);
            }
            CommonViewHelper.BindingToComboEditor(uceExistingUser, result, "UID", "UserName", true);

            // With no candidates both user combos are cleared, and ValidateInput then rejects the
            // copy-from-user mode.
            if (result.Count == 0)
            {
                uceEnvironmentUser.Items.Clear();
                uceExistingUser.Items.Clear();
            }

            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Searches SelectedUsers for an entry with the same UserName that also holds an
        /// environment of the same name, and returns that environment's IsDeleted. It returns false
        /// when no such entry exists, including for users not in SelectedUsers.
        /// </summary>
        private bool IsEnvironmentDeleted(DbLogin.BusinessEntities.UserDataInfo obj, DbLogin.BusinessEntities.EnvironmentInfo env)
        {
            bool isDelete = false;
            foreach (DbLogin.BusinessEntities.UserDataInfo user in SelectedUsers)
            {
                if (user.UserName == obj.UserName && user.Environments[env.Name] != null)
                {
                    isDelete = user.Environments[env.Name].IsDeleted;
                    break;
                }
            }
            return isDelete;
        }

        /// <summary>
        /// When shared environments exist, this forces the copy-existing option on and the user
        /// option off; the uosFromUser handler does nothing while its CheckedItem is null.
        /// Otherwise the source combo is cleared, and Add then takes the branch that adds an empty
        /// environment.
        /// </summary>
        private void LoadFromExistingEnvironment()
        {
            DbLogin.BusinessEntities.EnvironmentInfoList searchResult = null;

            this.Cursor = Cursors.WaitCursor;

            searchResult = GetEnvironmentInCommon();

            if (searchResult.Count > 0)
            {
                uosFromEnvironment.CheckedIndex = 0;

                uceSelectFromEnvironment.Enabled = true;
                uosFromUser.CheckedIndex = -1;
                uceEnvironmentUser.Enabled = false;
                uceExistingUser.Enabled = false;

                CommonViewHelper.BindingToComboEditor(uceSelectFromEnvironment, searchResult, "Name", "Name", true);
            }
            else
            {
                uceSelectFromEnvironment.Items.Clear();
            }

            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Returns the union of non-deleted environments across all selected users, keeping the
        /// first instance seen for each name. Example: user1 {DEV, QA}, user2 {QA, PROD deleted}
        /// gives DEV and QA, with QA taken from user1.
        /// </summary>
        private DbLogin.BusinessEntities.EnvironmentInfoList GetEnvironmentInCommon()
        {
            DbLogin.BusinessEntities.EnvironmentInfoList result = new DbLogin.BusinessEntities.EnvironmentInfoList();

            foreach (DbLogin.BusinessEntities.UserDataInfo user in this.SelectedUsers)
            {
                foreach (DbLogin.BusinessEntities.EnvironmentInfo envInfo in user.Environments)
                {
                    if (!envInfo.IsDeleted
                        && !result.Exists(delegate(DbLogin.BusinessEntities.EnvironmentInfo obj)
                        {
                            return obj.Name == envInfo.Name;
                        }))
                    {
                        result.Add(envInfo);
                    }
                }
            }

            return result;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Reloads the source-environment combo whenever the chosen user changes.
        /// </summary>
        private void uceExistingUser_ValueChanged(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            LoadEnvironmentByUser();

            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Needs a selected target environment. The user is identified by the combo's display text
        /// (UserName), not by the UID value, and a missing or blank user clears the environment
        /// combo.
        /// </summary>
        private void LoadEnvironmentByUser()
        {            
            string selectedUser = string.Empty;
            string envToAdd = string.Empty;

            if(uceEnvironmentToAdd.SelectedItem != null)
            {
                envToAdd = uceEnvironmentToAdd.SelectedItem.DisplayText;

                if (uceExistingUser.SelectedItem != null && uceExistingUser.SelectedItem.DisplayText != string.Empty)
                {
                    selectedUser = uceExistingUser.SelectedItem.DisplayText;
                    DbLogin.BusinessEntities.EnvironmentInfoList envList = GetEnvironmentByUser(envToAdd, selectedUser);
                    CommonViewHelper.BindingToComboEditor(uceEnvironmentUser, envList, "Name", "Name", true);
                }
                else
                {
                    uceEnvironmentUser.Items.Clear();
                }
            }
        }

        /// <summary>
        /// Keeps an environment of selectedUser when it has no applications or at least one
        /// application found in the target environment's list from ServerBC.GetEnvironment.
        /// Example: target {App1, App2}; QA {App3} is dropped, DEV {App2, App9} is kept, and an
        /// empty TEST is kept.
        /// </summary>
        private DbLogin.BusinessEntities.EnvironmentInfoList GetEnvironmentByUser(string envToAdd, string selectedUser)
        {
            DbLogin.BusinessEntities.EnvironmentInfoList result = new DbLogin.BusinessEntities.EnvironmentInfoList();
            DbLogin.BusinessEntities.EnvironmentInfoList searchResult = new UserBC().GetEnvironmentByUserNew(selectedUser);
            DbLogin.BusinessEntities.ApplicationInfoList appsToAdd = new ServerBC().GetEnvironment(envToAdd).Applications;
            bool isAppExisted;

            foreach (DbLogin.BusinessEntities.EnvironmentInfo env in searchResult)
            {
                isAppExisted = false;
                if (env.Applications.Count == 0)
                {
                    isAppExisted = true;
                }
                else
                {
                    foreach (DbLogin.BusinessEntities.ApplicationInfo app in env.Applications)
                    {
                        if (appsToAdd.IsExisted(app))
                        {
                            isAppExisted = true;
                            break;
                        }
                    }
                }

                if (isAppExisted)
                {
                    result.Add(env);
                }
            }

            return result;
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            // Without a target environment the button does nothing and the dialog stays open.
            if (uceEnvironmentToAdd.SelectedItem == null) return;
            string environmentToAdd = uceEnvironmentToAdd.SelectedItem.DisplayText;
            DbLogin.BusinessEntities.ApplicationInfoList applicationsToAdd = new DbLogin.BusinessEntities.ApplicationInfoList();
            string selectedUser = string.Empty;
            string selectedEnv = string.Empty;

            try
            {
                // Only the copy-from-user mode has checks; a false result keeps the dialog open.
                if (!ValidateInput()) return;

                // The same EnvironmentInfo instance is passed to SelectedUserInfo and to each
                // user's Environments indexer, so every user references one object.
                if (string.Empty.Equals(this._selectedType)) //add new entire environment
                {
                    DbLogin.BusinessEntities.EnvironmentInfo environmentInfo = new DbLogin.BusinessEntities.EnvironmentInfo();
                    environmentInfo.IsNew = true;
                    environmentInfo.IsDeleted = false;
                    environmentInfo.Name = environmentToAdd;
                    this.SelectedUserInfo.Environments[environmentToAdd] = environmentInfo;
                    foreach (DbLogin.BusinessEntities.UserDataInfo user in this.SelectedUsers)
                    {
                        user.Environments[environmentToAdd] = environmentInfo;
                    }
                }
                else if ("CopyExisting".Equals(this._selectedType))
                {
                    // A chosen source environment copies each user's own applications from that
                    // source; the null sourceApps argument is not read by that method.
                    if (uceSelectFromEnvironment.SelectedItem != null)
                    {
                        selectedEnv = uceSelectFromEnvironment.SelectedItem.DisplayText;
                        AddEnvironmentProcessByExistingEnv(environmentToAdd, selectedEnv, null);
                    }
                    else
                    {
                        // No source is available here. A user who already has the target keeps it,
                        // undeleted and with its applications unchanged; any other user gets a new
                        // empty environment.
                        foreach (DbLogin.BusinessEntities.UserDataInfo user in this.SelectedUsers)
                        {
                            if (user.Environments[environmentToAdd] != null)
                            {
                                user.Environments[environmentToAdd].IsDeleted = false;
                                continue;
                            }
                            DbLogin.BusinessEntities.EnvironmentInfo environmentInfo = new DbLogin.BusinessEntities.EnvironmentInfo();
                            environmentInfo.Name = environmentToAdd;
                            environmentInfo.IsNew = true;
                            user.Environments.Add(environmentInfo);
                        }


                        // SelectedUserInfo gets a separate instance from the per-user ones created
                        // in the loop above.
                        DbLogin.BusinessEntities.EnvironmentInfo environmentInfoUser = new DbLogin.BusinessEntities.EnvironmentInfo();
                        environmentInfoUser.IsNew = true;
                        environmentInfoUser.IsDeleted = false;
                        environmentInfoUser.Name = environmentToAdd;
                        this.SelectedUserInfo.Environments[environmentToAdd] = environmentInfoUser;
                    }
                }
                else if ("CopyFromUser".Equals(this._selectedType)) //copy from another user in selected Environment
                {
                    selectedUser = uceExistingUser.SelectedItem.DisplayText;
                    if (uceEnvironmentUser.SelectedItem != null)
                    {
                        selectedEnv = uceEnvironmentUser.SelectedItem.DisplayText;
                        // Reads the chosen user's data for the target environment, then takes the
                        // applications of the chosen source environment of that user.
                        DbLogin.BusinessEntities.UserDataInfo searchResult = _userBC.GetUserOptionToCopyFromAnotherUser(selectedUser, 
                                        uceEnvironmentToAdd.SelectedItem.ListObject as DbLogin.BusinessEntities.EnvironmentInfo);
                        if (searchResult != null)
                        {
                            // When the source has no applications, applicationsToAdd stays the
                            // empty list created above. AddEnvironmentProcessByAnotherUser reads
                            // that as marking an existing target's applications deleted.
                            if (searchResult.Environments[selectedEnv].Applications.Count > 0)
                            {
                                applicationsToAdd = new ServerBC().GetApplicationsWithMasterContraints(environmentToAdd, searchResult.Environments[selectedEnv].Applications);
                            }

                            AddEnvironmentProcessByAnotherUser(environmentToAdd, applicationsToAdd);
                        }
                    }
                }

                // Also reached when a branch changed nothing, for example copy-from-user with no
                // source environment selected.
                this.IsDirty = true;
                this.DialogResult =  DialogResult.OK;
                this.Close();
            }
            catch (Exception ex)
            {
                // Changes already applied to the user objects before the exception are not rolled
                // back.
                AD.ProcessException(ex, "Presentation");
                MsgBox.ShowErrorMessage(ex.Message);
            }
        }

        /// <summary>
        /// First loads the user's applications in the source environment, then passes them through
        /// GetApplicationsWithMasterContraints for the target environment; the server is queried
        /// once for each user.
        /// </summary>
        private DbLogin.BusinessEntities.ApplicationInfoList GetApplicationWithinUserByEnvironment(string userName, string sourceEnvName, string targetEnvName)
        {
            DbLogin.BusinessEntities.ApplicationInfoList applicationsOfUser = new ServerBC().GetApplicationsByUserAndEnvName(userName, sourceEnvName);
            return new ServerBC().GetApplicationsWithMasterContraints(targetEnvName, applicationsOfUser);
        }

        /// <summary>
        /// For each user, an existing target is undeleted and merged by application Name. With
        /// leave-existing on, only missing names are added; otherwise missing names are added and
        /// same-name entries are replaced. Example: existing {App1 old} and source {App1 new, App2}
        /// give {App1 old, App2} with leave-existing, or {App1 new, App2} without it. Users without
        /// the target get a new environment holding the whole list.
        /// </summary>
        private void AddEnvironmentProcessByExistingEnv(string targetEnvName, string sourceEnvName, DbLogin.BusinessEntities.ApplicationInfoList sourceApps)
        {
            bool bLeaveExisting = this.chkLeaveExisting.Checked && this.chkLeaveExisting.Enabled && this.SelectedUsers.Count > 0;
            DbLogin.BusinessEntities.ApplicationInfoList applicationsOfTargetEnv = null;
            DbLogin.BusinessEntities.EnvironmentInfo environmentInfo = null;
            foreach (var item in this.SelectedUsers)
            {
                applicationsOfTargetEnv = GetApplicationWithinUserByEnvironment(item.UserName, sourceEnvName, targetEnvName);
                environmentInfo = new DbLogin.BusinessEntities.EnvironmentInfo();
                environmentInfo.Name = targetEnvName;
                environmentInfo.IsNew = true;

                if (item.Environments[targetEnvName] != null)
                {
                    item.Environments[targetEnvName].IsDeleted = false;
                    if (bLeaveExisting)
                    {
                        foreach (var app in applicationsOfTargetEnv)
                        {
                            if (item.Environments[targetEnvName].Applications[app.Name] == null)
                            {
                                item.Environments[targetEnvName].Applications.Add(app);
                            }
                        }
                    }
                    else
                    {
                        foreach (DbLogin.BusinessEntities.ApplicationInfo app in applicationsOfTargetEnv)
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
                    // Skips the Add below, which would otherwise put a second environment with the
                    // same name in the collection.
                    continue;
                }
                environmentInfo.Applications = applicationsOfTargetEnv;

                item.Environments.Add(environmentInfo);
            }

            // Rebuilds the combined view from the users just changed, replacing the caller's
            // object.
            this.SelectedUserInfo = this.SelectedUsers.GetCommon();
        }

        private DbLogin.BusinessEntities.ApplicationInfoList GetSourceApplications()
        {
            return null;
        }

        /// <summary>
        /// A template environment carrying the server's description is copied once per user, and
        /// the same ApplicationInfo instances go to every user's list. An existing target is
        /// undeleted and flagged new. An empty applicationsToAdd marks all its current applications
        /// deleted. Otherwise it is merged by Name: only missing names are added with
        /// leave-existing, and same-name entries are replaced without it.
        /// </summary>
        private void AddEnvironmentProcessByAnotherUser(string newEnvironmentName, DbLogin.BusinessEntities.ApplicationInfoList applicationsToAdd)
        {
            DbLogin.BusinessEntities.EnvironmentInfo environmentInfos = new DbLogin.BusinessEntities.EnvironmentInfo();

            environmentInfos = new DbLogin.BusinessEntities.EnvironmentInfo();
            environmentInfos.Name = newEnvironmentName;
            environmentInfos.IsNew = true;
            environmentInfos.Description = new ServerBC().GetEnvironmentDescription(newEnvironmentName);
            DbLogin.BusinessEntities.EnvironmentInfo newEnvironmentInfo;
            bool bLeaveExisting = this.chkLeaveExisting.Checked && this.chkLeaveExisting.Enabled && this.SelectedUsers.Count > 0;
            foreach (DbLogin.BusinessEntities.UserDataInfo user in this.SelectedUsers)
            {
                newEnvironmentInfo = environmentInfos.Copy();
                if (user.Environments[newEnvironmentName] == null)
                {
                    // The same list instance is assigned to each user that lacked the environment.
                    newEnvironmentInfo.Applications = applicationsToAdd;
                    user.Environments.Add(newEnvironmentInfo);
                }
                else
                {
                    user.Environments[newEnvironmentName].IsNew = true;
                    user.Environments[newEnvironmentName].IsDeleted = false;
                    if (applicationsToAdd.Count == 0)
                    {
                        foreach (DbLogin.BusinessEntities.ApplicationInfo app in user.Environments[newEnvironmentName].Applications)
                        {
                            app.IsDeleted = true;
                        }
                    }
                    else
                    {
                        if (!bLeaveExisting)
                        {
                            foreach (DbLogin.BusinessEntities.ApplicationInfo app in applicationsToAdd)
                            {
                                app.IsNew = true;
                                if (user.Environments[newEnvironmentName].Applications[app.Name] == null)
                                {
                                    user.Environments[newEnvironmentName].Applications.Add(app);
                                }
                                else
                                {
                                    user.Environments[newEnvironmentName].Applications[app.Name] = app;
                                }
                            }
                        }
                        else
                        {
                            foreach (DbLogin.BusinessEntities.ApplicationInfo app in applicationsToAdd)
                            {
                                app.IsNew = true;
                                app.IsNew = false;
                                if (user.Environments[newEnvironmentName].Applications[app.Name] == null)
                                {
                                    user.Environments[newEnvironmentName].Applications.Add(app);
                                }
                            }
                        }
                    }
                }
            }

            {
                // SelectedUserInfo always ends up holding a fresh copy with the full
                // applicationsToAdd list. An existing entry is replaced and then flagged undeleted
                // and new.
                newEnvironmentInfo = environmentInfos.Copy();
                newEnvironmentInfo.Applications = applicationsToAdd;
                if (this.SelectedUserInfo.Environments[newEnvironmentName] != null)
                {
                    this.SelectedUserInfo.Environments[newEnvironmentName] = newEnvironmentInfo;
                    this.SelectedUserInfo.Environments[newEnvironmentName].IsDeleted = false;
                    this.SelectedUserInfo.Environments[newEnvironmentName].IsNew = true;
                }
                else
                {
                    this.SelectedUserInfo.Environments.Add(newEnvironmentInfo);
                }
            }

        }

        /// <summary>
        /// Rejects copy-from-user when either user combo is empty. It shows the message, disables
        /// both user combos and the user option, checks the copy-existing option, and returns
        /// false.
        /// </summary>
        private bool ValidateInput()
        {
            bool returnValue = true;
            error.Clear();

            if ("CopyFromUser".Equals(this._selectedType))
            {
                if (uceExistingUser.Items.Count == 0 || uceEnvironmentUser.Items.Count == 0)
                {
                    MsgBox.ShowErrorMessage(this.Constants.NO_USER_HAS_APP);
                    uceEnvironmentUser.Enabled = false;
                    uceExistingUser.Enabled = false;
                    uosFromEnvironment.CheckedIndex = 0;
                    uosFromUser.CheckedIndex = -1;
                    uosFromUser.Enabled = false;
                    uceSelectFromEnvironment.Enabled = true;
                    returnValue = false;
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Reloads the source list for the current mode when the target changes; with no mode
        /// chosen nothing reloads.
        /// </summary>
        private void uceEnvironmentToAdd_SelectionChanged(object sender, EventArgs e)
        {
            if (uceEnvironmentToAdd.SelectedItem == null) return;
            if ("CopyExisting".Equals(this._selectedType))
            {
                this.uceSelectFromEnvironment.Enabled = true;
                this.uceEnvironmentUser.Enabled = false;
                this.uceExistingUser.Enabled = false;
                LoadFromExistingEnvironment();
            }
            else if ("CopyFromUser".Equals(this._selectedType))
            {
                this.uceSelectFromEnvironment.Enabled = false;
                this.uceEnvironmentUser.Enabled = true;
                this.uceExistingUser.Enabled = true;
                LoadAnotherUser();
            }
        }

        /// <summary>
        /// The two single-item option sets act as one choice: checking one clears the other. The
        /// guard ignores the ValueChanged raised by that clearing.
        /// </summary>
        private void uosFromEnvironment_ValueChanged(object sender, EventArgs e)
        {
            if (uosFromEnvironment.CheckedItem != null)
            {
                this._selectedType = "CopyExisting";
                this.uosFromUser.CheckedIndex = -1;
                this.uceSelectFromEnvironment.Enabled = true;
                this.uceEnvironmentUser.Enabled = false;
                this.uceExistingUser.Enabled = false;
                LoadFromExistingEnvironment();
            }
        }

        /// <summary>
        /// Sets the mode before LoadAnotherUser runs, so that later target changes reload users.
        /// </summary>
        private void uosFromUser_ValueChanged(object sender, EventArgs e)
        {
            if (uosFromUser.CheckedItem != null)
            {
                this._selectedType = "CopyFromUser";
                this.uosFromEnvironment.CheckedIndex = -1;
                this.uceSelectFromEnvironment.Enabled = false;
                this.uceEnvironmentUser.Enabled = true;
                this.uceExistingUser.Enabled = true;
                LoadAnotherUser();
            }
        }

        /// <summary>
        /// KeyPreview is on in the designer, so F1 reaches the form even while a child control has
        /// focus. The key name "F1" is passed as the last help argument, and the key is marked
        /// handled.
        /// </summary>
        private void AddEnvironmentDialog_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1)
            {
                string formName = e.KeyCode.ToString();
                SyriRia.HelpFile.GetHelp(this, "18", "", formName);
                e.Handled = true;
            }
        }
        #endregion
    }
}

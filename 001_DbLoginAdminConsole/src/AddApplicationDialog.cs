/*
 * Shows a modal dialog that adds one application, picked from ApplicationToChoose, to the
 * TargetEnvironment of SelectedUser and of every user in SelectedUsers. The caller must set
 * ApplicationToChoose, UserNames, SelectedUsers, SelectedUser and TargetEnvironment before showing
 * it, because OnLoad and the handlers read them without null checks. Two single-item option sets
 * act as a radio pair, and _selectedType records which one is active: either default options read
 * from the server schema, or options copied from an existing user in an existing environment. The
 * environment and user combos for the copy choice are filled on demand. Add builds NewApplication,
 * then inserts it into, or replaces it in, each user's environment and sets IsDirty.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;
using Infragistics.Win;
using Infragistics.Win.Misc;
using DbLogin.CommonUtils;
using Exceptions = ZALBEREN.Infrastructure.Common.Exceptions;
using MessageBox=ZALBEREN.Infrastructure.Common.MessageBoxEx.MessageBoxEx;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Summary description for AddApplicationDialog.
    /// </summary>
    public class AddApplicationDialog : FormBase
    {
        /// <summary>
        /// These are the two values of _selectedType, which decides the branches in ValidateInput
        /// and btnAdd_Click; the option items carry the same strings as Tags, but the code only
        /// ever compares _selectedType.
        /// </summary>
        private const string USE_DEFAULT = "UseDefault";
        private const string USE_EXISTING = "UseExisting";

        private System.ComponentModel.IContainer components;
        private UltraLabel lblApplicationToAdd;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceApplicationToAdd;
        private Infragistics.Win.UltraWinEditors.UltraOptionSet uosSelectDefault;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceExistingEnv;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkLeaveExisting;
        private UltraButton btnCancel;
        private UltraButton btnAdd;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceExistingUser;
        private System.Windows.Forms.ErrorProvider error;
        private Infragistics.Win.UltraWinEditors.UltraOptionSet uosSelectUser;

        private bool _isMultipleUser = false;
        /// <summary>
        /// Written by the ApplicationToAdd setter and by btnAdd_Click; the ApplicationToAdd getter
        /// ignores it and reads the combo instead.
        /// </summary>
        private DbLogin.BusinessEntities.ApplicationInfo _appToAdd;
        private UserDataInfo _selectedUser;
        private ServerBC _serverBC = new ServerBC();
        private string _targetEnvironment = string.Empty;
        /// <summary>
        /// Stays empty until LoadApplicationToAdd finds at least one application; while empty,
        /// neither the default branch nor the copy branch runs in ValidateInput or btnAdd_Click.
        /// </summary>
        private string _selectedType = string.Empty;
        /// <summary>
        /// This instance supplies the message texts used by ValidateInput.
        /// </summary>
        private Constants Constants = new Constants();
        /// <summary>
        /// Set only when btnAdd_Click finishes its updates without an exception, so callers can
        /// tell whether any user object was changed.
        /// </summary>
        private bool isDirty = false;


        public AddApplicationDialog()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
		private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
			Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
			this.lblApplicationToAdd = new Infragistics.Win.Misc.UltraLabel();
			this.uceApplicationToAdd = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
			this.uosSelectDefault = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this.uceExistingEnv = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
			this.chkLeaveExisting = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.btnCancel = new Infragistics.Win.Misc.UltraButton();
			this.btnAdd = new Infragistics.Win.Misc.UltraButton();
			this.uceExistingUser = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
			this.error = new System.Windows.Forms.ErrorProvider(this.components);
			this.uosSelectUser = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			((System.ComponentModel.ISupportInitialize)(this.uceApplicationToAdd)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.uosSelectDefault)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.uceExistingEnv)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.uceExistingUser)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.error)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.uosSelectUser)).BeginInit();
			this.SuspendLayout();
			// 
			// lblApplicationToAdd
			// 
			this.lblApplicationToAdd.Appearance.TextVAlignAsString = "Middle";
			this.lblApplicationToAdd.Location = new System.Drawing.Point(14, 16);
			this.lblApplicationToAdd.Name = "lblApplicationToAdd";
			this.lblApplicationToAdd.Size = new System.Drawing.Size(157, 31);
			this.lblApplicationToAdd.TabIndex = 0;
			this.lblApplicationToAdd.Text = "Application to add";
			// 
			// uceApplicationToAdd
			// 
			this.uceApplicationToAdd.Appearance.TextVAlignAsString = "Middle";
			this.uceApplicationToAdd.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
			this.uceApplicationToAdd.Location = new System.Drawing.Point(177, 21);
			this.uceApplicationToAdd.Name = "uceApplicationToAdd";
			this.uceApplicationToAdd.Size = new System.Drawing.Size(213, 21);
			this.uceApplicationToAdd.TabIndex = 0;
			this.uceApplicationToAdd.SelectionChanged += new System.EventHandler(this.uceApplicationToAdd_SelectionChanged);
			// 
			// uosSelectDefault
			// 
			this.uosSelectDefault.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			valueListItem1.DataValue = "1";
			valueListItem1.DisplayText = "Use application default settings";
			valueListItem1.Tag = "UseDefault";
			this.uosSelectDefault.Items.AddRange(new Infragistics.Win.ValueListItem[] {
																						  valueListItem1});
			this.uosSelectDefault.ItemSpacingVertical = 15;
			this.uosSelectDefault.Location = new System.Drawing.Point(12, 53);
			this.uosSelectDefault.Name = "uosSelectDefault";
			this.uosSelectDefault.Size = new System.Drawing.Size(378, 28);
			this.uosSelectDefault.TabIndex = 1;
            this.uosSelectDefault.ValueChanged += new System.EventHandler(this.uosSelectDefault_ValueChanged);
			// 
			// uceExistingEnv
			// 
			this.uceExistingEnv.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
			this.uceExistingEnv.Location = new System.Drawing.Point(177, 115);
			this.uceExistingEnv.Name = "uceExistingEnv";
			this.uceExistingEnv.Size = new System.Drawing.Size(213, 21);
			this.uceExistingEnv.TabIndex = 2;
			this.uceExistingEnv.SelectionChanged += new System.EventHandler(this.uceExistingEnv_SelectionChanged);			
			// 
			// chkLeaveExisting
			// 
			this.chkLeaveExisting.Location = new System.Drawing.Point(14, 171);
			this.chkLeaveExisting.Name = "chkLeaveExisting";
			this.chkLeaveExisting.Size = new System.Drawing.Size(349, 20);
			this.chkLeaveExisting.TabIndex = 4;
			this.chkLeaveExisting.Text = "Leave existing users\' settings alone";
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(315, 198);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(75, 23);
			this.btnCancel.TabIndex = 6;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnAdd
			// 
			this.btnAdd.Location = new System.Drawing.Point(234, 198);
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.Size = new System.Drawing.Size(75, 23);
			this.btnAdd.TabIndex = 5;
			this.btnAdd.Text = "Add";
			this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// uceExistingUser
			// 
			this.uceExistingUser.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
			this.uceExistingUser.Location = new System.Drawing.Point(177, 142);
			this.uceExistingUser.Name = "uceExistingUser";
			this.uceExistingUser.Size = new System.Drawing.Size(213, 21);
			this.uceExistingUser.TabIndex = 3;
			// 
			// error
			// 
			this.error.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
			this.error.ContainerControl = this;
			// 
			// uosSelectUser
			// 
			this.uosSelectUser.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			valueListItem2.DataValue = "1";
			valueListItem2.DisplayText = "Copy settings from existing user\'s settings";
			valueListItem2.Tag = "UseExisting";
			this.uosSelectUser.Items.AddRange(new Infragistics.Win.ValueListItem[] {
																					   valueListItem2});
			this.uosSelectUser.ItemSpacingVertical = 15;
			this.uosSelectUser.Location = new System.Drawing.Point(12, 81);
			this.uosSelectUser.Name = "uosSelectUser";
			this.uosSelectUser.Size = new System.Drawing.Size(378, 28);
			this.uosSelectUser.TabIndex = 1;
            this.uosSelectUser.ValueChanged += new System.EventHandler(this.uosSelectUser_ValueChanged);
			// 
			// AddApplicationDialog
			// 
			this.AcceptButton = this.btnAdd;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(411, 238);
			this.Controls.Add(this.btnAdd);
			this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.chkLeaveExisting);
            this.Controls.Add(this.uosSelectUser);
			this.Controls.Add(this.uosSelectDefault);
			this.Controls.Add(this.uceExistingUser);
			this.Controls.Add(this.uceExistingEnv);
			this.Controls.Add(this.uceApplicationToAdd);
			this.Controls.Add(this.lblApplicationToAdd);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "AddApplicationDialog";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Add Application";
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.AddApplicationDialog_KeyUp);
			((System.ComponentModel.ISupportInitialize)(this.uceApplicationToAdd)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.uosSelectDefault)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.uceExistingEnv)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.uceExistingUser)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.error)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.uosSelectUser)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

        }
		#endregion

        /// <summary>
        /// Selected User
        /// </summary>
        /// 
        
		public UserDataInfo SelectedUser
        {
            // Besides SelectedUsers, this user also receives the new application, and its
            // in-memory environments add to the list offered for copying.
            get { return _selectedUser; }
            set { _selectedUser = value; }
        }

        /// <summary>
        /// User Name
        /// </summary>
        public List<string> UserNames { get; set;}

        /// <summary>
        /// Target Environment
        /// </summary>
        public string TargetEnvironment
        {
            get { return _targetEnvironment; }
            set { _targetEnvironment = value; }
        }

        /// <summary>
        /// Checks, if this is multiple user selected instance. 
        /// </summary>
        public bool IsMultipleUser
        {
            get { return _isMultipleUser; }
            set { _isMultipleUser = value; }
        }

        /// <summary>
        /// Checks, if this is a dirty instance. 
        /// </summary>
        public bool IsDirty
        {
            get { return isDirty; }
        }

        /// <summary>
        /// Application To Add
        /// </summary>
        /// 
        public DbLogin.BusinessEntities.ApplicationInfo ApplicationToAdd
        {
            get
            {
                // The getter returns the live combo selection as ApplicationInfo, or null when
                // nothing is selected; a value passed to the setter is never returned here.
                if (uceApplicationToAdd.SelectedItem == null)
                    return null;
                else
                    return uceApplicationToAdd.SelectedItem.DataValue as DbLogin.BusinessEntities.ApplicationInfo;
            }
            set { _appToAdd = value; }
        }

        /// <summary>
        /// Null until btnAdd_Click builds it; one instance is shared by every user that did not
        /// already have the application.
        /// </summary>
        public DbLogin.BusinessEntities.ApplicationInfo NewApplication { get; set;}

        public List<DbLogin.BusinessEntities.ApplicationInfo> ApplicationToChoose { get; set; }

        public List<DbLogin.BusinessEntities.UserDataInfo> SelectedUsers { get; set; }

        public string ApplicationName1 { get; set; }

		
        protected override void OnLoad(EventArgs e)
        {
            // The combo is filled and the default option chosen before base.OnLoad, so the Load
            // event already sees a selected application.
            LoadApplicationToAdd();
            // Leaving existing settings alone only matters when more than one user name was
            // passed; with zero or one name the checkbox is disabled, but its Checked state is
            // still read on Add.
            chkLeaveExisting.Enabled = (UserNames.Count > 1);
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }

        /// <summary>
        /// Returns false, and the dialog stays open, when there is no application to add, or when
        /// copy mode has no environment or user to copy from. In the copy case it also switches the
        /// dialog back to default mode and disables the copy option.
        /// </summary>
        private bool ValidateInput()
        {
            bool validInput = true;
            error.Clear();
            
            // This checks only the item count; LoadApplicationToAdd selects index 0 whenever items
            // exist, so a non-empty list also has a selection.
            if (uceApplicationToAdd.Items.Count == 0)
            {
                error.SetError(uceApplicationToAdd, Constants.NO_ITEM_SELECTED);
                validInput = false;
            }
            // Default mode needs no further input, because its options come from the schema.
            if (_selectedType.Equals(USE_DEFAULT))
                return validInput;

            if (_selectedType.Equals(USE_EXISTING))
            {
                // Both combos must hold at least one item; whether an item is actually selected is
                // not checked here.
                if (uceExistingEnv.Items.Count == 0 || uceExistingUser.Items.Count == 0)
                {
                    MessageBox.ShowErrorMessage(
                        string.Format(Constants.NO_APP_ENV_CONFIGURED, GetSelectedApplicationName(), 
                        ApplicationToAdd.Version));
                    uceExistingEnv.Enabled = false;
                    uceExistingUser.Enabled = false;
                    // Setting CheckedIndex raises uosSelectDefault_ValueChanged, which switches
                    // _selectedType back to USE_DEFAULT, so the next Add takes the default path.
                    uosSelectDefault.CheckedIndex = 0;
                    uosSelectUser.CheckedIndex = -1;
                    uosSelectUser.Enabled = false;
                    validInput = false;
                }
            }
            return validInput;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            string existingUserName = string.Empty;
            string existingEnv = string.Empty;
            string newAppName = string.Empty;

            try
            {
                if (!ValidateInput())
                    return;

                // Each ApplicationToAdd read goes back to the combo; the schema name from
                // GetSelectedApplicationName becomes the Name of the new entry.
                _appToAdd = ApplicationToAdd;
                newAppName = GetSelectedApplicationName();                
                
                if (_selectedType.Equals(USE_DEFAULT))
                {
                    NewApplication = new ApplicationInfo();
                    NewApplication.Name = newAppName;
                    NewApplication.Version= ApplicationToAdd.Version;
                    // Options are looked up with the combo entry's own Name and Version, while the
                    // new entry is named with the schema name from GetSelectedApplicationName.
                    Dictionary<string, string> optionSchemas =
                        _serverBC.GetApplicationOptionsFromSchema(_appToAdd.Name, ApplicationToAdd.Version);
                    NewApplication.Options = optionSchemas;
                    NewApplication.IsNew = true;
                }
                
                if (_selectedType.Equals(USE_EXISTING))
                {                   
                    // Both combos are read by DisplayText, so the user name, not the bound UID,
                    // and the environment name are passed to GetOptions.
                    existingUserName = uceExistingUser.SelectedItem.DisplayText;
                    existingEnv = uceExistingEnv.SelectedItem.DisplayText;
                    // Copied options are read by the schema application name, the same name the
                    // new entry is given.
                    Dictionary<string, string> options
                        = new UserBC().GetOptions(existingUserName, existingEnv, newAppName);

                    NewApplication = new ApplicationInfo();
                    NewApplication.Name = newAppName;
                    NewApplication.Version = ApplicationToAdd.Version;
                    NewApplication.Options = options;
                    NewApplication.IsNew = true; 
                }
                // Check, that we have create cenario or update scenario.
                foreach (UserDataInfo user in SelectedUsers)
                {
                    // here is create case, as result of this method call is null.
                    if (user.Environments[TargetEnvironment].Applications[NewApplication.Name] == null)
                        user.Environments[TargetEnvironment].Applications.Add(NewApplication);
                    else
                    {
                        // this is odd case, since IsNew should ideally be true, but since this is 
                        // updation scenario it doesnt make sense. if Save/Transact consider this as create scenario
                        // it is going to fail. Hence setting it false on a copy for this user
                        ApplicationInfo updatedApp = NewApplication.Copy();
                        // For a user who already has the application, the shared NewApplication is
                        // not inserted; a per-user copy is flagged as an update instead.
                        updatedApp.IsNew = false;
                        updatedApp.IsDirty = true;
                        // With the checkbox ticked, the copy is discarded and the user keeps their
                        // existing entry. Example: users A (without the app) and B (with it) and
                        // the box ticked: A gets NewApplication and B is left unchanged; unticked,
                        // B's entry is replaced by the copy.
                        if (!chkLeaveExisting.Checked)
                            user.Environments[TargetEnvironment].Applications[NewApplication.Name] = updatedApp;
                    }
                }
                // The same insert-or-replace rule applies to SelectedUser. If that object is also
                // in SelectedUsers, the loop above has already inserted the entry, so this step
                // takes the update path.
                if (_selectedUser.Environments[TargetEnvironment].Applications[NewApplication.Name] == null)
                    _selectedUser.Environments[TargetEnvironment].Applications.Add(NewApplication);
                else
                {
                    // similar for a comment above
                    ApplicationInfo updatedApp = NewApplication.Copy();
                    updatedApp.IsNew = false;
                    updatedApp.IsDirty = true;
                    if (!chkLeaveExisting.Checked)
                        _selectedUser.Environments[TargetEnvironment].Applications[NewApplication.Name] = updatedApp;
                }
                isDirty = true;
            }
            catch (Exception exp)
            {
                // After the error is shown, execution still falls through and closes the dialog
                // with OK, while IsDirty stays false.
                Exceptions.ExceptionHelper.ProcessException(exp, "Presentation");
                MessageBox.ShowErrorMessage(exp.Message);
            }
            // Both a successful add and a caught failure end with OK, so callers should consult
            // IsDirty.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void LoadEnvironmentByApplicationToAdd(string appName)
        {
            string appVersion = ApplicationToAdd.Version;
            // Environments from the database that hold this application and version are merged
            // with SelectedUser's in-memory environments holding a non-deleted entry of the same
            // name and version, without duplicate names. Example: database returns DEV, and the
            // user has DEV and QA with the app, so the list becomes DEV, QA.
            EnvironmentInfoList envFromDB = new UserBC().GetEnvironmentByApplications(appName, appVersion);
            
            foreach(EnvironmentInfo env in _selectedUser.Environments)
            {
                ApplicationInfoList apps = env.Applications;
                if (apps.Exists( delegate(DbLogin.BusinessEntities.ApplicationInfo obj)
                                             { 
                                                 return (obj.Name == appName && !obj.IsDeleted && ApplicationToAdd.Version == obj.Version); 
                                             }))
                {
                    if (!envFromDB.Exists(delegate(EnvironmentInfo obj) { return obj.Name == env.Name; }))
                        envFromDB.Add(env);
                }
            }
            CommonViewHelper.BindingToComboEditor(uceExistingEnv, envFromDB, "Name", "Name", true);
            // With no environment to copy from, the stale user list is cleared as well.
            if (uceExistingEnv.Items.Count == 0)
                uceExistingUser.Items.Clear();
        }

        /// <summary>
        /// Load Application To Add
        /// </summary>
        /// 
        private void LoadApplicationToAdd()
        {
            foreach (DbLogin.BusinessEntities.ApplicationInfo application in ApplicationToChoose)
            {
                // Each item's value is the ApplicationInfo itself and its text is name plus
                // version, e.g. Name "App" and Version "1.2" show as "App 1.2".
                uceApplicationToAdd.Items.Add(application, application.Name+" "+ application.Version);
            }
            if (uceApplicationToAdd.Items.Count > 0)
            {
                // Set before SelectedIndex so that the SelectionChanged handler it triggers sees
                // default mode and skips loading environments.
                _selectedType = USE_DEFAULT;
                uceApplicationToAdd.SelectedIndex = 0;
                SetOptionInitialize();
            }
        }

        /// <summary>
        /// Set Option Initialize
        /// </summary>
        /// 
        private void SetOptionInitialize()
        {
            // This puts the dialog in default mode: the default option is checked, the copy option
            // is cleared and both copy combos are disabled.
            uosSelectDefault.CheckedIndex = 0;
            _selectedType = USE_DEFAULT;            
            uosSelectUser.CheckedIndex = -1;
            uceExistingEnv.Enabled = false;
            uceExistingUser.Enabled = false;
        }

        /// <summary>
        /// Get Default Application Schema
        /// </summary>
        /// <param name="envName"></param>
        /// <param name="appName"></param>
        /// <returns></returns>
        private Dictionary<string, string> GetDefaultApplicationSchema(string envName, string appName)
        {
            Dictionary<string, string> schema = null;
            schema = _serverBC.GetApplicationOptionsFromSchema(envName, appName);
            return schema;
        }
        /// <summary>
        /// Get application name of the selected value from ApplicationToAdd DB
        /// </summary>
        /// <returns></returns>
        private string GetSelectedApplicationName()
        {
            // A new ServerBC is created and the server is queried on every call, and btnAdd_Click
            // calls this more than once. ApplicationToAdd must have a selection.
            return new ServerBC().GetApplicationNameFromSchema(this.ApplicationToAdd.Name, this.ApplicationToAdd.Version);
        }

        private void uceApplicationToAdd_SelectionChanged(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            string newAppName= string.Empty;
            newAppName = GetSelectedApplicationName();

            // Environments are reloaded only in copy mode; in default mode the old list stays
            // until the copy option is chosen, which reloads it.
            if (!string.IsNullOrEmpty(newAppName) && _selectedType == USE_EXISTING)
            {
                LoadEnvironmentByApplicationToAdd(newAppName);
            }
            this.Cursor = Cursors.Default;
        }

        private void uceExistingEnv_SelectionChanged(object sender, EventArgs e)
        {
            LoadExistingEnvironment();
        }

        private void LoadExistingEnvironment()
        {
            string envName = string.Empty;            
            // A missing or blank environment selection empties the user combo.
            if (uceExistingEnv.SelectedItem != null && uceExistingEnv.SelectedItem.DisplayText != string.Empty)
            {
                envName = uceExistingEnv.SelectedItem.DisplayText;
                string newAppName = GetSelectedApplicationName();
                
                // Users from the database for this environment and application are merged with
                // SelectedUsers who have a non-deleted entry there, deduplicated by UserName. They
                // are bound with UID as value and UserName as text.
                List<UserInfo> allUsers = new UserBC().GetUserFromExistingEnvironmentName(envName, newAppName);
                foreach (UserDataInfo user in SelectedUsers)
                {
                    // A null from the environment indexer means this user lacks that environment,
                    // and the user is skipped.
                    if (user.Environments[envName] != null)
                    {
                        ApplicationInfoList apps = user.Environments[envName].Applications;
                        if (apps.Exists(delegate(DbLogin.BusinessEntities.ApplicationInfo obj) { return (obj.Name == newAppName && !obj.IsDeleted); }))
                        {
                            if (!allUsers.Exists(delegate(UserInfo obj) { return obj.UserName == user.UserName; }))
                                allUsers.Add(user);
                        }
                    }
                }
                CommonViewHelper.BindingToComboEditor(uceExistingUser, allUsers, "UID", "UserName", true);
            }
            else
            {
                uceExistingUser.Items.Clear();
            }
            
        }
        /// <summary>
        /// Allows to select selective user copy from other enivoronment
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
		private void uosSelectUser_ValueChanged(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            // This event also fires when the other handler clears this set to -1; the null check
            // ignores that case.
            if (uosSelectUser.CheckedItem!=null)
            {
                // Clearing the other single-item set is what makes the two sets behave as one
                // radio choice.
                uosSelectDefault.CheckedIndex = -1;
                _selectedType = USE_EXISTING;
                uceExistingEnv.Enabled = true;
                uceExistingUser.Enabled = true;

                string newAppName = string.Empty;
                newAppName = GetSelectedApplicationName();
                if (!string.IsNullOrEmpty(newAppName))
                {
                    LoadEnvironmentByApplicationToAdd(newAppName);
                }               
            }
            this.Cursor = Cursors.Default;           
        }

        private void uosSelectDefault_ValueChanged(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            if (uosSelectDefault.CheckedItem != null)
            {
                // This mirrors uosSelectUser_ValueChanged: default mode clears the copy option and
                // disables both copy combos.
                uosSelectUser.CheckedIndex = -1;
                _selectedType = USE_DEFAULT;
                uceExistingEnv.Enabled = false;
                uceExistingUser.Enabled = false;
            }
            this.Cursor = Cursors.Default;
        }

        private void AddApplicationDialog_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1)
            {
                // The key name "F1" is passed as the help keyword, together with the fixed topic
                // argument, and the key is marked handled.
                string helpKeyword = e.KeyCode.ToString();
                SyriRia.HelpFile.GetHelp(this, "18", "", helpKeyword);
                e.Handled = true;               
            }
        }
    }
}

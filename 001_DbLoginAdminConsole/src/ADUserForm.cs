/*
 * Shows existing Windows-type DbLogin users in the right-hand list and directory users in the
 * left-hand list; the left list is filled by a filter search that leaves out accounts DbLogin
 * already holds. The user moves entries between the lists with the arrow buttons or by
 * double-clicking. Moved entries are marked bold, and that bold flag is the only state that
 * carries the choice through to the end. Import gathers the bold entries into SelectedUsers and
 * closes with DialogResult.OK. Cancel closes without filling SelectedUsers.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.Misc;
using DbLogin.BusinessEntities;
using Infragistics.Win.UltraWinStatusBar;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using DbLogin.CommonUtils;
using ZALBEREN.Infrastructure.Common.Exceptions;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinEditors;
using Jacksonsoft;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Modal picker; a caller should read SelectedUsers only after the dialog returns
    /// DialogResult.OK.
    /// </summary>
    public class ADUserForm : FormBase
    {
        #region Fields

        /// <summary>
        /// Business component behind every DbLogin and directory lookup in this form.
        /// </summary>
        private DbLogin.BusinessLogic.UserBC _userbc;
        /// <summary>
        /// Result of the latest directory search, sorted by SamAccountName; WorkerMethod replaces
        /// it on each Filter click and FilterUsers reads it right afterwards.
        /// </summary>
        private List<UserInfo> _userInfos;
        /// <summary>
        /// Filled only by btnImport_Click, so it stays empty when the dialog is cancelled.
        /// </summary>
        List<UserInfo> _selectedUsers = new List<UserInfo>();
        /// <summary>
        /// Instance whose members supply the wait text and error text used by FilterUsers.
        /// </summary>
        private Constants Constants = new Constants();

        private System.ComponentModel.IContainer components = null;
        private UltraListView lvwDbLogin;
        private UltraListView lvwAD;
        private UltraButton btnRemoveAll;
        private UltraButton btnAddAll;
        private UltraButton btnAddSelected;
        private UltraButton btnRemoveSelected;
        private UltraCheckEditor cbxHide;
        private UltraButton btnImport;
        private UltraButton btnCancel;
        private UltraGroupBox gbADUsers;
        private UltraLabel lblTypeUserName;
        private UltraGroupBox gbDbLoginUsers;
        private UltraButton btnFilter;
        private UltraTextEditor txtADUserFilter;
        #endregion

        #region Constructors

        public ADUserForm()
        {
            InitializeComponent();
            _userbc = new global::DbLogin.BusinessLogic.UserBC();
            _userInfos = new List<UserInfo>();
        }
        #endregion

        #region Event Handling

        /// <summary>
        /// Fills the right-hand list before any search, so later duplicate checks have something to
        /// compare against, then puts the cursor in the filter box.
        /// </summary>
        private void ADUserForm_Load(object sender, System.EventArgs e)
        {
            LoadADUsers();
            this.txtADUserFilter.Focus();
            this.txtADUserFilter.Select();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
        }

        #endregion

        #region Properties

        public List<UserInfo> SelectedUsers
        {
            get { return _selectedUsers; }
        }
       
        #endregion

        #region Methods

        /// <summary>
        /// Adds every Windows-type DbLogin user to the right-hand list, keyed and labelled by
        /// UserName. Items are disabled and never bold, so btnImport_Click never returns them.
        /// </summary>
        private void LoadADUsers()
        {
            List<UserInfo> userList = _userbc.GetUsers(ZALBEREN.Data.Enums.AccountType.Windows);
            foreach (UserInfo user in userList)
            {
                UltraListViewItem item = lvwDbLogin.Items.Add(user.UserName, user.UserName);
                item.Enabled = false;
                item.Tag = user;
            }
        }

        private void FilterUsers()
        {
            // Clears earlier results; DoEvents lets the emptied list repaint before the wait
            // window appears.
            if (lvwAD.Items.Count > 0)
            {
                lvwAD.Items.Clear();
                System.Windows.Forms.Application.DoEvents();
            }
            try
            {
                
                // WorkerMethod replaces _userInfos while the wait window shows, and the loop below
                // reads _userInfos, so this code depends on Show returning after the worker
                // finishes.
                WaitWindow.Show( new EventHandler<WaitWindowEventArgs>( WorkerMethod ), Constants.SEARCH_AD_WAITING );
                
                List<UserInfo> dbLoginUsers = _userbc.GetAllUsers();
                // Only Windows accounts can match a directory user, so native DbLogin accounts are
                // dropped before comparing.
                dbLoginUsers.RemoveAll( delegate( UserInfo u ) { return u.AccountType == ZALBEREN.Data.Enums.AccountType.DbLogin; } );

                for (int i = 0; i < _userInfos.Count; ++i)
                {
                    // check if the user is already existed in db login
                    UserInfo ui = _userInfos[i];
                    // The match ignores case and uses SamAccountName: directory entry "UserA" is
                    // skipped when DbLogin has a Windows user "usera", because both lower to
                    // "usera".
                    if (!dbLoginUsers.Exists( delegate( UserInfo o )
                    { return o.AccountType == 
                          ZALBEREN.Data.Enums.AccountType.Windows 
                          && o.UserName.ToLower() == _userInfos[i].SamAccountName.ToLower(); } ))
                    {
                        // this user is not in dblogin
                        AddToADList( ui );
                    }
                }
            }
            catch
            {
                // Any exception in the search or comparison lands here; entries already added
                // before the failure stay in the list.
                MessageBoxEx.ShowErrorMessage( Constants.LOAD_ADUSER_FAILED );
            }
        }

        /// <summary>
        /// Adds a directory user keyed and valued by UserName, and does nothing when an item with
        /// that key, ignoring case, is already listed.
        /// </summary>
        private void AddToADList( UserInfo obj )
        {
            if (!IsExistigInAdUserList( obj.UserName ))
            {
                UltraListViewItem item = lvwAD.Items.Add(obj.UserName);
                item.Tag = obj;
                item.Value = obj.UserName;
            }
        }
        #endregion

        #region Event Handlers

        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// Linear scan of the right-hand keys that ignores case and stops at the first hit.
        /// </summary>
        private bool IsExistigInDbLogin(string userName)
        {
            bool existed = false;
            foreach (UltraListViewItem item in lvwDbLogin.Items.All)
            {
                if (item.Key.ToLower() == userName.ToLower())
                {
                    // already existed in db login user list
                    existed = true;
                    break;
                }
            }

            return existed;
        }

        /// <summary>
        /// Same case-insensitive key scan over the left-hand list; it keeps the same name from
        /// appearing there twice.
        /// </summary>
        private bool IsExistigInAdUserList(string userName)
        {
            bool existed = false;
            foreach (UltraListViewItem item in lvwAD.Items.All)
            {
                if (item.Key.ToLower() == userName.ToLower())
                {
                    // already existed in AD user list
                    existed = true;
                    break;
                }
            }

            return existed;
        }

        /// <summary>
        /// Moves each selected directory entry to the right unless that name, ignoring case, is
        /// already there. The moved item keeps its UserInfo Tag, and bold marks it as picked in
        /// this dialog.
        /// </summary>
        private void btnAddSelected_Click(object sender, EventArgs e)
        {
            List<string> selectedUsers = new List<string>();
            foreach (UltraListViewItem item in lvwAD.SelectedItems.All)
            {
                UserInfo selectedUser = item.Tag as UserInfo;

                if (!IsExistigInDbLogin(selectedUser.UserName))
                {
                    int index = lvwAD.Items.IndexOf(item);
                    item.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;
                    lvwAD.Items.Remove(item);
                    lvwDbLogin.Items.Add(item);
                }
            }
        }

        /// <summary>
        /// Sends selected right-hand entries back to the left as new, non-bold items. Errors go to
        /// ExceptionHelper under the "Presentation" category.
        /// </summary>
        private void btnRemoveSelected_Click(object sender, EventArgs e)
        {
            try
            {
                foreach (UltraListViewItem item in lvwDbLogin.SelectedItems.All)
                {
                    UserInfo removedUser = item.Tag as UserInfo;
                    lvwDbLogin.Items.Remove(item);

                    // We can get it from the current ad list.
                    if (!IsExistigInAdUserList(removedUser.UserName))
                    {
                        AddToADList(removedUser);
                    }

                }
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "Presentation");
            }
        }

        /// <summary>
        /// A double-click acts on the whole current selection, not only the clicked item.
        /// </summary>
        private void lvwAD_ItemDoubleClick(object sender, ItemDoubleClickEventArgs e)
        {
            btnAddSelected_Click(sender, e);
        }

        private void lvwDbLogin_ItemDoubleClick(object sender, ItemDoubleClickEventArgs e)
        {
            btnRemoveSelected_Click(sender, e);
        }

        /// <summary>
        /// Takes the UserInfo of each bold item and skips exact, case-sensitive UserName repeats.
        /// It then closes with OK so the caller can read SelectedUsers.
        /// </summary>
        private void btnImport_Click(object sender, EventArgs e)
        {
            foreach (UltraListViewItem item in lvwDbLogin.Items)
            {
                if (item.Appearance.FontData.Bold == Infragistics.Win.DefaultableBoolean.True)
                {
                    UserInfo user = item.Tag as UserInfo;

                    if (!_selectedUsers.Exists( delegate( UserInfo obj ) { return (obj.UserName) == (user.UserName); } ))
                    {
                        _selectedUsers.Add(user);
                    }
                }
            }

            DialogResult = DialogResult.OK;
            Close();
        }

        private void cbxHide_CheckedChanged(object sender, EventArgs e)
        {
            lvwDbLogin.Items.Clear();

            if (cbxHide.Checked)
            {
                // remove the user existed in dblogin
                for( int i = 0; i < lvwAD.Items.Count; ++i )
                {
                    if (_userbc.UserExists((string)lvwAD.Items[i].Value) > 0)
                    {
                        lvwAD.Items.Remove(lvwAD.Items[i]);
                        --i;
                    }
                }
            }
            else
            {
                lvwAD.Items.Clear();

                // show all users again
                for (int i = 0; i < _userInfos.Count; ++i)
                {
                    UltraListViewItem UltraListViewItem1 = lvwAD.Items.Add(null, string.Format("Item {0}", i));
                    UltraListViewItem1.Value = _userInfos[i].SamAccountName;
                }
            }
            
        }
        #endregion

        #region Methods

        private void btnFilter_Click(object sender, EventArgs e)
        {
            FilterUsers();
        }

        /// <summary>
        /// Runs under the wait window: queries directory users with the trimmed filter text, then
        /// orders them by SamAccountName. The sort is skipped for zero or one results.
        /// </summary>
        private void WorkerMethod(object sender, WaitWindowEventArgs e)
        {
            _userInfos = _userbc.GetADAllUsers( txtADUserFilter.Text.Trim() );
            if (_userInfos.Count > 1)
            {
                _userInfos.Sort(
                    delegate(UserInfo user1, UserInfo user2)
                    { return user1.SamAccountName.CompareTo(user2.SamAccountName); }
                );
            }
        }

        /// <summary>
        /// The add button works only while something is selected in the left list.
        /// </summary>
        private void lvwAD_ItemSelectionChanged(object sender, ItemSelectionChangedEventArgs e)
        {
            this.btnAddSelected.Enabled = e.SelectedItems.Count > 0;
        }

        private bool ItemExistedInSelectedList( UltraListViewItem item )
        {
            foreach (UltraListViewItem item1 in lvwDbLogin.Items)
            {
                UserInfo removedUser = item.Tag as UserInfo;
                UserInfo user = item1.Tag as UserInfo;

                if ((removedUser != null) && (removedUser.UserName == user.UserName))
                {
                    return true;
                }
            }
            return false;
        }

        private void UpdateButtonStatus()
        {
        }

        #endregion

        /// <summary>
        /// The remove button works only while something is selected in the right list.
        /// </summary>
        private void lvwDbLogin_ItemSelectionChanged(object sender, ItemSelectionChangedEventArgs e)
        {
            this.btnRemoveSelected.Enabled = e.SelectedItems.Count > 0;
        }

        /// <summary>
        /// KeyPreview is on, so F1 pressed in any child control reaches this handler. It opens help
        /// with the form's fixed arguments and marks the key handled so it goes no further.
        /// </summary>
        private void ADUserForm_KeyUp(object sender, KeyEventArgs e)
        {
           if( e.KeyCode == Keys.F1)
           {
              string sFormKeyCode = e.KeyCode.ToString();
              SyriRia.HelpFile.GetHelp(this,"18","",sFormKeyCode);
              e.Handled = true;
           }
        }

        /// <summary>
        /// Disposes designer components before the base form releases its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Designer layout. Both move buttons start disabled until there is a selection, btnCancel
        /// is the CancelButton so Esc also cancels, and KeyPreview routes keys to ADUserForm_KeyUp.
        /// </summary>
        private void InitializeComponent()
        {
            this.lvwDbLogin = new Infragistics.Win.UltraWinListView.UltraListView();
            this.lvwAD = new Infragistics.Win.UltraWinListView.UltraListView();
            this.btnRemoveAll = new Infragistics.Win.Misc.UltraButton();
            this.btnAddAll = new Infragistics.Win.Misc.UltraButton();
            this.btnAddSelected = new Infragistics.Win.Misc.UltraButton();
            this.btnRemoveSelected = new Infragistics.Win.Misc.UltraButton();
            this.cbxHide = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnImport = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.gbADUsers = new Infragistics.Win.Misc.UltraGroupBox();
            this.btnFilter = new Infragistics.Win.Misc.UltraButton();
            this.txtADUserFilter = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblTypeUserName = new Infragistics.Win.Misc.UltraLabel();
            this.gbDbLoginUsers = new Infragistics.Win.Misc.UltraGroupBox();
            ((System.ComponentModel.ISupportInitialize)(this.lvwDbLogin)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.lvwAD)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbADUsers)).BeginInit();
            this.gbADUsers.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtADUserFilter)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbDbLoginUsers)).BeginInit();
            this.gbDbLoginUsers.SuspendLayout();
            this.SuspendLayout();
            // 
            // lvwDbLogin
            // 
            this.lvwDbLogin.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lvwDbLogin.Location = new System.Drawing.Point(10, 19);
            this.lvwDbLogin.MainColumn.Key = "DbLoginUsers";
            this.lvwDbLogin.Name = "lvwDbLogin";
            this.lvwDbLogin.Size = new System.Drawing.Size(277, 400);
            this.lvwDbLogin.TabIndex = 3;
            this.lvwDbLogin.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List;
            this.lvwDbLogin.ViewSettingsList.ImageSize = new System.Drawing.Size(0, 0);
            this.lvwDbLogin.ViewSettingsList.MultiColumn = false;
            this.lvwDbLogin.ItemSelectionChanged += new Infragistics.Win.UltraWinListView.ItemSelectionChangedEventHandler(this.lvwDbLogin_ItemSelectionChanged);
            this.lvwDbLogin.ItemDoubleClick += new Infragistics.Win.UltraWinListView.ItemDoubleClickEventHandler(this.lvwDbLogin_ItemDoubleClick);
            // 
            // lvwAD
            // 
            this.lvwAD.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.False;
            this.lvwAD.ItemSettings.HideSelection = false;
            this.lvwAD.ItemSettings.LassoSelectMode = Infragistics.Win.UltraWinListView.LassoSelectMode.LeftMouseButton;
            this.lvwAD.Location = new System.Drawing.Point(11, 68);
            this.lvwAD.MainColumn.Key = "ADUser";
            this.lvwAD.MainColumn.Text = "Active Directory Users";
            this.lvwAD.Name = "lvwAD";
            this.lvwAD.Size = new System.Drawing.Size(276, 351);
            this.lvwAD.TabIndex = 2;
            this.lvwAD.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List;
            this.lvwAD.ViewSettingsList.ImageSize = new System.Drawing.Size(0, 0);
            this.lvwAD.ViewSettingsList.MultiColumn = false;
            this.lvwAD.ItemSelectionChanged += new Infragistics.Win.UltraWinListView.ItemSelectionChangedEventHandler(this.lvwAD_ItemSelectionChanged);
            this.lvwAD.ItemDoubleClick += new Infragistics.Win.UltraWinListView.ItemDoubleClickEventHandler(this.lvwAD_ItemDoubleClick);
            // 
            // btnRemoveAll
            // 
            this.btnRemoveAll.Location = new System.Drawing.Point(311, 239);
            this.btnRemoveAll.Name = "btnRemoveAll";
            this.btnRemoveAll.Size = new System.Drawing.Size(64, 23);
            this.btnRemoveAll.TabIndex = 9;
            this.btnRemoveAll.Text = "<<";
            this.btnRemoveAll.Visible = false;
            // 
            // btnAddAll
            // 
            this.btnAddAll.Location = new System.Drawing.Point(311, 152);
            this.btnAddAll.Name = "btnAddAll";
            this.btnAddAll.Size = new System.Drawing.Size(64, 23);
            this.btnAddAll.TabIndex = 8;
            this.btnAddAll.Text = ">>";
            this.btnAddAll.Visible = false;
            // 
            // btnAddSelected
            // 
            this.btnAddSelected.Enabled = false;
            this.btnAddSelected.Location = new System.Drawing.Point(311, 181);
            this.btnAddSelected.Name = "btnAddSelected";
            this.btnAddSelected.Size = new System.Drawing.Size(64, 23);
            this.btnAddSelected.TabIndex = 5;
            this.btnAddSelected.Text = ">";
            this.btnAddSelected.Click += new System.EventHandler(this.btnAddSelected_Click);
            // 
            // btnRemoveSelected
            // 
            this.btnRemoveSelected.Enabled = false;
            this.btnRemoveSelected.Location = new System.Drawing.Point(311, 210);
            this.btnRemoveSelected.Name = "btnRemoveSelected";
            this.btnRemoveSelected.Size = new System.Drawing.Size(64, 23);
            this.btnRemoveSelected.TabIndex = 4;
            this.btnRemoveSelected.Text = "<";
            this.btnRemoveSelected.Click += new System.EventHandler(this.btnRemoveSelected_Click);
            // 
            // cbxHide
            // 
            this.cbxHide.Location = new System.Drawing.Point(6, 439);
            this.cbxHide.Name = "cbxHide";
            this.cbxHide.Size = new System.Drawing.Size(286, 20);
            this.cbxHide.TabIndex = 10;
            this.cbxHide.Text = "Hide users already known to DbLogin";
            this.cbxHide.Visible = false;
            this.cbxHide.CheckedChanged += new System.EventHandler(this.cbxHide_CheckedChanged);
            // 
            // btnImport
            // 
            this.btnImport.Location = new System.Drawing.Point(523, 437);
            this.btnImport.Name = "btnImport";
            this.btnImport.Size = new System.Drawing.Size(75, 23);
            this.btnImport.TabIndex = 6;
            this.btnImport.Text = "I&mport";
            this.btnImport.Click += new System.EventHandler(this.btnImport_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(603, 437);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 7;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // gbADUsers
            // 
            this.gbADUsers.Controls.Add(this.btnFilter);
            this.gbADUsers.Controls.Add(this.txtADUserFilter);
            this.gbADUsers.Controls.Add(this.lblTypeUserName);
            this.gbADUsers.Controls.Add(this.lvwAD);
            this.gbADUsers.Location = new System.Drawing.Point(6, 3);
            this.gbADUsers.Name = "gbADUsers";
            this.gbADUsers.Size = new System.Drawing.Size(299, 430);
            this.gbADUsers.TabIndex = 11;
            this.gbADUsers.Text = "Users from Active Directory";
            // 
            // btnFilter
            // 
            this.btnFilter.Location = new System.Drawing.Point(211, 38);
            this.btnFilter.Name = "btnFilter";
            this.btnFilter.Size = new System.Drawing.Size(75, 23);
            this.btnFilter.TabIndex = 1;
            this.btnFilter.Text = "Filter";
            this.btnFilter.Click += new System.EventHandler(this.btnFilter_Click);
            // 
            // txtADUserFilter
            // 
            this.txtADUserFilter.Location = new System.Drawing.Point(10, 39);
            this.txtADUserFilter.Name = "txtADUserFilter";
            this.txtADUserFilter.Size = new System.Drawing.Size(196, 21);
            this.txtADUserFilter.TabIndex = 0;
            // 
            // lblTypeUserName
            // 
            this.lblTypeUserName.Location = new System.Drawing.Point(6, 19);
            this.lblTypeUserName.Name = "lblTypeUserName";
            this.lblTypeUserName.Size = new System.Drawing.Size(276, 20);
            this.lblTypeUserName.TabIndex = 4;
            this.lblTypeUserName.Text = "Type Name to find users";
            // 
            // gbDbLoginUsers
            // 
            this.gbDbLoginUsers.Controls.Add(this.lvwDbLogin);
            this.gbDbLoginUsers.Location = new System.Drawing.Point(381, 3);
            this.gbDbLoginUsers.Name = "gbDbLoginUsers";
            this.gbDbLoginUsers.Size = new System.Drawing.Size(297, 430);
            this.gbDbLoginUsers.TabIndex = 12;
            this.gbDbLoginUsers.Text = "Users in DbLogin";
            // 
            // ADUserForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(685, 468);
            this.Controls.Add(this.gbDbLoginUsers);
            this.Controls.Add(this.gbADUsers);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnImport);
            this.Controls.Add(this.cbxHide);
            this.Controls.Add(this.btnRemoveAll);
            this.Controls.Add(this.btnRemoveSelected);
            this.Controls.Add(this.btnAddSelected);
            this.Controls.Add(this.btnAddAll);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ADUserForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Import From External Directory";
            this.Load += new System.EventHandler(this.ADUserForm_Load);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.ADUserForm_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.lvwDbLogin)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lvwAD)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbADUsers)).EndInit();
            this.gbADUsers.ResumeLayout(false);
            this.gbADUsers.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtADUserFilter)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbDbLoginUsers)).EndInit();
            this.gbDbLoginUsers.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }
}

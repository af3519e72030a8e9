/*
 * Dialog that lists the server's users in a grid and runs add, edit, delete and directory import
 * on them. LoadUsers refreshes _users from UserBC and rebinds the grid to a DataTable built from
 * that list. GetSelectedUsers maps grid rows back to _users entries by user name. Each action that
 * gets past its dialog or confirmation writes through UserBC, reloads the grid even when the write
 * threw, and sets _changed only after a write returns. On close, _changed becomes the dialog
 * result. Errors are logged and shown, never rethrown.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;
using DbLogin.CommonUtils;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.Exceptions;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// User details: the server's users, with add, edit and delete of internal users and the
    /// import of users from Active Directory. Closes with OK once anything was written.
    /// </summary>
    public partial class UserManagement : FormBase
    {
        /// <summary>
        /// Instance whose members supply the captions and message texts used on this form.
        /// </summary>
        private Constants Constants = new Constants();
        private UserBC _userBC = new UserBC();
        /// <summary>
        /// Latest list from GetAllUsers. Grid rows are mapped back to entries here by UserName, so
        /// it must be refreshed together with the grid, as LoadUsers does.
        /// </summary>
        private List<UserInfo> _users = new List<UserInfo>();
        /// <summary>
        /// Set after a write succeeds and never cleared while the form is open.
        /// </summary>
        private bool _changed;

        public UserManagement()
        {
            InitializeComponent();
        }

        protected override void OnLoad(EventArgs e)
        {
            // If loading fails, the error is shown and the form still opens, with the grid left as
            // it was.
            try
            {
                LoadUsers();
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.DATALOADING_ERROR);
            }
            UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }

        /// <summary>
        /// The column names here must match those used in gvUsers_InitializeLayout,
        /// GetSelectedUsers and SelectUser. AccountType is shown as text: Windows accounts get
        /// AD_USER, and every other type gets DBLOGIN_USER.
        /// </summary>
        private void LoadUsers()
        {
            _users = _userBC.GetAllUsers();
            DataTable table = new DataTable("Users");
            table.Columns.Add("UserName", typeof(string));
            table.Columns.Add("ForeName", typeof(string));
            table.Columns.Add("SurName", typeof(string));
            table.Columns.Add("Email", typeof(string));
            table.Columns.Add("UserLevel", typeof(int));
            table.Columns.Add("AccountType", typeof(string));
            foreach (UserInfo user in _users)
            {
                table.Rows.Add(new object[] { user.UserName, user.ForeName, user.SurName, user.Email, user.UserLevel,
                    user.AccountType == ZALBEREN.Data.Enums.AccountType.Windows ? Constants.AD_USER : Constants.DBLOGIN_USER });
            }
            gvUsers.SetDataBinding(table, "");
        }

        /// <summary>
        /// Uses the selected rows first, and falls back to the active row only when none are
        /// selected, such as a focused but unselected row. Names match exactly and
        /// case-sensitively, and rows with no matching entry are dropped, so the result can be
        /// empty.
        /// </summary>
        private List<UserInfo> GetSelectedUsers()
        {
            List<UserInfo> users = new List<UserInfo>();
            foreach (UltraGridRow row in gvUsers.Selected.Rows)
            {
                // Appending string.Empty turns a null cell into an empty name rather than a null.
                string name = row.Cells["UserName"].Value + string.Empty;
                UserInfo user = _users.Find(u => u.UserName == name);
                if (user != null)
                    users.Add(user);
            }
            if (users.Count == 0 && gvUsers.ActiveRow != null)
            {
                string name = gvUsers.ActiveRow.Cells["UserName"].Value + string.Empty;
                UserInfo user = _users.Find(u => u.UserName == name);
                if (user != null)
                    users.Add(user);
            }
            return users;
        }

        /// <summary>
        /// Compares names ignoring case. Because the loop does not stop, a later matching row
        /// replaces an earlier one. With no match, the current selection is left unchanged.
        /// </summary>
        private void SelectUser(string userName)
        {
            foreach (UltraGridRow row in gvUsers.Rows)
            {
                if ((row.Cells["UserName"].Value + string.Empty).ToLower() == (userName + string.Empty).ToLower())
                {
                    gvUsers.Selected.Rows.Clear();
                    row.Selected = true;
                    gvUsers.ActiveRow = row;
                }
            }
        }

        /// <summary>
        /// A failed write is reported, yet the grid is still reloaded, and the entered name is
        /// selected if it exists.
        /// </summary>
        private void AddUser()
        {
            UserInformation form = new UserInformation(ActionMode.Add);
            form.FormCaption = Constants.NEW_USER;
            // UserData stays null when the dialog was closed without a valid entry.
            DialogResult result = form.ShowDialog(this);
            form.Dispose();
            if (DialogResult.OK != result || form.UserData == null)
                return;
            try
            {
                _userBC.AddUser(form.UserData);
                _changed = true;
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.SAVEDATA_ERROR);
            }
            LoadUsers();
            SelectUser(form.UserData.UserName);
        }

        /// <summary>
        /// Exactly one user is required: none shows NO_ITEM_SELECTED and several show
        /// ONLY_ONE_USER_ATTIME.
        /// </summary>
        private void EditUser()
        {
            List<UserInfo> users = GetSelectedUsers();
            if (users.Count != 1)
            {
                MessageBoxEx.ShowErrorMessage(users.Count == 0 ? Constants.NO_ITEM_SELECTED : Constants.ONLY_ONE_USER_ATTIME);
                return;
            }
            // The name is kept before the dialog opens so the same row can be selected again after
            // the reload.
            string userName = users[0].UserName;
            try
            {
                UserInformation form = new UserInformation(ActionMode.Edit);
                // The record is read again so that the stored password hash is written back unchanged.
                form.UserData = _userBC.GetUserByUserName(userName);
                form.FormCaption = Constants.EDIT_0_INFORMATION + " - " + userName;
                DialogResult result = form.ShowDialog(this);
                form.Dispose();
                if (DialogResult.OK != result)
                    return;
                _userBC.UpdateUser(form.UserData);
                _changed = true;
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.SAVEDATA_ERROR);
            }
            LoadUsers();
            SelectUser(userName);
        }

        /// <summary>
        /// One confirmation covers all selected users. The loop stops at the first removal that
        /// throws, and the reload then shows what remains.
        /// </summary>
        private void DeleteUsers()
        {
            List<UserInfo> users = GetSelectedUsers();
            if (users.Count == 0)
            {
                MessageBoxEx.ShowErrorMessage(Constants.NO_ITEM_SELECTED);
                return;
            }
            if (DialogResult.Yes != MessageBoxEx.ShowYesNoConfirmation(Constants.DELETE_CONFIRM))
                return;
            try
            {
                foreach (UserInfo user in users)
                {
                    _userBC.RemoveUser(user.UserName);
                }
                _changed = true;
                MessageBoxEx.ShowInformationMessage(Constants.USER_PARAM0_DELETED);
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.DELETDATA_ERROR);
            }
            LoadUsers();
        }

        private void ImportADUsers()
        {
            ADUserForm form = new ADUserForm();
            DialogResult result = form.ShowDialog(this);
            form.Dispose();
            if (DialogResult.OK != result)
                return;
            try
            {
                foreach (UserInfo user in form.SelectedUsers)
                {
                    // Directory users sign in through the directory; they get no password of their own.
                    user.AccountType = ZALBEREN.Data.Enums.AccountType.Windows;
                    user.Password = string.Empty;
                    user.MustChange = false;
                    _userBC.AddUser(user);
                    // Set inside the loop, so users added before a failing one still count as a
                    // change.
                    _changed = true;
                }
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.IMPORTDATA_ERROR);
            }
            LoadUsers();
        }

        private void gvUsers_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            // The named-column lookups below run only once the band carries the six columns built
            // in LoadUsers.
            if (e.Layout.Bands[0].Columns.Count < 6)
                return;
            e.Layout.Bands[0].Columns["UserName"].Header.Caption = Constants.USER_CAPTION;
            e.Layout.Bands[0].Columns["ForeName"].Header.Caption = "Forename";
            e.Layout.Bands[0].Columns["SurName"].Header.Caption = "Surname";
            e.Layout.Bands[0].Columns["Email"].Header.Caption = "Email";
            e.Layout.Bands[0].Columns["UserLevel"].Header.Caption = "Level";
            e.Layout.Bands[0].Columns["AccountType"].Header.Caption = "Type";
        }

        private void gvUsers_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
        {
            // Leaving only the double-clicked row selected makes EditUser see exactly one user.
            gvUsers.Selected.Rows.Clear();
            e.Row.Selected = true;
            EditUser();
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            AddUser();
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {
            EditUser();
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            DeleteUsers();
        }

        private void btnImportAD_Click(object sender, EventArgs e)
        {
            ImportADUsers();
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            // Closing raises FormClosed, which sets the result from _changed.
            Close();
        }

        private void UserManagement_FormClosed(object sender, FormClosedEventArgs e)
        {
            // The caller reloads its grid only on OK, so OK reports that users were written.
            DialogResult = _changed ? DialogResult.OK : DialogResult.Cancel;
        }

        private void UserManagement_KeyUp(object sender, KeyEventArgs e)
        {
            // F1 opens help for this form, and marking the key handled stops further processing of
            // it.
            if (e.KeyCode == Keys.F1)
            {
                SyriRia.HelpFile.GetHelp(this, "18", "", e.KeyCode.ToString());
                e.Handled = true;
            }
        }
    }
}

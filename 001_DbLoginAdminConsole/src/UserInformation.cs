/*
 * A modal dialog for adding or editing one user record; the mode passed to the constructor decides
 * which. On load, Add mode clears the inputs, while Edit mode copies UserData into the boxes and
 * locks the identity fields. On Update, ValidateUserInput runs first. In Add mode a new UserInfo
 * is then built from the inputs; in Edit mode the existing UserData object is changed in place.
 * After that the form closes with OK and the result is left in UserData. The dirty flag ties the
 * Cancel prompt, failed validation and FormClosed together, so the dialog result matches what the
 * user did.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using ZALBEREN.Infrastructure.Common.Exceptions;
using DbLogin.BusinessLogic;
using DbLogin.BusinessEntities;
using ZALBEREN.Infrastructure.Common;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using DbLogin.CommonUtils;

namespace DbLogin.AdminConsole
{
    public partial class UserInformation : FormBase
    {
        /// <summary>
        /// Instance whose members supply the message and title texts for the confirm and error
        /// boxes below.
        /// </summary>
        private Constants Constants = new Constants();
        
        #region Public Properties
        public uint UserHandle { get; set; }
        /// <summary>
        /// In Edit mode this must be set before the form loads, since Load reads it. A successful
        /// Add replaces it with a newly built object.
        /// </summary>
        public UserInfo UserData { get; set; }
        #endregion
        #region Private Variable
        private UserBC _userbc;
        /// <summary>
        /// Set by DataTextChanged and cleared when fields are filled from UserData or validation
        /// fails. When set, Cancel asks about saving and FormClosed reports OK.
        /// </summary>
        private bool dirty;
        /// <summary>
        /// Fixed at construction. It chooses the Load layout, the Add-only validation rules and
        /// which method Update uses to fill UserData.
        /// </summary>
        private ActionMode _mode;
        #endregion
        #region Default Contructor
        public UserInformation() : base()
        { 
        
        }
        #endregion
        #region Contructor
        /// <summary>
        /// Contructor with mode
        /// </summary>
        /// <param name="mode"></param>
        public UserInformation(ActionMode mode) : base()
        {
            _mode = mode;
            InitializeComponent();

            _userbc = new UserBC();
        }
        #endregion
        #region Load Event
        /// <summary>
        /// The mode switch runs before UI factory registration, so the Add button caption and
        /// Edit-mode locking are in place first.
        /// </summary>
        private void UserProperties_Load(object sender, EventArgs e)
        {
            #region Mode:   
            switch (_mode)
            {
                case ActionMode.Add:
                    // Clears the name, email and password boxes only; the confirm box and level
                    // keep their designer values.
                    ResetForm();
                    btnUpdate.Text = "Add";
                    chkMustChange.Checked = true;
                    break;
                case ActionMode.Edit:
                    // Fields are filled before being disabled. EnableEditField may then lock more
                    // of them, depending on the account type.
                    DisplayUserInformation();
                    tbxUsername.Enabled = false;
                    tbxPassword.Enabled = false;
                    txtConfirmPassword.Enabled = false;
                    lblStarConfirm.Visible = false;
                    lblStarPassword.Visible = false;
                    chkMustChange.Visible = false;
                    EnableEditField();

                    break;
            }
            #endregion

            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
        }
        #endregion
        #region Method: Enable Edit Field on Edit Mode
        private void EnableEditField()
        {
            if (UserData != null)
            {
                if (UserData.AccountType == ZALBEREN.Data.Enums.AccountType.Windows)
                {
                    tbxForename.Enabled = false;
                    tbxSurname.Enabled = false;

                    if (String.IsNullOrEmpty(UserData.Email))
                        tbxEmail.Enabled = true;
                    else
                        tbxEmail.Enabled = false;
                }
            }
        }
        #endregion
        #region Method: DisplayUserInformation
        /// <summary>
        /// Display UserInformation in the specified control
        /// </summary>
        private void DisplayUserInformation()
        {
            if (UserData != null)
            {
                tbxUsername.Text = UserData.UserName;
                tbxForename.Text = UserData.ForeName;
                tbxSurname.Text = UserData.SurName;
                tbxEmail.Text = UserData.Email;
                // The password boxes are disabled in Edit mode, and EditUserInformation never
                // reads them, so this mask text never reaches UserData.
                tbxPassword.Text = "******";
                txtConfirmPassword.Text = "******";
                txtLevel.Value = UserData.UserLevel;
                chkMustChange.Checked = UserData.MustChange;
                // Filling the boxes is not a user change, so any dirty state is cleared after
                // them.
                dirty = false;
            }         
        }
        #endregion
        #region Method: btnClose_Click
        private void btnClose_Click(object sender, EventArgs e)
        {
            if (dirty)
            {
                // The button's Cancel result would close the form whatever the answer.
                DialogResult = DialogResult.None;
                DialogResult r = MessageBox.Show(Constants.SAVE_CHANGE_CONFIRM, Constants.DBLOGIN_TITLE,
                                                MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
                if (DialogResult.Yes == r)
                {
                    // Yes saves through the update handler, which closes the form with OK only if it succeeded.
                    btnUpdate_Click(sender, e);
                }
                else
                    if (DialogResult.No == r)
                    {
                        this.DialogResult = DialogResult.Cancel;
                        this.Close();
                    }
                    else
                        return;
            }
            else
            {
                // No pending changes: close as Cancel without prompting.
                DialogResult = DialogResult.Cancel;
                ResetForm();
                this.Close();
            }
        }
        #endregion
        #region Method: btnUpdate_Click
        private void btnUpdate_Click(object sender, EventArgs e)
        {
            // Leaves edit mode on the numeric editor so any typed level is committed to Value
            // before validation and conversion read it.
            if (this.txtLevel.IsInEditMode)
            {
                this.txtLevel.PerformAction(Infragistics.Win.UltraWinMaskedEdit.MaskedEditAction.ExitEditMode, false, false);
            }
            try
            {            
                if (!ValidateUserInput())
                {
                    // Failed validation leaves the form open with every error marked. Clearing
                    // dirty means a later Cancel closes without the save prompt.
                    dirty = false;
                    return;
                }

                switch (_mode)
                {
                    case ActionMode.Add:
                        GetUserInformation();
                        break;
                    case ActionMode.Edit:
                        EditUserInformation();
                        break;
                }
             
            }
            catch(Exception ex)
            {
                // Any failure while filling UserData is passed to the exception helper and shown
                // to the user. The early return keeps the form open.
                ExceptionHelper.ProcessException(ex, "Presentation");

                MessageBoxEx.ShowErrorMessage(Constants.DATA_UPDATE_ERROR);
                return;
            }

            DialogResult = DialogResult.OK;
            this.Close();
        }
        #endregion
        #region Method: EditUserInformation
        /// <summary>
        /// Only names, email, level and the must-change flag are written back; user name, password
        /// and account type keep their loaded values.
        /// </summary>
        private void EditUserInformation()
        {
            UserData.ForeName = tbxForename.Text;
            UserData.SurName = tbxSurname.Text;
            UserData.Email = tbxEmail.Text;

            try
            {
                UserData.UserLevel = Convert.ToInt32(txtLevel.Value);
            }
            catch
            {
                // A level that cannot be converted is stored as 0 rather than failing the update.
                UserData.UserLevel = 0;
            }

            UserData.MustChange = chkMustChange.Checked;

        }
        #endregion
        #region Method: ValidateUserInput
        /// <summary>
        /// Every rule is checked, so all invalid fields are marked at once. Clearing the provider
        /// first removes icons left from an earlier attempt.
        /// </summary>
        private bool ValidateUserInput()
        {
            bool valid = true;
            errProvider.Clear();

            if (string.IsNullOrEmpty(tbxUsername.Text.Trim()))
            {
                errProvider.SetError(tbxUsername, ZALBEREN.Globalization.MessageFactory.GetString("FIELD_REQUIRED"));
                valid = false;
            }

            // Account type 0 is also what GetUserInformation assigns to new users. For such
            // accounts email is required and must pass IsEmail. Otherwise, including the usual Add
            // case where UserData is null, email is optional: "" passes, but "abc" gets
            // EMAIL_FORMAT_INVALID.
            if (UserData != null && UserData.AccountType == 0)
            {
                if (String.IsNullOrEmpty(tbxEmail.Text.Trim()))
                {
                    errProvider.SetError(tbxEmail, ZALBEREN.Globalization.MessageFactory.GetString("FIELD_REQUIRED"));
                    valid = false;
                }
                else
                    if (!tbxEmail.Text.IsEmail())
                    {
                        errProvider.SetError(tbxEmail, ZALBEREN.Globalization.MessageFactory.GetString("EMAIL_FORMAT_INVALID"));
                        valid = false;
                    }
            }
            else 
                if (!String.IsNullOrEmpty(tbxEmail.Text.Trim()))
                    if (!tbxEmail.Text.IsEmail())
                    {
                        errProvider.SetError(tbxEmail, ZALBEREN.Globalization.MessageFactory.GetString("EMAIL_FORMAT_INVALID"));
                        valid = false;
                    }          

            if (_mode == ActionMode.Add)
            {

                // The duplicate lookup runs only when the name format is valid, so a bad name
                // costs no user-list query.
                if (!CommonViewHelper.ValidUserName(tbxUsername.Text.Trim()))
                {
                    errProvider.SetError(tbxUsername, ZALBEREN.Globalization.MessageFactory.GetString("FIELD_INVALID"));
                    tbxUsername.Focus();
                    valid = false;
                }
                else
                    if (IsUserExisted(tbxUsername.Text.Trim()))
                    {
                        errProvider.SetError(tbxUsername, ZALBEREN.Globalization.MessageFactory.GetString("DUPLICATE_USER"));
                        valid = false;
                    }


                // The required checks trim, but the match below compares the raw texts. So " pw"
                // against "pw" is a mismatch, and the password stored by GetUserInformation is
                // trimmed.
                if (string.IsNullOrEmpty(tbxPassword.Text.Trim()))
                {
                    errProvider.SetError(tbxPassword, ZALBEREN.Globalization.MessageFactory.GetString("FIELD_REQUIRED"));
                    valid = false;
                }

                if (string.IsNullOrEmpty(txtConfirmPassword.Text.Trim()))
                {
                    errProvider.SetError(txtConfirmPassword, ZALBEREN.Globalization.MessageFactory.GetString("FIELD_REQUIRED"));
                    valid = false;
                }

                if (!String.IsNullOrEmpty(tbxPassword.Text) && !String.IsNullOrEmpty(txtConfirmPassword.Text))
                {
                    if (!tbxPassword.Text.Equals(txtConfirmPassword.Text))
                    {
                        errProvider.SetError(txtConfirmPassword, ZALBEREN.Globalization.MessageFactory.GetString("CONFIRM_PASSWORD_NOTMATCH"));
                        valid = false;
                    }

                }
            }
            
            return valid;
         
        }
        #endregion
        #region Method: IsUserExisted
        /// <summary>
        /// Loads the whole user list through UserBC and compares names lower-cased, so "Admin"
        /// counts as a duplicate of an existing "admin".
        /// </summary>
        private bool IsUserExisted(string p)
        {
            List<UserInfo> listUsers = _userbc.GetAllUsers();

            return listUsers.Exists(delegate(UserInfo usr)
            {
                return usr.UserName.ToLower() == p.ToLower();
            });
        }
        #endregion
        #region Method: GetUserInformation
        /// <summary>
        /// Fill UserData from the input fields
        /// </summary>
        void GetUserInformation()
        {
            // Builds a fresh object rather than reusing UserData. The user name is stored
            // untrimmed, although validation checked the trimmed text. A level that fails to
            // convert throws here and is caught by btnUpdate_Click.
            UserData = new UserInfo();
            UserData.UserName = tbxUsername.Text;
            UserData.ForeName = tbxForename.Text;
            UserData.SurName = tbxSurname.Text;
            UserData.Email = tbxEmail.Text;
            UserData.Password = tbxPassword.Text.Trim();
            UserData.AccountType = 0;
            UserData.UserLevel = Convert.ToInt32(txtLevel.Value);
            UserData.MustChange = chkMustChange.Checked;
        }
        #endregion
        #region Method: ResetForm
        /// <summary>
        /// Used both to prepare Add mode and on a clean Cancel.
        /// </summary>
        void ResetForm()
        {
            tbxUsername.Text = string.Empty;
            tbxSurname.Text = string.Empty;
            tbxForename.Text = string.Empty;
            tbxEmail.Text = string.Empty;
            tbxPassword.Text = string.Empty;
        }
        #endregion
        #region Method: DataTextChanged
        /// <summary>
        /// Any edit marks the form as changed; only DisplayUserInformation and failed validation
        /// reset the flag.
        /// </summary>
        private void DataTextChanged(object sender, EventArgs e)
        {
            dirty = true;
        }
        #endregion
        #region Method: UserInformation_FormClosed
        private void UserInformation_FormClosed(object sender, FormClosedEventArgs e)
        {
            // While dirty, a close that was not cancelled reports OK to the caller.
            if (dirty && DialogResult != DialogResult.Cancel)
            {
                DialogResult = DialogResult.OK;
            }
        }
        #endregion
        #region Method: UserInformation_KeyUp
        /// <summary>
        /// With KeyPreview on, the form sees F1 before the focused control. Help is opened for
        /// topic "18", and Handled stops further processing of the key.
        /// </summary>
        private void UserInformation_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1)
            {
                string keyName = e.KeyCode.ToString();
                SyriRia.HelpFile.GetHelp(this, "18", "", keyName);
                e.Handled = true;
            }
        }
        #endregion
        #region Properties
        /// <summary>
        /// Sets the Form caption.
        /// </summary>
        public String FormCaption
        {
            // Write-only; replaces the designer caption "Properties" with a caption chosen by the
            // caller.
            set { this.Text = value; }
        }
        #endregion
        
    }
}

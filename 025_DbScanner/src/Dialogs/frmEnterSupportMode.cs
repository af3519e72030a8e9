using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbScanner.Helpers;

namespace DbScanner
{
    /// <summary>
    /// Support mode gives the signed-in user the administrator's settings level for the rest of
    /// the session. The user confirms it with the password of the DbLogin sign-in.
    /// </summary>
    public partial class frmEnterSupportMode : BaseForm
    {
        public frmEnterSupportMode()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        /// <summary>True after OK with the signed-in user's password.</summary>
        public bool AdminSupport { get; private set; }

        private void frmEnterSupportMode_Shown(object sender, EventArgs e)
        {
            txtUserName.Text = DbScannerHelper.m_dblilogon.GetUserName();
            txtPassword.Focus();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            string password = DbScannerHelper.m_dblilogon.CurPassword;
            if (string.IsNullOrEmpty(password) || txtPassword.Text != password)
            {
                lblError.Text = MessageFactory.GetString("UserLogin_InvalidUserNamePassword");
                txtPassword.Text = "";
                txtPassword.Focus();
                return;
            }
            AdminSupport = true;
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            AdminSupport = false;
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}

/*
 * Shows a user name and password dialog and tries a fax server logon on the current server handle.
 * It turns administration mode on only when the logon reports no fail reason. On failure it shows
 * a warning that depends on the reason and clears the password, and the window stays open for
 * another try.
 */
namespace SolviFen.Presentation
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using ZALBEREN.Globalization;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using SolviFen.BusinessEntities;
    using SolviFen.BusinessLogic;
    using SolviFen.Presentation.Helpers;

    /// <summary>
    /// Unlocks the maintenance features (Ctrl+Shift+F12): a fax server logon with an account the
    /// server accepts for administration turns administration mode on.
    /// </summary>
    public class SetPasswordView : BaseForm
    {
        private FaxSettingBC _faxSettingBC = new FaxSettingBC();
        private UltraLabel lbUserName;
        private UltraLabel lbPassword;
        private UltraTextEditor txtUserName;
        private UltraTextEditor txtPassword;
        private UltraButton btnOK;
        private UltraButton btnCancel;

        public SetPasswordView()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        /// <summary>
        /// True once the logon succeeded; SolviFenConstants.AdministrationMode is set with it.
        /// </summary>
        public bool IsAdministrationMode { get; private set; }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Starts at LogInOK and is passed by reference; the call's return value is ignored, so
            // only the code written back decides success.
            int failReason = (int)CSLoginFailReason.LogInOK;
            _faxSettingBC.DbCSLogon(SolviFenConstants.hServer, txtUserName.Text.Trim(), txtPassword.Text, ref failReason);
            if (failReason != (int)CSLoginFailReason.LogInOK)
            {
                // An access level refusal has its own message, and every other fail code shows the
                // user name or password message.
                MessageBoxEx.ShowWarningMessage(MessageFactory.GetString(failReason == (int)CSLoginFailReason.InvalidAccessLevel ? "UserLogin_InvalidAccessLevel" : "UserLogin_InvalidUserNamePassword"));
                // The user name is kept so only the password must be retyped.
                txtPassword.Text = string.Empty;
                return;
            }
            // Sets both the form's flag and the global mode, so callers can read either one.
            IsAdministrationMode = SolviFenConstants.AdministrationMode = true;
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(SetPasswordView));
            this.lbUserName = new UltraLabel();
            this.lbPassword = new UltraLabel();
            this.txtUserName = new UltraTextEditor();
            this.txtPassword = new UltraTextEditor();
            this.btnOK = new UltraButton();
            this.btnCancel = new UltraButton();
            this.SuspendLayout();
            this.lbUserName.Location = new Point(16, 15);
            this.lbUserName.Name = "lbUserName";
            this.lbUserName.Size = new Size(70, 17);
            this.lbUserName.Text = "User name";
            this.lbPassword.Location = new Point(16, 43);
            this.lbPassword.Name = "lbPassword";
            this.lbPassword.Size = new Size(70, 17);
            this.lbPassword.Text = "Password";
            this.txtUserName.Location = new Point(90, 12);
            this.txtUserName.Name = "txtUserName";
            this.txtUserName.Size = new Size(180, 21);
            this.txtUserName.TabIndex = 0;
            this.txtPassword.Location = new Point(90, 40);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.Size = new Size(180, 21);
            this.txtPassword.TabIndex = 1;
            this.btnOK.Location = new Point(114, 75);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(75, 23);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(195, 75);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(286, 110);
            this.Controls.Add(this.lbUserName);
            this.Controls.Add(this.lbPassword);
            this.Controls.Add(this.txtUserName);
            this.Controls.Add(this.txtPassword);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SetPasswordView";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Maintenance";
            this.ResumeLayout(false);
        }
    }
}

/*
 * Runs a modal dialog that changes a user's password. The user types the old password, the new one
 * and a confirmation. ValidateInput checks these locally, using CheckOldPassword and
 * CheckLengthPassword, then asks DbLoginIf to log on with the change. On success it stores the new
 * credentials in the Session singleton; on failure it marks the failing field or shows a message.
 * UpdateUser is a separate path that rewrites the user's XML record with a new password hash. All
 * of them read the user name from m_hasParam, which only the Hashtable constructor fills.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using SyriRia;

namespace DbLoginLib
{
    /// <summary>
    /// Returns DialogResult.OK only after ValidateInput succeeds; Cancel, or closing the window,
    /// leaves the password unchanged.
    /// </summary>
    public class frmChangePassword : Form
    {
        private UltraButton btnCancel;
        private UltraButton btnOK;
        private UltraLabel ultraLabel1;
        private UltraLabel lblStarPassword;
        private UltraTextEditor tbxConfirm;
        private UltraTextEditor tbxPassword;
        private UltraLabel lblConfirm;
        private UltraLabel lblPassword;
        private UltraTextEditor tbxOldPassword;
        private UltraLabel ultraLabel2;
        /// <summary>
        /// Caller-supplied settings, replaced wholesale by the second constructor; the code reads
        /// the keys "UserName" and "CurrLanguage".
        /// </summary>
        private Hashtable m_hasParam = new Hashtable();
        private System.Windows.Forms.ErrorProvider errorProvider;
        private UltraLabel ultraLabel3;
        private System.ComponentModel.IContainer components = null;

        public frmChangePassword()
        {
            InitializeComponent();
        }
        public frmChangePassword(Hashtable hasParam)
        {
            InitializeComponent();

            //2019.11.14 Add language for form
            UIStrings.Instance.AddForm(this);
            // A missing "CurrLanguage" key makes the indexer return null, so ToString throws here
            // before the form is usable.
            MessageStrings.Instance.ApplyCulture(new System.Globalization.CultureInfo(hasParam["CurrLanguage"].ToString()));
            UIStrings.Instance.ApplyCulture(new System.Globalization.CultureInfo(hasParam["CurrLanguage"].ToString()));

            System.Reflection.Assembly assembly = System.Reflection.Assembly.GetEntryAssembly();
            // Runs after InitializeComponent, so the entry assembly's icon replaces the resource
            // icon set there.
            this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(assembly.Location);
            this.m_hasParam = hasParam;
        }

        /// <summary>
        /// Checks run in a fixed order and the first failure marks one field and stops. The server
        /// change is attempted only when all local checks pass, and true is returned only when it
        /// reports 0. Any exception, including ones thrown by the helper checks, yields false and a
        /// message box.
        /// </summary>
        private bool ValidateInput()
        {
            bool ret = true;
            try
            {
                //2020.06.29 Validate input data in the form control
                this.errorProvider.Clear();
                string sUserName = m_hasParam["UserName"].ToString();
                // 2019.12.18 - Change method to check setting for limit minimum length of password
                bool bCheckLength = CheckLengthPassword();

                // 2019.12.18 - Add to check old password
                bool bCheckOldPass = CheckOldPassword(tbxOldPassword.Text);

                // 2019.12.18 - Add to check old password and Password rullers
                if ((!bCheckOldPass && bCheckLength != false) && string.IsNullOrEmpty(tbxOldPassword.Text.Trim()))
                {
                    // CheckOldPassword already passes when no session is logged on or the user
                    // name is empty, so the old-password errors appear only for a logged-on named
                    // user.
                    this.errorProvider.SetError(this.tbxOldPassword, MessageStrings.GetString("RequiredField"));
                    ret = false;
                }
                else if (!bCheckOldPass)
                {
                    this.errorProvider.SetError(this.tbxOldPassword, MessageStrings.GetString("ErrorOldPassword"));
                    ret = false;
                }
                else if (bCheckLength && string.IsNullOrEmpty(this.tbxPassword.Text.Trim()))
                {
                    // The blank checks for the new and confirm fields apply only when bCheckLength
                    // is true; otherwise empty entries reach the match check and the server.
                    this.errorProvider.SetError(this.tbxPassword, MessageStrings.GetString("RequiredField"));
                    ret = false;
                }
                else if (bCheckLength && string.IsNullOrEmpty(this.tbxConfirm.Text.Trim()))
                {
                    this.errorProvider.SetError(this.tbxConfirm, MessageStrings.GetString("RequiredField"));
                    ret = false;
                }
                else if(!this.tbxPassword.Text.Equals(this.tbxConfirm.Text))
                {
                    // Compares the untrimmed text, although the server call trims it, so "abc "
                    // against "abc" fails here.
                    this.errorProvider.SetError(this.tbxConfirm, MessageStrings.GetString("ErrorReEnterPassword"));
                    ret = false;
                }
                else
                {
                    // Zero means the logon succeeded and the password was changed.
                    int result = DbLoginIf.DbCSInternalLogonWithChange(m_hasParam["UserName"].ToString(), this.tbxOldPassword.Text.Trim(), this.tbxPassword.Text.Trim());

                    if (result != 0)
                    {
                        // If error contain this code will skip the miss match old Password
                        if (result == 43 && sUserName == "")
                        {
                            // Codes mapped to a field: 43 (only with an empty user name) and 32 go
                            // to the old password, 46, 47 and 48 go to the new password. Any other
                            // code, including 43 with a name, is shown in a message box.
                            this.errorProvider.SetError(this.tbxOldPassword, MessageStrings.GetString("ErrorOldPassword"));
                            ret = false;

                        }
                        else if (result == 46)
                        {
                            this.errorProvider.SetError(this.tbxPassword, MessageStrings.GetString("ErrorPasswordRecentlyUsed"));
                             ret = false;
                        }
                        else if (result == 32)
                        {
                            this.errorProvider.SetError(this.tbxOldPassword, MessageStrings.GetString("ErrorOldPassword"));
                            ret = false;
                        }
                        else if (result == 47)
                        {
                            this.errorProvider.SetError(this.tbxPassword, MessageStrings.GetString("ErrorPasswordMinLength"));
                            ret = false;
                        }
                        else if (result == 48)
                        {
                            this.errorProvider.SetError(this.tbxPassword, MessageStrings.GetString("ErrorPasswordCharacterGroup"));
                            ret = false;
                        }
                        else
                            //2019.11.14 Edited for message display
                            ZALBEREN.Infrastructure.Common.MessageBoxEx.MessageBoxEx.ShowErrorMessage(DbLoginIf.ConvertErrorToString(result) + "                              " , MessageStrings.GetString("DbLogin_Change_Password_Title"));
                        // Every nonzero result fails validation. A logged-on session then logs on
                        // again with its stored password; that result is not checked.
                        ret = false;
                        if (Session.Instance().m_loggedon)
                        {
                            result = DbLoginIf.DbCSInternalLogon(m_hasParam["UserName"].ToString(), Session.Instance().CurPassword);
                        }
                    }
                    else
                    {
                        // Keeping the session's password current means a later re-logon, as above,
                        // uses the new password.
                        Session s = Session.Instance();
                        s.CurUserName = m_hasParam["UserName"].ToString();
                        s.CurPassword = this.tbxPassword.Text.Trim();
                    }
                }

            }
            catch (Exception ex)
            {
                ret = false;
                ZALBEREN.Infrastructure.Common.MessageBoxEx.MessageBoxEx.ShowErrorMessage(ex.Message, Application.ProductName);
            }
            return ret;
        }
        /// <summary>
        /// Returns true without checking when no session is logged on or the user name is empty.
        /// Otherwise it fetches the user XML and compares its PASSWORD value with the hash of the
        /// typed text, formatted with "X8". For example, 255 becomes "000000FF". The string
        /// comparison is exact and case-sensitive.
        /// </summary>
        private bool CheckOldPassword(string oldPass)
        {
            // 2019.12.18 . Add new Method for check old Passsword
            var Instance = Session.Instance();
            if (!Instance.m_loggedon)
            {
                return true;
            }
            if (m_hasParam["UserName"].ToString() == "")
                return true;

            int iError = -1;
            StringBuilder sErr = new StringBuilder(32000);
            int i_iSizeOfErr = sErr.Capacity;

            iError = DbLoginIf.DbCSGetUserXML(m_hasParam["UserName"].ToString(), sErr, ref i_iSizeOfErr);
            // Code 13 means the buffer was too small; the call has updated i_iSizeOfErr, so one
            // retry uses a buffer of that size.
            if (iError == 13)
            {
                sErr = new StringBuilder(i_iSizeOfErr);
                iError = DbLoginIf.DbCSGetUserXML(m_hasParam["UserName"].ToString(), sErr, ref i_iSizeOfErr);
            }
            if (iError != 0)
            {
                // This exception is caught by ValidateInput, which shows the message and returns
                // false.
                throw new Exception(DbLoginIf.ConvertErrorToString(iError));
            }
            System.Xml.XmlNodeList nodeList = null;

            System.Xml.XmlDocument xDoc = new System.Xml.XmlDocument();

            xDoc.LoadXml(sErr.ToString());

            // Stays empty when there is no PASSWORD child, so the comparison below fails.
            string GrabPassword = "";
            nodeList = xDoc.DocumentElement.ChildNodes;
            foreach (System.Xml.XmlNode node in nodeList)
            {
                if (node.Name == "PASSWORD")
                {
                    GrabPassword = node.InnerXml;
                    break;
                }
            }

            // check old passsword hash 
            string checkOldPass = DbLoginIf.GeneratePasswordHash(oldPass).ToString("X8");

            if(GrabPassword != checkOldPass)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// The first rules call sits outside the try, so an exception from it reaches
        /// ValidateInput's catch. A failure inside the try returns true, so the blank-field checks
        /// still run.
        /// </summary>
        private bool CheckLengthPassword()
        {
            int iError = -1;
            StringBuilder sErr = new StringBuilder(32000);
            int i_iSizeOfErr = sErr.Capacity;
            iError = DbLoginIf.DbCSGetPWRules(sErr, ref i_iSizeOfErr);

            try
            {
                if (iError == 13)
                {
                    sErr = new StringBuilder(i_iSizeOfErr);
                    iError = DbLoginIf.DbCSGetPWRules(sErr, ref i_iSizeOfErr);
                }
                if (iError != 0)
                {
                    throw new Exception(DbLoginIf.ConvertErrorToString(iError));
                }

                // A minimum of 0 or less means blank new passwords are not rejected locally.
                int minLength = DbLoginIf.GetPWMinLength(sErr.ToString());
                if (minLength > 0)
                    return true;
                else
                    return false;
            }
            catch
            {
                return true;
            }
        }
        /// <summary>
        /// On failure the dialog stays open with the error icon set by ValidateInput.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            if (this.ValidateInput())
            {
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }
        /// <summary>
        /// Does not call ValidateInput. It rebuilds the record as &lt;USER&gt; with each child
        /// copied verbatim, except any element named "password" in any case, whose content becomes
        /// the new hash. Root attributes and the original root name are dropped. It returns true,
        /// and failures surface only as exceptions.
        /// </summary>
        public bool UpdateUser()
        {
            int iError = -1;
            StringBuilder sUserXML = new StringBuilder(32000);

            int iGetUserXMLError = -1;
            StringBuilder sGetUserXMLErr = new StringBuilder(32000);
            int i_iSizeOfGetUserXMLErr = sGetUserXMLErr.Capacity;

            iGetUserXMLError = DbLoginIf.DbCSGetUserXML(m_hasParam["UserName"].ToString(), sGetUserXMLErr, ref i_iSizeOfGetUserXMLErr);
            // Same code-13 resize-and-retry as CheckOldPassword.
            if (iGetUserXMLError == 13)
            {
                sGetUserXMLErr = new StringBuilder(i_iSizeOfGetUserXMLErr);
                iGetUserXMLError = DbLoginIf.DbCSGetUserXML(m_hasParam["UserName"].ToString(), sGetUserXMLErr, ref i_iSizeOfGetUserXMLErr);
            }
            if (iGetUserXMLError != 0)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(iGetUserXMLError));
            }

            // Replace the PASSWORD element with the new password hash
            System.Xml.XmlNode xNode = null;

            System.Xml.XmlDocument xDoc = new System.Xml.XmlDocument();
            xDoc.LoadXml(sGetUserXMLErr.ToString());

            xNode = xDoc.DocumentElement;
            sUserXML.Append("<USER>");

            // With no child elements the record sent is just "<USER></USER>".
            if ((xNode != null) && xNode.ChildNodes.Count > 0)
            {
                foreach (System.Xml.XmlNode node in xNode.ChildNodes)
                {
                    if (node.Name.ToLower() == "password")
                    {
                        sUserXML.Append("<PASSWORD>");
                        sUserXML.Append(DbLoginIf.GeneratePasswordHash(this.tbxPassword.Text.Trim()).ToString("X8"));
                        sUserXML.Append("</PASSWORD>");
                    }
                    else
                        sUserXML.Append(node.OuterXml);
                }
            }
            sUserXML.Append("</USER>");

            // Set user detail
            iError = this.DbCSSetUserDetails(m_hasParam["UserName"].ToString(), sUserXML.ToString());

            return true;
        }

        /// <summary>
        /// Converts any nonzero code into an exception, so a returned value is always 0.
        /// </summary>
        public int DbCSSetUserDetails(string userName, string xml)
        {
            int iError = DbLoginIf.DbCSSetUserXML(userName, xml);
            if (iError != 0)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(iError));
            }
            return iError;
        }

        /// <summary>
        /// The button's DialogResult is Cancel, so callers see Cancel after this close.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays out the three masked editors in tab order 1 to 3, with a red star beside each. OK
        /// is the accept button and Cancel the cancel button, so Enter and Escape trigger them.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmChangePassword));
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.lblStarPassword = new Infragistics.Win.Misc.UltraLabel();
            this.tbxConfirm = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.tbxPassword = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblConfirm = new Infragistics.Win.Misc.UltraLabel();
            this.lblPassword = new Infragistics.Win.Misc.UltraLabel();
            this.tbxOldPassword = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.tbxConfirm)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxPassword)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxOldPassword)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(256, 109);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(175, 109);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // ultraLabel1
            // 
            appearance1.ForeColor = System.Drawing.Color.Red;
            this.ultraLabel1.Appearance = appearance1;
            this.ultraLabel1.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel1.Location = new System.Drawing.Point(442, 75);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(10, 10);
            this.ultraLabel1.TabIndex = 52;
            this.ultraLabel1.Text = "*";
            this.ultraLabel1.UseAppStyling = false;
            // 
            // lblStarPassword
            // 
            appearance2.ForeColor = System.Drawing.Color.Red;
            this.lblStarPassword.Appearance = appearance2;
            this.lblStarPassword.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblStarPassword.Location = new System.Drawing.Point(443, 46);
            this.lblStarPassword.Name = "lblStarPassword";
            this.lblStarPassword.Size = new System.Drawing.Size(10, 10);
            this.lblStarPassword.TabIndex = 51;
            this.lblStarPassword.Text = "*";
            this.lblStarPassword.UseAppStyling = false;
            // 
            // tbxConfirm
            // 
            this.tbxConfirm.Location = new System.Drawing.Point(220, 71);
            this.tbxConfirm.Margin = new System.Windows.Forms.Padding(2);
            this.tbxConfirm.Name = "tbxConfirm";
            this.tbxConfirm.PasswordChar = '*';
            this.tbxConfirm.Size = new System.Drawing.Size(218, 21);
            this.tbxConfirm.TabIndex = 3;
            // 
            // tbxPassword
            // 
            this.tbxPassword.Location = new System.Drawing.Point(220, 42);
            this.tbxPassword.Margin = new System.Windows.Forms.Padding(2);
            this.tbxPassword.Name = "tbxPassword";
            this.tbxPassword.PasswordChar = '*';
            this.tbxPassword.Size = new System.Drawing.Size(218, 21);
            this.tbxPassword.TabIndex = 2;
            // 
            // lblConfirm
            // 
            this.lblConfirm.AutoSize = true;
            this.lblConfirm.Location = new System.Drawing.Point(19, 75);
            this.lblConfirm.Name = "lblConfirm";
            this.lblConfirm.Size = new System.Drawing.Size(100, 14);
            this.lblConfirm.TabIndex = 48;
            this.lblConfirm.Text = "Re-enter password";
            // 
            // lblPassword
            // 
            this.lblPassword.AutoSize = true;
            this.lblPassword.Location = new System.Drawing.Point(19, 46);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(78, 14);
            this.lblPassword.TabIndex = 49;
            this.lblPassword.Text = "New password";
            // 
            // tbxOldPassword
            // 
            this.tbxOldPassword.Location = new System.Drawing.Point(220, 11);
            this.tbxOldPassword.Margin = new System.Windows.Forms.Padding(2);
            this.tbxOldPassword.Name = "tbxOldPassword";
            this.tbxOldPassword.PasswordChar = '*';
            this.tbxOldPassword.Size = new System.Drawing.Size(218, 21);
            this.tbxOldPassword.TabIndex = 1;
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.AutoSize = true;
            this.ultraLabel2.Location = new System.Drawing.Point(19, 15);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(73, 14);
            this.ultraLabel2.TabIndex = 54;
            this.ultraLabel2.Text = "Old password";
            // 
            // errorProvider
            // 
            this.errorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errorProvider.ContainerControl = this;
            // 
            // ultraLabel3
            // 
            appearance3.ForeColor = System.Drawing.Color.Red;
            this.ultraLabel3.Appearance = appearance3;
            this.ultraLabel3.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel3.Location = new System.Drawing.Point(442, 15);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(10, 10);
            this.ultraLabel3.TabIndex = 55;
            this.ultraLabel3.Text = "*";
            this.ultraLabel3.UseAppStyling = false;
            // 
            // frmChangePassword
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(468, 153);
            this.Controls.Add(this.ultraLabel3);
            this.Controls.Add(this.tbxOldPassword);
            this.Controls.Add(this.ultraLabel2);
            this.Controls.Add(this.ultraLabel1);
            this.Controls.Add(this.lblStarPassword);
            this.Controls.Add(this.tbxConfirm);
            this.Controls.Add(this.tbxPassword);
            this.Controls.Add(this.lblConfirm);
            this.Controls.Add(this.lblPassword);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmChangePassword";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Change Password";
            ((System.ComponentModel.ISupportInitialize)(this.tbxConfirm)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxPassword)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxOldPassword)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

    }
}

/*
 * Shows a login dialog that collects a user name, password and authentication type, and hands them
 * back to the caller through properties. The caller sets LoginTypesAvailable, CurrLanguage,
 * LoginType and optionally UserName or Password before the form loads. The Load handler applies
 * the language through MessageStrings, rebuilds the localized type descriptions and fills the type
 * combo from the bit flags. The constructor picks the window icon and logo from configured style
 * files. OK, or Enter in a non-blank password box, copies the trimmed entries and the chosen type
 * back into fields, sets OKProcess and closes, while Cancel closes with OKProcess left false.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Configuration;
using System.Globalization;

using SyriRia;

namespace DbLoginLib
{
    /// <summary>
    /// Summary description for LoginForm.
    /// Refactored 07/23/09 for USEDLL/USECONNDLGLIB
    /// </summary>
    internal class LoginForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// Set to true only by the OK and Enter paths, so the caller can tell a confirmed login
        /// from a closed or cancelled dialog.
        /// </summary>
        private bool _okProcess = false;
        private string _userName;
        private string _password;
        /// <summary>
        /// Bit set of offered login types, read once by LoadLoginTypesCombo during Load; the
        /// default 3 offers Windows and Internal.
        /// </summary>
        private int m_logintypesavailable = 3;    // Default Allow both
        private string m_logintypedesc = "";
        /// <summary>
        /// Both an input that preselects the combo entry and the output mapped back from the combo
        /// text on OK; UNKNOWN means no preselection.
        /// </summary>
        private Session.LoginTypes m_logintype = Session.LoginTypes.UNKNOWN;
        private string m_CurrLanguage = "";

        // Internationalize strings
        private string WINDOWS_DESC_CONST = MessageStrings.GetString("LoginLib_Dialog_WindowsAuthenticate", "Windows");
        private string INTERNAL_DESC_CONST = MessageStrings.GetString("LoginLib_Dialog_InternalAuthenticate", "Internal DbLogin");
        private string CURRENT_USER_WINDOWS_DESC_CONST = MessageStrings.GetString("LoginLib_Dialog_Current_Windows_UserAuthenticate", "Current Windows User");

        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;
        private Infragistics.Win.UltraWinEditors.UltraPictureBox pbLogo;
        private Infragistics.Win.Misc.UltraLabel lbVersion;
        private Infragistics.Win.Misc.UltraPanel ultraPanel1;
        private Infragistics.Win.Misc.UltraPanel ultraPanel2;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtUsername;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtPassword;
        private Infragistics.Win.Misc.UltraLabel lbUsername;
        private Infragistics.Win.Misc.UltraLabel lbSystem;
        private Infragistics.Win.Misc.UltraLabel lbPassword;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cbLITypes;
        private System.ComponentModel.IContainer components = null;

        // 29/04/10 For IDflow to support login type
        public Session.LoginTypes LoginType
        {
            get
            {
                return m_logintype;
            }
            set
            {
                m_logintype = value;
            }
        }

        public string LoginTypeDesc
        {
            get
            {
                return m_logintypedesc;
            }
            set
            {
                m_logintypedesc = value;
            }
        }

        // 12/18/10 IDF-3 Add current user option, where DbLogin will authenticate based on the current windows user login
        // Use a combination of bit flags to determine what login types are available. depends on how this is constructed

        // 0 - default nothing
        // 1 - Windows
        // 2 - Internal
        // 3 - Windows + Internal
        // 4 - Current Windows User
        // 5 - Windows + Current Windows User
        // 6 - Internal + Current Windows User
        // 7 - Windows + Internal + Current Windows User

        public int LoginTypesAvailable
        {
            get
            {
                return m_logintypesavailable;
            }
            set
            {
                m_logintypesavailable = value;
            }
        }

        // DbLoginWin, this is language of the app not system language
        public string CurrLanguage
        {
            get
            {
                return m_CurrLanguage;
            }
            set
            {
                m_CurrLanguage = value;
            }
        }
		
        // 29/04/10 Convert string to enum for login types
        // 12/18/10 IDF-3 Add current windows user option
        private Session.LoginTypes LoginTypeStringToValue(string strvalue)
        {
            // Matching is by exact text against the current localized descriptions, so a typed or
            // stale text that matches none of them yields UNKNOWN.
            if (strvalue == WINDOWS_DESC_CONST) return Session.LoginTypes.WINDOWS;
            if (strvalue == INTERNAL_DESC_CONST) return Session.LoginTypes.INTERNAL;
            if (strvalue == CURRENT_USER_WINDOWS_DESC_CONST) return Session.LoginTypes.CURRENTWINDOWSUSER;
            return Session.LoginTypes.UNKNOWN;
        }

        // 29/04/10 Convert enum to string for login types
        // 12/18/10 IDF-3 Add current windows user support
        private string LoginTypeValueToString(Session.LoginTypes nvalue)
        {
            if (nvalue == Session.LoginTypes.WINDOWS) return WINDOWS_DESC_CONST;
            if (nvalue == Session.LoginTypes.INTERNAL) return INTERNAL_DESC_CONST;
            if (nvalue == Session.LoginTypes.CURRENTWINDOWSUSER) return CURRENT_USER_WINDOWS_DESC_CONST;
            // Any value other than the three known types, UNKNOWN included, maps to an empty
            // string.
            return "";
        }


        /// <summary>
        /// login form
        /// </summary>
        public LoginForm()
        {
            string styleregpath = "";
            string stylepath = "";
            string style = "";
            string fullstylepath = "";
            string iconfile = "";
            string branchlogopicture = "";

            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // Take program icon and logo from registry
                        
            // Get program icon file
            styleregpath = ConfigurationManager.AppSettings["StyleRegistryPath"];

            // 04/22/10 V1-787 If new value exist, use until no longer needed
            iconfile = ConfigurationManager.AppSettings["ApplicationIcon"];
            branchlogopicture = ConfigurationManager.AppSettings["BranchLogo"];

            Assembly a = Assembly.GetEntryAssembly();
            if (null != a)
            {
                // The entry assembly's associated icon is the first fallback, and the null check
                // skips it when no entry assembly is available. The designer icon from
                // InitializeComponent stays otherwise.
                this.Icon = Icon.ExtractAssociatedIcon(a.Location);
            }
            if (!string.IsNullOrEmpty(styleregpath ))
            {
                // The style folder comes from the current user's registry hive under the
                // configured key. When StyleRegistryPath is missing, both values stay empty.
                stylepath = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\" + styleregpath, "StylePath", "");
                style = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\" + styleregpath, "Style", "");
            }
            // With both parts empty, Combine returns an empty string and both file checks below
            // are skipped; with StylePath "Styles" and Style "Blue" the folder becomes
            // "Styles\Blue".
            fullstylepath = System.IO.Path.Combine(stylepath , style);

            // 04/05/10 Fix bug, if these paths dont exist, Bitmap call fails
            if ((!string.IsNullOrEmpty(fullstylepath)) &&
                (!string.IsNullOrEmpty(branchlogopicture)))
            {
                // 04/05/10 Now try to get program logo
                string temppath = System.IO.Path.Combine(fullstylepath, branchlogopicture);
                // The existence check plus the swallowed exception mean a missing or unreadable
                // logo leaves the designer image in place.
                if (System.IO.File.Exists(temppath))
                {
                    try
                    {
                        this.pbLogo.Image = new Bitmap(temppath);
                    }
                    catch { };
                }
            }

            // 04/22/10 V1-787 If new value exist, use until no longer needed
            if ((!string.IsNullOrEmpty(fullstylepath)) &&
                (!string.IsNullOrEmpty(iconfile)))
            {
                // Now try to get program icon
                string temppath2 = System.IO.Path.Combine(fullstylepath, iconfile);
                if (System.IO.File.Exists(temppath2))
                {
                    try
                    {
                        // Loaded after the entry-assembly icon, so a valid configured icon file
                        // overrides it.
                        this.Icon = new Icon(temppath2);
                    }
                    catch { };
                }
            }


        }

        /// <summary>
        /// load the form
        /// </summary>
        private void LoginForm_Load(object sender, EventArgs e)
        {
            // The culture must be applied before the descriptions are re-read. An empty
            // CurrLanguage gives the invariant culture, whose empty Name makes ApplyCulture choose
            // from the system language or fall back to en-GB.
            UIStrings.Instance.AddForm(this);
            MessageStrings.Instance.ApplyCulture(new CultureInfo(m_CurrLanguage));
            UIStrings.Instance.ApplyCulture(new CultureInfo(m_CurrLanguage));

            // Internationalize strings
            WINDOWS_DESC_CONST = MessageStrings.GetString("LoginLib_Dialog_WindowsAuthenticate", "Windows");
            INTERNAL_DESC_CONST = MessageStrings.GetString("LoginLib_Dialog_InternalAuthenticate", "Internal DbLogin");
            CURRENT_USER_WINDOWS_DESC_CONST = MessageStrings.GetString("LoginLib_Dialog_Current_Windows_UserAuthenticate", "Current Windows User");

            // Prefills from any UserName and Password the caller set before showing the form.
            this.txtUsername.Text = _userName;
            this.txtPassword.Text = _password;
            // 18/12/10 IDF-3 - Gell in login type
            LoadLoginTypesCombo();
            // 16/05/12 DbLoginWin Version     
            string s = System.Windows.Forms.Application.ProductVersion;        
            if (!string.IsNullOrEmpty(s))
                this.lbVersion.Text = MessageStrings.GetString("LoginLib_Dialog_Version", "Version {0}", new string[] { s.ToString() });
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();

        }
        private void btnOk_Click(object sender, EventArgs e)
        {
            // Flag, credentials and type are stored before Close, so the caller can read them once
            // the form has closed.
            _okProcess = true;
            _userName = this.txtUsername.Text.Trim();
            _password = this.txtPassword.Text.Trim();
            // 29/04/10 Selected login type to return
            m_logintypedesc = this.cbLITypes.Text;
            // The combo allows free typing, so any text that is not one of the listed descriptions
            // comes back as UNKNOWN.
            m_logintype = LoginTypeStringToValue(m_logintypedesc);
            this.Close();
        }

        // 12/18/10 IDF-3 This loads login types combo box in theory in order
        // windows, internal then current user

        private void LoadLoginTypesCombo()
        {
            var a = new List<string>();
            // Flags are tested in a fixed order, so items always appear as Windows, Internal, then
            // Current Windows User. For example, the value 5 (1 + 4) lists only Windows and
            // Current Windows User, and 0 leaves the list empty.
            if ((m_logintypesavailable & 1) != 0)
            {
                a.Add (WINDOWS_DESC_CONST);                
            }
            if ((m_logintypesavailable & 2) != 0)
            {
                a.Add (INTERNAL_DESC_CONST);
            }
            if ((m_logintypesavailable & 4) != 0)
            {
                a.Add (CURRENT_USER_WINDOWS_DESC_CONST);
            }
            string[] s = a.ToArray();
            // Setting Text below raises cbLITypes_ValueChanged, which enables or disables the
            // credential boxes for the initial selection.
            this.cbLITypes.DataSource = s;

            // 02/04/10 bug fix, if logintypedesc not set, set combo and logintype to default first valie
            string ld = LoginTitleDisplay(m_logintype);
            if (!string.IsNullOrEmpty(ld))
                this.cbLITypes.Text = ld;
            else if (this.cbLITypes.Items.Count > 0)
                this.cbLITypes.Text = this.cbLITypes.Items[0].ToString();       
        }

        // 02/04/10 Give nicer login type in combobox?
        private string LoginTitleDisplay(Session.LoginTypes li)
        {
            string ss = "";
            if (li == Session.LoginTypes.INTERNAL) ss = INTERNAL_DESC_CONST;
            else if (li == Session.LoginTypes.WINDOWS) ss = WINDOWS_DESC_CONST;
            else if (li == Session.LoginTypes.CURRENTWINDOWSUSER) ss = CURRENT_USER_WINDOWS_DESC_CONST;
            return ss;
        }

        // 12/18/10 IDF-3 Prevent this program hanging when losing focus to another application
        private void txtPassword_KeyPress(object sender, KeyPressEventArgs e)
        {
            // 18/12/10 Enter key?
            if (e.KeyChar != (char)Keys.Enter) return;
            // Enter with a blank password is ignored. Otherwise the combo is read as in btnOk_Click.
            if (string.Empty.Equals(this.txtPassword.Text.Trim())) return;

            // Mirrors btnOk_Click step for step so Enter and OK give the caller the same results.
            _okProcess = true;
            _userName = this.txtUsername.Text.Trim();
            _password = this.txtPassword.Text.Trim();
            m_logintypedesc = this.cbLITypes.Text;
            m_logintype = LoginTypeStringToValue(m_logintypedesc);
            this.Close();
        }

        private void lbUsername_Click(object sender, EventArgs e)
        {

        }

        // 16/03/10 Try to set active control
        public void TrySetActiveControl()
        {
            try
            {
                // Any exception from setting focus is swallowed, so a call at an awkward moment
                // does not fail the caller.
                this.ActiveControl = this.txtUsername;
            }
            catch { }
        }

        private void txtPassword_ValueChanged(object sender, EventArgs e)
        {

        }

        // 18/12/10 IDF-3 Enable/disable text fields if windows
        private void cbLITypes_ValueChanged(object sender, EventArgs e)
        {
            // Both credential boxes are disabled only while Current Windows User is the selected
            // text; any other text, typed text included, enables them.
            this.txtUsername.Enabled = this.txtPassword.Enabled = ( this.cbLITypes.Text != LoginTypeValueToString ( Session.LoginTypes.CURRENTWINDOWSUSER ));
        }

		
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Releases designer-created components only on an explicit dispose, never from the
                // finalizer path.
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
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LoginForm));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.pbLogo = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            this.lbVersion = new Infragistics.Win.Misc.UltraLabel();
            this.ultraPanel1 = new Infragistics.Win.Misc.UltraPanel();
            this.cbLITypes = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lbSystem = new Infragistics.Win.Misc.UltraLabel();
            this.lbPassword = new Infragistics.Win.Misc.UltraLabel();
            this.lbUsername = new Infragistics.Win.Misc.UltraLabel();
            this.txtPassword = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtUsername = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraPanel2 = new Infragistics.Win.Misc.UltraPanel();
            this.ultraPanel1.ClientArea.SuspendLayout();
            this.ultraPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbLITypes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPassword)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtUsername)).BeginInit();
            this.ultraPanel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(357, 243);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 3;
            this.btnOK.Text = "&OK";
            this.btnOK.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(357, 269);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 4;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // pbLogo
            // 
            this.pbLogo.BorderShadowColor = System.Drawing.Color.Empty;
            this.pbLogo.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.pbLogo.Dock = System.Windows.Forms.DockStyle.Top;
            this.pbLogo.Image = ((object)(resources.GetObject("pbLogo.Image")));
            this.pbLogo.Location = new System.Drawing.Point(0, 0);
            this.pbLogo.Name = "pbLogo";
            this.pbLogo.Size = new System.Drawing.Size(444, 205);
            this.pbLogo.TabIndex = 0;
            // 
            // lbVersion
            // 
            this.lbVersion.Location = new System.Drawing.Point(4, 211);
            this.lbVersion.Name = "lbVersion";
            this.lbVersion.Size = new System.Drawing.Size(428, 15);
            this.lbVersion.TabIndex = 5;
            this.lbVersion.Text = "Version 2.0.1";
            // 
            // ultraPanel1
            // 
            // 
            // ultraPanel1.ClientArea
            // 
            this.ultraPanel1.ClientArea.Controls.Add(this.cbLITypes);
            this.ultraPanel1.ClientArea.Controls.Add(this.lbSystem);
            this.ultraPanel1.ClientArea.Controls.Add(this.lbPassword);
            this.ultraPanel1.ClientArea.Controls.Add(this.lbUsername);
            this.ultraPanel1.ClientArea.Controls.Add(this.txtPassword);
            this.ultraPanel1.ClientArea.Controls.Add(this.txtUsername);
            this.ultraPanel1.ClientArea.Controls.Add(this.lbVersion);
            this.ultraPanel1.ClientArea.Controls.Add(this.ultraPanel2);
            this.ultraPanel1.ClientArea.Controls.Add(this.btnCancel);
            this.ultraPanel1.ClientArea.Controls.Add(this.pbLogo);
            this.ultraPanel1.ClientArea.Controls.Add(this.btnOK);
            this.ultraPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraPanel1.Location = new System.Drawing.Point(0, 0);
            this.ultraPanel1.Name = "ultraPanel1";
            this.ultraPanel1.Size = new System.Drawing.Size(444, 338);
            this.ultraPanel1.TabIndex = 13;
            this.ultraPanel1.Text = "ultraPanel1";
            // 
            // cbLITypes
            // 
            this.cbLITypes.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown;
            this.cbLITypes.Location = new System.Drawing.Point(123, 296);
            this.cbLITypes.Name = "cbLITypes";
            this.cbLITypes.Size = new System.Drawing.Size(222, 21);
            this.cbLITypes.TabIndex = 2;
            this.cbLITypes.ValueChanged += new System.EventHandler(this.cbLITypes_ValueChanged);
            // 
            // lbSystem
            // 
            appearance1.TextVAlignAsString = "Middle";
            this.lbSystem.Appearance = appearance1;
            this.lbSystem.Location = new System.Drawing.Point(4, 289);
            this.lbSystem.Name = "lbSystem";
            this.lbSystem.Size = new System.Drawing.Size(114, 35);
            this.lbSystem.TabIndex = 11;
            this.lbSystem.Text = "Log on using";
            // 
            // lbPassword
            // 
            this.lbPassword.Location = new System.Drawing.Point(4, 274);
            this.lbPassword.Name = "lbPassword";
            this.lbPassword.Size = new System.Drawing.Size(114, 19);
            this.lbPassword.TabIndex = 10;
            this.lbPassword.Text = "Password";
            // 
            // lbUsername
            // 
            this.lbUsername.Location = new System.Drawing.Point(4, 248);
            this.lbUsername.Name = "lbUsername";
            this.lbUsername.Size = new System.Drawing.Size(114, 21);
            this.lbUsername.TabIndex = 9;
            this.lbUsername.Text = "User name";
            // 
            // txtPassword
            // 
            this.txtPassword.Location = new System.Drawing.Point(123, 270);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.Size = new System.Drawing.Size(222, 21);
            this.txtPassword.TabIndex = 1;
            this.txtPassword.ValueChanged += new System.EventHandler(this.txtPassword_ValueChanged);
            this.txtPassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtPassword_KeyPress);
            // 
            // txtUsername
            // 
            this.txtUsername.Location = new System.Drawing.Point(123, 244);
            this.txtUsername.Name = "txtUsername";
            this.txtUsername.Size = new System.Drawing.Size(222, 21);
            this.txtUsername.TabIndex = 0;
            // 
            // ultraPanel2
            // 
            this.ultraPanel2.BorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded1;
            this.ultraPanel2.Location = new System.Drawing.Point(4, 232);
            this.ultraPanel2.Name = "ultraPanel2";
            this.ultraPanel2.Size = new System.Drawing.Size(437, 1);
            this.ultraPanel2.TabIndex = 4;
            this.ultraPanel2.Text = "ultraPanel2";
            // 
            // LoginForm
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(444, 338);
            this.Controls.Add(this.ultraPanel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "LoginForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "DbLogin";
            this.Load += new System.EventHandler(this.LoginForm_Load);
            this.ultraPanel1.ClientArea.ResumeLayout(false);
            this.ultraPanel1.ClientArea.PerformLayout();
            this.ultraPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.cbLITypes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPassword)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtUsername)).EndInit();
            this.ultraPanel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// OK bit flag
        /// </summary>
        public bool OKProcess
        {
            get
            {
                // False unless OK or Enter with a non-blank password closed the form.
                return _okProcess;
            }

            set
            {
                _okProcess = value;
            }
        }

        /// <summary>
        /// User name value
        /// </summary>
        public string UserNameText
        {
            set
            {
                // Writes the text box directly and not _userName, so it must be called after Load,
                // which would otherwise overwrite the box from UserName; OK then reads it back
                // from the box.
                this.txtUsername.Text = value;
            }
        }
        /// <summary>
        /// User name value
        /// </summary>
        public string UserName
        {
            get
            {
                // Holds the trimmed box text only after OK or Enter; before that it is whatever
                // the caller set.
                return _userName;
            }
            set
            {
                _userName = value;
            }
        }

        /// <summary>
        /// Password value
        /// </summary>
        public string Password
        {
            get
            {
                // Trimmed on OK or Enter, so leading and trailing spaces in the typed password are
                // never returned.
                return _password;
            }
            set
            {
                _password = value;
            }
        }



    }
}

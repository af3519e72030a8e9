namespace DbLogin.AdminConsole
{
    partial class UserInformation
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            this.ultraPanel1 = new Infragistics.Win.Misc.UltraPanel();
            this.chkMustChange = new System.Windows.Forms.CheckBox();
            this.txtLevel = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lblUserLevel = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel7 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.lblStarConfirm = new Infragistics.Win.Misc.UltraLabel();
            this.lblStarPassword = new Infragistics.Win.Misc.UltraLabel();
            this.txtConfirmPassword = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblConfirmPassword = new Infragistics.Win.Misc.UltraLabel();
            this.tbxEmail = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.tbxSurname = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblEmail = new Infragistics.Win.Misc.UltraLabel();
            this.tbxForename = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblSurname = new Infragistics.Win.Misc.UltraLabel();
            this.tbxPassword = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblForename = new Infragistics.Win.Misc.UltraLabel();
            this.tbxUsername = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblPassword = new Infragistics.Win.Misc.UltraLabel();
            this.lblUsername = new Infragistics.Win.Misc.UltraLabel();
            this.btnUpdate = new Infragistics.Win.Misc.UltraButton();
            this.btnClose = new Infragistics.Win.Misc.UltraButton();
            this.errProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.ultraPanel1.ClientArea.SuspendLayout();
            this.ultraPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtLevel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtConfirmPassword)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxEmail)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxSurname)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxForename)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxPassword)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxUsername)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraPanel1
            // 
            this.ultraPanel1.ClientArea.Controls.Add(this.chkMustChange);
            this.ultraPanel1.ClientArea.Controls.Add(this.txtLevel);
            this.ultraPanel1.ClientArea.Controls.Add(this.lblUserLevel);
            this.ultraPanel1.ClientArea.Controls.Add(this.ultraLabel7);
            this.ultraPanel1.ClientArea.Controls.Add(this.ultraLabel6);
            this.ultraPanel1.ClientArea.Controls.Add(this.lblStarConfirm);
            this.ultraPanel1.ClientArea.Controls.Add(this.lblStarPassword);
            this.ultraPanel1.ClientArea.Controls.Add(this.txtConfirmPassword);
            this.ultraPanel1.ClientArea.Controls.Add(this.lblConfirmPassword);
            this.ultraPanel1.ClientArea.Controls.Add(this.tbxEmail);
            this.ultraPanel1.ClientArea.Controls.Add(this.tbxSurname);
            this.ultraPanel1.ClientArea.Controls.Add(this.lblEmail);
            this.ultraPanel1.ClientArea.Controls.Add(this.tbxForename);
            this.ultraPanel1.ClientArea.Controls.Add(this.lblSurname);
            this.ultraPanel1.ClientArea.Controls.Add(this.tbxPassword);
            this.ultraPanel1.ClientArea.Controls.Add(this.lblForename);
            this.ultraPanel1.ClientArea.Controls.Add(this.tbxUsername);
            this.ultraPanel1.ClientArea.Controls.Add(this.lblPassword);
            this.ultraPanel1.ClientArea.Controls.Add(this.lblUsername);
            this.ultraPanel1.ClientArea.Controls.Add(this.btnUpdate);
            this.ultraPanel1.ClientArea.Controls.Add(this.btnClose);
            this.ultraPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraPanel1.Location = new System.Drawing.Point(0, 0);
            this.ultraPanel1.Name = "ultraPanel1";
            this.ultraPanel1.Size = new System.Drawing.Size(426, 275);
            this.ultraPanel1.TabIndex = 0;
            this.ultraPanel1.Text = "ultraPanel1";
            // 
            // chkMustChange
            // 
            this.chkMustChange.AutoSize = true;
            this.chkMustChange.Location = new System.Drawing.Point(157, 217);
            this.chkMustChange.Name = "chkMustChange";
            this.chkMustChange.Size = new System.Drawing.Size(89, 17);
            this.chkMustChange.TabIndex = 7;
            this.chkMustChange.Text = "Must Change";
            this.chkMustChange.UseVisualStyleBackColor = true;
            // 
            // txtLevel
            // 
            this.txtLevel.Location = new System.Drawing.Point(157, 44);
            this.txtLevel.MinValue = 0;
            this.txtLevel.Name = "txtLevel";
            this.txtLevel.Nullable = true;
            this.txtLevel.NullText = "0";
            this.txtLevel.PromptChar = ' ';
            this.txtLevel.Size = new System.Drawing.Size(246, 21);
            this.txtLevel.TabIndex = 1;
            // 
            // lblUserLevel
            // 
            appearance2.TextVAlignAsString = "Middle";
            this.lblUserLevel.Appearance = appearance2;
            this.lblUserLevel.Location = new System.Drawing.Point(11, 44);
            this.lblUserLevel.Margin = new System.Windows.Forms.Padding(2);
            this.lblUserLevel.Name = "lblUserLevel";
            this.lblUserLevel.Size = new System.Drawing.Size(141, 21);
            this.lblUserLevel.TabIndex = 48;
            this.lblUserLevel.Text = "User Level";
            // 
            // ultraLabel7
            // 
            appearance14.ForeColor = System.Drawing.Color.Red;
            this.ultraLabel7.Appearance = appearance14;
            this.ultraLabel7.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel7.Location = new System.Drawing.Point(408, 138);
            this.ultraLabel7.Name = "ultraLabel7";
            this.ultraLabel7.Size = new System.Drawing.Size(10, 10);
            this.ultraLabel7.TabIndex = 47;
            this.ultraLabel7.Text = "*";
            this.ultraLabel7.UseAppStyling = false;
            // 
            // ultraLabel6
            // 
            appearance12.ForeColor = System.Drawing.Color.Red;
            this.ultraLabel6.Appearance = appearance12;
            this.ultraLabel6.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel6.Location = new System.Drawing.Point(408, 21);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(10, 10);
            this.ultraLabel6.TabIndex = 46;
            this.ultraLabel6.Text = "*";
            this.ultraLabel6.UseAppStyling = false;
            // 
            // lblStarConfirm
            // 
            appearance13.ForeColor = System.Drawing.Color.Red;
            this.lblStarConfirm.Appearance = appearance13;
            this.lblStarConfirm.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblStarConfirm.Location = new System.Drawing.Point(408, 195);
            this.lblStarConfirm.Name = "lblStarConfirm";
            this.lblStarConfirm.Size = new System.Drawing.Size(10, 10);
            this.lblStarConfirm.TabIndex = 45;
            this.lblStarConfirm.Text = "*";
            this.lblStarConfirm.UseAppStyling = false;
            // 
            // lblStarPassword
            // 
            appearance15.ForeColor = System.Drawing.Color.Red;
            this.lblStarPassword.Appearance = appearance15;
            this.lblStarPassword.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblStarPassword.Location = new System.Drawing.Point(408, 167);
            this.lblStarPassword.Name = "lblStarPassword";
            this.lblStarPassword.Size = new System.Drawing.Size(10, 10);
            this.lblStarPassword.TabIndex = 44;
            this.lblStarPassword.Text = "*";
            this.lblStarPassword.UseAppStyling = false;
            // 
            // txtConfirmPassword
            // 
            this.txtConfirmPassword.Location = new System.Drawing.Point(157, 190);
            this.txtConfirmPassword.Margin = new System.Windows.Forms.Padding(2);
            this.txtConfirmPassword.MaxLength = 31;
            this.txtConfirmPassword.Name = "txtConfirmPassword";
            this.txtConfirmPassword.PasswordChar = '*';
            this.txtConfirmPassword.Size = new System.Drawing.Size(246, 21);
            this.txtConfirmPassword.TabIndex = 6;
            // 
            // lblConfirmPassword
            // 
            appearance11.TextVAlignAsString = "Middle";
            this.lblConfirmPassword.Appearance = appearance11;
            this.lblConfirmPassword.Location = new System.Drawing.Point(9, 190);
            this.lblConfirmPassword.Margin = new System.Windows.Forms.Padding(2);
            this.lblConfirmPassword.Name = "lblConfirmPassword";
            this.lblConfirmPassword.Size = new System.Drawing.Size(143, 22);
            this.lblConfirmPassword.TabIndex = 39;
            this.lblConfirmPassword.Text = "Confirm Password";
            // 
            // tbxEmail
            // 
            this.tbxEmail.Location = new System.Drawing.Point(157, 131);
            this.tbxEmail.Margin = new System.Windows.Forms.Padding(2);
            this.tbxEmail.MaxLength = 0;
            this.tbxEmail.Name = "tbxEmail";
            this.tbxEmail.Size = new System.Drawing.Size(246, 21);
            this.tbxEmail.TabIndex = 4;
            // 
            // tbxSurname
            // 
            this.tbxSurname.Location = new System.Drawing.Point(157, 102);
            this.tbxSurname.Margin = new System.Windows.Forms.Padding(2);
            this.tbxSurname.MaxLength = 0;
            this.tbxSurname.Name = "tbxSurname";
            this.tbxSurname.Size = new System.Drawing.Size(246, 21);
            this.tbxSurname.TabIndex = 3;
            // 
            // lblEmail
            // 
            appearance16.TextVAlignAsString = "Middle";
            this.lblEmail.Appearance = appearance16;
            this.lblEmail.Location = new System.Drawing.Point(11, 131);
            this.lblEmail.Margin = new System.Windows.Forms.Padding(2);
            this.lblEmail.Name = "lblEmail";
            this.lblEmail.Size = new System.Drawing.Size(141, 22);
            this.lblEmail.TabIndex = 34;
            this.lblEmail.Text = "Email";
            // 
            // tbxForename
            // 
            this.tbxForename.Location = new System.Drawing.Point(157, 72);
            this.tbxForename.Margin = new System.Windows.Forms.Padding(2);
            this.tbxForename.MaxLength = 0;
            this.tbxForename.Name = "tbxForename";
            this.tbxForename.Size = new System.Drawing.Size(246, 21);
            this.tbxForename.TabIndex = 2;
            // 
            // lblSurname
            // 
            appearance17.TextVAlignAsString = "Middle";
            this.lblSurname.Appearance = appearance17;
            this.lblSurname.Location = new System.Drawing.Point(11, 103);
            this.lblSurname.Margin = new System.Windows.Forms.Padding(2);
            this.lblSurname.Name = "lblSurname";
            this.lblSurname.Size = new System.Drawing.Size(141, 19);
            this.lblSurname.TabIndex = 33;
            this.lblSurname.Text = "Surname";
            // 
            // tbxPassword
            // 
            this.tbxPassword.Location = new System.Drawing.Point(157, 160);
            this.tbxPassword.Margin = new System.Windows.Forms.Padding(2);
            this.tbxPassword.MaxLength = 31;
            this.tbxPassword.Name = "tbxPassword";
            this.tbxPassword.PasswordChar = '*';
            this.tbxPassword.Size = new System.Drawing.Size(246, 21);
            this.tbxPassword.TabIndex = 5;
            // 
            // lblForename
            // 
            appearance18.TextVAlignAsString = "Middle";
            this.lblForename.Appearance = appearance18;
            this.lblForename.Location = new System.Drawing.Point(11, 72);
            this.lblForename.Margin = new System.Windows.Forms.Padding(2);
            this.lblForename.Name = "lblForename";
            this.lblForename.Size = new System.Drawing.Size(141, 21);
            this.lblForename.TabIndex = 29;
            this.lblForename.Text = "Forename";
            // 
            // tbxUsername
            // 
            this.tbxUsername.Location = new System.Drawing.Point(157, 16);
            this.tbxUsername.Margin = new System.Windows.Forms.Padding(2);
            this.tbxUsername.MaxLength = 31;
            this.tbxUsername.Name = "tbxUsername";
            this.tbxUsername.Size = new System.Drawing.Size(246, 21);
            this.tbxUsername.TabIndex = 0;
            // 
            // lblPassword
            // 
            appearance19.TextVAlignAsString = "Middle";
            this.lblPassword.Appearance = appearance19;
            this.lblPassword.Location = new System.Drawing.Point(11, 160);
            this.lblPassword.Margin = new System.Windows.Forms.Padding(2);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(141, 22);
            this.lblPassword.TabIndex = 31;
            this.lblPassword.Text = "Password";
            // 
            // lblUsername
            // 
            appearance20.TextVAlignAsString = "Middle";
            this.lblUsername.Appearance = appearance20;
            this.lblUsername.Location = new System.Drawing.Point(11, 16);
            this.lblUsername.Margin = new System.Windows.Forms.Padding(2);
            this.lblUsername.Name = "lblUsername";
            this.lblUsername.Size = new System.Drawing.Size(141, 21);
            this.lblUsername.TabIndex = 30;
            this.lblUsername.Text = "User Name";
            // 
            // btnUpdate
            // 
            this.btnUpdate.Location = new System.Drawing.Point(234, 238);
            this.btnUpdate.Name = "btnUpdate";
            this.btnUpdate.Size = new System.Drawing.Size(82, 23);
            this.btnUpdate.TabIndex = 8;
            this.btnUpdate.Text = "&Update";
            this.btnUpdate.Click += new System.EventHandler(this.btnUpdate_Click);
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(321, 238);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(82, 23);
            this.btnClose.TabIndex = 9;
            this.btnClose.Text = "&Cancel";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // errProvider
            // 
            this.errProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errProvider.ContainerControl = this;
            // 
            // UserInformation
            // 
            this.AcceptButton = this.btnUpdate;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(426, 275);
            this.Controls.Add(this.ultraPanel1);
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "UserInformation";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Properties";
            this.Load += new System.EventHandler(this.UserProperties_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.UserInformation_FormClosed);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.UserInformation_KeyUp);
            this.ultraPanel1.ClientArea.ResumeLayout(false);
            this.ultraPanel1.ClientArea.PerformLayout();
            this.ultraPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtLevel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtConfirmPassword)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxEmail)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxSurname)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxForename)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxPassword)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbxUsername)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errProvider)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.Misc.UltraPanel ultraPanel1;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxEmail;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxSurname;
        private Infragistics.Win.Misc.UltraLabel lblEmail;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxForename;
        private Infragistics.Win.Misc.UltraLabel lblSurname;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxPassword;
        private Infragistics.Win.Misc.UltraLabel lblForename;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxUsername;
        private Infragistics.Win.Misc.UltraLabel lblPassword;
        private Infragistics.Win.Misc.UltraLabel lblUsername;
        private Infragistics.Win.Misc.UltraButton btnUpdate;
        private Infragistics.Win.Misc.UltraButton btnClose;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtConfirmPassword;
        private Infragistics.Win.Misc.UltraLabel lblConfirmPassword;
        private Infragistics.Win.Misc.UltraLabel ultraLabel7;
        private Infragistics.Win.Misc.UltraLabel ultraLabel6;
        private Infragistics.Win.Misc.UltraLabel lblStarConfirm;
        private Infragistics.Win.Misc.UltraLabel lblStarPassword;
        private System.Windows.Forms.ErrorProvider errProvider;
        private Infragistics.Win.Misc.UltraLabel lblUserLevel;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor txtLevel;
        private System.Windows.Forms.CheckBox chkMustChange;
    }
}

namespace DbLogin.AdminConsole
{
    partial class UserPasswordSetting
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.lblUsers = new Infragistics.Win.Misc.UltraLabel();
            this.txtUsers = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.gbSettings = new Infragistics.Win.Misc.UltraGroupBox();
            this.chkNeverExpires = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkMustChange = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkCannotChange = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.txtUsers)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbSettings)).BeginInit();
            this.gbSettings.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblUsers
            // 
            this.lblUsers.Location = new System.Drawing.Point(12, 9);
            this.lblUsers.Name = "lblUsers";
            this.lblUsers.Size = new System.Drawing.Size(300, 18);
            this.lblUsers.TabIndex = 0;
            this.lblUsers.Text = "Selected internal users";
            // 
            // txtUsers
            // 
            this.txtUsers.Location = new System.Drawing.Point(12, 30);
            this.txtUsers.Multiline = true;
            this.txtUsers.Name = "txtUsers";
            this.txtUsers.ReadOnly = true;
            this.txtUsers.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtUsers.Size = new System.Drawing.Size(300, 100);
            this.txtUsers.TabIndex = 1;
            // 
            // gbSettings
            // 
            this.gbSettings.Controls.Add(this.chkNeverExpires);
            this.gbSettings.Controls.Add(this.chkMustChange);
            this.gbSettings.Controls.Add(this.chkCannotChange);
            this.gbSettings.Location = new System.Drawing.Point(12, 140);
            this.gbSettings.Name = "gbSettings";
            this.gbSettings.Size = new System.Drawing.Size(300, 100);
            this.gbSettings.TabIndex = 2;
            this.gbSettings.Text = "Password";
            // 
            // chkNeverExpires
            // 
            this.chkNeverExpires.Location = new System.Drawing.Point(12, 20);
            this.chkNeverExpires.Name = "chkNeverExpires";
            this.chkNeverExpires.Size = new System.Drawing.Size(270, 20);
            this.chkNeverExpires.TabIndex = 0;
            this.chkNeverExpires.Text = "Password never expires";
            // 
            // chkMustChange
            // 
            this.chkMustChange.Location = new System.Drawing.Point(12, 44);
            this.chkMustChange.Name = "chkMustChange";
            this.chkMustChange.Size = new System.Drawing.Size(270, 20);
            this.chkMustChange.TabIndex = 1;
            this.chkMustChange.Text = "User must change password at next logon";
            // 
            // chkCannotChange
            // 
            this.chkCannotChange.Location = new System.Drawing.Point(12, 68);
            this.chkCannotChange.Name = "chkCannotChange";
            this.chkCannotChange.Size = new System.Drawing.Size(270, 20);
            this.chkCannotChange.TabIndex = 2;
            this.chkCannotChange.Text = "User cannot change password";
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(156, 250);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 3;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(237, 250);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 4;
            this.btnCancel.Text = "Cancel";
            // 
            // UserPasswordSetting
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(324, 285);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.gbSettings);
            this.Controls.Add(this.txtUsers);
            this.Controls.Add(this.lblUsers);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "UserPasswordSetting";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Password Settings";
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.UserPasswordSetting_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.txtUsers)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbSettings)).EndInit();
            this.gbSettings.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private Infragistics.Win.Misc.UltraLabel lblUsers;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtUsers;
        private Infragistics.Win.Misc.UltraGroupBox gbSettings;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkNeverExpires;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkMustChange;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkCannotChange;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;
    }
}

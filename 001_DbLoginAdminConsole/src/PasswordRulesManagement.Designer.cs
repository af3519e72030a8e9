namespace DbLogin.AdminConsole
{
    partial class PasswordRulesManagement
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
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this.lblMinLength = new Infragistics.Win.Misc.UltraLabel();
            this.txtMinLength = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lblRememberCount = new Infragistics.Win.Misc.UltraLabel();
            this.txtRememberCount = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lblAgingDay = new Infragistics.Win.Misc.UltraLabel();
            this.txtAgingDays = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.txtMinGroupTypes = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lblMinGroupTypes = new Infragistics.Win.Misc.UltraLabel();
            this.PasswordRulesManagement_Fill_Panel = new System.Windows.Forms.Panel();
            this.ultraToolTipManager1 = new Infragistics.Win.UltraWinToolTip.UltraToolTipManager(this.components);
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.txtMinLength)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtRememberCount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtAgingDays)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtMinGroupTypes)).BeginInit();
            this.PasswordRulesManagement_Fill_Panel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // lblMinLength
            // 
            appearance1.TextVAlignAsString = "Middle";
            this.lblMinLength.Appearance = appearance1;
            this.lblMinLength.Location = new System.Drawing.Point(13, 4);
            this.lblMinLength.Name = "lblMinLength";
            this.lblMinLength.Size = new System.Drawing.Size(241, 40);
            this.lblMinLength.TabIndex = 0;
            this.lblMinLength.Text = "Minimum password characters required";
            // 
            // txtMinLength
            // 
            this.txtMinLength.Location = new System.Drawing.Point(260, 12);
            this.txtMinLength.MinValue = 0;
            this.txtMinLength.Name = "txtMinLength";
            this.txtMinLength.Nullable = true;
            this.txtMinLength.PromptChar = ' ';
            this.txtMinLength.Size = new System.Drawing.Size(90, 21);
            this.txtMinLength.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.txtMinLength.TabIndex = 1;
            this.txtMinLength.Leave += new System.EventHandler(this.txtMinLength_Leave);
            // 
            // lblRememberCount
            // 
            appearance2.TextVAlignAsString = "Middle";
            this.lblRememberCount.Appearance = appearance2;
            this.lblRememberCount.Location = new System.Drawing.Point(13, 64);
            this.lblRememberCount.Name = "lblRememberCount";
            this.lblRememberCount.Size = new System.Drawing.Size(241, 40);
            this.lblRememberCount.TabIndex = 4;
            this.lblRememberCount.Text = "Number of old passwords to remember";
            // 
            // txtRememberCount
            // 
            this.txtRememberCount.Location = new System.Drawing.Point(261, 72);
            this.txtRememberCount.MinValue = 0;
            this.txtRememberCount.Name = "txtRememberCount";
            this.txtRememberCount.Nullable = true;
            this.txtRememberCount.PromptChar = ' ';
            this.txtRememberCount.Size = new System.Drawing.Size(90, 21);
            this.txtRememberCount.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.txtRememberCount.TabIndex = 3;
            this.txtRememberCount.Leave += new System.EventHandler(this.txtRememberCount_Leave);
            // 
            // lblAgingDay
            // 
            appearance3.TextVAlignAsString = "Middle";
            this.lblAgingDay.Appearance = appearance3;
            this.lblAgingDay.Location = new System.Drawing.Point(13, 96);
            this.lblAgingDay.Name = "lblAgingDay";
            this.lblAgingDay.Size = new System.Drawing.Size(241, 40);
            this.lblAgingDay.TabIndex = 6;
            this.lblAgingDay.Text = "Number of days after which password will expire";
            // 
            // txtAgingDays
            // 
            this.txtAgingDays.Location = new System.Drawing.Point(261, 104);
            this.txtAgingDays.MinValue = 0;
            this.txtAgingDays.Name = "txtAgingDays";
            this.txtAgingDays.Nullable = true;
            this.txtAgingDays.PromptChar = ' ';
            this.txtAgingDays.Size = new System.Drawing.Size(90, 21);
            this.txtAgingDays.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.txtAgingDays.TabIndex = 4;
            this.txtAgingDays.Leave += new System.EventHandler(this.txtAgingDays_Leave);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(195, 137);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 8;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(276, 137);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 9;
            this.btnCancel.Text = "Cancel";
            // 
            // txtMinGroupTypes
            // 
            this.txtMinGroupTypes.Location = new System.Drawing.Point(260, 42);
            this.txtMinGroupTypes.MaxValue = 4;
            this.txtMinGroupTypes.MinValue = 0;
            this.txtMinGroupTypes.Name = "txtMinGroupTypes";
            this.txtMinGroupTypes.Nullable = true;
            this.txtMinGroupTypes.PromptChar = ' ';
            this.txtMinGroupTypes.Size = new System.Drawing.Size(90, 21);
            this.txtMinGroupTypes.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.txtMinGroupTypes.TabIndex = 2;
            this.txtMinGroupTypes.Leave += new System.EventHandler(this.txtMinGroupTypes_Leave);
            // 
            // lblMinGroupTypes
            // 
            appearance4.TextVAlignAsString = "Middle";
            this.lblMinGroupTypes.Appearance = appearance4;
            this.lblMinGroupTypes.Location = new System.Drawing.Point(13, 34);
            this.lblMinGroupTypes.Name = "lblMinGroupTypes";
            this.lblMinGroupTypes.Size = new System.Drawing.Size(241, 40);
            this.lblMinGroupTypes.TabIndex = 15;
            this.lblMinGroupTypes.Text = "Minimum number of group types";
            // 
            // PasswordRulesManagement_Fill_Panel
            // 
            this.PasswordRulesManagement_Fill_Panel.Controls.Add(this.lblMinGroupTypes);
            this.PasswordRulesManagement_Fill_Panel.Controls.Add(this.txtMinGroupTypes);
            this.PasswordRulesManagement_Fill_Panel.Controls.Add(this.btnCancel);
            this.PasswordRulesManagement_Fill_Panel.Controls.Add(this.btnOK);
            this.PasswordRulesManagement_Fill_Panel.Controls.Add(this.txtAgingDays);
            this.PasswordRulesManagement_Fill_Panel.Controls.Add(this.lblAgingDay);
            this.PasswordRulesManagement_Fill_Panel.Controls.Add(this.txtRememberCount);
            this.PasswordRulesManagement_Fill_Panel.Controls.Add(this.lblRememberCount);
            this.PasswordRulesManagement_Fill_Panel.Controls.Add(this.txtMinLength);
            this.PasswordRulesManagement_Fill_Panel.Controls.Add(this.lblMinLength);
            this.PasswordRulesManagement_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.PasswordRulesManagement_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PasswordRulesManagement_Fill_Panel.Location = new System.Drawing.Point(0, 0);
            this.PasswordRulesManagement_Fill_Panel.Name = "PasswordRulesManagement_Fill_Panel";
            this.PasswordRulesManagement_Fill_Panel.Size = new System.Drawing.Size(378, 177);
            this.PasswordRulesManagement_Fill_Panel.TabIndex = 0;
            // 
            // ultraToolTipManager1
            // 
            this.ultraToolTipManager1.ContainingControl = this;
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // PasswordRulesManagement
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(378, 177);
            this.Controls.Add(this.PasswordRulesManagement_Fill_Panel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PasswordRulesManagement";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Password Rules Management";
            this.Load += new System.EventHandler(this.PasswordRulesManagement_Load);
            ((System.ComponentModel.ISupportInitialize)(this.txtMinLength)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtRememberCount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtAgingDays)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtMinGroupTypes)).EndInit();
            this.PasswordRulesManagement_Fill_Panel.ResumeLayout(false);
            this.PasswordRulesManagement_Fill_Panel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);
        }

        private Infragistics.Win.Misc.UltraLabel lblMinLength;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor txtMinLength;
        private Infragistics.Win.Misc.UltraLabel lblRememberCount;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor txtRememberCount;
        private Infragistics.Win.Misc.UltraLabel lblAgingDay;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor txtAgingDays;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor txtMinGroupTypes;
        private Infragistics.Win.Misc.UltraLabel lblMinGroupTypes;
        private System.Windows.Forms.Panel PasswordRulesManagement_Fill_Panel;
        private Infragistics.Win.UltraWinToolTip.UltraToolTipManager ultraToolTipManager1;
        private System.Windows.Forms.ErrorProvider errorProvider1;
    }
}

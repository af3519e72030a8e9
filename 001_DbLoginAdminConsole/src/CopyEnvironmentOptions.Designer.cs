namespace DbLogin.AdminConsole
{
    partial class CopyEnvironmentOptions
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
            this.lblSourceCaption = new Infragistics.Win.Misc.UltraLabel();
            this.lblSource = new Infragistics.Win.Misc.UltraLabel();
            this.lblEnvironment = new Infragistics.Win.Misc.UltraLabel();
            this.uceEnvironment = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.chkLeaveExisting = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.uceEnvironment)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkLeaveExisting)).BeginInit();
            this.SuspendLayout();
            // 
            // lblSourceCaption
            // 
            this.lblSourceCaption.Location = new System.Drawing.Point(12, 16);
            this.lblSourceCaption.Name = "lblSourceCaption";
            this.lblSourceCaption.Size = new System.Drawing.Size(120, 20);
            this.lblSourceCaption.TabIndex = 5;
            this.lblSourceCaption.Text = "Copy from";
            // 
            // lblSource
            // 
            this.lblSource.Location = new System.Drawing.Point(138, 16);
            this.lblSource.Name = "lblSource";
            this.lblSource.Size = new System.Drawing.Size(200, 20);
            this.lblSource.TabIndex = 6;
            // 
            // lblEnvironment
            // 
            this.lblEnvironment.Location = new System.Drawing.Point(12, 46);
            this.lblEnvironment.Name = "lblEnvironment";
            this.lblEnvironment.Size = new System.Drawing.Size(120, 20);
            this.lblEnvironment.TabIndex = 0;
            this.lblEnvironment.Text = "Copy to environment";
            // 
            // uceEnvironment
            // 
            this.uceEnvironment.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceEnvironment.Location = new System.Drawing.Point(138, 42);
            this.uceEnvironment.Name = "uceEnvironment";
            this.uceEnvironment.Size = new System.Drawing.Size(200, 21);
            this.uceEnvironment.TabIndex = 1;
            // 
            // chkLeaveExisting
            // 
            this.chkLeaveExisting.Location = new System.Drawing.Point(12, 74);
            this.chkLeaveExisting.Name = "chkLeaveExisting";
            this.chkLeaveExisting.Size = new System.Drawing.Size(326, 20);
            this.chkLeaveExisting.TabIndex = 2;
            this.chkLeaveExisting.Text = "Leave existing settings";
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(182, 106);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 3;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(263, 106);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 4;
            this.btnCancel.Text = "Cancel";
            // 
            // CopyEnvironmentOptions
            // 
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(350, 141);
            this.Controls.Add(this.lblSourceCaption);
            this.Controls.Add(this.lblSource);
            this.Controls.Add(this.lblEnvironment);
            this.Controls.Add(this.uceEnvironment);
            this.Controls.Add(this.chkLeaveExisting);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CopyEnvironmentOptions";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Copy Environment";
            ((System.ComponentModel.ISupportInitialize)(this.uceEnvironment)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkLeaveExisting)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private Infragistics.Win.Misc.UltraLabel lblSourceCaption;
        private Infragistics.Win.Misc.UltraLabel lblSource;
        private Infragistics.Win.Misc.UltraLabel lblEnvironment;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceEnvironment;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkLeaveExisting;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;
    }
}

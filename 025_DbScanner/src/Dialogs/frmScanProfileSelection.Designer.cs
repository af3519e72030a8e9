namespace DbScanner
{
    partial class frmScanProfileSelection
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

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.lblScanSource = new Infragistics.Win.Misc.UltraLabel();
            this.cboScanSource = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblProfile = new Infragistics.Win.Misc.UltraLabel();
            this.cboProfile = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.chkActiveSource = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.SuspendLayout();
            // 
            // lblScanSource
            // 
            this.lblScanSource.Location = new System.Drawing.Point(12, 15);
            this.lblScanSource.Name = "lblScanSource";
            this.lblScanSource.Size = new System.Drawing.Size(90, 20);
            this.lblScanSource.Text = "Scan source:";
            // 
            // cboScanSource
            // 
            this.cboScanSource.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cboScanSource.Location = new System.Drawing.Point(108, 12);
            this.cboScanSource.Name = "cboScanSource";
            this.cboScanSource.Size = new System.Drawing.Size(240, 21);
            this.cboScanSource.TabIndex = 1;
            // 
            // lblProfile
            // 
            this.lblProfile.Location = new System.Drawing.Point(12, 42);
            this.lblProfile.Name = "lblProfile";
            this.lblProfile.Size = new System.Drawing.Size(90, 20);
            this.lblProfile.Text = "Scan profile:";
            // 
            // cboProfile
            // 
            this.cboProfile.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cboProfile.Location = new System.Drawing.Point(108, 39);
            this.cboProfile.Name = "cboProfile";
            this.cboProfile.Size = new System.Drawing.Size(240, 21);
            this.cboProfile.TabIndex = 2;
            // 
            // chkActiveSource
            // 
            this.chkActiveSource.Location = new System.Drawing.Point(108, 66);
            this.chkActiveSource.Name = "chkActiveSource";
            this.chkActiveSource.Size = new System.Drawing.Size(240, 20);
            this.chkActiveSource.TabIndex = 3;
            this.chkActiveSource.Text = "Make this the active scan source";
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(192, 96);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(273, 96);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // frmScanProfileSelection
            // 
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(360, 131);
            this.Controls.Add(this.lblScanSource);
            this.Controls.Add(this.cboScanSource);
            this.Controls.Add(this.lblProfile);
            this.Controls.Add(this.cboProfile);
            this.Controls.Add(this.chkActiveSource);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmScanProfileSelection";
            this.Text = "Select Scan Source and Profile";
            this.Load += new System.EventHandler(this.frmScanProfileSelection_Load);
            this.ResumeLayout(false);
        }

        #endregion

        private Infragistics.Win.Misc.UltraLabel lblScanSource;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboScanSource;
        private Infragistics.Win.Misc.UltraLabel lblProfile;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboProfile;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkActiveSource;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;
    }
}

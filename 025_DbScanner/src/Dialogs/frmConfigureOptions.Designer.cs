namespace DbScanner
{
    partial class frmConfigureOptions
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
            this.lblBatchPrefix = new Infragistics.Win.Misc.UltraLabel();
            this.txtBatchPrefix = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblDaysRemoveDeletedBatch = new Infragistics.Win.Misc.UltraLabel();
            this.numDaysRemoveDeletedBatch = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lblDaysRemoveExportedBatch = new Infragistics.Win.Misc.UltraLabel();
            this.numDaysRemoveExportedBatch = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.chkMoveDeletedImages = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkShowScanProfileOnStartup = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkEnableEncryption = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.SuspendLayout();
            // 
            // lblBatchPrefix
            // 
            this.lblBatchPrefix.Location = new System.Drawing.Point(12, 15);
            this.lblBatchPrefix.Name = "lblBatchPrefix";
            this.lblBatchPrefix.Size = new System.Drawing.Size(230, 20);
            this.lblBatchPrefix.Text = "Batch name prefix:";
            // 
            // txtBatchPrefix
            // 
            this.txtBatchPrefix.Location = new System.Drawing.Point(248, 12);
            this.txtBatchPrefix.Name = "txtBatchPrefix";
            this.txtBatchPrefix.Size = new System.Drawing.Size(100, 21);
            this.txtBatchPrefix.TabIndex = 1;
            // 
            // lblDaysRemoveDeletedBatch
            // 
            this.lblDaysRemoveDeletedBatch.Location = new System.Drawing.Point(12, 42);
            this.lblDaysRemoveDeletedBatch.Name = "lblDaysRemoveDeletedBatch";
            this.lblDaysRemoveDeletedBatch.Size = new System.Drawing.Size(230, 20);
            this.lblDaysRemoveDeletedBatch.Text = "Days to keep deleted batches:";
            // 
            // numDaysRemoveDeletedBatch
            // 
            this.numDaysRemoveDeletedBatch.Location = new System.Drawing.Point(248, 39);
            this.numDaysRemoveDeletedBatch.MinValue = 0;
            this.numDaysRemoveDeletedBatch.MaxValue = 3650;
            this.numDaysRemoveDeletedBatch.Name = "numDaysRemoveDeletedBatch";
            this.numDaysRemoveDeletedBatch.Size = new System.Drawing.Size(100, 21);
            this.numDaysRemoveDeletedBatch.TabIndex = 2;
            // 
            // lblDaysRemoveExportedBatch
            // 
            this.lblDaysRemoveExportedBatch.Location = new System.Drawing.Point(12, 69);
            this.lblDaysRemoveExportedBatch.Name = "lblDaysRemoveExportedBatch";
            this.lblDaysRemoveExportedBatch.Size = new System.Drawing.Size(230, 20);
            this.lblDaysRemoveExportedBatch.Text = "Days to keep exported batches:";
            // 
            // numDaysRemoveExportedBatch
            // 
            this.numDaysRemoveExportedBatch.Location = new System.Drawing.Point(248, 66);
            this.numDaysRemoveExportedBatch.MinValue = 0;
            this.numDaysRemoveExportedBatch.MaxValue = 3650;
            this.numDaysRemoveExportedBatch.Name = "numDaysRemoveExportedBatch";
            this.numDaysRemoveExportedBatch.Size = new System.Drawing.Size(100, 21);
            this.numDaysRemoveExportedBatch.TabIndex = 3;
            // 
            // chkMoveDeletedImages
            // 
            this.chkMoveDeletedImages.Location = new System.Drawing.Point(12, 96);
            this.chkMoveDeletedImages.Name = "chkMoveDeletedImages";
            this.chkMoveDeletedImages.Size = new System.Drawing.Size(336, 20);
            this.chkMoveDeletedImages.TabIndex = 4;
            this.chkMoveDeletedImages.Text = "Move deleted images to the deleted batches folder";
            // 
            // chkShowScanProfileOnStartup
            // 
            this.chkShowScanProfileOnStartup.Location = new System.Drawing.Point(12, 120);
            this.chkShowScanProfileOnStartup.Name = "chkShowScanProfileOnStartup";
            this.chkShowScanProfileOnStartup.Size = new System.Drawing.Size(336, 20);
            this.chkShowScanProfileOnStartup.TabIndex = 5;
            this.chkShowScanProfileOnStartup.Text = "Select the scan source and profile on start-up";
            // 
            // chkEnableEncryption
            // 
            this.chkEnableEncryption.Location = new System.Drawing.Point(12, 144);
            this.chkEnableEncryption.Name = "chkEnableEncryption";
            this.chkEnableEncryption.Size = new System.Drawing.Size(336, 20);
            this.chkEnableEncryption.TabIndex = 6;
            this.chkEnableEncryption.Text = "Enable batch encryption";
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(192, 176);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 7;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(273, 176);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 8;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // frmConfigureOptions
            // 
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(360, 211);
            this.Controls.Add(this.lblBatchPrefix);
            this.Controls.Add(this.txtBatchPrefix);
            this.Controls.Add(this.lblDaysRemoveDeletedBatch);
            this.Controls.Add(this.numDaysRemoveDeletedBatch);
            this.Controls.Add(this.lblDaysRemoveExportedBatch);
            this.Controls.Add(this.numDaysRemoveExportedBatch);
            this.Controls.Add(this.chkMoveDeletedImages);
            this.Controls.Add(this.chkShowScanProfileOnStartup);
            this.Controls.Add(this.chkEnableEncryption);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmConfigureOptions";
            this.Text = "Options";
            this.Load += new System.EventHandler(this.frmConfigureOptions_Load);
            this.ResumeLayout(false);
        }

        #endregion

        private Infragistics.Win.Misc.UltraLabel lblBatchPrefix;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtBatchPrefix;
        private Infragistics.Win.Misc.UltraLabel lblDaysRemoveDeletedBatch;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numDaysRemoveDeletedBatch;
        private Infragistics.Win.Misc.UltraLabel lblDaysRemoveExportedBatch;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numDaysRemoveExportedBatch;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkMoveDeletedImages;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkShowScanProfileOnStartup;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkEnableEncryption;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;
    }
}

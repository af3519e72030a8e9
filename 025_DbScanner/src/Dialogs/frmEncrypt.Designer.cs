namespace DbScanner
{
    partial class frmEncrypt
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
            this.lblPassPhrase = new Infragistics.Win.Misc.UltraLabel();
            this.txtPassPhrase = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblConfirm = new Infragistics.Win.Misc.UltraLabel();
            this.txtConfirm = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblNote = new Infragistics.Win.Misc.UltraLabel();
            this.txtNote = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.chkApplyToAll = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lblError = new Infragistics.Win.Misc.UltraLabel();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.SuspendLayout();
            // 
            // lblPassPhrase
            // 
            this.lblPassPhrase.Location = new System.Drawing.Point(12, 15);
            this.lblPassPhrase.Name = "lblPassPhrase";
            this.lblPassPhrase.Size = new System.Drawing.Size(110, 20);
            this.lblPassPhrase.TabIndex = 0;
            this.lblPassPhrase.Text = "Pass phrase:";
            // 
            // txtPassPhrase
            // 
            this.txtPassPhrase.Location = new System.Drawing.Point(128, 12);
            this.txtPassPhrase.Name = "txtPassPhrase";
            this.txtPassPhrase.PasswordChar = '*';
            this.txtPassPhrase.Size = new System.Drawing.Size(244, 21);
            this.txtPassPhrase.TabIndex = 1;
            // 
            // lblConfirm
            // 
            this.lblConfirm.Location = new System.Drawing.Point(12, 42);
            this.lblConfirm.Name = "lblConfirm";
            this.lblConfirm.Size = new System.Drawing.Size(110, 20);
            this.lblConfirm.TabIndex = 2;
            this.lblConfirm.Text = "Confirm:";
            // 
            // txtConfirm
            // 
            this.txtConfirm.Location = new System.Drawing.Point(128, 39);
            this.txtConfirm.Name = "txtConfirm";
            this.txtConfirm.PasswordChar = '*';
            this.txtConfirm.Size = new System.Drawing.Size(244, 21);
            this.txtConfirm.TabIndex = 3;
            // 
            // lblNote
            // 
            this.lblNote.Location = new System.Drawing.Point(12, 69);
            this.lblNote.Name = "lblNote";
            this.lblNote.Size = new System.Drawing.Size(110, 20);
            this.lblNote.TabIndex = 4;
            this.lblNote.Text = "Note:";
            // 
            // txtNote
            // 
            this.txtNote.Location = new System.Drawing.Point(128, 66);
            this.txtNote.Multiline = true;
            this.txtNote.Name = "txtNote";
            this.txtNote.Size = new System.Drawing.Size(244, 50);
            this.txtNote.TabIndex = 5;
            // 
            // chkApplyToAll
            // 
            this.chkApplyToAll.Location = new System.Drawing.Point(128, 122);
            this.chkApplyToAll.Name = "chkApplyToAll";
            this.chkApplyToAll.Size = new System.Drawing.Size(244, 20);
            this.chkApplyToAll.TabIndex = 6;
            this.chkApplyToAll.Text = "Apply to all remaining batches";
            // 
            // lblError
            // 
            this.lblError.ForeColor = System.Drawing.Color.Red;
            this.lblError.Location = new System.Drawing.Point(12, 146);
            this.lblError.Name = "lblError";
            this.lblError.Size = new System.Drawing.Size(360, 20);
            this.lblError.TabIndex = 7;
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(216, 172);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 8;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(297, 172);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 9;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // frmEncrypt
            // 
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(384, 207);
            this.Controls.Add(this.lblPassPhrase);
            this.Controls.Add(this.txtPassPhrase);
            this.Controls.Add(this.lblConfirm);
            this.Controls.Add(this.txtConfirm);
            this.Controls.Add(this.lblNote);
            this.Controls.Add(this.txtNote);
            this.Controls.Add(this.chkApplyToAll);
            this.Controls.Add(this.lblError);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmEncrypt";
            this.Shown += new System.EventHandler(this.frmEncrypt_Shown);
            this.ResumeLayout(false);
        }

        #endregion

        private Infragistics.Win.Misc.UltraLabel lblPassPhrase;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtPassPhrase;
        private Infragistics.Win.Misc.UltraLabel lblConfirm;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtConfirm;
        private Infragistics.Win.Misc.UltraLabel lblNote;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtNote;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkApplyToAll;
        private Infragistics.Win.Misc.UltraLabel lblError;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;
    }
}

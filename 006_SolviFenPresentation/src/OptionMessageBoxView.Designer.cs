namespace SolviFen.Presentation
{
    partial class OptionMessageBoxView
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
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OptionMessageBoxView));
            this.lbNotes = new Infragistics.Win.Misc.UltraLabel();
            this.rdoProcess = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.chkViewModemStatus = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.rdoProcess)).BeginInit();
            this.SuspendLayout();
            // 
            // lbNotes
            // 
            this.lbNotes.Location = new System.Drawing.Point(12, 12);
            this.lbNotes.Name = "lbNotes";
            this.lbNotes.Size = new System.Drawing.Size(370, 42);
            this.lbNotes.TabIndex = 0;
            this.lbNotes.Text = "Upon editing the configuration file, select the process you wish to invoke.";
            // 
            // rdoProcess
            // 
            this.rdoProcess.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            valueListItem1.CheckState = System.Windows.Forms.CheckState.Checked;
            valueListItem1.DataValue = "0";
            valueListItem1.DisplayText = "Run DbModem. Restart Scheduler";
            valueListItem1.Tag = "ModemAndRestart";
            valueListItem2.DataValue = "1";
            valueListItem2.DisplayText = "Run DbModem";
            valueListItem2.Tag = "Modem";
            valueListItem3.DataValue = "2";
            valueListItem3.DisplayText = "Nothing";
            valueListItem3.Tag = "Nothing";
            this.rdoProcess.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3});
            this.rdoProcess.ItemSpacingVertical = 6;
            this.rdoProcess.Location = new System.Drawing.Point(34, 45);
            this.rdoProcess.Name = "rdoProcess";
            this.rdoProcess.Size = new System.Drawing.Size(319, 66);
            this.rdoProcess.TabIndex = 1;
            this.rdoProcess.ValueChanged += new System.EventHandler(this.rdoProcess_ValueChanged);
            // 
            // chkViewModemStatus
            // 
            this.chkViewModemStatus.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.chkViewModemStatus.Location = new System.Drawing.Point(214, 117);
            this.chkViewModemStatus.Name = "chkViewModemStatus";
            this.chkViewModemStatus.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.chkViewModemStatus.Size = new System.Drawing.Size(139, 20);
            this.chkViewModemStatus.TabIndex = 11;
            this.chkViewModemStatus.Text = "View Modem Status";
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(118, 170);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 12;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(199, 170);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 13;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // OptionMessageBoxView
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(394, 212);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.chkViewModemStatus);
            this.Controls.Add(this.rdoProcess);
            this.Controls.Add(this.lbNotes);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "OptionMessageBoxView";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "DbModem Configure";
            ((System.ComponentModel.ISupportInitialize)(this.rdoProcess)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.Misc.UltraLabel lbNotes;
        private Infragistics.Win.UltraWinEditors.UltraOptionSet rdoProcess;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkViewModemStatus;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;
    }
}

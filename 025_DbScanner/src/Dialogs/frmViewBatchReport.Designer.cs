namespace DbScanner
{
    partial class frmViewBatchReport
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
            this.lblExpected = new Infragistics.Win.Misc.UltraLabel();
            this.lblActual = new Infragistics.Win.Misc.UltraLabel();
            this.gvReport = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.btnClose = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.gvReport)).BeginInit();
            this.SuspendLayout();
            // 
            // lblExpected
            // 
            this.lblExpected.Location = new System.Drawing.Point(12, 12);
            this.lblExpected.Name = "lblExpected";
            this.lblExpected.Size = new System.Drawing.Size(560, 20);
            this.lblExpected.Text = "Expected: {0} batch(es), {1} document(s), {2} page(s)";
            // 
            // lblActual
            // 
            this.lblActual.Location = new System.Drawing.Point(12, 34);
            this.lblActual.Name = "lblActual";
            this.lblActual.Size = new System.Drawing.Size(560, 20);
            this.lblActual.Text = "Actual: {0} batch(es), {1} document(s), {2} page(s)";
            // 
            // gvReport
            // 
            this.gvReport.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gvReport.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.gvReport.Location = new System.Drawing.Point(12, 60);
            this.gvReport.Name = "gvReport";
            this.gvReport.Size = new System.Drawing.Size(560, 260);
            this.gvReport.TabIndex = 0;
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnClose.Location = new System.Drawing.Point(497, 328);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 1;
            this.btnClose.Text = "Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // frmViewBatchReport
            // 
            this.AcceptButton = this.btnClose;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(584, 361);
            this.Controls.Add(this.lblExpected);
            this.Controls.Add(this.lblActual);
            this.Controls.Add(this.gvReport);
            this.Controls.Add(this.btnClose);
            this.MinimizeBox = false;
            this.Name = "frmViewBatchReport";
            this.Load += new System.EventHandler(this.frmViewBatchReport_Load);
            ((System.ComponentModel.ISupportInitialize)(this.gvReport)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private Infragistics.Win.Misc.UltraLabel lblExpected;
        private Infragistics.Win.Misc.UltraLabel lblActual;
        private Infragistics.Win.UltraWinGrid.UltraGrid gvReport;
        private Infragistics.Win.Misc.UltraButton btnClose;
    }
}

namespace DbScanner
{
    partial class frmExportForm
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
            this.gvExportList = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.btnExport = new Infragistics.Win.Misc.UltraButton();
            this.btnClose = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.gvExportList)).BeginInit();
            this.SuspendLayout();
            // 
            // gvExportList
            // 
            this.gvExportList.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gvExportList.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.gvExportList.Location = new System.Drawing.Point(12, 12);
            this.gvExportList.Name = "gvExportList";
            this.gvExportList.Size = new System.Drawing.Size(600, 300);
            this.gvExportList.TabIndex = 0;
            // 
            // btnExport
            // 
            this.btnExport.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnExport.Location = new System.Drawing.Point(456, 320);
            this.btnExport.Name = "btnExport";
            this.btnExport.Size = new System.Drawing.Size(75, 23);
            this.btnExport.TabIndex = 1;
            this.btnExport.Text = "Export";
            this.btnExport.Click += new System.EventHandler(this.btnExport_Click);
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(537, 320);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 2;
            this.btnClose.Text = "Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // frmExportForm
            // 
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(624, 355);
            this.Controls.Add(this.gvExportList);
            this.Controls.Add(this.btnExport);
            this.Controls.Add(this.btnClose);
            this.MinimizeBox = false;
            this.Name = "frmExportForm";
            this.Text = "Export";
            this.Load += new System.EventHandler(this.frmExportForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.gvExportList)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private Infragistics.Win.UltraWinGrid.UltraGrid gvExportList;
        private Infragistics.Win.Misc.UltraButton btnExport;
        private Infragistics.Win.Misc.UltraButton btnClose;
    }
}

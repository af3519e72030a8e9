namespace DbScanner
{
    partial class frmConfigureServerSetUp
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
            this.components = new System.ComponentModel.Container();
            this.grpDbArchive = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblArchiveServer = new Infragistics.Win.Misc.UltraLabel();
            this.txtArchiveServer = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblArchivePort = new Infragistics.Win.Misc.UltraLabel();
            this.txtArchivePort = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.grpDbCapture = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblCaptureServer = new Infragistics.Win.Misc.UltraLabel();
            this.txtCaptureServer = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblCapturePort = new Infragistics.Win.Misc.UltraLabel();
            this.txtCapturePort = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.grpDbArchive.SuspendLayout();
            this.grpDbCapture.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpDbArchive
            // 
            this.grpDbArchive.Controls.Add(this.lblArchiveServer);
            this.grpDbArchive.Controls.Add(this.txtArchiveServer);
            this.grpDbArchive.Controls.Add(this.lblArchivePort);
            this.grpDbArchive.Controls.Add(this.txtArchivePort);
            this.grpDbArchive.Location = new System.Drawing.Point(12, 12);
            this.grpDbArchive.Name = "grpDbArchive";
            this.grpDbArchive.Size = new System.Drawing.Size(330, 80);
            this.grpDbArchive.TabIndex = 0;
            this.grpDbArchive.Text = "DbArchive Server";
            // 
            // lblArchiveServer
            // 
            this.lblArchiveServer.Location = new System.Drawing.Point(10, 23);
            this.lblArchiveServer.Name = "lblArchiveServer";
            this.lblArchiveServer.Size = new System.Drawing.Size(90, 20);
            this.lblArchiveServer.Text = "Server name:";
            // 
            // txtArchiveServer
            // 
            this.txtArchiveServer.Location = new System.Drawing.Point(106, 20);
            this.txtArchiveServer.Name = "txtArchiveServer";
            this.txtArchiveServer.Size = new System.Drawing.Size(200, 21);
            this.txtArchiveServer.TabIndex = 1;
            // 
            // lblArchivePort
            // 
            this.lblArchivePort.Location = new System.Drawing.Point(10, 50);
            this.lblArchivePort.Name = "lblArchivePort";
            this.lblArchivePort.Size = new System.Drawing.Size(90, 20);
            this.lblArchivePort.Text = "Server port:";
            // 
            // txtArchivePort
            // 
            this.txtArchivePort.Location = new System.Drawing.Point(106, 47);
            this.txtArchivePort.Name = "txtArchivePort";
            this.txtArchivePort.Size = new System.Drawing.Size(80, 21);
            this.txtArchivePort.TabIndex = 2;
            // 
            // grpDbCapture
            // 
            this.grpDbCapture.Controls.Add(this.lblCaptureServer);
            this.grpDbCapture.Controls.Add(this.txtCaptureServer);
            this.grpDbCapture.Controls.Add(this.lblCapturePort);
            this.grpDbCapture.Controls.Add(this.txtCapturePort);
            this.grpDbCapture.Location = new System.Drawing.Point(12, 98);
            this.grpDbCapture.Name = "grpDbCapture";
            this.grpDbCapture.Size = new System.Drawing.Size(330, 80);
            this.grpDbCapture.TabIndex = 3;
            this.grpDbCapture.Text = "DbCapture Server";
            // 
            // lblCaptureServer
            // 
            this.lblCaptureServer.Location = new System.Drawing.Point(10, 23);
            this.lblCaptureServer.Name = "lblCaptureServer";
            this.lblCaptureServer.Size = new System.Drawing.Size(90, 20);
            this.lblCaptureServer.Text = "Server name:";
            // 
            // txtCaptureServer
            // 
            this.txtCaptureServer.Location = new System.Drawing.Point(106, 20);
            this.txtCaptureServer.Name = "txtCaptureServer";
            this.txtCaptureServer.Size = new System.Drawing.Size(200, 21);
            this.txtCaptureServer.TabIndex = 4;
            // 
            // lblCapturePort
            // 
            this.lblCapturePort.Location = new System.Drawing.Point(10, 50);
            this.lblCapturePort.Name = "lblCapturePort";
            this.lblCapturePort.Size = new System.Drawing.Size(90, 20);
            this.lblCapturePort.Text = "Server port:";
            // 
            // txtCapturePort
            // 
            this.txtCapturePort.Location = new System.Drawing.Point(106, 47);
            this.txtCapturePort.Name = "txtCapturePort";
            this.txtCapturePort.Size = new System.Drawing.Size(80, 21);
            this.txtCapturePort.TabIndex = 5;
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(186, 188);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 6;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(267, 188);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 7;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // frmConfigureServerSetUp
            // 
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(354, 223);
            this.Controls.Add(this.grpDbArchive);
            this.Controls.Add(this.grpDbCapture);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmConfigureServerSetUp";
            this.Text = "Server Setup";
            this.Shown += new System.EventHandler(this.frmConfigureServerSetUp_Shown);
            this.grpDbArchive.ResumeLayout(false);
            this.grpDbCapture.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private Infragistics.Win.Misc.UltraGroupBox grpDbArchive;
        private Infragistics.Win.Misc.UltraLabel lblArchiveServer;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtArchiveServer;
        private Infragistics.Win.Misc.UltraLabel lblArchivePort;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtArchivePort;
        private Infragistics.Win.Misc.UltraGroupBox grpDbCapture;
        private Infragistics.Win.Misc.UltraLabel lblCaptureServer;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtCaptureServer;
        private Infragistics.Win.Misc.UltraLabel lblCapturePort;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtCapturePort;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;
        private System.Windows.Forms.ErrorProvider errorProvider1;
    }
}

namespace DbLogin.AdminConsole
{
    partial class UpdateApplicationFromSchema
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
            this.lblApplication = new Infragistics.Win.Misc.UltraLabel();
            this.txtApplication = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblEnvironment = new Infragistics.Win.Misc.UltraLabel();
            this.uceEnvironments = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblCurrentVersion = new Infragistics.Win.Misc.UltraLabel();
            this.txtCurrentVersion = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblNewVersion = new Infragistics.Win.Misc.UltraLabel();
            this.uceVersions = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.error = new System.Windows.Forms.ErrorProvider(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.txtApplication)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceEnvironments)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtCurrentVersion)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceVersions)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.error)).BeginInit();
            this.SuspendLayout();
            // 
            // lblApplication
            // 
            this.lblApplication.Location = new System.Drawing.Point(12, 15);
            this.lblApplication.Name = "lblApplication";
            this.lblApplication.Size = new System.Drawing.Size(90, 21);
            this.lblApplication.TabIndex = 0;
            this.lblApplication.Text = "Application";
            // 
            // txtApplication
            // 
            this.txtApplication.Location = new System.Drawing.Point(108, 12);
            this.txtApplication.Name = "txtApplication";
            this.txtApplication.ReadOnly = true;
            this.txtApplication.Size = new System.Drawing.Size(200, 21);
            this.txtApplication.TabIndex = 1;
            // 
            // lblEnvironment
            // 
            this.lblEnvironment.Location = new System.Drawing.Point(12, 44);
            this.lblEnvironment.Name = "lblEnvironment";
            this.lblEnvironment.Size = new System.Drawing.Size(90, 21);
            this.lblEnvironment.TabIndex = 2;
            this.lblEnvironment.Text = "Environment";
            // 
            // uceEnvironments
            // 
            this.uceEnvironments.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceEnvironments.Location = new System.Drawing.Point(108, 41);
            this.uceEnvironments.Name = "uceEnvironments";
            this.uceEnvironments.Size = new System.Drawing.Size(200, 21);
            this.uceEnvironments.TabIndex = 3;
            this.uceEnvironments.SelectionChanged += new System.EventHandler(this.uceEnvironments_SelectionChanged);
            // 
            // lblCurrentVersion
            // 
            this.lblCurrentVersion.Location = new System.Drawing.Point(12, 73);
            this.lblCurrentVersion.Name = "lblCurrentVersion";
            this.lblCurrentVersion.Size = new System.Drawing.Size(90, 21);
            this.lblCurrentVersion.TabIndex = 4;
            this.lblCurrentVersion.Text = "Current version";
            // 
            // txtCurrentVersion
            // 
            this.txtCurrentVersion.Location = new System.Drawing.Point(108, 70);
            this.txtCurrentVersion.Name = "txtCurrentVersion";
            this.txtCurrentVersion.ReadOnly = true;
            this.txtCurrentVersion.Size = new System.Drawing.Size(200, 21);
            this.txtCurrentVersion.TabIndex = 5;
            // 
            // lblNewVersion
            // 
            this.lblNewVersion.Location = new System.Drawing.Point(12, 102);
            this.lblNewVersion.Name = "lblNewVersion";
            this.lblNewVersion.Size = new System.Drawing.Size(90, 21);
            this.lblNewVersion.TabIndex = 6;
            this.lblNewVersion.Text = "New version *";
            // 
            // uceVersions
            // 
            this.uceVersions.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceVersions.Location = new System.Drawing.Point(108, 99);
            this.uceVersions.Name = "uceVersions";
            this.uceVersions.Size = new System.Drawing.Size(200, 21);
            this.uceVersions.TabIndex = 7;
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(152, 135);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 8;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(233, 135);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 9;
            this.btnCancel.Text = "Cancel";
            // 
            // error
            // 
            this.error.ContainerControl = this;
            // 
            // UpdateApplicationFromSchema
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(330, 170);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.uceVersions);
            this.Controls.Add(this.lblNewVersion);
            this.Controls.Add(this.txtCurrentVersion);
            this.Controls.Add(this.lblCurrentVersion);
            this.Controls.Add(this.uceEnvironments);
            this.Controls.Add(this.lblEnvironment);
            this.Controls.Add(this.txtApplication);
            this.Controls.Add(this.lblApplication);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "UpdateApplicationFromSchema";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Update Application";
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.UpdateApplicationFromSchema_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.txtApplication)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceEnvironments)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtCurrentVersion)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceVersions)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.error)).EndInit();
            this.ResumeLayout(false);
        }

        private Infragistics.Win.Misc.UltraLabel lblApplication;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtApplication;
        private Infragistics.Win.Misc.UltraLabel lblEnvironment;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceEnvironments;
        private Infragistics.Win.Misc.UltraLabel lblCurrentVersion;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtCurrentVersion;
        private Infragistics.Win.Misc.UltraLabel lblNewVersion;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceVersions;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;
        private System.Windows.Forms.ErrorProvider error;
    }
}

/*
 * A confirmation dialog shown before fetching the DbMail log file. It displays the log path stored
 * under the current user's registry settings and lets the user accept, cancel or reconfigure. The
 * caller reads Result and DeleteLog after the dialog closes. OK sets Result to true and copies the
 * checkbox into DeleteLog; Cancel clears both. Configure opens the configuration form and re-reads
 * the path when that form reports success.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using ZALBEREN.ProfileUtilities;

namespace DbMailAdmin.Forms
{
	/// <summary>
	/// Summary description for LogFileDownlodForm.
	/// </summary>
	public class LogFileDownloadForm : DbMailAdmin.Forms.BaseForm
	{
		private Infragistics.Win.Misc.UltraLabel lbConfirm;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtFilePath;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbDeleteLog;
		private Infragistics.Win.Misc.UltraButton btnOk;
		private Infragistics.Win.Misc.UltraButton btnCancel;
		private Infragistics.Win.Misc.UltraButton btnConfigure;

 
		 

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if ( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LogFileDownloadForm));
            this.lbConfirm = new Infragistics.Win.Misc.UltraLabel();
            this.txtFilePath = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.cbDeleteLog = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnOk = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.btnConfigure = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.txtFilePath)).BeginInit();
            this.SuspendLayout();
            // 
            // lbConfirm
            // 
            this.lbConfirm.Location = new System.Drawing.Point(13, 13);
            this.lbConfirm.Name = "lbConfirm";
            this.lbConfirm.Size = new System.Drawing.Size(238, 65);
            this.lbConfirm.TabIndex = 0;
            this.lbConfirm.Text = "You have asked to acquire the DbMail log file from the server.  If the path below" +
                " is not correct, or missing, use CONFIGURE.";
            // 
            // txtFilePath
            // 
            this.txtFilePath.Location = new System.Drawing.Point(13, 73);
            this.txtFilePath.Name = "txtFilePath";
            this.txtFilePath.ReadOnly = true;
            this.txtFilePath.Size = new System.Drawing.Size(238, 21);
            this.txtFilePath.TabIndex = 1;
            // 
            // cbDeleteLog
            // 
            this.cbDeleteLog.Location = new System.Drawing.Point(13, 100);
            this.cbDeleteLog.Name = "cbDeleteLog";
            this.cbDeleteLog.Size = new System.Drawing.Size(320, 20);
            this.cbDeleteLog.TabIndex = 3;
            this.cbDeleteLog.Text = "Delete log-file after acquisition";
            // 
            // btnOk
            // 
            this.btnOk.Location = new System.Drawing.Point(258, 13);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.TabIndex = 0;
            this.btnOk.Text = "&Ok";
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(258, 43);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnConfigure
            // 
            this.btnConfigure.Location = new System.Drawing.Point(257, 72);
            this.btnConfigure.Name = "btnConfigure";
            this.btnConfigure.Size = new System.Drawing.Size(75, 23);
            this.btnConfigure.TabIndex = 2;
            this.btnConfigure.Text = "Configure";
            this.btnConfigure.Click += new System.EventHandler(this.btnConfigure_Click);
            // 
            // LogFileDownloadForm
            // 
            this.AcceptButton = this.btnOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(348, 129);
            this.Controls.Add(this.txtFilePath);
            this.Controls.Add(this.btnConfigure);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.cbDeleteLog);
            this.Controls.Add(this.lbConfirm);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "LogFileDownloadForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Confirm Log File Download";
            this.Load += new System.EventHandler(this.LogFileDownloadForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.txtFilePath)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
		#endregion

 
		private System.ComponentModel.IContainer components = null;
		/// <summary>
		/// This registry-backed profile is created in the constructor and read by LoadForm each
		/// time the path is shown.
		/// </summary>
		private Profile profile = null;
		private string section = string.Empty;
		/// <summary>
		/// Both flags stay false unless OK is pressed, so closing the window any other way reports
		/// no download.
		/// </summary>
		private bool result = false;
		private bool deleteLog = false;

		public bool Result
		{
			get
			{
				return result;
			}
		}
		public bool DeleteLog
		{
			get
			{
				return deleteLog;
			}
		}

		public LogFileDownloadForm()
		{
			InitializeComponent();

			ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);

			profile = new ZALBEREN.ProfileUtilities.Registry(Microsoft.Win32.Registry.CurrentUser, @"Software\ElviRa\DbMailAdmin");
		}

		 
		#region Event Handlers

		#region Load Event Handler
		private void LogFileDownloadForm_Load(object sender, System.EventArgs e)
		{
			LoadForm();
		}
		#endregion

		#region Button Click Event Handlers
		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			result = false;
			deleteLog = false;
			this.Close();
		}
		private void btnOk_Click(object sender, System.EventArgs e)
		{
			result = true;
			deleteLog = cbDeleteLog.Checked;
			this.Close();
		}
		private void btnConfigure_Click(object sender, EventArgs e)
		{
			DBMailAdminConfigurationForm dbForm = new DBMailAdminConfigurationForm(false);
			// ShowDialog blocks until the configuration form closes, so its Result is read only
			// after the user is done there.
			dbForm.ShowDialog();
			if (dbForm.Result == true)
			{
				LoadForm();
			}
		}
		#endregion
		#endregion

		#region Private Methodz
		private void LoadForm()
		{
			// The format string has no placeholders, so the two arguments are ignored and section
			// is always \Settings\.
			section = string.Format(@"\Settings\", Application.CompanyName, Application.ProductName);
			string value = profile.GetValue(section, "Log File Name").ToString();
			// The path box is read-only, so the path can only change through Configure followed by
			// this reload.
			txtFilePath.Text = value;
		}
		#endregion


	}
}

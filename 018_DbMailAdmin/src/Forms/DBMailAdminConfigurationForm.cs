using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using System.IO;
using Microsoft.Win32;

using ZALBEREN.Globalization;
using ZALBEREN.ProfileUtilities;

namespace DbMailAdmin.Forms
{
	/// <summary>
	/// Summary description for DBMailAdminConfigurationForm.
	/// </summary>
	public class DBMailAdminConfigurationForm : BaseForm
	{
		#region Component
		private Infragistics.Win.Misc.UltraButton btnEditIniFile;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtDBMailIni;
		private Infragistics.Win.Misc.UltraButton btnLoadFromIni;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtLogFile;
		private Infragistics.Win.Misc.UltraGroupBox gbxDbmailIniFile;
		private Infragistics.Win.Misc.UltraGroupBox gbxDbmailLogFile;
		private Infragistics.Win.Misc.UltraButton btnOk;
		private Infragistics.Win.Misc.UltraButton btnCancel;
		private Infragistics.Win.Misc.UltraGroupBox gbxDbmailLocation;
		private Infragistics.Win.UltraWinEditors.UltraOptionSet rdbUnixServer;
		private Infragistics.Win.UltraWinEditors.UltraOptionSet rdbWin;
		private Infragistics.Win.UltraWinEditors.UltraOptionSet rdbOption;
		private Infragistics.Win.Misc.UltraLabel lbPassword;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtServer;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtUnixServer;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtUsername;
		private Infragistics.Win.Misc.UltraLabel lbUsername;
		private Infragistics.Win.Misc.UltraLabel lbServer;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtPassword;
		private Infragistics.Win.Misc.UltraLabel lbUnixServer;
		private System.Windows.Forms.Panel panel1;
		#endregion

		private System.ComponentModel.IContainer components=null;

		private ZALBEREN.ProfileUtilities.Profile profile = null;
		private string section = string.Empty;
		private bool firstRun = false;
		private string pathDbMailINI = string.Empty;
		private bool result = false;

		public DBMailAdminConfigurationForm(bool _firstRun)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			UIFactory.Instance.AddForm(this);
			this.firstRun = _firstRun;
			profile = new ZALBEREN.ProfileUtilities.Registry(Microsoft.Win32.Registry.CurrentUser, @"Software\ElviRa\DbMailAdmin");
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Web Designer generated code

		private void InitializeComponent()
		{
			Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof (DBMailAdminConfigurationForm));
			this.btnEditIniFile = new Infragistics.Win.Misc.UltraButton();
			this.txtDBMailIni = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.btnLoadFromIni = new Infragistics.Win.Misc.UltraButton();
			this.txtLogFile = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.gbxDbmailIniFile = new Infragistics.Win.Misc.UltraGroupBox();
			this.gbxDbmailLogFile = new Infragistics.Win.Misc.UltraGroupBox();
			this.btnOk = new Infragistics.Win.Misc.UltraButton();
			this.btnCancel = new Infragistics.Win.Misc.UltraButton();
			this.gbxDbmailLocation = new Infragistics.Win.Misc.UltraGroupBox();
			this.rdbUnixServer = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this.rdbWin = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this.rdbOption = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this.lbPassword = new Infragistics.Win.Misc.UltraLabel();
			this.txtServer = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.txtUnixServer = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.txtUsername = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.lbUsername = new Infragistics.Win.Misc.UltraLabel();
			this.lbServer = new Infragistics.Win.Misc.UltraLabel();
			this.txtPassword = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.lbUnixServer = new Infragistics.Win.Misc.UltraLabel();
			this.panel1 = new System.Windows.Forms.Panel();
			((System.ComponentModel.ISupportInitialize) (this.txtDBMailIni)).BeginInit();
			((System.ComponentModel.ISupportInitialize) (this.txtLogFile)).BeginInit();
			((System.ComponentModel.ISupportInitialize) (this.gbxDbmailIniFile)).BeginInit();
			this.gbxDbmailIniFile.SuspendLayout();
			((System.ComponentModel.ISupportInitialize) (this.gbxDbmailLogFile)).BeginInit();
			this.gbxDbmailLogFile.SuspendLayout();
			((System.ComponentModel.ISupportInitialize) (this.gbxDbmailLocation)).BeginInit();
			this.gbxDbmailLocation.SuspendLayout();
			((System.ComponentModel.ISupportInitialize) (this.rdbUnixServer)).BeginInit();
			((System.ComponentModel.ISupportInitialize) (this.rdbWin)).BeginInit();
			((System.ComponentModel.ISupportInitialize) (this.rdbOption)).BeginInit();
			((System.ComponentModel.ISupportInitialize) (this.txtServer)).BeginInit();
			((System.ComponentModel.ISupportInitialize) (this.txtUnixServer)).BeginInit();
			((System.ComponentModel.ISupportInitialize) (this.txtUsername)).BeginInit();
			((System.ComponentModel.ISupportInitialize) (this.txtPassword)).BeginInit();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnEditIniFile
			// 
			this.btnEditIniFile.Location = new System.Drawing.Point(384, 17);
			this.btnEditIniFile.Name = "btnEditIniFile";
			this.btnEditIniFile.Size = new System.Drawing.Size(160, 23);
			this.btnEditIniFile.TabIndex = 1;
			this.btnEditIniFile.Text = "&Edit INI File";
			this.btnEditIniFile.Click += new System.EventHandler(this.btnEditIniFile_Click);
			// 
			// txtDBMailIni
			// 
			this.txtDBMailIni.Location = new System.Drawing.Point(23, 18);
			this.txtDBMailIni.Name = "txtDBMailIni";
			this.txtDBMailIni.Size = new System.Drawing.Size(355, 21);
			this.txtDBMailIni.TabIndex = 0;
			// 
			// btnLoadFromIni
			// 
			this.btnLoadFromIni.Location = new System.Drawing.Point(384, 15);
			this.btnLoadFromIni.Name = "btnLoadFromIni";
			this.btnLoadFromIni.Size = new System.Drawing.Size(160, 23);
			this.btnLoadFromIni.TabIndex = 1;
			this.btnLoadFromIni.Text = "&Load from INI";
			this.btnLoadFromIni.Click += new System.EventHandler(this.btnLoadFromIni_Click);
			// 
			// txtLogFile
			// 
			this.txtLogFile.Location = new System.Drawing.Point(23, 16);
			this.txtLogFile.Name = "txtLogFile";
			this.txtLogFile.Size = new System.Drawing.Size(355, 21);
			this.txtLogFile.TabIndex = 0;
			// 
			// gbxDbmailIniFile
			// 
			this.gbxDbmailIniFile.Controls.Add(this.btnEditIniFile);
			this.gbxDbmailIniFile.Controls.Add(this.txtDBMailIni);
			this.gbxDbmailIniFile.Location = new System.Drawing.Point(0, 209);
			this.gbxDbmailIniFile.Name = "gbxDbmailIniFile";
			this.gbxDbmailIniFile.Size = new System.Drawing.Size(553, 49);
			this.gbxDbmailIniFile.TabIndex = 1;
			this.gbxDbmailIniFile.Text = "DbMail INI File Location";
			// 
			// gbxDbmailLogFile
			// 
			this.gbxDbmailLogFile.Controls.Add(this.btnLoadFromIni);
			this.gbxDbmailLogFile.Controls.Add(this.txtLogFile);
			this.gbxDbmailLogFile.Location = new System.Drawing.Point(0, 264);
			this.gbxDbmailLogFile.Name = "gbxDbmailLogFile";
			this.gbxDbmailLogFile.Size = new System.Drawing.Size(553, 45);
			this.gbxDbmailLogFile.TabIndex = 2;
			this.gbxDbmailLogFile.Text = "DbMail Log File Location";
			// 
			// btnOk
			// 
			this.btnOk.Location = new System.Drawing.Point(384, 12);
			this.btnOk.Name = "btnOk";
			this.btnOk.Size = new System.Drawing.Size(160, 23);
			this.btnOk.TabIndex = 1;
			this.btnOk.Text = "&OK";
			this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.Location = new System.Drawing.Point(384, 41);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(160, 23);
			this.btnCancel.TabIndex = 2;
			this.btnCancel.Text = "Ca&ncel";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// gbxDbmailLocation
			// 
			this.gbxDbmailLocation.Controls.Add(this.rdbUnixServer);
			this.gbxDbmailLocation.Controls.Add(this.rdbWin);
			this.gbxDbmailLocation.Controls.Add(this.rdbOption);
			this.gbxDbmailLocation.Controls.Add(this.lbPassword);
			this.gbxDbmailLocation.Controls.Add(this.txtServer);
			this.gbxDbmailLocation.Controls.Add(this.txtUnixServer);
			this.gbxDbmailLocation.Controls.Add(this.txtUsername);
			this.gbxDbmailLocation.Controls.Add(this.lbUsername);
			this.gbxDbmailLocation.Controls.Add(this.lbServer);
			this.gbxDbmailLocation.Controls.Add(this.txtPassword);
			this.gbxDbmailLocation.Controls.Add(this.lbUnixServer);
			this.gbxDbmailLocation.Location = new System.Drawing.Point(0, 3);
			this.gbxDbmailLocation.Name = "gbxDbmailLocation";
			this.gbxDbmailLocation.Size = new System.Drawing.Size(378, 202);
			this.gbxDbmailLocation.TabIndex = 0;
			this.gbxDbmailLocation.Text = "DbMail Location";
			// 
			// rdbUnixServer
			// 
			this.rdbUnixServer.BorderStyle = Infragistics.Win.UIElementBorderStyle.OutsetSoft;
			valueListItem1.DataValue = "Unix Server";
			valueListItem1.DisplayText = "Unix Server";
			this.rdbUnixServer.Items.AddRange(new Infragistics.Win.ValueListItem[] {
																																							 valueListItem1});
			this.rdbUnixServer.Location = new System.Drawing.Point(23, 89);
			this.rdbUnixServer.Name = "rdbUnixServer";
			this.rdbUnixServer.Size = new System.Drawing.Size(169, 19);
			this.rdbUnixServer.TabIndex = 4;
			this.rdbUnixServer.Click += new System.EventHandler(this.rdbUnixServer_Click);
			this.rdbUnixServer.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.rdbUnixServer_KeyPress);
			// 
			// rdbWin
			// 
			this.rdbWin.BorderStyle = Infragistics.Win.UIElementBorderStyle.OutsetSoft;
			valueListItem2.DataValue = "Windows 95/NT";
			valueListItem2.DisplayText = "Windows 95/NT";
			this.rdbWin.Items.AddRange(new Infragistics.Win.ValueListItem[] {
																																			valueListItem2});
			this.rdbWin.Location = new System.Drawing.Point(23, 43);
			this.rdbWin.Name = "rdbWin";
			this.rdbWin.Size = new System.Drawing.Size(169, 19);
			this.rdbWin.TabIndex = 2;
			this.rdbWin.Click += new System.EventHandler(this.rdbWin_Click);
			this.rdbWin.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.rdbWin_KeyPress);
			// 
			// rdbOption
			// 
			this.rdbOption.BorderStyle = Infragistics.Win.UIElementBorderStyle.OutsetSoft;
			valueListItem3.DataValue = "Local";
			valueListItem3.DisplayText = "Local";
			this.rdbOption.Items.AddRange(new Infragistics.Win.ValueListItem[] {
																																					 valueListItem3});
			this.rdbOption.Location = new System.Drawing.Point(23, 19);
			this.rdbOption.Name = "rdbOption";
			this.rdbOption.Size = new System.Drawing.Size(106, 17);
			this.rdbOption.TabIndex = 1;
			this.rdbOption.Click += new System.EventHandler(this.rdbOption_Click);
			this.rdbOption.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.rdbOption_KeyPress);
			// 
			// lbPassword
			// 
			this.lbPassword.Location = new System.Drawing.Point(34, 168);
			this.lbPassword.Name = "lbPassword";
			this.lbPassword.Size = new System.Drawing.Size(158, 17);
			this.lbPassword.TabIndex = 6;
			this.lbPassword.Text = "Password";
			// 
			// txtServer
			// 
			this.txtServer.Location = new System.Drawing.Point(198, 60);
			this.txtServer.Name = "txtServer";
			this.txtServer.Size = new System.Drawing.Size(164, 21);
			this.txtServer.TabIndex = 3;
			// 
			// txtUnixServer
			// 
			this.txtUnixServer.Location = new System.Drawing.Point(198, 110);
			this.txtUnixServer.Name = "txtUnixServer";
			this.txtUnixServer.Size = new System.Drawing.Size(164, 21);
			this.txtUnixServer.TabIndex = 5;
			// 
			// txtUsername
			// 
			this.txtUsername.Location = new System.Drawing.Point(198, 137);
			this.txtUsername.Name = "txtUsername";
			this.txtUsername.Size = new System.Drawing.Size(164, 21);
			this.txtUsername.TabIndex = 6;
			// 
			// lbUsername
			// 
			this.lbUsername.Location = new System.Drawing.Point(34, 141);
			this.lbUsername.Name = "lbUsername";
			this.lbUsername.Size = new System.Drawing.Size(158, 17);
			this.lbUsername.TabIndex = 6;
			this.lbUsername.Text = "Username";
			// 
			// lbServer
			// 
			this.lbServer.Location = new System.Drawing.Point(34, 64);
			this.lbServer.Name = "lbServer";
			this.lbServer.Size = new System.Drawing.Size(158, 19);
			this.lbServer.TabIndex = 2;
			this.lbServer.Text = "Server Name";
			// 
			// txtPassword
			// 
			this.txtPassword.Location = new System.Drawing.Point(198, 164);
			this.txtPassword.Name = "txtPassword";
			this.txtPassword.PasswordChar = '*';
			this.txtPassword.Size = new System.Drawing.Size(164, 21);
			this.txtPassword.TabIndex = 7;
			// 
			// lbUnixServer
			// 
			this.lbUnixServer.Location = new System.Drawing.Point(34, 114);
			this.lbUnixServer.Name = "lbUnixServer";
			this.lbUnixServer.Size = new System.Drawing.Size(158, 17);
			this.lbUnixServer.TabIndex = 6;
			this.lbUnixServer.Text = "Server Name";
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.gbxDbmailLocation);
			this.panel1.Controls.Add(this.btnCancel);
			this.panel1.Controls.Add(this.btnOk);
			this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
			this.panel1.Location = new System.Drawing.Point(0, 0);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(556, 248);
			this.panel1.TabIndex = 0;
			// 
			// DBMailAdminConfigurationForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(556, 311);
			this.Controls.Add(this.gbxDbmailLogFile);
			this.Controls.Add(this.gbxDbmailIniFile);
			this.Controls.Add(this.panel1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Icon = ((System.Drawing.Icon) (resources.GetObject("$this.Icon")));
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "DBMailAdminConfigurationForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "DbMailAdmin Configuration";
			this.Load += new System.EventHandler(this.DBMailAdminConfigurationForm_Load);
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.DBMailAdminConfigurationForm_KeyUp);
			((System.ComponentModel.ISupportInitialize) (this.txtDBMailIni)).EndInit();
			((System.ComponentModel.ISupportInitialize) (this.txtLogFile)).EndInit();
			((System.ComponentModel.ISupportInitialize) (this.gbxDbmailIniFile)).EndInit();
			this.gbxDbmailIniFile.ResumeLayout(false);
			this.gbxDbmailIniFile.PerformLayout();
			((System.ComponentModel.ISupportInitialize) (this.gbxDbmailLogFile)).EndInit();
			this.gbxDbmailLogFile.ResumeLayout(false);
			this.gbxDbmailLogFile.PerformLayout();
			((System.ComponentModel.ISupportInitialize) (this.gbxDbmailLocation)).EndInit();
			this.gbxDbmailLocation.ResumeLayout(false);
			this.gbxDbmailLocation.PerformLayout();
			((System.ComponentModel.ISupportInitialize) (this.rdbUnixServer)).EndInit();
			((System.ComponentModel.ISupportInitialize) (this.rdbWin)).EndInit();
			((System.ComponentModel.ISupportInitialize) (this.rdbOption)).EndInit();
			((System.ComponentModel.ISupportInitialize) (this.txtServer)).EndInit();
			((System.ComponentModel.ISupportInitialize) (this.txtUnixServer)).EndInit();
			((System.ComponentModel.ISupportInitialize) (this.txtUsername)).EndInit();
			((System.ComponentModel.ISupportInitialize) (this.txtPassword)).EndInit();
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}		
		#endregion


		/// <summary>
		/// To get result why user want cancel or ok.
		/// </summary>
		public bool Result {
			get {return result;}
		}


		/// <summary>
		/// User clicked on OK button.
		/// So, we will save profile and close this form.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnOk_Click(object sender, System.EventArgs e)
		{		
			// Save profile for this configuration.
			profile.SetValue(section, "INI File Name", txtDBMailIni.Text.Trim());
			profile.SetValue(section, "Log File Name", txtLogFile.Text.Trim());
			if (rdbOption.CheckedItem != null)	
			{
				profile.SetValue(section, "DbMail Location", 0);
				profile.SetValue(section, "Win32 Server", string.Empty);
				profile.SetValue(section, "Unix Password", string.Empty);
				profile.SetValue(section, "Unix Server", string.Empty);
				profile.SetValue(section, "Unix Username", string.Empty);
			}
			else if (rdbWin.CheckedItem != null)
			{
				profile.SetValue(section, "DbMail Location", 1);
				profile.SetValue(section, "Win32 Server", txtServer.Text.Trim());
				profile.SetValue(section, "Unix Password", string.Empty);
				profile.SetValue(section, "Unix Server", string.Empty);
				profile.SetValue(section, "Unix Username", string.Empty);
			}
			else if (rdbUnixServer.CheckedItem != null)
			{
				profile.SetValue(section, "DbMail Location", 2);
				profile.SetValue(section, "Unix Password", txtPassword.Text.Trim());
				profile.SetValue(section, "Unix Server", txtUnixServer.Text.Trim());
				profile.SetValue(section, "Unix Username", txtUsername.Text.Trim());
				profile.SetValue(section, "Win32 Server", string.Empty);
			}
			result = true;
			this.Close();
		}// btnOk_Click

		
		/// <summary>
		/// User clicked on cancel button.
		/// If this is first run (first time run this application) or INI file hasn't been defined yet
		/// then this application show message and you will have to preconfiguration this application. 
		/// If you all ready preconfiguration, we will close this form and use configuration from profile
		/// earlier this configuration. But if you don't have any configuration in profile. We will show
		///  message more in this case first time run this application.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			result = false;
			if (this.pathDbMailINI == string.Empty || firstRun)
			{
				MessageBox.Show(MessageFactory.GetString("WarningCloseFirstRun"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				this.Close();
				Application.Exit();
			}
			else
			{
				this.Close();
			}
		}// btnCancel_Click()


		/// <summary>
		/// When this form was constructed,
		/// We will set default values for location of DbMail searching from earlier configuration (first time 
		/// when you preconfiguration this application) by use method ShowLocal(), ShowWindow(), ShowUnix().
		/// After this, we will load save values from profile and set it to form for user can see and edit it.
		/// And we will know what profile of user is. 
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void DBMailAdminConfigurationForm_Load(object sender, System.EventArgs e)
		{
			section = string.Format(@"\Settings\", Application.CompanyName, Application.ProductName);
			string pathName = string.Empty;
			if (profile.GetValue(section, "INI File Name") != null)
				pathName = profile.GetValue(section, "INI File Name").ToString();
			if (string.IsNullOrEmpty(pathName))
			{
				rdbOption.CheckedIndex = 0;
				txtDBMailIni.Text = @"C:\Windows\dbmail.ini";
				ShowLocal();

			}	
			else
			{
				try
				{
					int location = int.Parse(profile.GetValue(section, "DbMail Location").ToString());
					string logFile = profile.GetValue(section, "Log File Name").ToString();
					
					if (location == 0)
					{
						pathDbMailINI = pathName;
						rdbOption.CheckedIndex = 0;
						txtDBMailIni.Text = pathName;
						txtLogFile.Text = logFile;
						ShowLocal();
					}
					else if (location == 1)
					{
						string winServer = profile.GetValue(section, "Win32 Server").ToString();
						if (pathName.Contains(@"\\" + winServer))
							pathDbMailINI = pathName;
						else
							pathDbMailINI = string.Format(@"\\{0}{1}", winServer, pathName);

						rdbWin.CheckedIndex = 0;
						txtServer.Text = winServer;
						txtDBMailIni.Text = pathName;
						txtLogFile.Text = logFile;
						ShowWin();
					}
					else if (location == 2)
					{
						string pass = profile.GetValue(section, "Unix Password").ToString();
						string unix = profile.GetValue(section, "Unix Server").ToString();
						string user = profile.GetValue(section, "Unix Username").ToString();

						pathDbMailINI = pathName;
						rdbUnixServer.CheckedIndex = 0;
						txtUnixServer.Text = unix;
						txtUsername.Text = user;
						txtPassword.Text = pass;
						txtDBMailIni.Text = pathName;
						txtLogFile.Text = logFile;
						ShowUnix();
					}
				}
				catch
				{
					rdbOption.CheckedIndex = 0;
					ShowLocal();
				}
			}
		}// DBMailAdminConfigurationForm_Load


		#region Radio buttons on Preconfiguration
		/// <summary>
		/// Default setting for configuration for Windows 9x/NT
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void rdbWin_Click(object sender, System.EventArgs e)
		{
			if (string.IsNullOrEmpty(txtDBMailIni.Text.Trim()))
				txtDBMailIni.Text = @"\WINNT\dbmail.ini";

			ChangeStateWin();
		}// rdbWin_Click()


		/// <summary>
		/// Default setting for configuration for Local.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>	
		private void rdbOption_Click(object sender, System.EventArgs e)
		{
			if (string.IsNullOrEmpty(txtDBMailIni.Text.Trim()))
				txtDBMailIni.Text = @"C:\Windows\dbmail.ini";

			ChangeStateLocal();
		}// rdbOption_Click()


		/// <summary>
		/// Default setting for configuration for Unix Server.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>		
		private void rdbUnixServer_Click(object sender, System.EventArgs e)
		{
			if (string.IsNullOrEmpty(txtDBMailIni.Text.Trim()))
				txtDBMailIni.Text = @"/usr/dbmail/dbmail.ini";

			ChangeStateUnix();
		}// rdbUnixServer_Click()


		/// <summary>
		/// Default setting for configuration for Local.
		/// m_intDbMailIn = 0
		///	Reserve:
		/// -------------
		///	0	Local
		///	1	WINDOW_DRIVE
		/// 2	UNIX_DRIVE
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void rdbOption_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			if (e.KeyChar == '\r')
			{
				if (string.IsNullOrEmpty(txtDBMailIni.Text.Trim()))
					txtDBMailIni.Text = @"C:\Windows\dbmail.ini";
				
				ChangeStateLocal();
			}
			else if (e.KeyChar == ' ')
			{
				if (string.IsNullOrEmpty(txtDBMailIni.Text.Trim()))
					txtDBMailIni.Text = @"C:\Windows\dbmail.ini";
				
				rdbWin.CheckedItem = null;
				rdbUnixServer.CheckedItem = null;
				ShowLocal();
			}
		}// rdbOption_KeyPress()


		/// <summary>
		/// Default setting for configuration for Windows 9x/NT.
		/// m_intDbMailIn = 1
		///	Reserve:
		/// -------------
		///	0	Local
		///	1	WINDOW_DRIVE
		/// 2	UNIX_DRIVE
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>	
		private void rdbWin_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			if (e.KeyChar == '\r')
			{
				if (string.IsNullOrEmpty(txtDBMailIni.Text.Trim()))
					txtDBMailIni.Text = @"\WINNT\dbmail.ini";

				ChangeStateWin();
			}
			else if (e.KeyChar == ' ')
			{
				if (string.IsNullOrEmpty(txtDBMailIni.Text.Trim()))
					txtDBMailIni.Text = @"\WINNT\dbmail.ini";

				rdbOption.CheckedItem = null;
				rdbUnixServer.CheckedItem = null;
				ShowWin();
			}
		}// rdbWin_KeyPress()


		/// <summary>
		/// Default setting for configuration for Unix Server.
		/// m_intDbMailIn = 2
		///	Reserve:
		/// -------------
		///	0	Local
		///	1	WINDOW_DRIVE
		/// 2	UNIX_DRIVE
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>	
		private void rdbUnixServer_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			if (e.KeyChar == '\r')
			{
				if (string.IsNullOrEmpty(txtDBMailIni.Text.Trim()))
					txtDBMailIni.Text = @"/usr/dbmail/dbmail.ini";

				ChangeStateUnix();
			}
			else if (e.KeyChar == ' ')
			{
				if (string.IsNullOrEmpty(txtDBMailIni.Text.Trim()))
					txtDBMailIni.Text = @"/usr/dbmail/dbmail.ini";

				rdbOption.CheckedItem = null;
				rdbWin.CheckedItem = null;
				ShowUnix();
			}
		}// rdbUnixServer_KeyPress()
		#endregion Radio buttons


		/// <summary>
		/// When click on button for edit INI file. We check what radio button user was selected.
		/// Local, Windows 9x/NT and Unix Server. and check INI file what user want to edit.
		/// If INI file isn't available we show warning and show dialog for edit INI file in server.
		/// After user want edit INI file.
		/// For local we show dialog DBMailPropertiesForm what accept one parameter 
		/// (string iniFile). 
		/// For Windows Server show dialog DBMailPropertiesForm what accept 
		/// two parameter (string iniFile, string windowsServer).
		/// For Unix Server show dialog DBMailPropertiesForm with the INI file, the server,
		/// the username and the password. In this case we save the file downloaded from the server
		/// to the temp folder before showing the dialog.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnEditIniFile_Click(object sender, System.EventArgs e)
		{
			if (rdbOption.CheckedIndex == 0)
			{
				if (string.IsNullOrEmpty(txtDBMailIni.Text.Trim()))
				{
					MessageBox.Show(MessageFactory.GetString("WarningLocationINIFile"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);					
				}
				else
				{
					if (System.IO.File.Exists(txtDBMailIni.Text.Trim()))
					{
						//Show dialog for edit INI file in local
						DBMailPropertiesForm form = new DBMailPropertiesForm(txtDBMailIni.Text.Trim(), firstRun);
						form.ShowDialog(this);
					}
					else
					{
						if (MessageBox.Show(MessageFactory.GetString("WarningAccessINIFile"), "DbMailAdmin", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) == DialogResult.OK)
						{
							//Show dialog for edit INI file in local
							DBMailPropertiesForm form = new DBMailPropertiesForm(txtDBMailIni.Text.Trim(), firstRun);
							form.ShowDialog(this);
						}
					}
				}
			}
			else if (rdbWin.CheckedIndex == 0)
			{
				if (string.IsNullOrEmpty(txtServer.Text.Trim()))
					MessageBox.Show(MessageFactory.GetString("WarningWinServer"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				else
				{
					if (string.IsNullOrEmpty(txtDBMailIni.Text.Trim()))
					{
						MessageBox.Show(MessageFactory.GetString("WarningLocationINIFile"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					}
					else
					{
						//+++ For check and can be add \\win server to path
						string pathName = txtDBMailIni.Text.Trim();
						string fullpathName = string.Empty;
						if (pathName.Contains(@"\\" + txtServer.Text.Trim()))
							fullpathName = pathName;
						else
							fullpathName = string.Format(@"\\{0}{1}", txtServer.Text.Trim(), pathName);
						
						if (System.IO.File.Exists(fullpathName))
						{
							//Show dialog for edit INI file in local
							DBMailPropertiesForm form = new DBMailPropertiesForm(pathName, txtServer.Text.Trim(), firstRun);
							form.ShowDialog(this);
						}
						else
						{
							if (MessageBox.Show(MessageFactory.GetString("WarningAccessINIFile"), "DbMailAdmin", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) == DialogResult.OK)
							{
								//Show dialog for edit INI file in local
								DBMailPropertiesForm form = new DBMailPropertiesForm(pathName, txtServer.Text.Trim(), firstRun);
								form.ShowDialog(this);
							}
						}
					}
				}
			}
			else if (rdbUnixServer.CheckedIndex == 0)
			{
				if (string.IsNullOrEmpty(txtUnixServer.Text.Trim()) || string.IsNullOrEmpty(txtUsername.Text.Trim())
					|| string.IsNullOrEmpty(txtPassword.Text.Trim()))
					MessageBox.Show(MessageFactory.GetString("WarningUnixServer"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				else
				{
					if (string.IsNullOrEmpty(txtDBMailIni.Text.Trim()))
					{
						MessageBox.Show(MessageFactory.GetString("WarningLocationINIFile"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					}
					else
					{
						int error = -1;
						byte[] data = null;
						data = Common.DownloadFile(txtUnixServer.Text.Trim(), txtDBMailIni.Text.Trim(), txtUsername.Text.Trim(),txtPassword.Text.Trim(), ref error);
						if (error == -1 && data != null && data.Length > 0)
						{
							//+++ For save file to local drive before open it
							System.IO.FileStream fs = new System.IO.FileStream(string.Format(@"{0}\dbmail.ini", System.IO.Path.GetTempPath()), System.IO.FileMode.Create);
							fs.Write(data, 0, data.Length);
							fs.Close();

							//Show dialog for edit INI file in local
							DBMailPropertiesForm form = new DBMailPropertiesForm(txtDBMailIni.Text.Trim(),txtUnixServer.Text.Trim(), txtUsername.Text.Trim(),
								txtPassword.Text.Trim(), false, true);
							form.ShowDialog(this);
						}
						else
						{
							if (error == 0)
								MessageBox.Show(MessageFactory.GetString("ErrorAccessServer"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
							else if (error == 1)
								MessageBox.Show(MessageFactory.GetString("ErrorUnixPassword"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
							else if (error == 2)
							{
								if (MessageBox.Show(MessageFactory.GetString("WarningAccessINIFile"), "DbMailAdmin", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) == DialogResult.OK)
								{
									//Show dialog for edit INI file in local
									DBMailPropertiesForm form = new DBMailPropertiesForm(txtDBMailIni.Text.Trim(),txtUnixServer.Text.Trim(), txtUsername.Text.Trim(),
										txtPassword.Text.Trim(), false, false);
									form.ShowDialog(this);
								}
							}
						}
					}
				}
			}
		}// btnEditIniFile_Click


		/// <summary>
		/// User want to load SendLog from INI file.
		/// And we just need to load just one variable.
		/// So, we can use just two method are GetDbMailIni(StreamReader sr)
		/// or GetDbMailIni (string inputText). But we use GetDbMailIni(StreamReader sr)
		/// if INI file is exist and found. But for Unix Server we save file to local drive
		/// from the server and use normal INI file as local load file.
		/// And you must have all ready preconfiguration and INI file was exist.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnLoadFromIni_Click(object sender, System.EventArgs e)
		{
			try
			{
				if (rdbOption.CheckedIndex == 0)
					pathDbMailINI = txtDBMailIni.Text.Trim();
				else if (rdbWin.CheckedIndex == 0)
				{
					string pathName = txtDBMailIni.Text.Trim();
					if (pathName.Contains(@"\\" + txtServer.Text.Trim()))
						pathDbMailINI = pathName;
					else
						pathDbMailINI = string.Format(@"\\{0}{1}", txtServer.Text.Trim(), pathName);
				}
				else if (rdbUnixServer.CheckedIndex == 0)
				{					
					pathDbMailINI = txtDBMailIni.Text.Trim();
				}
				if (pathDbMailINI == string.Empty)
				{
					MessageBox.Show(MessageFactory.GetString("WarningLocationINIFile"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
				else
				{
					if (rdbOption.CheckedIndex == 0 || rdbWin.CheckedIndex == 0)
					{
						if (System.IO.File.Exists(pathDbMailINI))
						{
							StreamReader sr = null;
							DbMailIniManager manager = new DbMailIniManager();
							sr = new StreamReader(pathDbMailINI);
							manager.GetDbMailIni(sr);
							txtLogFile.Text = manager.ReportingInfo.LogFile;
							sr.Close();
						}
						else
						{	
							MessageBox.Show(MessageFactory.GetString("WarningAccessINIFile"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);			
						}
					}
					else if (rdbUnixServer.CheckedIndex == 0)
					{
						if (string.IsNullOrEmpty(txtUnixServer.Text.Trim()) || string.IsNullOrEmpty(txtUsername.Text.Trim())
							|| string.IsNullOrEmpty(txtPassword.Text.Trim()))
							MessageBox.Show(MessageFactory.GetString("WarningUnixServer"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
						else
						{
							int error = -1;
							byte[] data = null;
							data = Common.DownloadFile(txtUnixServer.Text.Trim(), txtDBMailIni.Text.Trim(), txtUsername.Text.Trim(), txtPassword.Text.Trim(), ref error);
							if (error == -1 && data != null && data.Length > 0)
							{
								//+++ For save file to local drive before open it
								System.IO.FileStream fs = new System.IO.FileStream(string.Format(@"{0}\dbmail.ini", System.IO.Path.GetTempPath()), System.IO.FileMode.Create);
								fs.Write(data, 0, data.Length);
								fs.Close();

								StreamReader sr = null;
								DbMailIniManager manager = new DbMailIniManager();
								sr = new StreamReader(string.Format(@"{0}\dbmail.ini", System.IO.Path.GetTempPath()));
								manager.GetDbMailIni(sr);
								txtLogFile.Text = manager.ReportingInfo.LogFile;
								sr.Close();
							
								//+++ Delete INI file in temp local drive immediatly
								System.IO.FileInfo fileInfo = new System.IO.FileInfo(string.Format(@"{0}\dbmail.ini", System.IO.Path.GetTempPath()));
								fileInfo.Attributes = System.IO.FileAttributes.Normal;
								System.IO.File.Delete(string.Format(@"{0}\dbmail.ini", System.IO.Path.GetTempPath()));
								sr.Close();

							}
							else
							{
								if (error == 0)
									MessageBox.Show(MessageFactory.GetString("ErrorAccessServer"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
								else if (error == 1)
									MessageBox.Show(MessageFactory.GetString("ErrorUnixPassword"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
								else if (error == 2)
								{
									MessageBox.Show(MessageFactory.GetString("WarningAccessINIFile"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
								}
							}
						}
					}
				}
			}
			catch (System.Exception)
			{
			}
		}// btnLoadFromIni_Click


		#region ChangeStates and Shows
		/// <summary>
		/// Control states for Radio Local. m_intDbMailIn = 0.
		///	Reserve:
		/// -------------
		///	0	Local
		///	1	WINDOW_DRIVE
		/// 2	UNIX_DRIVE
		/// </summary>
		private void ChangeStateLocal()
		{	
			if (rdbOption.CheckedItem == null)
			{
				rdbOption.CheckedIndex = 0;
				rdbWin.CheckedItem = null;
				rdbUnixServer.CheckedItem = null;
				ShowLocal();
			}
		}// ChangeStateLocal()


		/// <summary>
		/// Control states for Radio Windows 9x/NT. m_intDbMailIn = 1.
		///	Reserve:
		/// -------------
		///	0	Local
		///	1	WINDOW_DRIVE
		/// 2	UNIX_DRIVE
		/// </summary>
		private void ChangeStateWin()
		{
			if (rdbWin.CheckedItem == null)
			{
				rdbWin.CheckedIndex = 0;
				rdbOption.CheckedItem = null;
				rdbUnixServer.CheckedItem = null;
				ShowWin();
			}
		}// ChangeStateWin()


		/// <summary>
		/// Control states for Radio Unix Server. m_intDbMailIn = 2.
		///	Reserve:
		/// -------------
		///	0	Local
		///	1	WINDOW_DRIVE
		/// 2	UNIX_DRIVE
		/// </summary>
		private void ChangeStateUnix()
		{
			if (rdbUnixServer.CheckedItem == null)
			{
				rdbUnixServer.CheckedIndex = 0;
				rdbOption.CheckedItem = null;
				rdbWin.CheckedItem = null;
				ShowUnix();
			}
		}// ChangeStateUnix()


		/// <summary>
		/// Control to control usability
		/// And we don't need Win and Unix Server setting.
		/// </summary>
		private void ShowLocal()
		{
			txtServer.Enabled = false;
			txtUnixServer.Enabled = false;
			txtUsername.Enabled = false;
			txtPassword.Enabled = false;
		}// ShowLocal()


		/// <summary>
		/// Control to control usability
		/// And we don't need Unix Server setting.
		/// </summary>
		private void ShowWin()
		{
			txtServer.Enabled = true;
			txtUnixServer.Enabled = false;
			txtUsername.Enabled = false;
			txtPassword.Enabled = false;
		}// ShowWin()


		/// <summary>
		/// Control to control usability.
		/// And we don't need Win Setting.
		/// </summary>
		private void ShowUnix()
		{
			txtUnixServer.Enabled = true;
			txtUsername.Enabled = true;
			txtPassword.Enabled = true;
			txtServer.Enabled = false;
		}// ShowUnix()
		#endregion ChangeStates and Shows.


		/// <summary>
		/// User pressed on F1 key to get help for this form.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void DBMailAdminConfigurationForm_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.F1)
			{
				string keyCode = e.KeyCode.ToString();
				SyriRia.HelpFile.GetHelp(this, "15", "", keyCode);
				e.Handled = true;
			}
		}// DBMailAdminConfigurationForm_KeyUp
	}// class DBMailAdminConfigurationForm
}// namespace DbMailAdmin.Forms

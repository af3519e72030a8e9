/*
 * Main window that turns mail log files into a grid of MailInfo rows and lets the user view,
 * filter and save them and manage the DbLoginLib session. The constructor restores window
 * placement, applies localization and makes sure an INI file name is configured; the Shown handler
 * then authenticates and loads any log path given on the command line. Each load, whether from a
 * local path, a share named by "Win32 Server" or a server download chosen by the "DbMail Location"
 * profile value, runs LogFileManager.ListMail and then ChangeFormatDate, ChangeLanguageGrid and
 * ResetForm. tbmMain_ToolClick dispatches every menu and toolbar command by tool key. Save and
 * Save As write logFileInfos through SaveLogFile, which reports its outcome in m_logSaved.
 */
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Collections.Generic;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using ZALBEREN.ProfileUtilities;
using Infragistics.Win;
using System.Configuration;
using DbLoginLib;
using ZALBEREN.Globalization;
using System.Collections;
namespace DbMailAdmin.Forms
{
	public partial class MainForm : BaseForm, IChangeLanguage
	{
		#region Private Members
		/// <summary>
		/// Profile store for the application's settings; every read in this form pairs it with
		/// section, and the values it returns must be present, because ToString is called on them
		/// directly.
		/// </summary>
		private Profile profile = null;
        private string section = string.Empty;
		/// <summary>
		/// Text of the last parsed log, taken from LogFileManager.LogFileInfos on each successful
		/// load; SaveLogFile writes exactly this text, so it stays null until a log has loaded, and
		/// the Save tools stay disabled until ResetForm enables them.
		/// </summary>
		private StringBuilder logFileInfos = null;        
        /// <summary>
        /// Set only by LoadGrid from the "Log File Name" profile value, so the Open and Save
        /// dialogs start in the configured log's folder and never in the folder of a file opened by
        /// hand or dropped on the form.
        /// </summary>
        private string LogFilePath = string.Empty;
        /// <summary>
        /// Login session used for authentication, user, environment and language queries; its
        /// updateStatus event is wired to UpdateStatus in the Shown handler, and EndSession is
        /// called when the form closes.
        /// </summary>
        private DbLoginLib.Session m_dblilogon = new Session();
        /// <summary>
        /// Parameter bag passed to the DbLoginLib dialogs; each command builds a fresh Hashtable,
        /// so no keys carry over from one dialog to the next.
        /// </summary>
        Hashtable m_hasParam = new Hashtable();
        /// <summary>
        /// Registry key that holds window placement; the constructor reads State, Left, Top, Width
        /// and Height from it, and MainFrom_FormClosing writes them back.
        /// </summary>
        string m_mainFormSettings = @"HKEY_CURRENT_USER\Software\ElviRa\DbMailAdmin\Settings\MainForm";
        /// <summary>
        /// Environment currently in use; set after login, after a user change and by
        /// ChangeEnvironment, and passed to the environment, language and status dialogs.
        /// </summary>
        private string m_runningEvn;
        /// <summary>
        /// Culture name currently applied; ChangeLanguage compares against it to decide between the
        /// NoChange and NewLanguage status messages.
        /// </summary>
        private string m_runningLanguage;
        private string m_runningUser;
        /// <summary>
        /// Static error text filled by reference by Connect and GrantSession in
        /// DbLIAuthenticationProcess and then shown to the user.
        /// </summary>
        public static string strerrmsg = "";
        /// <summary>
        /// Outcome of the last SaveLogFile call; the save commands check it before changing the
        /// title or reporting success, so a failed write leaves both untouched.
        /// </summary>
        private bool m_logSaved = false;
        #endregion
		#region DateFilterCondition Class

		/// <summary>
		/// Wraps a grid filter condition on a DateTime column so it compares calendar days only;
		/// gvMailInfo_BeforeRowFilterChanged swaps it in for every condition on such a column.
		/// </summary>
		internal class DateFilterCondition : FilterCondition
		{
			/// <summary>
			/// Condition the user set up; its operator selects the day comparison below, while the
			/// base constructor copies its column, operator and compare value.
			/// </summary>
			private FilterCondition _originalFilterCondition;

			public DateFilterCondition(FilterCondition originalFilterCondition) :
				base(originalFilterCondition.Column, originalFilterCondition.ComparisionOperator, originalFilterCondition.CompareValue)
			{
				_originalFilterCondition = originalFilterCondition;
			}

			/// <summary>
			/// A row passes when its cell date relates to the compare date as the operator
			/// requires, with both times discarded through Date.
			/// </summary>
			public override bool MeetsCriteria(UltraGridRow row)
			{
				// Only DateTime compare values use the day comparison; anything else, such as a
				// text operand, falls through to the grid's own matching at the end.
				if (CompareValue is DateTime)
				{
					DateTime dtCompareValue = (DateTime)CompareValue;

					// Operators are read as row-versus-value, so LessThan holds when the compare
					// date is later than the row date. Example: filter "< 05/03" keeps a row dated
					// 04/03 23:59 and drops one dated 05/03 00:01, because only days are compared.
					if (_originalFilterCondition.ComparisionOperator == FilterComparisionOperator.LessThan)
					{
						// The cell value is cast straight to DateTime, so every row in a filtered
						// date column must hold a DateTime.
						return dtCompareValue.Date > ((DateTime)(row.Cells[Column].Value)).Date;
					}
					else if (_originalFilterCondition.ComparisionOperator == FilterComparisionOperator.LessThanOrEqualTo)
					{
						return dtCompareValue.Date >= ((DateTime)(row.Cells[Column].Value)).Date;
					}
					else if (_originalFilterCondition.ComparisionOperator == FilterComparisionOperator.GreaterThan)
					{
						// GreaterThan means the row's day is strictly later. Example: filter ">
						// 05/03 10:00" drops a row at 05/03 15:00, because both reduce to the same
						// day.
						return dtCompareValue.Date < ((DateTime)(row.Cells[Column].Value)).Date;
					}
					else if (_originalFilterCondition.ComparisionOperator == FilterComparisionOperator.GreaterThanOrEqualTo)
					{
						return dtCompareValue.Date <= ((DateTime)(row.Cells[Column].Value)).Date;
					}
					else if (_originalFilterCondition.ComparisionOperator == FilterComparisionOperator.NotEquals)
					{
						// Any operator not handled above, including Equals, falls to the same-day
						// test in the final branch.
						return dtCompareValue.Date != ((DateTime)(row.Cells[Column].Value)).Date;
					}
					else
						return dtCompareValue.Date == ((DateTime)(row.Cells[Column].Value)).Date;
				}

				// Non-date compare values keep the standard condition behaviour.
				return base.MeetsCriteria(row);
			}
		}

		#endregion 
		/// <summary>
		/// Restores window placement, localizes the UI, forces configuration on first run, sets
		/// toolbar tooltips and grid captions; authentication waits until the form is shown.
		/// </summary>
		public MainForm()
		{
			InitializeComponent();
            #region MainFormSettings
            // Each placement value has a default for the first start, when nothing is stored yet:
            // Normal state at 239,121 with size 962x628.
            this.WindowState = (FormWindowState)SyriRia.RegEdit.GetSetting(m_mainFormSettings, "State", (int)FormWindowState.Normal);
            this.Left = SyriRia.RegEdit.GetSetting(m_mainFormSettings, "Left", 239);
            this.Top = SyriRia.RegEdit.GetSetting(m_mainFormSettings, "Top", 121);
            this.Width = SyriRia.RegEdit.GetSetting(m_mainFormSettings, "Width", 962);
            this.Height = SyriRia.RegEdit.GetSetting(m_mainFormSettings, "Height", 628);
            #endregion
            // A culture without resources makes localization throw; the user is told, and
            // construction goes on with the designer texts.
            try
            {
                UIFactory.SetLocalization();
                UIFactory.Instance.AddForm(this);
                this.Text = MessageFactory.GetString("TitleMainFormDefault");
            }
            catch (Exception)
            {
                MessageBox.Show("Application doesn't support " + System.Threading.Thread.CurrentThread.CurrentCulture.DisplayName);
            }
            //For Format Date-Time
            System.Globalization.CultureInfo culture = new System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name);
            System.Globalization.DateTimeFormatInfo dFormat = culture.DateTimeFormat;
            // Replaces the designer's fixed date format with the current culture's short date and
            // short time. Example: en-US gives "M/d/yyyy h:mm tt".
            this.gvMailInfo.DisplayLayout.Bands[0].Columns["ReceivedDate"].Format = dFormat.ShortDatePattern + " " + dFormat.ShortTimePattern;
            // Profile rooted in the current user's registry hive; section resolves to the
            // "\Settings\" subkey that every later profile read in this form uses.
            profile = new Registry(Microsoft.Win32.Registry.CurrentUser, @"Software\ElviRa\DbMailAdmin");
            section = string.Format(@"\Settings\", Application.CompanyName, Application.ProductName);
            string iniFile = string.Empty;
            // A missing value and an empty string both leave iniFile empty, and either counts as a
            // first run.
            if (profile.GetValue(section, "INI File Name") != null)
                iniFile = profile.GetValue(section, "INI File Name").ToString();
            if (string.IsNullOrEmpty(iniFile))
            {
                MessageBox.Show(MessageFactory.GetString("WarningOpenFirstRun1") + "\r\n" + MessageFactory.GetString("WarningOpenFirstRun2"),
                    "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                // The true argument opens the configuration form in its first-run mode; its Result
                // decides whether start-up continues.
                DBMailAdminConfigurationForm config = new DBMailAdminConfigurationForm(true);
                config.ShowDialog();
                // The dialog's Application.Exit cannot end a program whose message loop has not
                // started yet, so a first run left unconfigured ends here.
                if (!config.Result)
                    Environment.Exit(0);
            }
            #region SetTooltip
            //Button
            tbmMain.Tools["btnAbout"].SharedProps.ToolTipText = UIFactory.GetString("MainForm.btnAbout.ToolTipText");
            // Tooltips come from UIFactory at construction; ChangeLanguageGrid refreshes only grid
            // captions, so these keep the start-up language.
            tbmMain.Tools["btnConfigureDBMail"].SharedProps.ToolTipText = UIFactory.GetString("MainForm.btnConfigureDBMail.ToolTipText");
            tbmMain.Tools["btnOpen"].SharedProps.ToolTipText = UIFactory.GetString("MainForm.btnOpen.ToolTipText");
            tbmMain.Tools["btnSave"].SharedProps.ToolTipText = UIFactory.GetString("MainForm.btnSave.ToolTipText");
            tbmMain.Tools["btnNew"].SharedProps.ToolTipText = UIFactory.GetString("MainForm.btnNew.ToolTipText");
            #endregion
            // Puts the localized column captions on the grid before any log is loaded.
            this.ChangeLanguageGrid();
		}

		#region Event
		/// <summary>
		/// Single dispatcher for all tool clicks; menu items and toolbar buttons with the same role
		/// share one case, and every handled case returns at its end.
		/// </summary>
		private void tbmMain_ToolClick(object sender, ToolClickEventArgs e)
		{
            switch (e.Tool.Key)
			{
				// New runs the download dialog; only when it reports success is the configured log
				// loaded, and DeleteLog tells LoadGrid whether to remove the source log
				// afterwards.
				case "btnNew":
				case "mniNew":
					{
						LogFileDownloadForm lfeForm = new LogFileDownloadForm();
						lfeForm.ShowDialog(this);
						if (lfeForm.Result)
						{
							LoadGrid(lfeForm.DeleteLog);
						}
						return;
					}
				case "mniOpen":
				case "btnOpen":
					{
                        // RestoreDirectory makes the dialog put the process working directory back
                        // after it closes.
                        this.ofOpenFile.InitialDirectory = GetDicLog(LogFilePath);
                        this.ofOpenFile.RestoreDirectory = true;
						if (this.ofOpenFile.ShowDialog(this) == DialogResult.OK)
						{
							this.LoadGridOpen(this.ofOpenFile.FileName);
						}
						return;
					}
				case "mniSave":
				case "btnSave":
					{
                        // A file name already chosen by an earlier save makes Save write straight
                        // to it without a dialog; only an empty name opens the Save dialog.
                        if (!string.IsNullOrEmpty(this.sfSaveFile.FileName))
                        {
                            this.SaveLogFile(this.sfSaveFile.FileName);
                            if (!m_logSaved)
                                return;
                            string destination = this.sfSaveFile.FileName;
                            int index = destination.LastIndexOf(@"\");
                            // Strips the folder and a four-character extension for the title.
                            // Example: "C:\logs\mail.log" has its last backslash at 7 and length
                            // 16, so Substring(8, 4) gives "mail" and the title becomes "mail -
                            // DbMailAdmin". Without a backslash the full name is kept.
                            if (index != -1)
                                destination = destination.Substring(index + 1, this.sfSaveFile.FileName.Length - 4 - (index + 1));
                            this.Text = string.Format("{0} - DbMailAdmin", destination);
                            MessageBox.Show(string.Format(MessageFactory.GetString("ReportSaveLogFile"), this.sfSaveFile.FileName),
                                "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                        else
                        {
                            this.sfSaveFile.InitialDirectory = GetDicLog(LogFilePath);
                            this.sfSaveFile.RestoreDirectory = true;
                            // The dialog is seeded with a localized default file name instead of
                            // the last path.
                            this.sfSaveFile.FileName = MessageFactory.GetString("NameLogDefaut");
                            if (this.sfSaveFile.ShowDialog(this) == DialogResult.OK)
                            {
                                this.SaveLogFile(this.sfSaveFile.FileName);
                                if (!m_logSaved)
                                    return;
                                string destination = this.sfSaveFile.FileName;
                                int index = destination.LastIndexOf(@"\");
                                if (index != -1)
                                    destination = destination.Substring(index + 1, this.sfSaveFile.FileName.Length - 4 - (index + 1));
                                this.Text = string.Format("{0} - DbMailAdmin", destination);
                                MessageBox.Show(string.Format(MessageFactory.GetString("ReportSaveLogFile"), this.sfSaveFile.FileName),
                                    "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            else
                            {
                                // A cancelled first save clears the name so the next Save opens
                                // the dialog again.
                                this.sfSaveFile.FileName = string.Empty;
                            }
                        }
						return;
					}
				case "mniSaveAs":
					{
                        // The current target is kept so a cancelled Save As leaves later Save
                        // commands writing to the same file as before.
                        string previous = this.sfSaveFile.FileName;
                        this.sfSaveFile.InitialDirectory = GetDicLog(LogFilePath);
                        this.sfSaveFile.RestoreDirectory = true;
						this.sfSaveFile.FileName = MessageFactory.GetString("NameLogDefaut");
						if (this.sfSaveFile.ShowDialog(this) == DialogResult.OK)
						{
							this.SaveLogFile(this.sfSaveFile.FileName);
							if (!m_logSaved)
								return;
							string destination = this.sfSaveFile.FileName;
							int index = destination.LastIndexOf(@"\");
							if (index != -1)
								destination = destination.Substring(index + 1, this.sfSaveFile.FileName.Length - 4 - (index + 1));
							this.Text = string.Format("{0} - DbMailAdmin", destination);
                            MessageBox.Show(string.Format(MessageFactory.GetString("ReportSaveLogFile"), this.sfSaveFile.FileName),
                                    "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Warning);
						}
						else
						{
							// Restores the earlier target, which may be empty if nothing has been
							// saved yet.
							this.sfSaveFile.FileName = previous;
						}
						return;
					}
                case "mniViewDetail":
                    {
                        this.ShowViewDetail();
                        return;
                    }
                case "mniShowOk":
                case "btnShowOk":
                case "mniShowFail":
                case "btnShowFail":
                    {
                        // OK and Fail exclude each other and menu and button keep one state;
                        // with neither checked every row shows.
                        bool showOk = e.Tool.Key.EndsWith("Ok");
                        // The clicked tool has already toggled, so Checked is its new state;
                        // unchecking the active filter clears all four tools and shows every row.
                        bool isChecked = (e.Tool as StateButtonTool).Checked;
                        // Example: clicking btnShowFail on gives showOk false, so btnShowFail and
                        // mniShowFail become checked and both Ok tools unchecked.
                        foreach (string key in new string[] { "mniShowOk", "btnShowOk", "mniShowFail", "btnShowFail" })
                            (this.tbmMain.Tools[key] as StateButtonTool).Checked = isChecked && key.EndsWith(showOk ? "Ok" : "Fail");
                        if (isChecked)
                            this.ShowGrid(showOk);
                        else
                            this.ShowAllGrid();
                        return;
                    }
                case "mniToolbarShow":
                    {
                        // The menu state button shows or hides the button toolbar; the main menu
                        // bar is not affected.
                        this.tbmMain.Toolbars["tbrMainToolButton"].Visible = (e.Tool as StateButtonTool).Checked;
                        return;
                    }
                case "mniStatusBarShow":
                    {
                        this.stbMain.Visible = (e.Tool as StateButtonTool).Checked;
                        return;
                    }
                
                case "mniConfigureDbMail":
                case "btnConfigureDBMail":
                    {
                        // false selects the ordinary, non-first-run mode of the configuration
                        // form.
                        DBMailAdminConfigurationForm config = new DBMailAdminConfigurationForm(false);
                        config.ShowDialog();
                        return;
                    }
                case "mniEditIni":
                    {
                        // Both profile values must exist, and the location must parse as an
                        // integer: 0 is a local file, 1 a path on the "Win32 Server" share, 2 a
                        // file fetched from the Unix server.
                        string inifile = profile.GetValue(section, "INI File Name").ToString();
                        int locationDb = int.Parse(profile.GetValue(section, "DbMail Location").ToString());
                        if (locationDb == 0)
                        {
                            if (File.Exists(inifile))
                            {
                                DBMailPropertiesForm dbProperties = new DBMailPropertiesForm(inifile, false);
                                dbProperties.ShowDialog(this);
                            }
                            else
                            {
                                // A missing INI file still lets the user open the properties form
                                // after confirming the warning.
                                if (MessageBox.Show(
                                    MessageFactory.GetString("WarningAccessINIFile"),
                                    "DbMailAdmin", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.OK)
                                {
                                    DBMailPropertiesForm dbProperties = new DBMailPropertiesForm(inifile, false);
                                    dbProperties.ShowDialog(this);
                                }
                            }
                        }
                        else if (locationDb == 1)
                        {
                            string serverWin32 = profile.GetValue(section, "Win32 Server").ToString();
                            string win32Path = string.Empty;
                            // A path that already contains the server's UNC prefix is used as is;
                            // otherwise the prefix is prepended. Example: server "srv01" and
                            // "\share\dbmail.ini" give "\\srv01\share\dbmail.ini".
                            if (inifile.Contains(@"\\" + serverWin32))
                                win32Path = inifile;
                            else
                                win32Path =  string.Format(@"\\{0}{1}",serverWin32, inifile);

                            if (File.Exists(win32Path))
                            {
                                // The form gets the plain INI path and the server name separately,
                                // not the built UNC path.
                                DBMailPropertiesForm dbProperties = new DBMailPropertiesForm(inifile, serverWin32, false);
                                dbProperties.ShowDialog(this);
                            }
                            else
                            {
                                if (MessageBox.Show(
                                    MessageFactory.GetString("WarningAccessINIFile"),
                                    "DbMailAdmin", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.OK)
                                {
                                    DBMailPropertiesForm dbProperties = new DBMailPropertiesForm(inifile, serverWin32, false);
                                    dbProperties.ShowDialog(this);
                                }
                            }
                            
                        }
                        else if (locationDb == 2)
                        {
                            string passwdUnix = profile.GetValue(section, "Unix Password").ToString();
                            string serverUnix = profile.GetValue(section, "Unix Server").ToString();
                            string usernameUnix = profile.GetValue(section, "Unix Username").ToString();
                            int result = -1;
                            // result is passed by reference and set by Common.DownloadFile; -1
                            // together with non-empty data counts as success, and 0, 1 and 2
                            // select the messages below.
                            byte[] bFileS = Common.DownloadFile(serverUnix, inifile, usernameUnix, passwdUnix, ref result);
                            // Empty or null data with result -1 matches no branch, so nothing is
                            // shown.
                            if (result == -1 && bFileS != null && bFileS.Length != 0)
                            {
                                // The download goes to dbmail.ini in the temp folder; the
                                // properties form then gets the server credentials with a final
                                // true, while the confirmed case for result 2 passes false.
                                FileStream fs = new FileStream(string.Format(@"{0}\dbmail.ini", Path.GetTempPath()), FileMode.Create);
                                fs.Write(bFileS, 0, bFileS.Length);
                                fs.Close();
                                DBMailPropertiesForm dbProperties = new DBMailPropertiesForm(inifile, serverUnix,
                                    usernameUnix, passwdUnix, false, true);
                                dbProperties.ShowDialog(this);
                            }
                            else if (result == 0)
                                MessageBox.Show(
                                    MessageFactory.GetString("ErrorAccessServer"),
                                    "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            else if (result == 1)
                                MessageBox.Show(
                                    MessageFactory.GetString("ErrorUnixPassword"),
                                    "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            else if (result == 2)
                            {
                                // Result 2 produces the same confirm-and-open-anyway prompt as a
                                // missing local file.
                                if (MessageBox.Show(
                                    MessageFactory.GetString("WarningAccessINIFile"),
                                    "DbMailAdmin", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.OK)
                                {
                                    DBMailPropertiesForm dbProperties = new DBMailPropertiesForm(inifile, serverUnix,
                                        usernameUnix, passwdUnix, false, false);
                                    dbProperties.ShowDialog(this);
                                }
                            }
                        }
                        return;
                    }
                case "mniAbout":
                case "btnAbout":
                    {
                        AboutForm aboutbox = new AboutForm();
                        aboutbox.ShowDialog(this);
                        return;
                    }
				case "mniExit":
					{
						this.Close();
						return;
					}
                case "mniChangeEnvironment":
                case "btnChangeEnvironment":
                    {
                        // Parameters for the environment dialog; the changeEnvironment event calls
                        // back into ChangeEnvironment, which updates m_runningEvn and the language
                        // while the dialog is still open.
                        m_hasParam = new Hashtable();
                        m_hasParam.Add("UserName", m_dblilogon.GetUserName());
                        m_hasParam.Add("CurrEnv", m_runningEvn);
                        m_hasParam.Add("DefaultEnv", m_dblilogon.GetCurDefaultEnv());
                        m_hasParam.Add("AppName", "DbMail");
                        m_hasParam.Add("CurrLanguage", m_runningLanguage);
                        DbLoginLib.frmChangeEnvironment ChangeEnvironment = new DbLoginLib.frmChangeEnvironment(m_hasParam);
                        ChangeEnvironment.changeEnvironment += new DbLoginLib.Util.ChangeEnvironment(this.ChangeEnvironment);
                        ChangeEnvironment.ShowDialog();

                        // Only a result other than OK reports NoChange here; success messages come
                        // from ChangeEnvironment.
                        if (ChangeEnvironment.DialogResult != DialogResult.OK)
                        {
                            UpdateStatus(MessageFactory.GetString("NoChange"));
                        }
                        return;
                    }

                case "mniChangeUser":
                case "btnChangeUser":
                    {
                        // The user name is captured before logging on again, so the comparison
                        // below can tell whether a different user signed in.
                        string backupUser = m_dblilogon.GetUserName();

                        // LogbackInSelection may close the form or disable the session tools;
                        // EnableChangePassword then reapplies the password rule for whoever is now
                        // logged in.
                        LogbackInSelection();
                        EnableChangePassword();
                        if (backupUser != m_dblilogon.GetUserName())
                        {
                            // For a new user, the startup environment and its language are
                            // reloaded, and the language is applied without its own status message
                            // so NewUser is the text that stays.
                            m_runningEvn = m_dblilogon.GetStartupEnvironment();
                            m_runningLanguage = m_dblilogon.GetCurLanguage(m_runningEvn);
                            ChangeLanguage(m_runningLanguage, false);
                            UpdateStatus(MessageFactory.GetString("NewUser"));
                        }
                        else
                        {
                            UpdateStatus(MessageFactory.GetString("NoChange"));
                        }
                        return;
                    }
                case "mniChangePassword":
                case "btnChangePassword":
                    {
                        // Password change needs only the user and the current language; any result
                        // other than OK reports NoChange.
                        m_hasParam = new Hashtable();
                        m_hasParam.Add("UserName", m_dblilogon.GetUserName());
                        m_hasParam.Add("CurrLanguage", m_runningLanguage);
                        DbLoginLib.frmChangePassword ChangePassword = new DbLoginLib.frmChangePassword(m_hasParam);
                        ChangePassword.ShowDialog(this);

                        if (ChangePassword.DialogResult != DialogResult.OK)
                        {
                            UpdateStatus(MessageFactory.GetString("NoChange"));
                        }
                        return;
                    }
                case "mniChangeLanguage":
                case "btnChangeLanguage":
                    {
                        m_hasParam = new Hashtable();
                        m_hasParam.Add("UserName", m_dblilogon.GetUserName());
                        m_hasParam.Add("EnvName", m_runningEvn);
                        m_hasParam.Add("CurrLanguage", m_runningLanguage);
                        // The language list comes from the application settings, and the default
                        // is the language bound to the running environment.
                        m_hasParam.Add("LanguageList", ConfigurationManager.AppSettings["LanguageList"]);
                        m_hasParam.Add("DefaultLanguage", m_dblilogon.GetCurLanguage(m_runningEvn));
                        DbLoginLib.frmChangeLanguage ChangeLanguage = new DbLoginLib.frmChangeLanguage(m_hasParam);
                        // The changeLanguage event applies the chosen culture through
                        // ChangeLanguage(string), which also updates the status bar.
                        ChangeLanguage.changeLanguage += new DbLoginLib.Util.ChangeLanguage(this.ChangeLanguage);
                        ChangeLanguage.ShowDialog(this);

                        if (ChangeLanguage.DialogResult != DialogResult.OK)
                        {
                            UpdateStatus(MessageFactory.GetString("NoChange"));
                        }
                        return;
                    }
                case "btnCurrentStatus":
                    {
                        // Read-only status dialog; its result is not checked.
                        m_hasParam = new Hashtable();
                        m_hasParam.Add("UserName", m_dblilogon.GetUserName());
                        m_hasParam.Add("CurEnvName", m_runningEvn);
                        m_hasParam.Add("DefaultEnvName", m_dblilogon.GetCurDefaultEnv());
                        m_hasParam.Add("CurrLanguage", m_runningLanguage);
                        m_hasParam.Add("DefaultLanguage", m_dblilogon.GetCurLanguage(m_runningEvn));
                        DbLoginLib.frmCurrentStatus CurrentStatus = new DbLoginLib.frmCurrentStatus(m_hasParam);
                        CurrentStatus.ShowDialog(this);
                        return;
                    }
                case "mnuHelp":
                    {
                        SyriRia.HelpFile.GetHelp(this, "15", "", "mniHelp");
                        return;
                    }
                // Tools without a case, such as the popup menus and mniRegisterDbMail, do nothing.
                default:
                    break;
            }
		}

		private void gvMailInfo_KeyPress(object sender, KeyPressEventArgs e)
		{
			// Enter opens details only while at least one row is selected, but ShowViewDetail
			// reads the active row, not the selection.
			if (gvMailInfo.Selected.Rows.Count > 0)
			{
				if (e.KeyChar.Equals((char)(Keys.Enter)))
				{
					this.ShowViewDetail();
				}
			}
		}

		private void gvMailInfo_MouseMove(object sender, MouseEventArgs e)
		{
		}

		/// <summary>
		/// Builds the same detail text as ShowViewDetail, but for the double-clicked row rather
		/// than the active row.
		/// </summary>
		private void gvMailInfo_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
		{
			// Rows whose Index is -1 are skipped.
			if (e.Row.Index != -1)
			{
				string strStatus = string.Empty;
				UltraGridRow row = e.Row;

				if (row == null)
				{
					return;
				}
				MailInfo mailinfo = row.ListObject as MailInfo;
				StringBuilder bd = new StringBuilder();
				// Status text stays empty when the mail has no LogMailHeader.
				if (mailinfo.LogMailHeader != null)
					strStatus = mailinfo.LogMailHeader.RealStatusCode;
				bd.AppendLine("----------------" + mailinfo.ReceivedDate + "----------------Status: " + strStatus);
				bd.AppendLine("From    " + mailinfo.From);
                // Semicolon-separated addresses are put on separate, aligned lines. Example:
                // "a@x;b@y" gives "To         a@x" and "b@y" on the next line, indented 14 spaces.
                if(mailinfo.To != null)
				    bd.AppendLine("To         " + mailinfo.To.ToString().Replace(";", "\r\n              "));
                if(mailinfo.Cc != null)
				    bd.AppendLine("Cc         " + mailinfo.Cc.ToString().Replace(";", "\r\n              "));
                if(mailinfo.Bcc != null)
				    bd.AppendLine("Bcc        " + mailinfo.Bcc.ToString().Replace(";", "\r\n              "));
				bd.AppendLine("Subject " + mailinfo.Subject);
				bd.AppendLine();
                if(mailinfo.Information != null)
				    bd.AppendLine(mailinfo.Information.ToString().Replace(";", "\r\n"));
				MessageBox.Show(bd.ToString(), MessageFactory.GetString("TitleViewDetail"), MessageBoxButtons.OK);
			}
		}

		/// <summary>
		/// Sets the status bar hint for the tool under the mouse; menu keys are handled first, then
		/// toolbar button keys, with ShowStatusOther as the fallback text.
		/// </summary>
		private void tbmMain_MouseEnterElement(object sender, UIElementEventArgs e)
		{
			// GetContext returns null when the element belongs to no ButtonTool, which skips the
			// menu lookup.
			ButtonTool btn = (ButtonTool)(e.Element.GetContext(typeof(ButtonTool), false));

			if (btn != null)
			{
				if (btn.Key == "mniNew")
					this.stbMain.Text = MessageFactory.GetString("ShowStatusNew");
				else if (btn.Key == "mniOpen")
					this.stbMain.Text = MessageFactory.GetString("ShowStatusOpen");
				else if (btn.Key == "mniSave")
					this.stbMain.Text = MessageFactory.GetString("ShowStatusSave");
				else if (btn.Key == "mniSaveAs")
					this.stbMain.Text = MessageFactory.GetString("ShowStatusSaveAs");
				else if (btn.Key == "mniExit")
					this.stbMain.Text = MessageFactory.GetString("ShowStatusExit");
				else if (btn.Key == "mniToolbarShow")
					this.stbMain.Text = MessageFactory.GetString("ShowStatusToolbar");
				else if (btn.Key == "mniStatusBarShow")
					this.stbMain.Text = MessageFactory.GetString("ShowStatusStatusbar");
				else if (btn.Key == "mniShowOk")
					this.stbMain.Text = MessageFactory.GetString("ShowStatusFilterOk");
				else if (btn.Key == "mniShowFail")
					this.stbMain.Text = MessageFactory.GetString("ShowStatusFilterFail");
				else if (btn.Key == "mniConfigureDbMail")
					this.stbMain.Text = MessageFactory.GetString("ShowStatusConfigure");
				else if (btn.Key == "mniAbout")
					this.stbMain.Text = MessageFactory.GetString("ShowStatusBarAbout");
                else
                    this.stbMain.Text = MessageFactory.GetString("ShowStatusOther");
			}

			// For a toolbar button element both blocks run, and this one sets the final text; the
			// empty catch ignores any failure, such as an element with no ButtonTool context.
			if (e.Element.GetType().Name.Equals("ButtonToolUIElement"))
			{
				btn = (ButtonTool)(e.Element.GetContext(typeof(ButtonTool), false));
				try
				{
					if (btn.Key == "btnAbout")
						this.stbMain.Text = MessageFactory.GetString("ShowStatusBarAbout");
					else if (btn.Key == "btnEditIni")
						this.stbMain.Text = MessageFactory.GetString("ShowStatusEditINI");
					else if (btn.Key == "btnShowFail")
						this.stbMain.Text = MessageFactory.GetString("ShowStatusFilterFail");
					else if (btn.Key == "btnShowOk")
						this.stbMain.Text = MessageFactory.GetString("ShowStatusFilterOk");
					else if (btn.Key == "btnNew")
						this.stbMain.Text = MessageFactory.GetString("ShowStatusNew");
					else if (btn.Key == "btnOpen")
						this.stbMain.Text = MessageFactory.GetString("ShowStatusOpen");
					else if (btn.Key == "btnSave")
						this.stbMain.Text = MessageFactory.GetString("ShowStatusSave");
					else if (btn.Key == "btnViewDetail" || btn.Key == "btnConfigureDBMail")
						this.stbMain.Text = MessageFactory.GetString("ShowStatusConfigure");
                    else
                        this.stbMain.Text = MessageFactory.GetString("ShowStatusOther");
				}
				catch
				{
				}
			}
			else if (e.Element.GetType().Name.Equals("ToolbarUIElement")
					|| e.Element.GetType().Name.Equals("UltraToolbarsDockAreaUIElement"))
			{
                // Moving over an empty toolbar or dock area resets the hint to the generic text.
                this.stbMain.Text = MessageFactory.GetString("ShowStatusOther");
			}
		}

		private void stbMain_MouseMove(object sender, MouseEventArgs e)
		{

		}

		/// <summary>
		/// Mouse movement over the form or the fill panel clears any tool hint left in the status
		/// bar.
		/// </summary>
		private void MainFrom_MouseMove(object sender, MouseEventArgs e)
		{
            this.stbMain.Text = MessageFactory.GetString("ShowStatusOther");
		}

		private void MainFrom_Fill_Panel_MouseMove(object sender, MouseEventArgs e)
		{
            this.stbMain.Text = MessageFactory.GetString("ShowStatusOther");
		}

		/// <summary>
		/// Runs when the grid lays out a data source, so the SentStatus picture list and filter
		/// style are set again for each loaded log.
		/// </summary>
		private void gvMailInfo_InitializeLayout(object sender, InitializeLayoutEventArgs e)
		{
			e.Layout.Override.FilterUIType = FilterUIType.FilterRow;
			// Excel-style operands give the status column's filter row a list of values to pick
			// from.
			e.Layout.Bands[0].Columns["SentStatus"].FilterOperandStyle = FilterOperandStyle.ExcelStyleOperands;

			ValueList vl = new ValueList();
			vl.DisplayStyle = ValueListDisplayStyle.Picture;

			// Items are keyed by bool.TrueString and bool.FalseString ("True" and "False"), so a
			// true SentStatus shows the OK image and a false one the Delete image.
			ValueListItem trueImage = vl.ValueListItems.Add(bool.TrueString);
			trueImage.Appearance.Image = DbMailAdmin.Forms.Properties.Resources.OK24;

			ValueListItem falseImage = vl.ValueListItems.Add(bool.FalseString);
			falseImage.Appearance.Image = DbMailAdmin.Forms.Properties.Resources.Delete24 ;

			e.Layout.Bands[0].Columns["SentStatus"].ValueList = vl;
		}

		/// <summary>
		/// Only the first dropped path is used, and LoadGridOpen ignores paths without ".log".
		/// </summary>
		private void gvMailInfo_DragDrop(object sender, DragEventArgs e)
		{
			object[] path = ((string[])(e.Data.GetData(DataFormats.FileDrop)));
			string aFile = path[0].ToString();
			this.LoadGridOpen(aFile);
		}

		/// <summary>
		/// Every drag is accepted as a copy; the file type is checked only when LoadGridOpen runs.
		/// </summary>
		private void gvMailInfo_DragEnter(object sender, DragEventArgs e)
		{
			e.Effect = DragDropEffects.Copy;
		}

		/// <summary>
		/// Runs once the window is visible, so a failed login can close the form and a log named on
		/// the command line loads only after authentication.
		/// </summary>
		private void MainFrom_Shown(object sender, EventArgs e)
		{
            // Session status messages are routed to the status bar before LoadSession starts
            // connecting.
            m_dblilogon.updateStatus += new DbLoginLib.Util.UpdateStatus(this.UpdateStatus);
			LoadSession();
            string filename = string.Empty;
            // Takes whatever follows the last double quote on the command line as a log path. Mono
            // leaves the program path unquoted, so the line is rebuilt as Windows gives it: for
            // "C:\app\DbMailAdmin.exe" C:\logs\mail.log that is " C:\logs\mail.log", trimmed
            // before loading. With no argument the substring is empty and nothing loads.
            string[] args = Environment.GetCommandLineArgs();
            string commandLine = "\"" + args[0] + "\" " + string.Join(" ", args, 1, args.Length - 1);
            int first = commandLine.LastIndexOf(@"""");
            // A line ending in the closing quote and one space means no argument was given.
            // Example: "\"C:\app\x.exe\" " has its last quote two characters from the end, so
            // nothing is loaded.
            if (first != -1 && (first + 2) != commandLine.Length)
            {
                filename = commandLine.Substring(first + 1);
                if (!string.IsNullOrEmpty(filename.Trim()))
                    LoadGridOpen(filename.Trim());
            }
		}

		private void MainFrom_DragDrop(object sender, DragEventArgs e)
		{
			object[] path = ((string[])(e.Data.GetData(DataFormats.FileDrop)));
			string aFile = path[0].ToString();
			this.LoadGridOpen(aFile);
		}

		private void MainFrom_DragEnter(object sender, DragEventArgs e)
		{
			e.Effect = DragDropEffects.Copy;
		}
		#endregion

        #region IChangeLanguage Members

        /// <summary>
        /// Interface hook called on a language switch; only the grid captions are refreshed here.
        /// </summary>
        void IChangeLanguage.ChangeLanguage()
        {
            ChangeLanguageGrid();
        }

        #endregion

        #region Private Method
        /// <summary>
        /// Reads the column captions from UIFactory; a missing resource key throws, and the user is
        /// shown the culture name.
        /// </summary>
        private void ChangeLanguageGrid()
        {
            try
            {
                this.gvMailInfo.DisplayLayout.Bands[0].Columns["SentStatus"].Header.Caption = UIFactory.GetString("MainForm.gvMailInfo.Status.Caption");
                this.gvMailInfo.DisplayLayout.Bands[0].Columns["To"].Header.Caption = UIFactory.GetString("MainForm.gvMailInfo.To.Caption");
                this.gvMailInfo.DisplayLayout.Bands[0].Columns["From"].Header.Caption = UIFactory.GetString("MainForm.gvMailInfo.From.Caption");
                this.gvMailInfo.DisplayLayout.Bands[0].Columns["Subject"].Header.Caption = UIFactory.GetString("MainForm.gvMailInfo.Subject.Caption");
                this.gvMailInfo.DisplayLayout.Bands[0].Columns["ReceivedDate"].Header.Caption = UIFactory.GetString("MainForm.gvMailInfo.Date.Caption");
            }
            catch (Exception)
            {
                MessageBox.Show("Application doesn't support " + System.Threading.Thread.CurrentThread.CurrentCulture.Name,
                    "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
        /// <summary>
        /// Returns the folder part of a path with its trailing backslash. Example:
        /// "C:\logs\mail.log" gives "C:\logs\", and an empty or backslash-free path gives "", which
        /// leaves the dialog on its default folder.
        /// </summary>
        private string GetDicLog(string LogFilePath)
        {
            int lastIndex = LogFilePath.LastIndexOf(@"\");
            if (lastIndex != -1 && (lastIndex + 1) <= LogFilePath.Length)
                return LogFilePath.Substring(0, lastIndex + 1);
            return string.Empty;
        }
		/// <summary>
		/// Clears the read-only attribute so an existing file can be overwritten. Exceptions are
		/// caught and shown here, and m_logSaved tells callers whether the write succeeded.
		/// </summary>
		private void SaveLogFile(string path)
		{
			// Reset first, so any exception below leaves it false for the caller.
			m_logSaved = false;
			try
			{
				if (!File.Exists(path))
				{
					// Writes the whole parsed log text in one call, replacing any earlier content.
					File.WriteAllText(path, this.logFileInfos.ToString());
				}
				else
				{
					FileInfo info = new  FileInfo(path);
					// A read-only file would make WriteAllText throw, so all attributes are reset
					// to Normal before overwriting.
					if (info.IsReadOnly)
						info.Attributes = System.IO.FileAttributes.Normal;
					File.WriteAllText(path, this.logFileInfos.ToString());
				}
				m_logSaved = true;
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void ShowViewDetail()
		{
			string strStatus = string.Empty;
			// Nothing is shown when no row is active.
			if (gvMailInfo.ActiveRow == null)
			{
				return;
			}
			// The row's bound MailInfo supplies every field of the detail text.
			MailInfo mailinfo = gvMailInfo.ActiveRow.ListObject as MailInfo;
			StringBuilder bd = new StringBuilder();
            if(mailinfo.LogMailHeader != null)
                strStatus = mailinfo.LogMailHeader.RealStatusCode;
			bd.AppendLine("----------------" + mailinfo.ReceivedDate + "----------------Status: " + strStatus);
			bd.AppendLine("From    " + mailinfo.From);
            if(mailinfo.To != null)
			    bd.AppendLine("To         " + mailinfo.To.ToString().Replace(";", "\r\n              "));
            if(mailinfo.Cc != null)
			    bd.AppendLine("Cc         " + mailinfo.Cc.ToString().Replace(";", "\r\n              "));
            if(mailinfo.Bcc != null)
			    bd.AppendLine("Bcc        " + mailinfo.Bcc.ToString().Replace(";", "\r\n              "));
			bd.AppendLine("Subject " + mailinfo.Subject);
			bd.AppendLine();
			if(mailinfo.Information != null)
                bd.AppendLine(mailinfo.Information.ToString().Replace(";", "\r\n"));
			MessageBox.Show(bd.ToString(), MessageFactory.GetString("TitleViewDetail"), MessageBoxButtons.OK);
		}

		/// <summary>
		/// Loads a log chosen by the Open dialog, by dragging or from the command line; unlike
		/// LoadGrid, it never deletes the file and never changes LogFilePath.
		/// </summary>
		private void LoadGridOpen(string _LogFilePath)
		{
			StreamReader sr = null;
			// The ".log" test is a substring check, so "mail.log.1" passes; any other path is
			// ignored silently.
			if (_LogFilePath.Contains(".log"))
			{
				// A path that does not exist gets a warning instead of an exception.
				if (!string.IsNullOrEmpty(_LogFilePath) && File.Exists(_LogFilePath))
				{
					
					LogFileManager manager = new LogFileManager();
					sr = new StreamReader(_LogFilePath);
					// The reader is closed right after parsing, so the file is not held open while
					// the grid shows it.
					List<MailInfo> mailList = manager.ListMail(sr);
					sr.Close();
					// A null list leaves the grid, logFileInfos and the tools as they were.
					if (mailList != null)
					{
						logFileInfos = manager.LogFileInfos;
						this.gvMailInfo.DataSource = mailList;
                        // After a new data source, the culture date format, captions and tool
                        // states are reapplied in that order.
                        ChangeFormatDate();
                        ChangeLanguageGrid();
						ResetForm();
					}
				}
				else
				{
					MessageBox.Show(MessageFactory.GetString("WarningAccessLogFile"),
						"DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
			}
		}

        /// <summary>
        /// Same culture-based format as in the constructor, reapplied after each load.
        /// </summary>
        private void ChangeFormatDate()
        {
            System.Globalization.CultureInfo culture = new System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name);
            System.Globalization.DateTimeFormatInfo dFormat = culture.DateTimeFormat;
            this.gvMailInfo.DisplayLayout.Bands[0].Columns["ReceivedDate"].Format = dFormat.ShortDatePattern + " " + dFormat.ShortTimePattern;
        }

		/// <summary>
		/// Loads the configured log by location type, with the same codes as the INI edit;
		/// deleteLog removes the source only after a non-null parse.
		/// </summary>
		private void LoadGrid(bool deleteLog)
		{
			StreamReader sr = null;
            // Both profile values must exist, and the location must parse as an integer.
            LogFilePath = profile.GetValue(section, "Log File Name").ToString();
            int locationDb = int.Parse(profile.GetValue(section, "DbMail Location").ToString());
			// Paths without ".log" load nothing and show no message.
			if (LogFilePath.Contains(".log"))
			{
                if (locationDb == 0)
                {
                    if (File.Exists(LogFilePath))
                    {
                        LogFileManager manager = new LogFileManager();
                        sr = new StreamReader(LogFilePath);
                        List<MailInfo> mailList = manager.ListMail(sr);
                        sr.Close();
                        if (mailList != null)
                        {
                            logFileInfos = manager.LogFileInfos;
                            this.gvMailInfo.DataSource = mailList;

                            ChangeFormatDate();
                            ChangeLanguageGrid();
                            ResetForm();
                            // Delete happens after the grid holds the parsed list, so the data
                            // stays visible in the application and can still be saved.
                            if (deleteLog)
                            {
                                FileInfo info = new FileInfo(LogFilePath);
                                if (info.IsReadOnly)
                                    info.Attributes = System.IO.FileAttributes.Normal;
                                File.Delete(LogFilePath);
                            }
                        }
                    }
                    else
                    {
                        MessageBox.Show(MessageFactory.GetString("WarningAccessLogFile"),
                            "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
                else if (locationDb == 1)
                {
                    string serverWin32 = profile.GetValue(section, "Win32 Server").ToString();
                    string win32Path = string.Empty;
                    // Same UNC rule as the INI edit: a path already containing "\\server" is used
                    // unchanged.
                    if (LogFilePath.Contains(@"\\" + serverWin32))
                        win32Path = LogFilePath;
                    else
                        win32Path = string.Format(@"\\{0}{1}", serverWin32, LogFilePath);
                    if (File.Exists(win32Path))
                    {
                        LogFileManager manager = new LogFileManager();
                        sr = new StreamReader(win32Path);
                        List<MailInfo> mailList = manager.ListMail(sr);
                        sr.Close();
                        if (mailList != null)
                        {
                            logFileInfos = manager.LogFileInfos;
                            this.gvMailInfo.DataSource = mailList;

                            ChangeFormatDate();
                            ChangeLanguageGrid();
                            ResetForm();
                            if (deleteLog)
                            {
                                FileInfo info = new FileInfo(win32Path);
                                if (info.IsReadOnly)
                                    info.Attributes = System.IO.FileAttributes.Normal;
                                File.Delete(win32Path);
                            }
                        }
                    }
                    else
                    {
                        MessageBox.Show(MessageFactory.GetString("WarningAccessLogFile"),
                            "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
                else if (locationDb == 2)
                {
                    string passwdUnix = profile.GetValue(section, "Unix Password").ToString();
                    string serverUnix = profile.GetValue(section, "Unix Server").ToString();
                    string usernameUnix = profile.GetValue(section, "Unix Username").ToString();
                    int result = -1;
                    // A successful download is parsed from a temp file, and that temp file is
                    // deleted after the grid is filled.
                    byte[] bFileS = Common.DownloadFile(serverUnix, LogFilePath, usernameUnix, passwdUnix, ref result);
                    // Codes 0, 1 and 2 from the download pick the server, password or file-access
                    // message; other failures stay silent.
                    if (result == -1 && bFileS != null && bFileS.Length != 0)
                    {
                        FileStream fs = new FileStream(string.Format(@"{0}\dbmail.ini", Path.GetTempPath()), FileMode.Create);
                        fs.Write(bFileS, 0, bFileS.Length);
                        fs.Close();
                        LogFileManager manager = new LogFileManager();
                        sr = new StreamReader(string.Format(@"{0}\dbmail.ini", Path.GetTempPath()));
                        List<MailInfo> mailList = manager.ListMail(sr);
                        sr.Close();
                        if (mailList != null)
                        {
                            logFileInfos = manager.LogFileInfos;
                            this.gvMailInfo.DataSource = mailList;

                            ChangeFormatDate();
                            ChangeLanguageGrid();
                            ResetForm();
                            FileInfo info = new FileInfo(string.Format(@"{0}\dbmail.ini", Path.GetTempPath()));
                            if (info.IsReadOnly)
                                info.Attributes = System.IO.FileAttributes.Normal;
                            File.Delete(string.Format(@"{0}\dbmail.ini", Path.GetTempPath()));
                            if (deleteLog)
                            {
                                // The remote log is deleted through Common.DeleteFile, which
                                // returns the same codes as the download; any code not listed
                                // below gets no message.
                                int delResult = Common.DeleteFile(serverUnix, LogFilePath, usernameUnix, passwdUnix);
                                if (delResult  == 0)
                                    MessageBox.Show(
                                        MessageFactory.GetString("ErrorAccessServer"),
                                        "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                else if (delResult == 1)
                                    MessageBox.Show(
                                        MessageFactory.GetString("ErrorUnixPassword"),
                                        "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                else if (delResult == 2)
                                {
                                    MessageBox.Show(MessageFactory.GetString("WarningAccessLogFile"),
                                        "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                }
                            }
                        }
                    }
                    else if (result == 0)
                        MessageBox.Show(
                            MessageFactory.GetString("ErrorAccessServer"),
                            "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    else if (result == 1)
                        MessageBox.Show(
                            MessageFactory.GetString("ErrorUnixPassword"),
                            "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    else if (result == 2)
                    {
                        MessageBox.Show(MessageFactory.GetString("WarningAccessLogFile"),
                            "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
			}
		}
		/// <summary>
		/// After a load, enables Save, Save As, View Detail and both filters, sets the loaded title
		/// and unchecks all four filter tools to match the newly shown rows.
		/// </summary>
		private void ResetForm()
		{
			this.tbmMain.Tools["mniSave"].SharedProps.Enabled = true;
			this.tbmMain.Tools["btnSave"].SharedProps.Enabled = true;
			this.tbmMain.Tools["mniSaveAs"].SharedProps.Enabled = true;
			this.tbmMain.Tools["mniViewDetail"].SharedProps.Enabled = true;
			this.tbmMain.Tools["btnViewDetail"].SharedProps.Enabled = true;
			this.tbmMain.Tools["mniShowOk"].SharedProps.Enabled = true;
			this.tbmMain.Tools["btnShowOk"].SharedProps.Enabled = true;
			this.tbmMain.Tools["mniShowFail"].SharedProps.Enabled = true;
			this.tbmMain.Tools["btnShowFail"].SharedProps.Enabled = true;
			// The loaded title replaces any file name set by an earlier save.
			this.Text = MessageFactory.GetString("TitleMainForm");
			(this.tbmMain.Tools["mniShowOk"] as StateButtonTool).Checked = false;
			(this.tbmMain.Tools["btnShowOk"] as StateButtonTool).Checked = false;
			(this.tbmMain.Tools["mniShowFail"] as StateButtonTool).Checked = false;
			(this.tbmMain.Tools["btnShowFail"] as StateButtonTool).Checked = false;
		}
		
		/// <summary>
		/// true shows only sent rows and false shows only failed ones; the cell text must parse as
		/// a bool, which holds for the "True" and "False" values the picture list maps.
		/// </summary>
		private void ShowGrid(bool status)
		{
			if (status)
			{
				// Walks only the top-level rows of the grid's Rows collection, setting Hidden on
				// each.
				for (int i = 0; i < this.gvMailInfo.Rows.Count; i++)
					if (bool.Parse(this.gvMailInfo.Rows[i].Cells["SentStatus"].Value.ToString()))
						this.gvMailInfo.Rows[i].Hidden = false;
					else
						this.gvMailInfo.Rows[i].Hidden = true;
			}
			else
			{
				for (int i = 0; i < this.gvMailInfo.Rows.Count; i++)
					if (bool.Parse(this.gvMailInfo.Rows[i].Cells["SentStatus"].Value.ToString()))
						this.gvMailInfo.Rows[i].Hidden = true;
					else
						this.gvMailInfo.Rows[i].Hidden = false;
			}
		}

		/// <summary>
		/// Clears every filter by unhiding all top-level rows.
		/// </summary>
		private void ShowAllGrid()
		{
			for (int i = 0; i < this.gvMailInfo.Rows.Count; i++)
				this.gvMailInfo.Rows[i].Hidden = false;
		}

		/// <summary>
		/// Shows the splash form modally, blocking until it closes.
		/// </summary>
		private void DoSplash()
		{
			Splash splash = new Splash();
			splash.ShowDialog();
		}

		/// <summary>
		/// Switches the wait cursor on or off for the whole form.
		/// </summary>
		private void WaitCursorEnabled(bool enabled)
		{
			if (enabled)
				this.UseWaitCursor = true;
			else
				this.UseWaitCursor = false;

		}

        /// <summary>
        /// Swaps the conditions on a DateTime column for DateFilterCondition wrappers before the
        /// grid applies the filter.
        /// </summary>
        private void gvMailInfo_BeforeRowFilterChanged(object sender, BeforeRowFilterChangedEventArgs e)
        {
            if (e.NewColumnFilter.Column.DataType == typeof(DateTime))
            {
                // The conditions are copied out before Clear, since they are re-added from this
                // copy as wrappers.
                object[] fcList = e.NewColumnFilter.FilterConditions.All;
                e.NewColumnFilter.FilterConditions.Clear();
                for (int i = 0; i < fcList.Length; i++)
                {
                    FilterCondition fc = (FilterCondition)fcList[i];
                    // Each wrapper keeps the original operator and value, so the filter UI still
                    // shows what the user typed.
                    e.NewColumnFilter.FilterConditions.Add(new DateFilterCondition(fc));
                }
            }
        }

        /// <summary>
        /// Saves window placement and ends the login session.
        /// </summary>
        private void MainFrom_FormClosing(object sender, FormClosingEventArgs e)
        {
            // A minimized window is stored as Normal with its RestoreBounds, so the next start
            // does not open minimized or take the minimized position.
            bool minimized = this.WindowState == FormWindowState.Minimized;
            SyriRia.RegEdit.SaveSetting(m_mainFormSettings, "State", (int)(minimized ? FormWindowState.Normal : this.WindowState));
            SyriRia.RegEdit.SaveSetting(m_mainFormSettings, "Left", minimized ? this.RestoreBounds.Left : this.Left);
            SyriRia.RegEdit.SaveSetting(m_mainFormSettings, "Top", minimized ? this.RestoreBounds.Top : this.Top);
            SyriRia.RegEdit.SaveSetting(m_mainFormSettings, "Width", minimized ? this.RestoreBounds.Width : this.Width);
            SyriRia.RegEdit.SaveSetting(m_mainFormSettings, "Height", minimized ? this.RestoreBounds.Height : this.Height);
            // The session ends on every close, including the Close calls after a failed login.
            m_dblilogon.EndSession();
            
        }
        #region DbLogin
        /// <summary>
        /// Single place that sets status bar text; also the target of the session's updateStatus
        /// event.
        /// </summary>
        private void UpdateStatus(string strmsg)
        {
            this.stbMain.Text = strmsg;
        }

        /// <summary>
        /// Enables or disables the session tools; with a login, password change follows the same
        /// guest, SSO and application-login rule as EnableChangePassword.
        /// </summary>
        private void AfterLogon(bool loggedOn)
        {
            if (loggedOn)
            {
                tbmMain.Tools["mniChangeEnvironment"].SharedProps.Enabled = true;
                tbmMain.Tools["btnChangeEnvironment"].SharedProps.Enabled = true;
                //password
                if (m_dblilogon.IsGuestUser() || m_dblilogon.DefaultLoginType == Session.LoginTypes.SSOLogin || m_dblilogon.DefaultLoginType == Session.LoginTypes.ApplicationLogin)
                {
                    tbmMain.Tools["mniChangePassword"].SharedProps.Enabled = false;
                    tbmMain.Tools["btnChangePassword"].SharedProps.Enabled = false;
                }
                else
                {
                    tbmMain.Tools["mniChangePassword"].SharedProps.Enabled = true;
                    tbmMain.Tools["btnChangePassword"].SharedProps.Enabled = true;
                }
                //language
                tbmMain.Tools["mniChangeLanguage"].SharedProps.Enabled = true;
                tbmMain.Tools["btnChangeLanguage"].SharedProps.Enabled = true;
            }
            else
            {

                // Without a login, all six session tools are disabled.
                tbmMain.Tools["mniChangeEnvironment"].SharedProps.Enabled = false;
                tbmMain.Tools["mniChangePassword"].SharedProps.Enabled = false;
                tbmMain.Tools["mniChangeLanguage"].SharedProps.Enabled = false;
                tbmMain.Tools["btnChangeEnvironment"].SharedProps.Enabled = false;
                tbmMain.Tools["btnChangePassword"].SharedProps.Enabled = false;
                tbmMain.Tools["btnChangeLanguage"].SharedProps.Enabled = false;
            }
        }

        /// <summary>
        /// Authenticates, then reads the startup environment and its language; on failure it
        /// disables the session tools and closes the form.
        /// </summary>
        private void LoadSession()
        {
            UpdateStatus(MessageFactory.GetString("Authenticate_UserLogin"));
            if (DbLIAuthenticationProcess())
            {
                UpdateStatus(MessageFactory.GetString("Authenticate_Ready"));
                EnableChangePassword();
                m_runningEvn = m_dblilogon.GetStartupEnvironment();
                m_runningLanguage = m_dblilogon.GetCurLanguage(m_runningEvn);
                // Applies the environment's language with a status message, which replaces
                // Authenticate_Ready set just before.
                ChangeLanguage(m_runningLanguage);
                AfterLogon(m_dblilogon.m_loggedon);
            }
            else
            {
                AfterLogon(false);
                // Close runs from the Shown handler, so the window closes right after it appears.
                this.Close();
            }                     
        }

        /// <summary>
        /// Connects to the login server, then grants a session; false tells the caller to close.
        /// </summary>
        private bool DbLIAuthenticationProcess()
        {
            bool   result;
            string server;
            string port;

            // Server and port come from machine-wide registry settings, with "localhost" and
            // "32000" as defaults.
            server = SyriRia.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerName", "localhost");
            port = SyriRia.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerPort", "32000");

            result = m_dblilogon.Connect(server, port, 1280, 640, ref DbMailAdmin.Forms.MainForm.strerrmsg);
            if (!result)
            {
                ZALBEREN.Infrastructure.Common.MessageBoxEx.MessageBoxEx.ShowErrorMessage(DbMailAdmin.Forms.MainForm.strerrmsg, "DbLogin Authenticate");
                return false;
            }

            // A failed grant with an empty error text returns false without a message.
            if (!m_dblilogon.GrantSession("", "", null, true, ref DbMailAdmin.Forms.MainForm.strerrmsg))
            {
                if (DbMailAdmin.Forms.MainForm.strerrmsg != "")
                    ZALBEREN.Infrastructure.Common.MessageBoxEx.MessageBoxEx.ShowErrorMessage(DbMailAdmin.Forms.MainForm.strerrmsg, "DbLogin Authenticate");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Lets the user log on again through the session's manual logon dialog and updates the
        /// tools from its result code.
        /// </summary>
        private void LogbackInSelection()
        {
            string sMsg = "";
            int loginType = 3;
            int HWND = 0;
            int position = 0;
            bool bReload;
            string server = SyriRia.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerName", "localhost");
            string port = SyriRia.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerPort", "32000");
            UpdateStatus(MessageFactory.GetString("Authenticate_On") + " " + server + ":" + port);
            // The current language is set first, so the logon dialog appears in the running
            // language.
            m_dblilogon.CurrLanguage = m_runningLanguage;
            int result = m_dblilogon.DbLIManualInterventionLogon(m_dblilogon.GetUserName(), null,
                    ref HWND, ref position, ref sMsg);
            switch (result)
            {
                // 0 shows the error and disables the session tools; 1 reports no change.
                case 0:
                    ZALBEREN.Infrastructure.Common.MessageBoxEx.MessageBoxEx.ShowErrorMessage(sMsg, MessageFactory.GetString("Authenticate_DbLogin_Title"));
                    AfterLogon(false);
                    break;
                case 1:
                    UpdateStatus(MessageFactory.GetString("NoChange"));
                    break;
                // -1 closes the form, after showing any error text.
                case -1:
                    //Application exited
                    if (sMsg != "")
                    {
                        ZALBEREN.Infrastructure.Common.MessageBoxEx.MessageBoxEx.ShowErrorMessage(sMsg, "DbLogin Authenticate");
                    }
                    Close();
                    break;
                // Any other code counts as a successful logon and enables the session tools.
                default:
                    AfterLogon(true);
                    break;
            }
        }


        /// <summary>
        /// Called by the environment dialog; a new environment applies its language, then
        /// overwrites that status with NewEnvironment and the environment name.
        /// </summary>
        protected void ChangeEnvironment(string EvnName)
        {
            if (EvnName != m_runningEvn)
            {
                m_runningEvn = EvnName;
                ChangeLanguage(m_dblilogon.GetCurLanguage(m_runningEvn));
                UpdateStatus(MessageFactory.GetString("NewEnvironment") + " - " + EvnName);
            }
            else
            {
                UpdateStatus(MessageFactory.GetString("NoChange"));
            }
        }

        /// <summary>
        /// Applies a culture with a status message.
        /// </summary>
        protected void ChangeLanguage(string LanguageName)
        {
            ChangeLanguage(LanguageName, true);
        }

        /// <summary>
        /// Applies the culture to both factories even when it is unchanged, then updates
        /// m_runningLanguage and optionally the status bar.
        /// </summary>
        protected void ChangeLanguage(string LanguageName, bool bUpdateStatus)
        {
            // The name must be a valid culture name, or the CultureInfo constructor throws.
            UIFactory.Instance.ApplyCulture(new System.Globalization.CultureInfo(LanguageName));
            MessageFactory.Instance.ApplyCulture(new System.Globalization.CultureInfo(LanguageName));

            if (LanguageName == m_runningLanguage)
            {
                if (bUpdateStatus)
                {
                    UpdateStatus(MessageFactory.GetString("NoChange"));
                }
            }
            else
            {
                // Example: running "en-US" and choosing "fr-FR" stores "fr-FR" and shows
                // NewLanguage followed by the text MessageFactory holds under the key "fr-FR".
                m_runningLanguage = LanguageName;
                if (bUpdateStatus)
                {
                    UpdateStatus(MessageFactory.GetString("NewLanguage") + " - " + MessageFactory.GetString(m_runningLanguage));
                }
            }
        }

        /// <summary>
        /// Password change is disabled for guest users and for SSO or application logins, and
        /// enabled otherwise.
        /// </summary>
        protected void EnableChangePassword()
        {
            if (m_dblilogon.IsGuestUser() || m_dblilogon.DefaultLoginType == Session.LoginTypes.SSOLogin || m_dblilogon.DefaultLoginType == Session.LoginTypes.ApplicationLogin)
            {
                tbmMain.Tools["mniChangePassword"].SharedProps.Enabled = false;
                tbmMain.Tools["btnChangePassword"].SharedProps.Enabled = false;
            }
            else
            {
                tbmMain.Tools["mniChangePassword"].SharedProps.Enabled = true;
                tbmMain.Tools["btnChangePassword"].SharedProps.Enabled = true;
            }
        }
        #endregion
        #endregion
    }
}

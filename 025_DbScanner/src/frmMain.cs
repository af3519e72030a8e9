/*
 * Main scanner window that restores its saved size and position, re-authenticates users, switches
 * environment and language, and maintains the local scan batches (rename, delete, stale lock
 * cleanup, encryption, reports). Session, profiles and the batch list live in the static
 * DbScannerHelper, so logon and environment changes first reset its connection flags and profile
 * cache, then reconnect, relabel the UI and re-read batches. Batch edits share one sequence: skip
 * while auto-validation runs, secure or decrypt as needed, confirm with SafeToEditBatch, take the
 * lock with LockBatch, record the editing event, run the operation, then release the lock file.
 * The current selection (m_SelectedObject) and the grouping mode (m_ViewMode) decide which batch
 * an action targets and what is reselected afterwards.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListBar;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Win.UltraWinDock;

using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;

using SyriRia;
using DBQuery.BusinessEntity;
using DBQuery.Common;
using DbImageViewer;
using DbAcquire;
using DbCapCommon;
using DbLoginLib;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;

namespace DbScanner
{
	public partial class frmMain : System.Windows.Forms.Form
	{
		/// <summary>
		/// Grouping used for the grid and tree; after a batch is deleted it decides whether the
		/// parent profile, the destination name or nothing is reselected.
		/// </summary>
		private GroupBy m_ViewMode = GroupBy.Batch;

		private List<object> m_SelectedObjects = new List<object>();

		private DataSet m_BatchesDataSet = new DataSet();
		private DataTable m_ProfileTable = new DataTable("Profile");
		private DataTable m_DestinationTable = new DataTable("Destination");
		private DataTable m_BatchTable = new DataTable("Batch");
		private DataTable m_DocumentTable = new DataTable("Document");
		private DataTable m_PageTable = new DataTable("Page");
		private string thumbnailName = "";
		private string m_runningLanguage = "";
		private System.Windows.Forms.Form runningForm = new System.Windows.Forms.Form();
		private ExpectedBatch expectedBatch = new ExpectedBatch();
		private ExpectedBatch actualBatch = new ExpectedBatch();
		private string runningProfileId = "";
		private string oneClickId = "IdOneClickId";
		/// <summary>
		/// Names of the two active scan sources, shown in the toolbar combo captions; an empty
		/// value is shown with the localized "NotSet" text instead.
		/// </summary>
		private string m_activeScanSource1 = "";
		private string m_activeScanSource2 = "";
		private string m_activeScanSource = "";
		private ProfileLog profileLog = new ProfileLog();
		private List<string> lstInvalidBatch = new List<string>();
		/// <summary>
		/// Replaced by a new one-item list each time a batch report is opened.
		/// </summary>
		List<string> lstBatch = new List<string>();
		private List<Batch> lstSelectedBatch = new List<Batch>();
		string errMsg = "";
		DocumentSetDetail docSetDetail = new DocumentSetDetail();

		/// <summary>
		/// Setting this to true hides both the one-click and scan-wizard toolbars and false shows
		/// them again; a failure while looking up the toolbars is swallowed, so the backing flag is
		/// still updated.
		/// </summary>
		private bool missingServer
		{
			get { return m_missingServer; }
			set
			{
				m_missingServer = value;
				try
				{
					if (value)
					{
						tbmMainToolbar.Toolbars["tbmOneClickToolbar"].Visible = false;
						tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Visible = false;
					}
					else
					{
						tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Visible = true;
						tbmMainToolbar.Toolbars["tbmOneClickToolbar"].Visible = true;
					}
				}
				catch { }
			}
		}
		public string userlogin = "";
		public string userpassword = "";
		public string servername = "";
		public string serverport = "";
		public string initProfile = "";
		string oneClickKey = "";

		/****************************************************************
		 *                    METHODS                                   *
		 ****************************************************************/

		public frmMain()
		{
			// Controls must exist before the form registers itself with UIFactory and before the
			// saved geometry is applied.
			InitializeComponent();

			UIFactory.Instance.AddForm(this);
			// Window state comes from the registry and defaults to Normal when the value is
			// missing.
			WindowState = (FormWindowState)RegEdit.GetSetting(DbScannerHelper.DbScannerSetting, "State", (int)FormWindowState.Normal);

			// Position and size are only restored for a non-maximized window; the defaults place
			// it at 100,50 with a size of 1200 by 800.
			if (WindowState != FormWindowState.Maximized)
			{
				Left = RegEdit.GetSetting(DbScannerHelper.DbScannerSetting, "Left", 100);
				Top = RegEdit.GetSetting(DbScannerHelper.DbScannerSetting, "Top", 50);
				Width = RegEdit.GetSetting(DbScannerHelper.DbScannerSetting, "Width", 1200);
				Height = RegEdit.GetSetting(DbScannerHelper.DbScannerSetting, "Height", 800);
			}
		}
		
		/// <summary>
		/// Shows the DbLogin intervention dialog again and acts on its result: an error is
		/// reported, no change updates the status bar, dismissal offers to quit, and any other code
		/// is treated as a successful logon that reconnects and reloads everything.
		/// </summary>
		protected void LogbackInSelection()
		{
			string xMessage = "";
			int EnviCount = 0;
			int Curindex = 0;
			try
			{
				string DBLoginServername = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerName", "localhost");
				string DBLoginServerport = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerPort", "32000");

				WaitCursorEnabled(true);
				DbScannerHelper.m_dblilogon.CurrLanguage = m_runningLanguage;
				// EnviCount, Curindex and xMessage are filled in by the logon call; xMessage holds
				// the text shown for errors and dismissals.
				int retValue = DbScannerHelper.m_dblilogon.DbLIManualInterventionLogon("", "", ref EnviCount, ref Curindex, ref xMessage);

				if (retValue == (int)LogonRetValues.LOGON_ERROR)
				{
					MessageBoxEx.ShowErrorMessage(xMessage, "DbLogin Authenticate");
				}
				else if (retValue == (int)LogonRetValues.LOGON_NOCHANGE)
				{
					UpdateStatus(MessageFactory.GetString("NoChange"));
				}
				else if (retValue == (int)LogonRetValues.LOGON_DISMISSED)
				{
					DbScannerHelper.ClearUserCacheStuff();
					if (xMessage != "")
					{
						MessageBoxEx.ShowErrorMessage(xMessage, "DbLogin Authenticate");
					}

					// Answering No calls this method again, so the logon dialog is shown until the
					// user logs on or agrees to quit.
					if (MessageBox.Show(MessageFactory.GetString("QuitDbScanner", "Are you sure you wish to quit DbScanner?"), "", MessageBoxButtons.YesNo) == DialogResult.Yes)
					{
						Close();
						return;
					}
					else
					{
						LogbackInSelection();
					}
				}
				else if (retValue != (int)LogonRetValues.LOGON_ERROR)
				{
					DbScannerHelper.ClearUserCacheStuff();
					DbScannerHelper.m_username = DbScannerHelper.m_dblilogon.GetUserName();
					// The startup environment and its language are read from the new session
					// before ChangeLanguage runs; because m_runningLanguage is already set to that
					// language, ChangeLanguage only relabels the UI and does not report a language
					// change.
					m_runningEvn = DbScannerHelper.m_dblilogon.GetStartupEnvironment();
					m_runningLanguage = DbScannerHelper.m_dblilogon.GetCurLanguage(m_runningEvn);
					m_adminLevel = DbScannerHelper.GetUserAdminLevel();
					ChangeLanguage(m_runningLanguage);

					// Connection flags and the cached profiles are cleared first so the connect
					// calls below start from a disconnected state for the new user.
					DbScannerHelper.isConnectDbArchive = false;
					DbScannerHelper.isConnectDbCapture = false;
					DbScannerHelper.UserScanProfiles.Clear();
					DbScannerHelper._username = DbScannerHelper.m_dblilogon.GetUserName();
					// A connection is only attempted when the user's authentication allows it, so
					// an unauthorised user gets no error message here.
					if (DbScannerHelper.CheckDbArchiveAuthentication() && !DbScannerHelper.ConnectDbArchiveServer())
					{
						MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Msg_Connect_DbArchive_Error"), Application.ProductName);
					}

					if (DbScannerHelper.CheckDbCaptureAuthentication() && !DbScannerHelper.ConnectDbCaptureServer())
					{
						// Two failure cases: the server could not be reached at all, or it was
						// reached but the user may not access DbCapture.
						if (!DbScannerHelper.isConnectDbCapture)
						{
							MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Unable_Connect_DbCapture_Server"), Application.ProductName);
						}
						else if (!DbScannerHelper.m_CanAccessDbCapture)
						{
							MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Msg_NotAuthoriseDbCapture"), Application.ProductName);
						}
					}
					// Selection is reset before the batch list is re-read, so nothing from the
					// previous user stays selected during PostLogonSetup.
					ResetSelectedValue();
					RefreshBatches();
					PostLogonSetup();
					return;
				}

				WaitCursorEnabled(false);

			}
			catch (Exception ex)
			{
				// Any exception during the switch shows the full exception text and closes the
				// main window.
				MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("ERR_SWITCHING_USERS", "An error occurred switching users:") + "\r\n" + ex.ToString(), Application.ProductName);
				this.Close();
			}


		}

		public bool UseDbLogin()
		{
			// The setting defaults to "1" when absent, so DbLogin is used unless the value is
			// present and set to something other than exactly "1".
			string setting = RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbCaptureExport\Settings", "DbLogin", "1");
			bool retValue = false;

			if (setting == "1") retValue = true;

			return retValue;
		}

		protected void ChangeEnvironment(string EvnName)
		{
			// Selecting the environment already in use only reports "NoChange" and reloads
			// nothing.
			if (EvnName == m_runningEvn)
			{
				UpdateStatus(MessageFactory.GetString("NoChange"));
				return;
			}

			m_runningEvn = EvnName;
			UpdateStatus(MessageFactory.GetString("NewEnvironment") + " - " + EvnName);

			DbScannerHelper.isConnectDbArchive = false;
			DbScannerHelper.isConnectDbCapture = false;
			DbScannerHelper.UserScanProfiles.Clear();

			// The name passed in is replaced by the environment the session reports as current,
			// and the language is taken from that environment.
			DbScannerHelper.m_currEnvironment = DbScannerHelper.m_dblilogon.GetCurEvn();
			m_runningEvn = DbScannerHelper.m_currEnvironment;
			m_runningLanguage = DbScannerHelper.m_dblilogon.GetCurLanguage(m_runningEvn);

			if (DbScannerHelper.CheckDbArchiveAuthentication() && !DbScannerHelper.ConnectDbArchiveServer())
			{
				MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Msg_Connect_DbArchive_Error"), Application.ProductName);
			}

			if (DbScannerHelper.CheckDbCaptureAuthentication() && !DbScannerHelper.ConnectDbCaptureServer())
			{
				if (!DbScannerHelper.isConnectDbCapture)
				{
					MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Unable_Connect_DbCapture_Server"), Application.ProductName);
				}
				else if (!DbScannerHelper.m_CanAccessDbCapture)
				{
					MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Msg_NotAuthoriseDbCapture"), Application.ProductName);
				}
			}

			// Relabeling runs after the connection attempts so that the reloaded profiles and
			// batches below are shown with captions in the new language.
			ChangeLanguage(m_runningLanguage);

			ResetSelectedValue();

			// The first loaded profile becomes the active scan profile; with no profiles the
			// previous value is kept.
			m_ProfileList = DbScannerHelper.LoadScanProfiles(false);
			if (m_ProfileList != null && m_ProfileList.Count > 0)
			{
				m_scanProfile = m_ProfileList[0];
			}
			ReloadScanScanWizard(m_ProfileList);
			RefreshBatches();
			BuildScanWizardByBatch();
			SetUserAccessLevel();

			DbLoginLib.Session sessions = DbScannerHelper.m_dblilogon;
			// The session's status messages are routed to this form's status bar.
			sessions.updateStatus += new DbLoginLib.Util.UpdateStatus(UpdateStatus);

			// A fresh expected batch starts with the document count last entered by the user.
			expectedBatch = new ExpectedBatch();
			expectedBatch.NumOfDocument = DbScannerHelper.LastNumOfDocEntered;
			return;

		}

		/// <summary>
		/// Both UI and message cultures are switched first, because every caption set below is read
		/// through MessageFactory.GetString; an unknown culture name makes the CultureInfo
		/// constructor throw before any caption changes.
		/// </summary>
		protected void ChangeLanguage(string LanguageName)
		{
			UIFactory.Instance.ApplyCulture(new CultureInfo(LanguageName));
			MessageFactory.Instance.ApplyCulture(new CultureInfo(LanguageName));
			ComboBoxTool comboScanSources1tool = (tbmMainToolbar.Tools["cboScanSources1"] as ComboBoxTool);
			if (!string.IsNullOrEmpty(m_activeScanSource1))
			{
				// Example: with source 1 set to "Fujitsu", the caption is the localized
				// "ScanSource" pattern filled with "1" followed by " (Fujitsu)".
				comboScanSources1tool.SharedProps.Caption = string.Format(MessageFactory.GetString("ScanSource"), "1") + string.Format(" ({0})", m_activeScanSource1);
			}
			else
			{
				comboScanSources1tool.SharedProps.Caption = string.Format(MessageFactory.GetString("ScanSource"), "1") + string.Format(" ({0})", MessageFactory.GetString("NotSet"));
			}

			ComboBoxTool comboScanSources2tool = (tbmMainToolbar.Tools["cboScanSources2"] as ComboBoxTool);
			if (!string.IsNullOrEmpty(m_activeScanSource2))
			{
				comboScanSources2tool.SharedProps.Caption = string.Format(MessageFactory.GetString("ScanSource"), "2") + string.Format(" ({0})", m_activeScanSource2);
			}
			else
			{
				comboScanSources2tool.SharedProps.Caption = string.Format(MessageFactory.GetString("ScanSource"), "2") + string.Format(" ({0})", MessageFactory.GetString("NotSet"));
			}

			ultraDockManager1.PaneFromControl(this.panelTagData).Text = MessageFactory.GetString("Tag_Data");
			ultraDockManager1.PaneFromControl(this.panelThumbnails).Text = MessageFactory.GetString("Thumbnails");
			ultraDockManager1.PaneFromControl(this.panelDocuments).Text = MessageFactory.GetString("Tree_View");

			lvTagData.MainColumn.Text = MessageFactory.GetString("FieldName");
			lvTagData.SubItemColumns[0].Text = MessageFactory.GetString("FieldValue");

			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Text = MessageFactory.GetString("ScanWizardToolbar");
			tbmMainToolbar.Toolbars["batchToolbar"].Text = MessageFactory.GetString("mainToolbar");
			tbmMainToolbar.Toolbars["activeSourceToolbar"].Text = MessageFactory.GetString("activeSourceToolbar");

			PopulateGroupByComboBoxTool();
			PopulateThumbnailImageSizesComboBoxTool();

			// The grid is only regrouped here once the group-by combo has finished initialising.
			if (!comboInit)
			{
				GroupByComboBox_ToolValueChanged();
			}

			// The status bar keeps a "NewUser" message instead of overwriting it with "NoChange"
			// or "NewLanguage".
			if (LanguageName == m_runningLanguage)
			{
				if (statusBar.Text != MessageFactory.GetString("NewUser"))
				{
					UpdateStatus(MessageFactory.GetString("NoChange"));
				}
				return;
			}
			
			m_runningLanguage = LanguageName;
			
			if (statusBar.Text != MessageFactory.GetString("NewUser"))
			{
				UpdateStatus(MessageFactory.GetString("NewLanguage") + " - " + MessageFactory.GetString(m_runningLanguage));
			}
		}

		private void UpdateStatus(string strmsg)
		{
			statusBar.Text = strmsg;
		}

		private void RefreshBatches()
		{
			// No refresh is done while automatic validation is running, so the batch list is not
			// re-read under it.
			if (bAutoValidateInProgress)
			{
				return;
			}
			RefreshScanBatches(true);
		}

		private void RefreshScanBatches(bool bShowErrMsg)
		{
			// Batches are read first, then the event id and the profile logs, and only then is the
			// grid rebuilt by regrouping it.
			DbScannerHelper.ReadBatches(false, bShowErrMsg);
			DbScannerHelper.SetEventID();
			DbScannerHelper.GetAllProfilesLog();
			GroupByComboBox_ToolValueChanged();
			// With no active row after the rebuild, the tag and detail lists are emptied so they
			// do not keep showing a batch that is no longer selected.
			if (gridMain.ActiveRow == null)
			{
				lvTagData.Items.Clear();
				lvwDetail.Items.Clear();
			}
		}

		/// <summary>
		/// returns true if profile destination is not unassigned 
		/// or if the current profile has a document type assigned via TWAIN or HYLAFAX  
		/// </summary>
		/// <returns></returns>
		private bool CheckProfileAccess()
		{
			// Without an active scan profile, access is denied.
			if (m_scanProfile == null)
			{
				return false;
			}

			if (m_scanProfile.Destination != DestinationType.Indeterminate)
			{
				return true;
			}

			// page must have a valid document type
			bool docTypePermitted = false;
			// Example: a first table named "Invoices" matches a document type "INVOICES", because
			// the comparison ignores case under the current culture.
			foreach (DocumentType docType in DbScannerHelper._session.DocumentTypes.DocumentTypeList)
			{
				if (docType.DocumentTypeName.Equals(m_scanProfile.Tables[0].TableName, StringComparison.CurrentCultureIgnoreCase))
				{
					docTypePermitted = true;
					break;
				}
			}

			if (docTypePermitted == false)
			{
				return false;
			}

			return true;
		}

		private void SecureDocuments()
		{
			bool bCancelling = false;
			string sPath = string.Empty;
			// Key dimension comes from the DbArchive encryption level and defaults to 0 when the
			// value is missing.
			int sKeyDim = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbArchive\Main", "EncryptionLevel", 0);

			// All cached batches and then both export folders are encrypted; bCancelling and sPath
			// are passed by reference through all three calls.
			DbScannerHelper.EncryptBatches(DbScannerHelper.Batches, sKeyDim, ref bCancelling);

			string sExportFolder = DbScannerHelper.BatchExportToDbArchiveFolder;
			DbScannerHelper.EncryptFolders(sExportFolder, sKeyDim, ref bCancelling, ref sPath);

			string sDbCaptureExportFolder = DbScannerHelper.BatchExportToDbCaptureFolder;
			DbScannerHelper.EncryptFolders(sDbCaptureExportFolder, sKeyDim, ref bCancelling, ref sPath);
		}

		private void DeleteStaleLocks()
		{
			WaitCursorEnabled(true);

			string strBatchesDir = "";
			// If the batch directory is not configured or missing, the method returns silently
			// without showing a message.
			DbScannerHelper.GetBatchDir(ref strBatchesDir);
			if (!Directory.Exists(strBatchesDir))
			{
				WaitCursorEnabled(false);
				return;
			}
			string[] strLockFiles = Directory.GetFiles(strBatchesDir, "*.lck");
			if (strLockFiles == null || strLockFiles.Length == 0)
			{
				ZALBEREN.Infrastructure.Common.MessageBoxEx.MessageBoxEx.ShowInformationMessage(MessageFactory.GetString("No_Lock_Files_Found"), MessageFactory.GetString("Delete_Lock_Files"));
				WaitCursorEnabled(false);
				return;
			}
			string pList = string.Empty;
			// The confirmation text is sized to the number of lock files: above 60 only the
			// directory and the count are listed; from 16 to 60 file names are laid out four per
			// line, separated by tabs; 15 or fewer are listed as full paths, one per line.
			if (strLockFiles.Length > 60)
			{
				pList = strBatchesDir + Environment.NewLine;
				pList = pList + "********************" + Environment.NewLine;
				pList = pList + strLockFiles.Length + " lck" + Environment.NewLine;
				pList = pList + "********************" + Environment.NewLine;
			}
			else if (strLockFiles.Length > 15)
			{
				int rcnt = 0;
				pList = strBatchesDir + Environment.NewLine;
				foreach (string sFile in strLockFiles)
				{
					rcnt += 1;
					pList = pList + Path.GetFileName(sFile) + Microsoft.VisualBasic.Strings.Chr(9);
					// Example: 20 lock files give five lines of four names each under the
					// directory heading.
					if (rcnt % 4 == 0) pList += Environment.NewLine;
				}
			}
			else
			{
				foreach (string s in strLockFiles)
				{
					pList = pList + s + Environment.NewLine;
				}
			}

			string Msg = MessageFactory.GetString("Found_Following_Locks") + Environment.NewLine + pList + Environment.NewLine + MessageFactory.GetString("Delete_Stale_Locks_Confirm");
			DialogResult answer = MessageBox.Show(Msg, MessageFactory.GetString("Delete_Lock_Files"), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
			if (answer == DialogResult.Yes)
			{
				// Every listed lock file is deleted without checking who owns it; the batches are
				// then re-read with error messages suppressed.
				foreach (string pFile in strLockFiles)
				{
					File.Delete(pFile);
				}
				RefreshScanBatches(false);
			}
			WaitCursorEnabled(false);
		}

		/// <summary>
		/// method will get a batch lock if possible and check locked by current user before rename is performed
		/// </summary>
		private void RenameBatchGetLock()
		{
			// Only a single selected batch can be renamed; any other selection returns without
			// doing anything.
			Batch selBatch = m_SelectedObject as Batch; // currently only rename of 1 batch is allowed

			if (bAutoValidateInProgress || selBatch == null)
			{
				return;
			}
			bool bEncrypt = false;
			// bEncrypt comes back true when the user cancelled decrypting the previously used
			// batch, and the rename is then abandoned.
			DbScannerHelper.PreviousBatchEncryptionCheck(false, selBatch, ref bEncrypt);
			if (bEncrypt) // Decryption was cancelled
			{
				return;
			}

			if (!DbScannerHelper.CurrentBatchEncryptionCheck(selBatch))
			{
				return;
			}

			WaitCursorEnabled(true);

			string OldBatchName = selBatch.Name;

			string sRenameBatch = MessageFactory.GetString("Batch_Rename");

			// The lock is only attempted once the batch is found safe to edit, because the &&
			// skips LockBatch otherwise.
			if (DbScannerHelper.SafeToEditBatch(selBatch, sRenameBatch) && DbScannerHelper.LockBatch(selBatch, sRenameBatch))
			{
				LockFile fLock = new LockFile();

				if (RenameBatch(selBatch))
				{
					DbScannerHelper.BatchRecordEditingEvent(selBatch.Name, sRenameBatch);
					if (DbScannerHelper.WriteBatch(selBatch, true))
					{
						UpdateTreeViewLayoutDisplay();
						// The lock file was created under the old batch name, so after a
						// successful rename and write it is removed by that old name.
						fLock.SetLockBatchId(DbScannerHelper.DbScannerSetting, OldBatchName);
						fLock.DeleteLockFile();
					}
				}
				else
				{
					// On a failed or cancelled rename the batch keeps its name, so the lock is
					// released under its current name.
					fLock.SetLockBatchId(DbScannerHelper.DbScannerSetting, selBatch.Name);
					fLock.DeleteLockFile();
				}


			}

			WaitCursorEnabled(false);
		}

		/// <summary>
		/// method will not only do the batch rename it will also ask for input from user as to what new batch name should be and do error checking
		/// </summary>
		/// <param name="batch">batch to be renamed</param>
		private bool RenameBatch(Batch batch)
		{
			frmInputBox inputBox = new frmInputBox(MessageFactory.GetString("Batch_Rename"), MessageFactory.GetString("Batch_Enter_New_Name"));
			inputBox.UpdatedValue = batch.Name;
			string newBatchName = string.Empty;
			bool stopVal = false;
			// The dialog is shown again after each validation error, keeping the typed value and
			// showing the error text; OK with an empty or unchanged name, Cancel, or a failed
			// Rename all end the loop with false.
			do
			{
				DialogResult result = inputBox.ShowDialog();
				if (result == DialogResult.OK)
				{
					newBatchName = inputBox.UpdatedValue;

					// The comparison ignores case, so renaming "Batch1" to "BATCH1" counts as no
					// change.
					if (string.IsNullOrEmpty(newBatchName) || newBatchName.ToUpper() == batch.Name.ToUpper())
					{
						return false;
					}

					// The lock is checked again after the user confirms, because it may have been
					// lost while the dialog was open.
					if (!DbScannerHelper.BatchLockedByCurrentUser(batch.Name))
					{
						inputBox.SetError(MessageFactory.GetString("Batch_LostData_Warning"));
						continue;
					}

					// "NEW BATCH" is refused in any letter case.
					if (newBatchName.ToUpper() == "NEW BATCH")
					{
						inputBox.SetError(MessageFactory.GetString("Batch_Rename_ReservedName_Error"));
						continue;
					}

					if (DbScannerHelper.BatchExists(newBatchName))
					{
						inputBox.SetError(string.Format(MessageFactory.GetString("Batch_Rename_ExistedName_Error"), newBatchName));
						continue;
					}

					if (batch.Rename(newBatchName))
					{
						return true;
					}
					else
					{
						stopVal = true;
						break;
					}
				}
				else
				{
					stopVal = true;
					break;
				}

			} while (!stopVal);

			return false;
		}

		/// <summary>
		/// method will get a batch lock if possible and check locked by current user before deletion is performed
		/// </summary>
		/// <param name="selectedBatch">Batch to delete</param>
		public void DeleteBatchGetLock(Batch selectedBatch)
		{
			if (bAutoValidateInProgress || selectedBatch == null)
			{
				return;
			}

			// If encryption is enabled and this batch is not yet encrypted, it is secured before
			// deletion; cancelling that step aborts the delete before any lock is taken.
			int sKeyDim = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbArchive\Main", "EncryptionLevel", 0);
			if (sKeyDim > 0 && !DbScannerHelper.BatchEncrypted(selectedBatch))
			{
				bool bCancelling = false;
				string sPath = string.Empty;
				string sMsg = string.Format(MessageFactory.GetString("Secure_Batch"), selectedBatch.Name);
				DbScannerHelper.EncryptBatchProcess(selectedBatch, sMsg, sKeyDim, ref bCancelling, ref sPath);
				if (bCancelling)
				{
					return;
				}
			}
			WaitCursorEnabled(true);
			string sDelBatch = MessageFactory.GetString("Delete_Operation");
			// The lock is only taken after the safe-to-edit check passes, and its description
			// includes the batch name.
			if(DbScannerHelper.SafeToEditBatch(selectedBatch, sDelBatch) && 
				DbScannerHelper.LockBatch(selectedBatch, sDelBatch + " " + selectedBatch.Name))
			{
				DbScannerHelper.BatchRecordEditingEvent(selectedBatch.Name, sDelBatch);
				// A successful delete clears the selection; a refused or failed delete releases
				// the lock this user took.
				if (DeleteBatch(selectedBatch, true))
				{
					m_SelectedObject = null;
				}
				else
				{
					ReleaseOwnBatchLock(selectedBatch.Name);
				}
			}

			WaitCursorEnabled(false);
		}


		/// <summary>
		/// method will get a batch lock if possible and check locked by current user before deletion is performed
		/// </summary>
		private void DeleteBatchGetLock()
		{
			// Parameterless form of the delete that acts on the current selection and, on success,
			// also reselects the batch's parent group and refreshes the tree.
			Batch selBatch = m_SelectedObject as Batch; // currently only delete of 1 batch is allowed

			if (bAutoValidateInProgress || selBatch == null)
			{
				return;
			}

			int sKeyDim = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbArchive\Main", "EncryptionLevel", 0);
			if (sKeyDim > 0 && !DbScannerHelper.BatchEncrypted(selBatch))
			{
				bool bCancelling = false;
				string sPath = string.Empty;
				string sMsg = string.Format(MessageFactory.GetString("Secure_Batch"), selBatch.Name);
				DbScannerHelper.EncryptBatchProcess(selBatch, sMsg, sKeyDim, ref bCancelling, ref sPath);
				if (bCancelling)
				{
					return;
				}
			}

			WaitCursorEnabled(true);

			string sDelBatch = MessageFactory.GetString("Delete_Operation");
			if (DbScannerHelper.SafeToEditBatch(selBatch, sDelBatch) &&
				DbScannerHelper.LockBatch(selBatch, sDelBatch + " " + selBatch.Name))
			{
				DbScannerHelper.BatchRecordEditingEvent(selBatch.Name, sDelBatch);
				if (DeleteBatch(selBatch, true))
				{
					m_SelectedObject = null;
					// In Profile view the batch's profile is selected and in Destination view its
					// destination name, so the tree keeps a valid selection; in Batch view nothing
					// stays selected.
					if (m_ViewMode == GroupBy.Profile)
					{
						m_SelectedObject = DbScannerHelper.FindProfile(selBatch.ProfileName);
					}
					else if (m_ViewMode == GroupBy.Destination)
					{
						m_SelectedObject = selBatch.DestinationsName;
					}
					UpdateTreeViewLayoutDisplay();
				}
				else
				{
					// Thumbnails are reloaded because DeleteBatch may already have cleared them
					// before it failed.
					FillThumbnailImagesData(m_ViewMode);
					ReleaseOwnBatchLock(selBatch.Name);
				}
			}
			WaitCursorEnabled(false);
			// With no batches left in the grid, the scan wizard toolbar is switched off.
			if (gridMain.Rows.Count == 0)
			{
				UpdateScanWizardToolbarStatus(false);
			}
		}

		/// <summary>
		/// Removes the batch's lock file when this user holds it, as after a delete that failed.
		/// </summary>
		private void ReleaseOwnBatchLock(string batchName)
		{
			// Another user's lock file is left untouched.
			if (DbScannerHelper.BatchLockedByCurrentUser(batchName))
			{
				LockFile fLock = new LockFile();
				fLock.SetLockBatchId(DbScannerHelper.DbScannerSetting, batchName);
				fLock.DeleteLockFile();
			}
		}



		/// <summary>
		/// method will not only do the batch deletion it will also ask for input from user as to why the batch is being deleted and do error checking
		/// </summary>
		/// <param name="batch">batch to be deleted</param>
		public bool DeleteBatch(Batch batch, bool removeFiles)
		{
			frmInputBox inputBox = new frmInputBox(MessageFactory.GetString("Batch_Delete"), MessageFactory.GetString("Batch_Delete_Confirm"));
			DialogResult dialogResult;
			// A batch with no documents skips the reason prompt and records "Empty batch" as its
			// reason.
			if (batch.Documents.Count > 0)
			{
				dialogResult = inputBox.ShowDialog();
			}
			else
			{
				dialogResult = DialogResult.OK;
				inputBox.UpdatedValue = MessageFactory.GetString("EmptyBatch", "Empty batch");
			}
			if (dialogResult == DialogResult.OK)
			{
				string deleteReason = "";
				bool delete = false;
				// With removeFiles set, the lock is checked again, thumbnails are cleared, and
				// every file is copied into a folder named after the batch under the
				// deleted-batches folder, overwriting earlier copies; any exception while copying
				// cancels the delete.
				if (removeFiles)
				{
					if (!DbScannerHelper.BatchLockedByCurrentUser(batch.Name))
					{
						MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Batch_LostData_Warning"), MessageFactory.GetString("Batch_Delete"));
						return false;
					}
					ClearThumbnailImagesData();
					delete = true;
					deleteReason = inputBox.UpdatedValue;
					try
					{
						string deleteBatchLocation = DbScannerHelper.BatchDeletedFolder;
						deleteBatchLocation = Path.Combine(deleteBatchLocation, batch.Name);
						if (!Directory.Exists(deleteBatchLocation))
						{
							Directory.CreateDirectory(deleteBatchLocation);
						}

						foreach (string f in Directory.GetFiles(batch.Path))
						{
							string filename = Path.GetFileName(f);
							string newFilename = Path.Combine(deleteBatchLocation, filename);
							File.Copy(f, newFilename, true);
						}
					}
					catch
					{
						MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Batch_Delete_Error"), MessageFactory.GetString("Batch_Delete"));
						return false;
					}
				}
				// Logging only happens when files were removed; otherwise the batch is deleted
				// with an empty reason and no log line is written.
				if (delete)
				{
					DateTime screateDate = DateTime.Now;
					// "/" in a custom format is replaced by the culture's date separator, and "hh"
					// gives the hour on a 12-hour clock, so 14:05:09 is written as 02:05:09.
					string deleteDate = screateDate.ToString("dd/MM/yyyy");
					string deleteTime = DateTime.Now.ToString("hh:mm:ss");
					string deleteUser = DbScannerHelper._username;

					string logfile = "";
					// Without a configured batch directory, no log can be written and the delete
					// stops before batch.Delete is called.
					if (!DbScannerHelper.GetBatchDir(ref logfile))
					{
						MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Batches_Directory_Not_Configure"), MessageFactory.GetString("Create_Lock_File"));
						return false;
					}
					logfile = Path.Combine(logfile, "DbScanner.log");
					StreamWriter SW = File.AppendText(logfile);
					// With no scan user or no current user name only the name, document count and
					// a "NoUserInformation" note are written; otherwise the line holds name, scan
					// date, scan time, scan user, document count, delete date, delete time,
					// deleting user and "DELETED".
					if (string.IsNullOrEmpty(batch.ScanUser) || string.IsNullOrEmpty(DbScannerHelper._username))
					{
						SW.WriteLine(batch.Name + "," + batch.Documents.Count.ToString() + "," + MessageFactory.GetString("NoUserInformation"));
					}
					else
					{
						SW.WriteLine(batch.Name + "," + batch.ScanDate + "," + batch.ScanTime + "," + batch.ScanUser + "," + batch.Documents.Count.ToString() + "," + deleteDate + "," + deleteTime + "," + deleteUser + ",DELETED");
					}
					SW.Close();

				}
				// The batch leaves the cached batch list and the batch log only when its own
				// Delete succeeds.
				if (batch.Delete(deleteReason))
				{
					DbScannerHelper.Batches.Remove(batch);
					DbScannerHelper.UpdateLogBatch(batch.Name);
					return true;
				}
			}
			return false;
		}

		private void ViewBatchReport()
		{
			Batch batch = (m_SelectedObject as Batch);
			if (batch != null)
			{
				string sViewBatchReport = MessageFactory.GetString("View_Batch_Report");
				// The report only needs the safe-to-edit check; no lock is taken, and the report
				// is shown as a modal dialog for this one batch.
				if (DbScannerHelper.SafeToEditBatch(batch, sViewBatchReport))
				{
					lstBatch = new List<string>();
					lstBatch.Add(batch.Name);

					frmViewBatchReport viewBatchReport = new frmViewBatchReport(lstBatch);
					viewBatchReport.ShowDialog();
				}
			}
		}

	}
}

/*
 * Dispatches the main form's menu, toolbar and context-menu commands by tool key. A command whose
 * tool is hidden or disabled is dropped at once. Otherwise a single switch calls a form method, or
 * opens a modal dialog and applies its result to toolbar combos, captions and shared
 * DbScannerHelper state. Keys stacked on one case (mni menu items, tbi toolbar buttons, cmi
 * context-menu items) run the same action. Unless the early check returns, the scan wizard is
 * rebuilt at the end, even for keys that no case matches.
 */
using System;
using System.Text;
using System.Data;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Drawing;
using System.Resources;
using System.Configuration;
using System.Collections;
using Microsoft.VisualBasic;
using Infragistics.Win;
using Infragistics.Win.UltraWinListBar;
using Infragistics.Win.UltraWinToolbars;
using GraphicsUnit = System.Drawing.GraphicsUnit;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using Infragistics.Shared;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinTabControl;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using DbLoginLib;
using DbLoginLib.Util;
using ZALBEREN.Globalization;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using SyriRia;

namespace DbScanner
{
    /// <summary>
    /// DbScanner main form.
    /// </summary>
    public partial class frmMain : Form
    {
        /// <summary>
        /// Execute the specified command.
        /// </summary>
        /// <param name="key">Command.</param>
        private void ExecuteCommand(string key)
        {
            // Any exception from looking up the tool, for example a key that is not in the toolbar
            // manager's collection, is swallowed here. The command then still reaches the switch.
            try
            {
                // Returning here also skips the final BuildScanWizardByBatch call, so a hidden or
                // disabled tool leaves the wizard untouched.
                if (!tbmMainToolbar.Tools[key].SharedProps.Visible) { return; }
                if (!tbmMainToolbar.Tools[key].SharedProps.Enabled) { return; }
            }
            catch { }

            // Case labels are compared as exact, case-sensitive strings. An unmatched key does
            // nothing in the switch but still falls through to the wizard rebuild below.
            switch (key)
            {
                case "mniRefreshBatches":
                case "tbiRefreshBatches":
                    RefreshBatches();
                    break;
                case "mniSecureBatches":
                    SecureDocuments();
                    break;
                case "mniExit":
                    Application.Exit();
                    break;
                case "mniSelectScanSourceAndProfile":
                    // Only "ScanSource1" selects source 1 here; any other value of
                    // m_activeScanSource, including null, is treated as source 2 when the dialog
                    // is preset.
                    frmScanProfileSelection frmSSP = new frmScanProfileSelection();
                    ToolsCollectionBase tc;
                    ComboBoxTool cb;
                    if (m_activeScanSource == "ScanSource1")
                    {
                        frmSSP.SelectedProfile = m_activeScanProfile1;
                        tc = tbmMainToolbar.Tools;
                        cb = tc["cboScanSources1"] as ComboBoxTool;
                    }
                    else
                    {
                        frmSSP.SelectedProfile = m_activeScanProfile2;
                        tc = tbmMainToolbar.Tools;
                        cb = tc["cboScanSources2"] as ComboBoxTool;
                    }
                    frmSSP.SelectedScanSource = m_activeScanSource;
                    // The dialog can return a different source from the one it was opened with. So
                    // after OK, the target combo is chosen again from the dialog's
                    // SelectedScanSource rather than from m_activeScanSource.
                    if (frmSSP.ShowDialog(this) == DialogResult.OK)
                    {
                        ScanProfile profile = frmSSP.SelectedProfile;
                        // This break leaves the whole switch, so the combo keeps its old value,
                        // but the wizard rebuild at the end still runs.
                        if (profile == null) { break; }

                        if (frmSSP.SelectedScanSource == "ScanSource1")
                        {
                            tc = tbmMainToolbar.Tools;
                            cb = tc["cboScanSources1"] as ComboBoxTool;
                            // When the user marks the chosen source as active, it is displayed as
                            // active. The first argument selects the source: true for source 1,
                            // false for source 2.
                            if (frmSSP.IsActiveSource) { DisplayActiveScanSource(true, true); }
                        }
                        else
                        {
                            tc = tbmMainToolbar.Tools;
                            cb = tc["cboScanSources2"] as ComboBoxTool;
                            if (frmSSP.IsActiveSource) { DisplayActiveScanSource(false, true); }
                        }

                        // Setting the combo's Value to the profile id selects that profile in the
                        // chosen source's combo.
                        cb.Value = profile.ProfileId;
                    }
                    break;
                case "mniServerSetUp":
                case "tbiServerConfiguration":
                    frmConfigureServerSetUp frmConfigServerSetUp = new frmConfigureServerSetUp();
                    bool done = false;
                    // The server settings are captured once, before the loop. A later cancel
                    // therefore restores the values from before the first dialog, even if an
                    // earlier OK round in this loop has already changed them.
                    string tmpDbCaptureServer = DbScannerHelper.DbCaptureServer;
                    int tmpDbCapturePort = DbScannerHelper.DbCapturePort;
                    string tmpDbArchiveServer = DbScannerHelper.DbArchiveServer;
                    int tmpDbArchivePort = DbScannerHelper.DbArchivePort;
                    bool isChangedServerInfo = false;
                    
                    // The dialog reopens until either an OK round connects to every server whose
                    // authentication check passes, or the user cancels.
                    while (!done)
                    {
                        frmConfigServerSetUp.ShowDialog(this);
                        if (frmConfigServerSetUp.OKProcess)
                        {
                            // The connection flags and the cached user profiles are reset before
                            // reconnecting, so LoadScanProfiles below reads profiles for the new
                            // servers instead of stale ones.
                            DbScannerHelper.isConnectDbArchive = false;
                            DbScannerHelper.isConnectDbCapture = false;
                            DbScannerHelper.UserScanProfiles.Clear();
                            isChangedServerInfo = true;
                            done = true;
                            // The && short-circuits, so a connection is attempted only when its
                            // authentication check returns true; a server that fails the check
                            // counts as done. Example: archive connects, capture fails, so done is
                            // false, missingServer becomes true and the dialog shows again.
                            if ((DbScannerHelper.CheckDbArchiveAuthentication()) && (!DbScannerHelper.ConnectDbArchiveServer()))
                            {
                                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Unable_Connect_DbArchive_Server", "Unable to connect to DbArchive Server"));
                                done = false;
                            }
                            if ((DbScannerHelper.CheckDbCaptureAuthentication()) && (!DbScannerHelper.ConnectDbCaptureServer()))
                            {
                                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Unable_Connect_DbCapture_Server", "Unable to connect to DbCapture Server"));
                                done = false;
                            }
                            // missingServer ends up true after an OK round with a failed
                            // connection and false after a fully successful one.
                            missingServer = !done;
                        }
                        else
                        {
                            DbScannerHelper.DbArchiveServer = tmpDbArchiveServer;
                            DbScannerHelper.DbArchivePort = tmpDbArchivePort;

                            DbScannerHelper.DbCaptureServer = tmpDbCaptureServer;
                            DbScannerHelper.DbCapturePort = tmpDbCapturePort;

                            // Cancelling restores the saved servers, disables the toolbars and
                            // resets the selected values.
                            EnableAllToolbars(false);
                            ResetSelectedValue();
                            // isChangedServerInfo is true only if an earlier OK round changed the
                            // settings. In that case batches loaded from those servers are
                            // cleared, because the restored settings may no longer match them.
                            if (isChangedServerInfo)
                            {
                                DbScannerHelper.Batches.Clear();
                            }
                            // This break leaves only the while loop, not the switch. The profile
                            // reload and toolbar re-enable below run after both a successful OK
                            // and a cancel.
                            break;
                        }
                    }
                    // Profiles are reloaded without the false-flag variant's extras, and the
                    // wizard is rebuilt from that list. This runs after the user profile cache was
                    // cleared above on any OK round.
                    m_ProfileList = DbScannerHelper.LoadScanProfiles(false);
                    EnableAllToolbars(true);
                    ReloadScanScanWizard(m_ProfileList);
                    break;
                case "mniFileLocations":
                    frmConfigureFileLocations frmFileLocations = new frmConfigureFileLocations();
                    // The file-location dialog receives the current admin level.
                    frmFileLocations.m_adminLevel = m_adminLevel;
                    if (frmFileLocations.ShowDialog(this) == DialogResult.OK)
                    {
                        UpdateToolbarControls();
                        // After OK, the active-source toolbar is hidden whenever
                        // DbScannerHelper.ValidationStation is true, and shown otherwise.
                        tbmMainToolbar.Toolbars["activeSourceToolbar"].Visible = !DbScannerHelper.ValidationStation;
                    }
                    break;
                case "mniOptions":
                    frmConfigureOptions frmConfigOptions = new frmConfigureOptions();
                    frmConfigOptions.ShowDialog(this);
                    // OkClicked is read from the dialog itself rather than from the ShowDialog
                    // result.
                    if (frmConfigOptions.OkClicked)
                    {
                        UpdateToolbarControls();
                    }
                    break;
                case "tbiConfigureScanProfiles":
                case "mniAddEditLocalScanProfile":
                    frmConfigScanProfiles frmConfigScanProfiles = new frmConfigScanProfiles();
                    // IsGlobal false opens the local profile editor; the global case below differs
                    // only in IsGlobal being true. IsEdited starts false each time.
                    frmConfigScanProfiles.IsGlobal = false;
                    frmConfigScanProfiles.IsEdited = false;
                    frmConfigScanProfiles.m_adminLevel = m_adminLevel;
                    // Subscribing ReloadScanScanWizard lets the dialog rebuild the main form's
                    // wizard while it is still open, whenever it raises that event.
                    frmConfigScanProfiles.OnReloadScanScanWizard += new frmConfigScanProfiles.ReloadScanScanWizard(this.ReloadScanScanWizard);
                    frmConfigScanProfiles.ShowDialog(this);
                    // A form shown with ShowDialog is not disposed when it closes, so it is
                    // disposed explicitly after it returns.
                    frmConfigScanProfiles.Dispose();
                    break;
                case "mniAddEditGlobalScanProfile":
                    frmConfigScanProfiles frmGlobalConfigScanProfiles = new frmConfigScanProfiles();
                    frmGlobalConfigScanProfiles.IsGlobal = true;
                    frmGlobalConfigScanProfiles.IsEdited = false;
                    frmGlobalConfigScanProfiles.OnReloadScanScanWizard += new frmConfigScanProfiles.ReloadScanScanWizard(this.ReloadScanScanWizard);
                    frmGlobalConfigScanProfiles.m_adminLevel = m_adminLevel;
                    frmGlobalConfigScanProfiles.ShowDialog(this);
                    frmGlobalConfigScanProfiles.Dispose();
                    break;
                case "tbiConfigureScanSource":
                    string folder = DbScannerHelper.SourceFolder;
                    string importFolder = DbScannerHelper.DefaultFileImportFolder;
                    // The source folder and default import folder come from DbScannerHelper, along
                    // with whether colour scanning is permitted. The mniManageSource case below
                    // makes the same call.
                    dbImageAcquire1.ManageSources(folder, importFolder, DbScannerHelper.ColourPermitted);

                    break;
                case "mniDefineSource1":
                    frmSelectScanSource frmSelect1 = new frmSelectScanSource();
                    // The selection dialog is preset with the current source-1 device name.
                    frmSelect1.SelectedSource = m_activeScanSource1;
                    if (frmSelect1.ShowDialog(this) == DialogResult.OK)
                    {
                        this.m_activeScanSource1 = frmSelect1.SelectedSource;

                        tc = tbmMainToolbar.Tools;
                        // The caption joins the localized "ScanSource" format, filled with "1", to
                        // the selected device name in parentheses. For a format "Scan Source {0}"
                        // and device "Dev", it reads "Scan Source 1 (Dev)".
                        tc["cboScanSources1"].SharedProps.Caption = String.Format(MessageFactory.GetString("ScanSource"), "1") + String.Format(" ({0})", m_activeScanSource1);
                        // Defining a source also makes it DbScannerHelper's active scan source,
                        // after which the helper's source and profile settings are refreshed.
                        DbScannerHelper.ActiveScanSource = m_activeScanSource1;
                        UpdateDbScannerHelperSourceProfile();
                    }
                    break;
                case "mniDefineSource2":
                    frmSelectScanSource frmSelect2 = new frmSelectScanSource();
                    frmSelect2.SelectedSource = m_activeScanSource2;
                    if (frmSelect2.ShowDialog(this) == DialogResult.OK)
                    {
                        this.m_activeScanSource2 = frmSelect2.SelectedSource;

                        tc = tbmMainToolbar.Tools;
                        // As for source 1, the caption gets "2" and source 2's device name, and
                        // source 2 becomes the helper's active scan source.
                        tc["cboScanSources2"].SharedProps.Caption = String.Format(MessageFactory.GetString("ScanSource"), "2") + String.Format(" ({0})", m_activeScanSource2);
                        DbScannerHelper.ActiveScanSource = m_activeScanSource2;
                        UpdateDbScannerHelperSourceProfile();
                    }
                    break;
                case "mniAssignProfileToSource1":
                    frmSelectScanProfiles frmSelectProfile1 = new frmSelectScanProfiles();
                    // ScanSource is passed as the string "1", not as "ScanSource1" as in the
                    // profile-selection case above. This dialog is shown without an owner window.
                    frmSelectProfile1.ScanSource = "1";
                    if (frmSelectProfile1.ShowDialog() == DialogResult.OK)
                    {
                        tc = tbmMainToolbar.Tools;
                        cb = tc["cboScanSources1"] as ComboBoxTool;

                        ScanProfile profile = frmSelectProfile1.SelectedProfile;
                        // A null profile leaves the source-1 combo unchanged and exits the switch.
                        if (profile == null) { break; }

                        cb.Value = profile.ProfileId;
                    }
                    break;
                case "mniAssignProfileToSource2":
                    frmSelectScanProfiles frmSelectProfile2 = new frmSelectScanProfiles();
                    frmSelectProfile2.ScanSource = "2";
                    if (frmSelectProfile2.ShowDialog() == DialogResult.OK)
                    {
                        tc = tbmMainToolbar.Tools;
                        cb = tc["cboScanSources2"] as ComboBoxTool;

                        ScanProfile profile = frmSelectProfile2.SelectedProfile;
                        // As for source 1, a null profile leaves the source-2 combo as it was.
                        if (profile == null) { break; }

                        cb.Value = profile.ProfileId;
                    }
                    break;
                case "mniScannerPageSetup1":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniBarcode1":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniDeskew1":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniBlackBorderRemoval1":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniDeshade1":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniDespeckle1":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniEdgeEnhance1":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniLineRemoval1":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniStreakRemoval1":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniStorageFormat1":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniLoadScannerSettings1":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniSaveScannerSettings1":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                //for source 2
                case "mniScannerPageSetup2":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniBarcode2":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniDeskew2":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniBlackBorderRemoval2":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniDeshade2":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniDespeckle2":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniEdgeEnhance2":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniLineRemoval2":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniStreakRemoval2":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniStorageFormat2":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniLoadScannerSettings2":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                case "mniSaveScannerSettings2":
                    MessageBoxEx.ShowInformationMessage("Under Construction", "DbScanner");
                    break;
                //end
                case "mniManageSource":
                    string Sfolder = DbScannerHelper.SourceFolder;
                    string Iimportfolder = DbScannerHelper.DefaultFileImportFolder;
                    dbImageAcquire1.ManageSources(Sfolder, Iimportfolder, DbScannerHelper.ColourPermitted);
                    break;
                case "tbiConfigureDocumentSets":
                case "mniConfigLocalDocumentSet":
                    frmDocumentSets frmDocSets = new frmDocumentSets();
                    // The local and global document-set cases differ only in the IsGlobal flag
                    // given to the dialog.
                    frmDocSets.IsGlobal = false;
                    frmDocSets.ShowDialog(this);
                    break;
                case "mniConfigGlobalDocumentSet":
                    frmDocumentSets frmGlobalDocSets = new frmDocumentSets();
                    frmGlobalDocSets.IsGlobal = true;
                    frmGlobalDocSets.ShowDialog(this);
                    break;
                case "mniDeleteStaleLocks":
                    DeleteStaleLocks();
                    break;
                case "mniDisplayTagData":
                    // The menu passes true and the toolbar button tbiDocumentTagData passes false
                    // to the same DisplayTagData method.
                    DisplayTagData(true);
                    break;
                case "mniAbout":
                    frmAboutBox frmAbout = new frmAboutBox();
                    frmAbout.ShowDialog();
                    break;
                case "mniCurrentStatus":
                case "tbiCurrentStatus":
                    // A fresh Hashtable is built for each dialog, because Hashtable.Add throws on
                    // a duplicate key. Each dialog reads its own key names, for example CurEnvName
                    // here and CurrEnv in the environment dialog.
                    m_hasParam = new Hashtable();
                    m_hasParam.Add("UserName", DbScannerHelper.m_username);
                    m_hasParam.Add("CurEnvName", m_runningEvn);
                    m_hasParam.Add("DefaultEnvName", DbScannerHelper.m_dblilogon.GetCurDefaultEnv());
                    m_hasParam.Add("CurrLanguage", m_runningLanguage);
                    // The default language is looked up for the environment the form is currently
                    // running in.
                    m_hasParam.Add("DefaultLanguage", DbScannerHelper.m_dblilogon.GetCurLanguage(m_runningEvn));
                    frmCurrentStatus fCurStatus = new frmCurrentStatus(m_hasParam);
                    fCurStatus.ShowDialog(this);
                    break;
                case "mniChangeEnvironment":
                case "tbiChangeEnvironment":
                    m_hasParam = new Hashtable();
                    m_hasParam.Add("UserName", DbScannerHelper.m_username);
                    m_hasParam.Add("CurrEnv", m_runningEvn);
                    m_hasParam.Add("DefaultEnv", DbScannerHelper.m_dblilogon.GetCurDefaultEnv());
                    // The environment dialog is always given "DbArchive" as its application name.
                    m_hasParam.Add("AppName", "DbArchive");
                    m_hasParam.Add("CurrLanguage", m_runningLanguage);
                    frmChangeEnvironment fChangeEnv = new frmChangeEnvironment(m_hasParam);
                    // The form's ChangeEnvironment handler is attached to the dialog's event, so
                    // the dialog can apply a new environment through it.
                    fChangeEnv.changeEnvironment += new ChangeEnvironment(ChangeEnvironment);
                    fChangeEnv.ShowDialog(this);
                    if (fChangeEnv.DialogResult == DialogResult.OK)
                    {
                        // The status reports m_runningEvn as it stands after the dialog closes.
                        UpdateStatus(MessageFactory.GetString("NewEnvironment") + " " + m_runningEvn);
                    }
                    else
                        UpdateStatus(MessageFactory.GetString("NoChange"));
                    
                    break;
                case "mniChangeUser":
                case "tbiChangeUser":
                    // The current user's source and profile settings are saved under the old name
                    // before the logon prompt, because the name may change.
                    string old_userName = DbScannerHelper.m_dblilogon.GetUserName();
                    //save user source and profile setting
                    DbScannerHelper.SaveCurUserSourceProfileSettings(old_userName);
                    
                    // After the logon selection, the change-password option is updated. The
                    // post-logon setup below runs only if the logged-on user name actually
                    // changed.
                    LogbackInSelection();
                    EnableChangePassword();
                    if (old_userName != DbScannerHelper.m_dblilogon.GetUserName())
                    {
                        PostLogonSetup();
                        // The environment and language are reloaded for the new user, and the
                        // window title is chosen from the admin level: 2 gives admin mode, 1 gives
                        // user mode, anything else gives default-settings mode.
                        m_runningEvn = DbScannerHelper.m_dblilogon.GetStartupEnvironment();
                        ChangeLanguage(DbScannerHelper.m_dblilogon.GetCurLanguage(m_runningEvn));
                        if (m_adminLevel == 2)
                            this.Text = MessageFactory.GetString("Admin_Mode");
                        else if (m_adminLevel == 1)
                            this.Text = MessageFactory.GetString("User_Mode");
                        else
                            this.Text = MessageFactory.GetString("Default_Settings_Mode");
                        UpdateStatus(MessageFactory.GetString("NewUser"));
                        // Batches are refreshed so the view shows the new user's data.
                        RefreshBatches();
                    }
                    else
                        UpdateStatus(MessageFactory.GetString("NoChange"));

                    break;
                case "mniChangePassword":
                case "tbiChangePassword":
                    m_hasParam = new Hashtable();
                    m_hasParam.Add("UserName", DbScannerHelper.m_username);
                    m_hasParam.Add("CurrLanguage", m_runningLanguage);
                    frmChangePassword fChangePassword = new frmChangePassword(m_hasParam);
                    fChangePassword.ShowDialog(this);
                    // Only a non-OK result is reported; a successful password change writes no
                    // status message here.
                    if (fChangePassword.DialogResult != DialogResult.OK)
                        UpdateStatus(MessageFactory.GetString("NoChange"));

                    break;
                case "mniChangeLanguage":
                case "tbiChangeLanguage":
                    m_hasParam = new Hashtable();
                    m_hasParam.Add("UserName", DbScannerHelper.m_username);
                    m_hasParam.Add("EnvName", m_runningEvn);
                    m_hasParam.Add("CurrLanguage", m_runningLanguage);
                    m_hasParam.Add("DefaultLanguage", DbScannerHelper.m_dblilogon.GetCurLanguage(m_runningEvn));
                    // The list of offered languages comes from the LanguageList application
                    // setting.
                    m_hasParam.Add("LanguageList", ConfigurationManager.AppSettings["LanguageList"]);

                    frmChangeLanguage fchangelanguage = new frmChangeLanguage(m_hasParam);
                    // The form's ChangeLanguage handler is attached to the dialog's event, so the
                    // dialog can switch the running language.
                    fchangelanguage.changeLanguage += new ChangeLanguage(ChangeLanguage);
                    fchangelanguage.ShowDialog(this);
                    if (fchangelanguage.DialogResult == DialogResult.OK)
                    {
                        string temp;

                        // An empty m_runningLanguage stands for the Windows default. Any other
                        // value is used as a resource key to get that language's display name.
                        if (m_runningLanguage == "")
                            temp = MessageFactory.GetString("UseWindowsDefault");
                        else
                            temp = MessageFactory.GetString(m_runningLanguage);
                        
                        UpdateStatus(MessageFactory.GetString("NewLanguage") + " - " + temp);
                    }
                    else
                        UpdateStatus(MessageFactory.GetString("NoChange"));

                    break;
                case "mniEnterSupportMode":
                    frmEnterSupportMode frmEnterSupport = new frmEnterSupportMode();
                    frmEnterSupport.ShowDialog(this);
                    // A granted support login raises the admin level to 2, the same value that
                    // selects the admin-mode title, and the access level is applied again.
                    if (frmEnterSupport.AdminSupport)
                    {
                        m_adminLevel = 2;
                        SetUserAccessLevel();
                    }
                    break;
                case "mniResetToolbars":
                    ResetToolbarPositions();
                    break;
                case "mniHelpContents":
                    // Help opens with topic "1" and the key "mniHelp".
                    HelpFile.GetHelp(this, "1", "", "mniHelp");
                    break;
                case "cmiGroupByBatch":
                    GroupByBatch();
                    break;
                case "cmiGroupByProfile":
                    GroupByProfile();
                    break;
                case "cmiGroupByDestination":
                    GroupByDestination();
                    break;
                case "tbiRenameBatch":
                case "cmiRenameBatch":
                    // Toolbar and context-menu keys share each batch, document and page action
                    // below, so both entry points behave the same.
                    RenameBatchGetLock();
                    break;
                case "tbiDeleteBatch":
                case "cmiDeleteBatch":
                    DeleteBatchGetLock();
                    break;
                case "tbiViewBatchReport":
                case "cmiViewBatchReport":
                    ViewBatchReport();
                    break;
                case "cmiViewEnteredValues":
                    // The context-menu command reuses AdjustDocumentPageCount under the
                    // tbiDocumentPageCountEntry key, while the toolbar command below passes its
                    // own key.
                    AdjustDocumentPageCount("tbiDocumentPageCountEntry", "1");
                    break;
                case "tbiAppendToBatch":
                case "cmiAppendToBatch":
                    BatchAppendPagesGetLock();
                    break;
                case "tbiSecureCurrentBatch":
                case "cmiSecureCurrentBatch":
                    EncryptBatch();
                    break;
                case "tbiAccessCurrentBatch":
                case "cmiAccessCurrentBatch":
                    DecryptBatch();
                    break;
                case "tbiAddPage":
                case "cmiAddPage":
                    DocumentAddPageGetLock();
                    break;
                case "tbiRenameDocument":
                case "cmiRenameDocument":
                    RenameDocumentGetLock();
                    break;
                case "tbiDeleteDocument":
                case "cmiDeleteDocument":
                    DeleteDocumentGetLock();
                    break;
                case "tbiAdjustNumberOfPages":
                case "cmiAdjustNumberOfPage":
                    AdjustNumberOfPagesGetLock();
                    break;
                case "tbiRelegateToPreviousDocument":
                case "cmiRelegateToPreviousDocument":
                    RelegatePageToPreviousDocumentGetLock();
                    break;
                case "tbiDeleteSide":
                case "cmiDeleteSide":
                    DeleteSideGetLock();
                    break;
                case "tbiDeletePage":
                case "cmiDeletePage":
                    DeletePageGetLock();
                    break;
                case "tbiCutPage":
                case "cmiCutPage":
                    CutPageGetLock();
                    break;
                case "tbiPastePage":
                case "cmiPastePage":
                    PastePageGetLock();
                    break;
                case "tbiConvertToDocument":
                case "cmiConvertToDocument":
                    ConvertToDocumentGetLock();
                    break;
                case "tbiConvertToBatchHeader":
                case "cmiConvertToBatchHeader":
                    ConvertToBatchHeaderGetLock();
                    break;
                case "tbiViewImage":
                case "cmiViewImage":
                    // ImageReview is called with three different keys. Only tag validation passes
                    // true.
                    ImageReview("tbiViewImage", false);
                    break;
                case "tbiRescanPage":
                case "cmiRescanPage":
                    RescanImageGetLock();
                    break;
                case "cmiChangeDestination":
                    ChangeDestination();
                    break;
                case "tbiOnlyDisplayFrontPage":
                    DisplayFrontAndBackSide();
                    break;
                case "tbiActiveScanSource1":
                    StateButtonTool b1;
                    // The state button's Checked value, read after the click, is passed on. The
                    // first argument selects the source: true for source 1, false for source 2.
                    b1 = tbmMainToolbar.Tools["tbiActiveScanSource1"] as StateButtonTool;
                    DisplayActiveScanSource(true, b1.Checked);
                    break;
                case "tbiActiveScanSource2":
                    StateButtonTool b2;
                    b2 = tbmMainToolbar.Tools["tbiActiveScanSource2"] as StateButtonTool;
                    DisplayActiveScanSource(false, b2.Checked);
                    break;
                case "tbiDocumentTagData":
                    DisplayTagData(false);
                    break;
                case "tbiThumbnailImages":
                    DisplayThumbnailImages();
                    break;
                case "tbiScanProperties":
                    ExecuteScanProperties();
                    break;
                case "tbiDefaultTagSetting":
                    // The default tag settings are opened for the form's current scan profile.
                    ExecuteDefaultTagSetting(m_scanProfile);
                    break;
                case "tbiDocumentPageCountEntry":
                    ExecutePageCountEntry();
                    break;
                case "tbiScanImage":
                    // Scanning starts with false as its flag.
                    ExecuteScanImage(false);
                    break;
                case "tbiImageReview":
                    ImageReview("tbiImageReview", false);
                    break;
                case "tbiAdjustDocumentPageCount":
                    AdjustDocumentPageCount("tbiAdjustDocumentPageCount", "1");
                    break;
                case "tbiTagValidation":
                    ImageReview("tbiTagValidation", true);
                    break;
                case "tbiExport":
                    // Export is called with null.
                    Export(null);
                    break;
                case "tbiUndo":
                    Undo();
                    break;
            }

            // Runs after every case, including breaks from inside nested ifs and keys no case
            // matches, so the wizard always reflects the latest batch and profile state.
            BuildScanWizardByBatch();
        }
    }
}

/*
 * Maps the fax queue grid's columns to and from stored ColumnProperty settings, and runs the admin
 * menu actions: server connect and reconfigure, audit reports, configuration and modem editing,
 * scheduler start/stop, log viewing, and window state saving on close. RearrangeColumns pushes the
 * settings in _availableColumns onto band 0 of gv_FaxQueue. UpdateAvailableColumnsProperty reads
 * the grid back into those same objects and saves them, so the two must keep the same
 * name-to-column mapping. Server calls go through _faxBC and _faxSettingBC using the shared
 * SolviFenConstants.hServer handle. StartScheduler and StopScheduler keep the toolbar's
 * btmStart/btmStop buttons in step with the scheduler and are reused by the configuration and
 * modem flows.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using SolviFen.BusinessEntities;
using SolviFen.BusinessEntities.Enum;
using SolviFen.BusinessLogic;
using SolviFen.Presentation.Helpers;
using Infragistics.Win.UltraWinTree;
using ZALBEREN.CustomControls;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using ZALBEREN.Globalization;

namespace SolviFen.Presentation
{
    public partial class FaxAdminView : BaseForm
    {
        /// <summary>
        /// Rearranges Grid columns
        /// </summary>
        private void RearrangeColumns()
        {
            // The flag is held true only while this method rewrites the grid layout, and it is
            // reset to false after the loop completes.
            _isFirstLoad = true;
            // Only band 0 of the grid is touched; every column key used below must exist in that
            // band or the indexer lookup fails.
            UltraGridBand band = gv_FaxQueue.DisplayLayout.Bands[0];
            int i = 0;
            // Each column starts hidden with zero width, so any grid column that no ColumnProperty
            // maps to stays hidden after this method. The minimum width of 70 is applied to every
            // column, including those shown later.
            foreach (UltraGridColumn objColumn in band.Columns)
            {
                objColumn.Hidden = true;
                objColumn.Width = 0;//set width to 0 to avoid ultragrid from handling the width. we emulate width behavour :(
                objColumn.MinWidth = 70;
            }

            //Position the columns
            foreach (ColumnProperty objColumnProperty in _availableColumns)
            {
                if (objColumnProperty.Name.Equals(SolviFenConstants.REQUEST_ID))
                {
                    // "Visible ? false : true" is simply the negation of Visible, so a visible
                    // property unhides the column.
                    band.Columns["FaxId"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["FaxId"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["FaxId"].Header.Caption = objColumnProperty.Name;
                    band.Columns["FaxId"].Tag = objColumnProperty;
                    band.Columns["FaxId"].Width = objColumnProperty.Size;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.TO_NAME))
                {
                    band.Columns["ToName"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["ToName"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["ToName"].Header.Caption = objColumnProperty.Name;
                    band.Columns["ToName"].Tag = objColumnProperty;
                    band.Columns["ToName"].Width = objColumnProperty.Size;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.TO_FAX_NO))
                {
                    band.Columns["Phone"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["Phone"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["Phone"].Header.Caption = objColumnProperty.Name;
                    band.Columns["Phone"].Tag = objColumnProperty;
                    band.Columns["Phone"].Width = objColumnProperty.Size;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FAX_STATUS))
                {
                    band.Columns["FaxStatus"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["FaxStatus"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["FaxStatus"].Header.Caption = objColumnProperty.Name;
                    band.Columns["FaxStatus"].Tag = objColumnProperty;
                    band.Columns["FaxStatus"].Width = objColumnProperty.Size;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.NUM_PAGES))
                {
                    band.Columns["Pages"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["Pages"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["Pages"].Header.Caption = objColumnProperty.Name;
                    band.Columns["Pages"].Tag = objColumnProperty;
                    band.Columns["Pages"].Width = objColumnProperty.Size;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.USER_NAME))
                {
                    band.Columns["UserName"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["UserName"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["UserName"].Header.Caption = objColumnProperty.Name;
                    band.Columns["UserName"].Tag = objColumnProperty;
                    band.Columns["UserName"].Width = objColumnProperty.Size;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FAX_PRIORITY))
                {
                    band.Columns["Priority"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["Priority"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["Priority"].Header.Caption = objColumnProperty.Name;
                    band.Columns["Priority"].Tag = objColumnProperty;
                    band.Columns["Priority"].Width = objColumnProperty.Size;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FAX_SUBJECT))
                {
                    band.Columns["FaxSubject"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["FaxSubject"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["FaxSubject"].Header.Caption = objColumnProperty.Name;
                    band.Columns["FaxSubject"].Tag = objColumnProperty;
                    band.Columns["FaxSubject"].Width = objColumnProperty.Size;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.DATE_SENT))
                {
                    // The date-sent column gets the same five settings as the others, plus a
                    // date-and-time input mask and a spin editor style.
                    band.Columns["DisplayFaxtime"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["DisplayFaxtime"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["DisplayFaxtime"].Header.Caption = objColumnProperty.Name;
                    band.Columns["DisplayFaxtime"].Tag = objColumnProperty;
                    band.Columns["DisplayFaxTime"].Width = objColumnProperty.Size;
                    // "{date} {time}" are Infragistics mask tokens for the current culture's date
                    // and time input formats.
                    band.Columns["DisplayFaxTime"].MaskInput = "{date} {time}";
                    band.Columns["DisplayFaxTime"].Style = ColumnStyle.DateTimeWithSpin;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FROM_NAME))
                {
                    band.Columns["FromName"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["FromName"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["FromName"].Header.Caption = objColumnProperty.Name;
                    band.Columns["FromName"].Tag = objColumnProperty;
                    band.Columns["FromName"].Width = objColumnProperty.Size;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.COMPANY_NAME))
                {
                    band.Columns["Company"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["Company"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["Company"].Header.Caption = objColumnProperty.Name;
                    band.Columns["Company"].Tag = objColumnProperty;
                    band.Columns["Company"].Width = objColumnProperty.Size;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FAX_GROUP))
                {
                    band.Columns["FaxGroup"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["FaxGroup"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["FaxGroup"].Header.Caption = objColumnProperty.Name;
                    band.Columns["FaxGroup"].Tag = objColumnProperty;
                    band.Columns["FaxGroup"].Width = objColumnProperty.Size;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FAX_PRINTER))
                {
                    band.Columns["Printer"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["Printer"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["Printer"].Header.Caption = objColumnProperty.Name;
                    band.Columns["Printer"].Tag = objColumnProperty;
                    band.Columns["Printer"].Width = objColumnProperty.Size;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FAX_COVER_SHEET))
                {
                    band.Columns["CoverFile"].Hidden = objColumnProperty.Visible ? false : true;
                    band.Columns["CoverFile"].Header.VisiblePosition = objColumnProperty.Position - 1;
                    band.Columns["CoverFile"].Header.Caption = objColumnProperty.Name;
                    band.Columns["CoverFile"].Tag = objColumnProperty;
                    band.Columns["CoverFile"].Width = objColumnProperty.Size;
                }
                i++;
            }
            _isFirstLoad = false;
        }

        #region FaxQueue ArrangeView Events
        /// <summary>
        /// On arrange view event listner
        /// </summary>
        private void arrangeView_OnColumnArranged(object sender, List<ColumnProperty> columns)
        {
            // The received list is copied into an array that replaces the current settings. The
            // layout is applied before the data refresh and the grid view update, so the refreshed
            // rows appear under the new column order.
            _availableColumns = columns.ToArray();
            RearrangeColumns();
            RefreshFaxQueue();
            UpdateFaxAdminGridView();
        }
        /// <summary>
        /// Updates available columns property
        /// </summary>
        private void UpdateAvailableColumnsProperty()
        {
            // This reverses RearrangeColumns: each grid column's live header position and width
            // are read back into the ColumnProperty with the matching Name. The mapping from names
            // to column keys must stay identical to RearrangeColumns, or settings would be saved
            // against the wrong column.
            UltraGridBand band = gv_FaxQueue.DisplayLayout.Bands[0];
            // Position adds 1 to the 0-based VisiblePosition, so the leftmost column
            // (VisiblePosition 0) is stored as Position 1. Size takes the grid width only for
            // visible columns; hidden columns are stored with Size 0.
            foreach (ColumnProperty objColumnProperty in _availableColumns)
            {
                if (objColumnProperty.Name.Equals(SolviFenConstants.REQUEST_ID))
                {
                    objColumnProperty.Position = band.Columns["FaxId"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["FaxId"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.TO_NAME))
                {
                    objColumnProperty.Position = band.Columns["ToName"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["ToName"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.TO_FAX_NO))
                {
                    objColumnProperty.Position = band.Columns["Phone"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["Phone"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FAX_STATUS))
                {
                    objColumnProperty.Position = band.Columns["FaxStatus"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["FaxStatus"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.NUM_PAGES))
                {
                    objColumnProperty.Position = band.Columns["Pages"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["Pages"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.USER_NAME))
                {
                    objColumnProperty.Position = band.Columns["UserName"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["UserName"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FAX_PRIORITY))
                {
                    objColumnProperty.Position = band.Columns["Priority"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["Priority"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FAX_SUBJECT))
                {
                    objColumnProperty.Position = band.Columns["FaxSubject"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["FaxSubject"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.DATE_SENT))
                {
                    objColumnProperty.Position = band.Columns["DisplayFaxtime"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["DisplayFaxtime"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FROM_NAME))
                {
                    objColumnProperty.Position = band.Columns["FromName"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["FromName"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.COMPANY_NAME))
                {
                    objColumnProperty.Position = band.Columns["Company"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["Company"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FAX_GROUP))
                {
                    objColumnProperty.Position = band.Columns["FaxGroup"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["FaxGroup"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FAX_PRINTER))
                {
                    objColumnProperty.Position = band.Columns["Printer"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["Printer"].Width : 0;
                }
                else if (objColumnProperty.Name.Equals(SolviFenConstants.FAX_COVER_SHEET))
                {
                    objColumnProperty.Position = band.Columns["CoverFile"].Header.VisiblePosition + 1;
                    objColumnProperty.Size = objColumnProperty.Visible ? band.Columns["CoverFile"].Width : 0;
                }
            }
            // All the updated settings, including those whose names matched no grid column and so
            // kept their old values, are persisted together.
            _columnPropertyBC.SaveColumns(_availableColumns);
        }
        #endregion

        #region Server
        /// <summary>
        /// Server reconnect.
        /// </summary>
        private void ServerReconnect()
        {
            // Connects to the server returned by _serverBC.GetDefaultServer. If the connection
            // fails, nothing in the form changes.
            Server server = _serverBC.GetDefaultServer();
            if (SolviFenViewHelper.ServerConnect(server))
            {
                // After a successful connection, the controls and menus are re-enabled, the whole
                // queue is selected, and the refresh timer is restarted through SetRefreshRate.
                SetEnableControls(true);
                SetAvailableMenuItems();
                SelectWholeFaxQueue();           
                SelectFirstListItem();
                gv_FaxQueue.Focus();
                SetRefreshRate();             
                //Set focus to first node
                tvFaxQueue.Focus();
                // Clearing ActiveNode first makes the next assignment a real change even when the
                // first node was already active. Nodes[0] requires the tree to hold at least one
                // node.
                tvFaxQueue.ActiveNode = null;
                tvFaxQueue.ActiveNode = tvFaxQueue.Nodes[0];
            }
        }
        /// <summary>
        /// Server disconnect.
        /// </summary>
        private void ServerDisconnect()
        {
            // The form only switches to its disconnected state when _serverBC reports a successful
            // disconnect; on failure, the controls stay as they were.
            if (_serverBC.Disconnect(SolviFenConstants.DefaultServer))
            {
                SetServerDisconnectedEnvironment();
                SetEnableControls(false);
            }
        }

        /// <summary>
        /// Configures server.
        /// </summary>
        private void ConfigurationMaintenance()
        {
            // The port is turned into a string by concatenating it with string.Empty. The dialog
            // starts out showing the current default server's name and port.
            SolviFen.Presentation.ConfigurationView configView = new ConfigurationView(SolviFenConstants.DefaultServer.ServerName, SolviFenConstants.DefaultServer.ServerPort + string.Empty, EventMode.Mannual);
            // The handler is attached before ShowDialog so that an update raised while the modal
            // dialog is open reaches configView_OnManualServerDataUpdated.
            configView.OnServerDataUpdated += new ServerDataUpdated(configView_OnManualServerDataUpdated);
            configView.ShowDialog();
        }

        /// <summary>
        /// Reconnects to the updated server after confirmation.
        /// </summary>
        /// <param name="server">The updated server.</param>
        private void configView_OnManualServerDataUpdated(Server server)
        {
            // Nothing happens unless the user confirms; answering No keeps the current connection
            // and default server.
            DialogResult result = MessageBoxEx.ShowYesNoConfirmation(MessageFactory.GetString("Server_Reconnect_Confirm"));
            if (result == DialogResult.Yes)
            {
                // A failed disconnect from the old server puts the form into its disconnected
                // state, but the code still goes on to try the new server.
                if (!SolviFenViewHelper.ServerDisconnect(SolviFenConstants.DefaultServer))
                {
                    SetServerDisconnectedEnvironment();
                    SetEnableControls(false);
                }
                // If the new server cannot be connected, the method returns before
                // SolviFenConstants.DefaultServer is replaced, so the old server stays the
                // default.
                if (!SolviFenViewHelper.ServerConnect(server))
                {
                    SetServerDisconnectedEnvironment();
                    SetEnableControls(false);
                    return;
                }
                // Only after a successful connection does the new server become the global default
                // and get written to the registry. Unlike ServerReconnect, this path also
                // reapplies the queue filter before selecting the whole queue.
                SolviFenConstants.DefaultServer = server;
                SetEnableControls(true);
                SetAvailableMenuItems();
                _serverBC.UpdateRegistyWithServerConnect(server);
                SetQueueFilter();
                SelectWholeFaxQueue();
                SetRefreshRate();
                //Set focus to first node
                tvFaxQueue.Focus();
                tvFaxQueue.ActiveNode = null;
                tvFaxQueue.ActiveNode = tvFaxQueue.Nodes[0];
            }
        }
        #endregion

        #region Phonebooks
        /// <summary>
        /// Phonebook maintenance
        /// </summary>
        private void LocalPhonebookMaintenance()
        {
            // The view is obtained through CreateInst rather than new and opened modeless. Focus
            // brings it to the front after Show.
            LocalPhoneBookView localPhoneBookView = LocalPhoneBookView.CreateInst;
            localPhoneBookView.Show();
            localPhoneBookView.Focus();
        }

        /// <summary>
        /// Phonebook maintenance
        /// </summary>
        private void SystemPhonebookMaintenance()
        {
            // A new system phonebook view is created on each call and shown modally, so this
            // method blocks until the view closes.
            SystemPhoneBookView systemPhoneBookView = new SystemPhoneBookView();
            systemPhoneBookView.ShowDialog();
        }
        #endregion      

        #region Process Audit
        /// <summary>
        /// Processes audit.
        /// </summary>
        private void ProcessAuditMaintenance()
        {
            // The report path comes from _faxSettingBC for the MAIN folder type and the given tag.
            // DbCSGetDbAuditReport's result selects the branch: below 0 shows an error and stops,
            // 0 offers to run the audit, and above 0 opens the existing report.
            string auditReportFile = _faxSettingBC.GetTemporaryConfigFilePath((int)FileFolderType.MAIN, "UAR");
            int intResult = _faxBC.DbCSGetDbAuditReport(SolviFenConstants.hServer, auditReportFile);
            if (intResult < 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("FaxAdminView_GetAuditFile_Question"));
                return;
            }
            if (intResult == 0)//success but not audit file
            {
                DialogResult result = MessageBoxEx.ShowYesNoConfirmation(MessageFactory.GetString("FaxAdminView_Continue_Audit_Question"));

                // Answering Yes runs the audit and then fetches and shows the report; answering No
                // ends with no report shown.
                if (result == DialogResult.Yes)
                    ExecuteFaxAuditTrail(auditReportFile);
            }
            else
                DisplayAuditMaintenanceEnvironment(auditReportFile);
        }

        /// <summary>
        /// Executes the fax audit trail.
        /// </summary>
        /// <param name="auditReportFile">The audit report file.</param>
        private void ExecuteFaxAuditTrail(string auditReportFile)
        {
            // This runs in two stages. First the audit is run on the server with its status
            // written to a separate temporary file, then the report is fetched into
            // auditReportFile and displayed.
            string fileName = string.Empty;
            int intResult = 0;

            //1.1 Execute auditListFile
            fileName = _faxSettingBC.GetTemporaryConfigFilePath((int)FileFolderType.MAIN, "AUS");
            // A result below 0 and a result of 0 each show their own error and return, so later
            // steps only run for a positive result.
            intResult = _faxBC.DbCSFaxRunDbAudit(SolviFenConstants.hServer, fileName);
            if (intResult < 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("FaxAdminView_DbAudit_Undetected_Server"));
                return;
            }
            if (intResult == 0)//Unable to run audit utility
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("FaxAdminView_UnableRun_DbAudit"));
                return;
            }
            // This condition is always true at this point, because every result of 0 or below has
            // already returned.
            if (intResult > 0)
            {
                // The compile-status log opens modeless before the report is fetched, so it stays
                // open while the later modal report dialog runs.
                FaxLogView logview = FaxLogView.CreateInst(WindowFaxLogType.AUDITCOMPILESTATUS, fileName, false);
                logview.Show();
                //2.1Get audit file
                intResult = _faxBC.DbCSGetDbAuditReport(SolviFenConstants.hServer, auditReportFile);
                if (intResult < 0)
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("FaxAdminView_GetAuditFile_Question"));
                    return;
                }
                if (intResult == 0)//Unable to get audit file
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("FaxAdminView_UnableToGetAuditFile"));
                    return;
                }
                DisplayAuditMaintenanceEnvironment(auditReportFile);
                // This runs only after the modal report dialog has closed, and it returns focus to
                // the log view left open earlier.
                logview.Focus();
            }
        }
        /// <summary>
        /// Displays the audit maintenance environment.
        /// </summary>
        /// <param name="auditReportFile">The audit report file.</param>
        private void DisplayAuditMaintenanceEnvironment(string auditReportFile)
        {
            // The file path is set before ShowDialog so the view has it when it opens; the call
            // blocks until the report view closes.
            AuditReportView auditReportView = new AuditReportView();
            auditReportView.AuditReportFile = auditReportFile;
            auditReportView.ShowDialog();
        }

        #endregion

        #region Communications
        /// <summary>
        /// Comms the config maintenance.
        /// </summary>
        private void CommsConfigMaintenance()
        {
            // The communications configuration dialog is modal; nothing in this form is refreshed
            // afterwards.
            CommsConfigView commsConfigView = new CommsConfigView();
            commsConfigView.ShowDialog();
        }
        /// <summary>
        /// Edits the fax config maintenance.
        /// </summary>
        private void EditFaxConfigurationMaintenance()
        {
            // The dialog is shown modally first, and its chosen file and type are read only after
            // it closes.
            FaxConfigurationView faxConfigView = new FaxConfigurationView();
            faxConfigView.ShowDialog();
            string iniFile = faxConfigView.IniFile ;
            int configFileType = faxConfigView.ConfigFileType ;
            // The NONE and FOLDERS types end the flow here with no error shown, even if a file
            // path was returned.
            if (configFileType == (int)ConfigurationType.NONE || configFileType == (int)ConfigurationType.FOLDERS)
                return;
            // An empty or null path for any other type shows a "file not retrieved" error instead
            // of opening the editor.
            if (!string.IsNullOrEmpty(iniFile))
            {
                // The same path is passed as both file arguments to the edit window, which runs in
                // confirm mode.
                FaxMessageView faxMessageView = new FaxMessageView(WindowFaxMessageType.EDITCONFIGURATIONFILE, DisplayMode.DisplayConfirm, iniFile, iniFile);
                faxMessageView.ShowDialog();
          
                // The edited file is sent back through PutIniFile only when the edit window
                // reports OK. A failed upload is treated as a lost server connection.
                if (faxMessageView.IsOKProcess)
                {
                    if (_faxSettingBC.PutIniFile(configFileType, iniFile))
                    {
                        // Modem configuration gets an options dialog whose callback may restart
                        // the scheduler. Every other type instead asks whether to restart the
                        // scheduler now.
                        if (configFileType == (int)ConfigurationType.MODEM)
                        {
                            //Modem Options 
                            OptionMessageBoxView modemOptionsView = new OptionMessageBoxView();
                            modemOptionsView.OnUpdateDbModemOptions += new UpdateDbModemOptionsDelegate(frmDbModemOptions_OnUpdateDbModemOptions);
                            modemOptionsView.ShowDialog();
                        }
                        else
                        {
                            DialogResult result = MessageBoxEx.ShowYesNoConfirmation(MessageFactory.GetString("FaxConfigurationView_ConfirmOnRestartScheduler"));

                            if (result == DialogResult.Yes)
                            {
                                // If the stop fails, the start is never attempted, and both
                                // failures report an undetected server connection.
                                if (!StopScheduler())
                                {
                                    ServerConnectionUndetected();
                                    return;
                                }
                                //restarts stopped SolviFenBC.Scheduler
                                if (!StartScheduler())
                                {
                                    ServerConnectionUndetected();
                                    return;
                                }
                            }
                        }

                    }
                    else
                    {
                        ServerConnectionUndetected();
                        return;
                    }
                }
            }
            else
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("FaxConfigurationView_FileNotRetrieve"));
                ////FilePath not available
            }
        }

        /// <summary>
        /// Handles the OnUpdateDbModemOptions event of the frmDbModemOptions_OnUpdateDbModemOptions control.
        /// </summary>
        /// <param name="modemConfigureType">The modem type.</param>
        /// <param name="isViewModem">if set to <c>true</c> [is view modem].</param>
        private void frmDbModemOptions_OnUpdateDbModemOptions(ModemConfigureType modemConfigureType, bool isViewModem)
        {
            // OptionsClick wraps ConfigureModem in a scheduler stop and restart, while
            // ViewModemClick calls it with the scheduler left running. Any other value does
            // nothing.
            if (modemConfigureType == ModemConfigureType.OptionsClick)
            {
                // If stopping fails, the method returns before ConfigureModem, so the modem is not
                // configured while the scheduler could not be stopped.
                if (!StopScheduler())
                {
                    ServerConnectionUndetected();
                    return;
                }

                SolviFenViewHelper.ConfigureModem(SolviFenConstants.hServer, isViewModem);

                // A failed restart after modem configuration leaves the toolbar in the stopped
                // state set by StopScheduler.
                if (!StartScheduler())
                {
                    ServerConnectionUndetected();
                    return;
                }
            }
            else if (modemConfigureType == ModemConfigureType.ViewModemClick)
            {
                SolviFenViewHelper.ConfigureModem(SolviFenConstants.hServer, isViewModem);
            }
        }
        #endregion

        #region Overlays & CoverSheets
        /// <summary>
        /// Overlays the maintenance.
        /// </summary>
        private void OverlaysMaintenance()
        {
            // Like the local phonebook, the overlays view comes from CreateInst, is shown modeless
            // and is then focused.
            OverlaysView overlaysView = OverlaysView.CreateInst;
            overlaysView.Show();
            overlaysView.Focus();
        }
        /// <summary>
        /// Covers the sheets maintenance.
        /// </summary>
        private void CoverSheetsMaintenance()
        {
            // The cover sheets view is handled the same way as the overlays view: taken from
            // CreateInst, shown modeless, then focused.
            CoversView coverSheetView = CoversView.CreateInst;
            coverSheetView.Show();
            coverSheetView.Focus();
        }
        #endregion

        #region Options
        /// <summary>
        /// Options the maintenance.
        /// </summary>
        private void OptionsMaintenance()
        {
            // The options view is created on each call and starts from the global fax image and
            // archive image flags.
            OptionsView optionView = new OptionsView();
            optionView.bFaxImage = SolviFenConstants.GlobalFaxImage;
            optionView.bArchiveImage = SolviFenConstants.GlobalArchiveImage;         

            // The timer's state is saved and the timer is disabled so its Tick cannot run while
            // the modal options dialog is open.
            bool timerEnabled = tmQueueReqUpdate.Enabled;
            tmQueueReqUpdate.Enabled = false;
            optionView.ShowDialog();
            // When settings changed, the menus, filter and queue are refreshed and SetRefreshRate
            // runs regardless of the saved timer state.
            if (optionView.FaxSettingsUpdated)
            {
                SetAvailableMenuItems();
                SetQueueFilter();
                RefreshFaxQueue();
                SetRefreshRate();
            }
            else
            {
                // With no changes, SetRefreshRate runs only if the timer was enabled before, so a
                // timer that was off stays off.
                if (timerEnabled)
                    SetRefreshRate();
            }
        }
        #endregion

        #region Unlock
        /// <summary>
        /// Unlocks the maintenance features.
        /// </summary>
        private void UnlockMaintenanceFeatures()
        {
            // The password dialog is modal. Menus, filter and queue are refreshed only when it
            // leaves administration mode set, and the refresh rate is not touched.
            SetPasswordView passwordView = new SetPasswordView();
            passwordView.ShowDialog();
            if (passwordView.IsAdministrationMode)
            {
                SetAvailableMenuItems();
                SetQueueFilter();
                RefreshFaxQueue();
            }
        }
        #endregion

        #region StartupStopSchedule
        /// <summary>
        /// Starts the scheduler.
        /// </summary>
        private void StartSchedulerMaintenance()
        {
            // SetRefreshRate runs whether or not the start succeeded. The failure path only
            // reports the lost connection.
            if (!StartScheduler())
            {
                ServerConnectionUndetected();
            }
            SetRefreshRate();         
        }

        /// <summary>
        /// Stops the scheduler.
        /// </summary>
        private void StopSchedulerMaintenance()
        {
            // Unlike the start path, stopping does not call SetRefreshRate.
            if (!StopScheduler())
            {
                ServerConnectionUndetected();
            }
        }
        /// <summary>
        /// StartScheduler and StopScheduler are shared by the menu handlers, the configuration edit
        /// and the modem options callback.
        /// </summary>
        private bool StartScheduler()
        {
            // Only a result of exactly 0 counts as success; any other value returns false with the
            // toolbar and queue left unchanged.
            int intResult = _faxBC.DbCSFaxStart(SolviFenConstants.hServer);

            if (intResult != 0)
            {
                return false;

            }
            // On success, the Start button is disabled and the Stop button enabled so they reflect
            // the running scheduler, and then the queue is reloaded.
            tbManager.Tools["btmStart"].SharedProps.Enabled = false;
            tbManager.Tools["btmStop"].SharedProps.Enabled = true;

            //Refresh Fax Queue
            RefreshFaxQueue();
            return true;
        }

        private bool StopScheduler()
        {
            // As with starting, only 0 means success, and failure returns before the toolbar or
            // queue is touched.
            int intResult = _faxBC.DbCSFaxStop(SolviFenConstants.hServer, 0);
            if (intResult != 0)
            {
                return false;
            }
            // The toolbar button states are the reverse of StartScheduler's: Start becomes enabled
            // and Stop disabled.
            tbManager.Tools["btmStart"].SharedProps.Enabled = true;
            tbManager.Tools["btmStop"].SharedProps.Enabled = false;            
            //Refresh Fax Queue
            RefreshFaxQueue();
            return true;
        }
        #endregion

        #region ViewSchedulerFiles
        /// <summary>
        /// Views the scheduler status.
        /// </summary>
        private void ViewSchedulerStatus()
        {
            // The server writes its status into a temporary file under the MAIN folder type. Only
            // a negative result is treated as a lost connection; 0 and above go on to load the
            // file.
            string fileName = _faxSettingBC.GetTemporaryConfigFilePath((int)FileFolderType.MAIN, "SS");
            int intResult = _faxBC.DbCSFaxStatus(SolviFenConstants.hServer, fileName);
            if (intResult < 0)
            {
                ServerConnectionUndetected();
                return;
            }
            // The log window is created for the file but shown only if IsLogLoaded reports that
            // the file was read.
            FaxLogView logView = FaxLogView.CreateInst(WindowFaxLogType.SCHEDULERSTATUS, fileName, false);
            if (logView.IsLogLoaded)
            {
                logView.Show();
                logView.Focus();
            }
        }
        /// <summary>
        /// Views the scheduler log.
        /// </summary>
        private void ViewSchedulerLog()
        {
            // This follows the same pattern as the status view, but fetches the log file instead.
            // A negative result reports a lost connection, and the window appears only if the log
            // loaded.
            string fileName = _faxSettingBC.GetTemporaryConfigFilePath((int)FileFolderType.MAIN, "SL");
            int intResult = _faxBC.DbCSFaxGetLogFile(SolviFenConstants.hServer, 0, fileName);
            if (intResult < 0)
            {
                ServerConnectionUndetected();
                return;
            }
            FaxLogView logView = FaxLogView.CreateInst(WindowFaxLogType.SCHEDULERLOG, fileName, false);
            if (logView.IsLogLoaded)
            {
                logView.Show();
                logView.Focus();
            }
        }
        #endregion

        #region  Form events

        private void FaxAdminView_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Position and size are saved only in the Normal state, so the bounds of a maximized
            // or minimized window never overwrite the restored bounds.
            if (WindowState == FormWindowState.Normal)
            {
                RegistrySettingsHelper.SaveSetting(_registrySettingsMainForm, "Left", Left);
                RegistrySettingsHelper.SaveSetting(_registrySettingsMainForm, "Top", Top);
                RegistrySettingsHelper.SaveSetting(_registrySettingsMainForm, "Width", Width);
                RegistrySettingsHelper.SaveSetting(_registrySettingsMainForm, "Height", Height);
            }
            // The window state is saved as its integer enum value on every close, followed by the
            // grid's own layout.
            RegistrySettingsHelper.SaveSetting(_registrySettingsMainForm, "State", (int)WindowState);
            gv_FaxQueue.SaveLayout();
        }

        private void tbManager_BeforeToolDropdown(object sender, BeforeToolDropdownEventArgs e)
        {
            // Each top-level menu's item visibility is recomputed just before it drops down, so it
            // reflects the current connection and mode. Tool keys not listed here drop down
            // unchanged.
            switch (e.Tool.Key)
            {
                case "pmFile":
                    // Perform required actions before File Menu is dropped down here 
                    SetVisibilityForFileMenuItems();
                    break;
                case "pmCommunication":
                    // Perform required actions before Communication Menu is dropped down here
                    SetVisibilityForCommunicationMenuItems();
                    break;
                case "pmTools":
                    // Perform required actions before Tools Menu is dropped down here
                    SetVisibilityForToolMenuItems();
                    break;
                case "pmView":
                    // Perform required actions before View Menu is dropped down here
                    SetVisibilityForViewMenuItems();
                    break;
                // "pmFaxQueue" is the tree view's context menu rather than a main menu, and its
                // items are set by their own method.
                case "pmFaxQueue":
                    // Perform required actions before TreeView context menu is showed here

                    SetVisibilityForFaxViewConfigContextMenu();
                    break;
            }
        }

        #endregion
    }
}

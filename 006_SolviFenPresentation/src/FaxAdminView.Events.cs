/*
 * Handles the fax administration form's toolbar commands, its fax queue tree and grid events, and
 * the login session behind the form. When the form is shown, UpdateStatus is subscribed as the
 * login object's status callback and LoadSession runs. LoadSession authenticates, then takes the
 * startup environment and that environment's language, and applies the culture. Each toolbar click
 * is routed by tool key to an action. The environment and language dialogs call back into
 * ChangeEnvironment and ChangeLanguage, which share the m_runningEvn and m_runningLanguage fields.
 * The tree and grid handlers keep _selectedFax in step with the active row and drive the refresh
 * timer through _timeCounter and _timeDuration.
 */
using System;
using System.Configuration;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;

using SolviFen.BusinessEntities;
using SolviFen.BusinessLogic;

using ZALBEREN.Globalization;
using SyriRia;
using DbLoginLib;
using System.Collections;
using SolviFen.Presentation.Helpers;

namespace SolviFen.Presentation
{
    public partial class FaxAdminView : BaseForm
    {
        #region Constructor and Finalize

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Managed components are released only when called with disposing true; base.Dispose
            // runs in both cases.
            if ( disposing )
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose( disposing );
        }
        #endregion

        #region Window Event Implementation

        /// <summary>
        /// Used as the dialog's change-environment callback. When the name differs, it stores the
        /// name and applies that environment's configured language. That call repopulates data and
        /// posts its own status, which the NewEnvironment message on the next lines then
        /// overwrites. The same name only reports NoChange.
        /// </summary>
        protected void ChangeEnvironment(string EvnName)
        {
            if (EvnName != m_runningEvn)
            {
                m_runningEvn = EvnName;
                this.ChangeLanguage(SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetCurLanguage(m_runningEvn));
                this.UpdateStatus(MessageFactory.GetString("NewEnvironment") + " - " + EvnName);
            }
            else
            {
                this.UpdateStatus(MessageFactory.GetString("NoChange"));
            }
        }

        protected void ChangeLanguage(string LanguageName)
        {
            ChangeLanguage(LanguageName, true);
        }
        /// <summary>
        /// Both the UI and message factories get the new culture, and data is repopulated on every
        /// call, even for the current language. The comparison below only chooses the status text
        /// and whether the field is updated. An unrecognized culture name makes the CultureInfo
        /// constructor throw before either factory changes.
        /// </summary>
        protected void ChangeLanguage(string LanguageName, bool bUpdateStatus)
        {
            ZALBEREN.Globalization.UIFactory.Instance.ApplyCulture((new System.Globalization.CultureInfo(LanguageName)));
            ZALBEREN.Globalization.MessageFactory.Instance.ApplyCulture((new System.Globalization.CultureInfo(LanguageName)));
            this.PopulateData();

            if (LanguageName == m_runningLanguage)
            {
                // bUpdateStatus false lets a caller, such as the change-user path, post its own
                // message without it being replaced here.
                if (bUpdateStatus) 
                    this.UpdateStatus(MessageFactory.GetString("NoChange"));
            }
            else
            {
                m_runningLanguage = LanguageName;
                if (bUpdateStatus)
                    this.UpdateStatus(MessageFactory.GetString("NewLanguage") + " - " + MessageFactory.GetString(m_runningLanguage));
            }

        }
        /// <summary>
        /// Change password is disabled for guest users and for Active Directory or bypass logins,
        /// and enabled otherwise. The menu item and toolbar button are always toggled together.
        /// Runs after a successful logon and after a user change.
        /// </summary>
        protected void EnableChangePassword()
        {
            if ((SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.IsGuestUser() == true) ||
                (SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.DefaultLoginType == DbLoginLib.Session.LoginTypes.DBL_ACTIVE_DIRECTORY) ||
                (SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.DefaultLoginType == DbLoginLib.Session.LoginTypes.DBL_BY_PASS))
            {
                tbManager.Tools["mniChangePassword"].SharedProps.Enabled = false;
                tbManager.Tools["btnChangePassword"].SharedProps.Enabled = false;
            }
            else
            {
                tbManager.Tools["mniChangePassword"].SharedProps.Enabled = true ;
                tbManager.Tools["btnChangePassword"].SharedProps.Enabled = true;
            }
                        
        }
        #endregion


        #region Private Definition
        /// <summary>
        /// Menu and toolbar tools that do the same thing share a case by listing both keys. Keys
        /// not listed fall to default and are ignored.
        /// </summary>
        private void tbManager_ToolClick(object sender, ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "btmPrint":
                case "btcPrintSelection":
                    PrintFaxes();
                    break;

                case "buttonNewFax":
                case "btmNewFax":
                    NewFax();
                    break;

                case "mniChangeEnvironment":
                case "btnChangeEnvironment":
                    {
                        // m_hasParam is replaced by a new table for each dialog; the keys added
                        // are the parameters that dialog is built from.
                        m_hasParam = new Hashtable();
                        m_hasParam.Add("UserName", SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetUserName());
                        m_hasParam.Add("CurrEnv", m_runningEvn);
                        m_hasParam.Add("DefaultEnv", SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetCurDefaultEnv());
                        m_hasParam.Add("AppName", "SolviFen");
                        m_hasParam.Add("CurrLanguage", m_runningLanguage);

                        frmChangeEnvironment dlg = new frmChangeEnvironment(m_hasParam);
                        // The dialog can apply a choice through ChangeEnvironment, which sets the
                        // status itself. Any result other than OK reports NoChange here.
                        dlg.changeEnvironment += new DbLoginLib.Util.ChangeEnvironment(ChangeEnvironment);
                        dlg.ShowDialog();

                        if (dlg.DialogResult != DialogResult.OK ) 
                            this.UpdateStatus(MessageFactory.GetString("NoChange"));

                        break;
                    }
                case "mniChangeUser":
                case "btnChangeUser":
                    {
                        // The user name is captured before the relogin prompt, so a different name
                        // afterwards shows that another user logged on.
                        string prevUserName = SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetUserName();
                        this.LogbackInSelection();
                        this.EnableChangePassword();
                        if (prevUserName != SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetUserName()) // relogin as new user
                        {
                            // A new user is moved to their startup environment and its language.
                            // The status update is suppressed so that NewUser is the message left
                            // showing.
                            m_runningEvn = SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetStartupEnvironment();
                            this.ChangeLanguage(SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetCurLanguage(m_runningEvn), false);

                            this.UpdateStatus(MessageFactory.GetString("NewUser"));
                        }
                        else
                            this.UpdateStatus(MessageFactory.GetString("NoChange"));
                        break;
                    }
                case "mniChangePassword":
                case "btnChangePassword":
                    {
                        m_hasParam = new Hashtable();
                        m_hasParam.Add("UserName", SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetUserName());
                        m_hasParam.Add("CurrLanguage", m_runningLanguage);

                        // Unlike the environment and language dialogs, this one gets no callback;
                        // only its DialogResult is checked.
                        frmChangePassword dlg = new frmChangePassword(m_hasParam);
                        dlg.ShowDialog(this);
                        if (dlg.DialogResult != DialogResult.OK ) 
                            this.UpdateStatus(MessageFactory.GetString("NoChange"));
                        break;
                    }
                case "mniChangeLanguage":
                case "btnChangeLanguage":
                    {
                        m_hasParam = new Hashtable();
                        m_hasParam.Add("UserName", SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetUserName());
                        m_hasParam.Add("EnvName", m_runningEvn);
                        m_hasParam.Add("CurrLanguage", m_runningLanguage);
                        // ConfigurationManager.AppSettings yields null when the LanguageList key
                        // is absent, and that null is what the dialog receives.
                        m_hasParam.Add("LanguageList", ConfigurationManager.AppSettings["LanguageList"]);
                        m_hasParam.Add("DefaultLanguage", SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetCurLanguage(m_runningEvn));

                        frmChangeLanguage dlg = new frmChangeLanguage(m_hasParam);
                        dlg.changeLanguage += new DbLoginLib.Util.ChangeLanguage(ChangeLanguage);
                        dlg.ShowDialog(this);
                        if (dlg.DialogResult != DialogResult.OK ) 
                            this.UpdateStatus(MessageFactory.GetString("NoChange"));
                        break;
                    }
                case "btnCurrentStatus":
                    {
                        m_hasParam = new Hashtable();
                        m_hasParam.Add("UserName", SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetUserName());
                        m_hasParam.Add("CurEnvName", m_runningEvn);
                        m_hasParam.Add("DefaultEnvName", SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetCurDefaultEnv());
                        m_hasParam.Add("CurrLanguage", m_runningLanguage);
                        m_hasParam.Add("DefaultLanguage", SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetCurLanguage(m_runningEvn));
                        // An informational dialog only; its result is not checked and the status
                        // bar is left unchanged.
                        frmCurrentStatus dlg = new frmCurrentStatus(m_hasParam);
                        dlg.ShowDialog(this);
                        break;
                    }
                case "btmExit":
                    // Application.Exit closes every open form of the application, not only this
                    // one.
                    Application.Exit();
                    break;

                case "btmServerReconnect":
                    ServerReconnect();
                    break;

                case "btmServerDisconnect":
                    ServerDisconnect();
                    break;

                case "buttonRefresh":
                case "btmQueueRefresh":
                    RefreshFaxQueue();
                    break;

                case "btmConfiguration":
                    ConfigurationMaintenance();
                    break;

                case "btcFaxLog":
                case "btmFaxLog":
                    ViewFaxLog();
                    break;

                case "btcFaxDisplay":
                case "btmFaxDisplay":
                    ViewFaxDisplay();
                    break;

                case "btcFaxDetails":
                case "btmFaxDetails":
                    ViewFaxDetails();
                    break;

                case "btmToolbar":
                    // After the click, the state button's Checked value is used directly as the
                    // toolbar's visibility.
                    StateButtonTool changeState = e.Tool as StateButtonTool;
                    tbManager.Toolbars["adminViewToolbar"].Visible = changeState.Checked;
                    break;

                case "btmDetailColumns":
                    ArrangeColumns();
                    break;

                case "btmMyFaxes":
                    ViewMyFax();
                    break;

                case "btnClientFaxes":
                    ViewOtherClientFax();
                    break;

                case "btmAllFaxes":
                    ViewAllFaxes();
                    break;

                case "buttonPhoneBook":
                case "btmLocalPhonebook":
                    LocalPhonebookMaintenance();
                    break;

                case "btmSystemPhonebook":
                    SystemPhonebookMaintenance();
                    break;

                case "btmAuditMaintaince":
                    ProcessAuditMaintenance();
                    break;

                case "btmEditConfiguration":
                    EditFaxConfigurationMaintenance();
                    break;

                case "btmCommunicationConfig":
                    CommsConfigMaintenance();
                    break;

                case "btmCoverSheets":
                    CoverSheetsMaintenance();
                    break;

                case "btmOverlays":
                    OverlaysMaintenance();
                    break;

                case "btcCancel":
                case "btmCancelFax":
                    CancelFax();
                    break;

                case "btcRetry":
                case "btmRetryFax":
                    RetryFax();
                    break;

                case "btcRequeue":
                case "btnQueueFax":
                    RequeueFaxSelection();
                    break;

                case "btmOptions":
                    OptionsMaintenance();
                    break;

                case "btmStart":
                    StartSchedulerMaintenance();
                    break;

                case "btmStop":
                    StopSchedulerMaintenance();
                    break;

                case "btmViewSchedulerStatus":
                    ViewSchedulerStatus();
                    break;

                case "btmViewSchedulerLog":
                    ViewSchedulerLog();
                    break;

                case "btmSolviFen":
                    HelpFile.GetHelp(this, "14", "", "mniHelp");
                    break;

                case "btmAbout":
                    AboutView view = new AboutView();
                    view.ShowDialog();
                    break;

                case "sbtStatusBar":
                    StateButtonTool changState = e.Tool as StateButtonTool;
                    // Same pattern as the toolbar toggle: the checked state decides whether the
                    // status bar is shown.
                    sbFaxAdmin.Visible = changState.Checked;
                    break;

                default:
                    break;
            }
        }

        /// <summary>
        /// All messages go to the first status bar panel. This method is also handed to the login
        /// library as its status callback, so library messages land in the same panel.
        /// </summary>
        private void UpdateStatus(string strmsg)
        {
            sbFaxAdmin.Panels[0].Text = strmsg;
        }

        #region FaxQueueView Events

        /// <summary>
        /// Counts ticks and refreshes once the counter reaches _timeDuration, then restarts the
        /// count at 1. With _timeDuration 3 and a counter of 1, ticks one and two only increment
        /// the counter, and tick three refreshes and sets the counter back to 1. The queue
        /// therefore refreshes every third tick.
        /// </summary>
        private void tmQueueReqUpdate_Tick(object sender, System.EventArgs e)
        {
            if (_timeCounter >= _timeDuration)
            {
                RefreshFaxQueue();
                _timeCounter = 0;
            }
            _timeCounter++;
        }

        private void tvFaxQueue_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // Ctrl+Shift+F12 unlocks maintenance features; the grid's KeyDown handler accepts the
            // same combination.
            if (e.KeyCode == Keys.F12 && e.Shift && e.Control)
            {
                UnlockMaintenanceFeatures();
            }
        }

        private void tvFaxQueue_Enter(object sender, System.EventArgs e)
        {
            SetRefreshRate();
        }

        /// <summary>
        /// The node's text becomes the current queue name before the reload. The first row, if any,
        /// is then selected and made current, so _selectedFax matches what the grid shows. An empty
        /// queue leaves _selectedFax null, so Enter and double-click open nothing.
        /// </summary>
        private void tvFaxQueue_AfterActivate(object sender, Infragistics.Win.UltraWinTree.NodeEventArgs e)
        {
            if (e.TreeNode != null)
            {
                _currentFaxQueue = e.TreeNode.Text;
                RefreshFaxQueue();

                gv_FaxQueue.Selected.Rows.Clear();

                if (gv_FaxQueue.Rows.Count >= 1)
                {
                    gv_FaxQueue.ActiveRow = gv_FaxQueue.Rows[0];
                    gv_FaxQueue.Selected.Rows.Add(gv_FaxQueue.ActiveRow);
                    _selectedFax = gv_FaxQueue.ActiveRow.ListObject as Fax;
                    _intialRowSelect = true;
                }
                else
                {
                    _selectedFax = null;
                }
            }
        }

        /// <summary>
        /// Losing focus stops the refresh timer and sets the counter and duration to 1, a state in
        /// which the next counted tick would refresh at once unless SetRefreshRate changes them.
        /// </summary>
        private void tvFaxQueue_LostFocus(object sender, System.EventArgs e)
        {
            tmQueueReqUpdate.Enabled = false;
            _timeCounter = 1;
            _timeDuration = 1;           
        }

        /// <summary>
        /// With zero or one selected row, the refresh rate is reapplied. With several rows
        /// selected, the timer is kept off and the multi-row selection is not reloaded.
        /// </summary>
        private void tvFaxQueue_GotFocus(object sender, System.EventArgs e)
        {
            if (gv_FaxQueue.Selected.Rows.Count <= 1 )
            {
                SetRefreshRate();
                return;
            }

            tmQueueReqUpdate.Enabled = false;
        }
        #endregion

        #region GridView events

        /// <summary>
        /// Only a right click looks up the element under the pointer; any other button leaves
        /// element null and nothing happens.
        /// </summary>
        private void gv_FaxQueue_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            Infragistics.Win.UIElement element = null;

            //display contextual menu if right clicked
            if (e.Button == MouseButtons.Right)
            {
                element = gv_FaxQueue.DisplayLayout.UIElement.ElementFromPoint(new System.Drawing.Point(e.X, e.Y));
            }

            if (element != null)
            {
                UltraGridRow row = element.GetContext(typeof(UltraGridRow)) as UltraGridRow;

                if (row != null && row.IsDataRow)
                {
                    // With exactly one row selected, a right click moves the selection and the
                    // current fax to the clicked row. With several rows selected, the selection is
                    // kept, so the popup acts on them. The popup appears for any data row.
                    if (gv_FaxQueue.Selected.Rows.Count == 1)
                    {                        
                        gv_FaxQueue.Selected.Rows.Clear();
                        row.Selected = true;
                        row.Activate();
                        _selectedFax = row.ListObject as Fax;
                    }
                    tbManager.ShowPopup("pmFaxQueue");
                }
            }
        }

        private void gv_FaxQueue_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F12 && e.Shift && e.Control)
            {
                UnlockMaintenanceFeatures();
                return;
            }

            // Enter opens the current fax. A false result from ViewFax is treated as a lost server
            // connection.
            if (e.KeyCode == Keys.Return)
            {
                if (_selectedFax != null)
                {
                    if (!ViewFax())
                    {
                        ServerConnectionUndetected();
                    }
                }
            }
        }

        private void gv_FaxQueue_ClickCell(object sender, ClickCellEventArgs e)
        {
            if (e.Cell != null)
            {
                // The clicked row becomes active and current. A row whose list object is not a Fax
                // leaves _selectedFax null.
                gv_FaxQueue.ActiveRow = e.Cell.Row;
                _selectedFax = e.Cell.Row.ListObject as Fax;
            }
        }

        private void gv_FaxQueue_DoubleClickCell(object sender, DoubleClickCellEventArgs e)
        {
            if (_selectedFax != null)
            {
                if (!ViewFax())
                {
                    ServerConnectionUndetected();
                }
            }
        }

        private void gv_FaxQueue_BeforeRowFilterChanged(object sender, BeforeRowFilterChangedEventArgs e)
        {
            // This event is only used to support the date filter
            if (e.NewColumnFilter.Column.DataType != typeof(DateTime))
                return;

            // Get all the existing filters and clear the filters for the column.
            object[] existingFilters = e.NewColumnFilter.FilterConditions.All;
            // The conditions are copied to an array before Clear, so each one can be wrapped in a
            // DateFilterCondition and re-added without duplicating the original.
            e.NewColumnFilter.FilterConditions.Clear();

            for (int i = 0; i < existingFilters.Length; i++)
            {
                FilterCondition oldCondition = (FilterCondition)existingFilters[i];

                // Always wrap in our filter condition.
                e.NewColumnFilter.FilterConditions.Add(new DateFilterCondition(oldCondition));
            }
        }

        /// <summary>
        /// Widens the last visible column to fill spare grid width. Widths of the visible columns
        /// in band 0 are summed, and any positive difference is added to the _availableColumns
        /// entry at index visibleColumn - 1 and to the grid column mapped from that entry's name.
        /// For example, a grid 800 wide with five visible columns totalling 700 adds 100 to entry 4
        /// and its grid column. No spare width means no change.
        /// </summary>
        private void UpdateFaxAdminGridView()
        {
            if (_availableColumns != null)
            {
                int totalWidth = 0;
                int visibleColumn = 0;
                //Get the total width & count of the visible columns
                foreach(UltraGridColumn col in gv_FaxQueue.DisplayLayout.Bands[0].Columns)
                {
                    if (!col.Hidden)
                    {
                        totalWidth += col.Width;
                        visibleColumn += 1;
                    }
                }

                int widthDiff = gv_FaxQueue.Width - totalWidth ;
                if (widthDiff <= 0)
                    return;

                _availableColumns[visibleColumn - 1].Size += widthDiff ;
                string colName = _availableColumns[visibleColumn - 1].Name;
                // Each layout name maps to one grid column key. A name with no match here changes
                // only the stored Size.
                if (colName.Equals(SolviFenConstants.REQUEST_ID))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["FaxId"].Width += widthDiff;
                }
                else if (colName.Equals(SolviFenConstants.TO_NAME))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["ToName"].Width += widthDiff;
                }
                else if (colName.Equals(SolviFenConstants.TO_FAX_NO))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["Phone"].Width += widthDiff;
                }
                else if (colName.Equals(SolviFenConstants.FAX_STATUS))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["FaxStatus"].Width += widthDiff;
                }
                else if (colName.Equals(SolviFenConstants.NUM_PAGES))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["Pages"].Width += widthDiff;
                }
                else if (colName.Equals(SolviFenConstants.USER_NAME))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["UserName"].Width += widthDiff;
                }
                else if (colName.Equals(SolviFenConstants.FAX_PRIORITY))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["Priority"].Width += widthDiff;
                }
                else if (colName.Equals(SolviFenConstants.FAX_SUBJECT))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["FaxSubject"].Width += widthDiff;
                }
                else if (colName.Equals(SolviFenConstants.DATE_SENT))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["DisplayFaxtime"].Width += widthDiff;
                }                
                else if (colName.Equals(SolviFenConstants.FROM_NAME))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["FromName"].Width += widthDiff;
                }
                else if (colName.Equals(SolviFenConstants.COMPANY_NAME))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["Company"].Width += widthDiff;
                }
                else if (colName.Equals(SolviFenConstants.FAX_GROUP))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["FaxGroup"].Width += widthDiff;
                }
                else if (colName.Equals(SolviFenConstants.FAX_PRINTER))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["Printer"].Width += widthDiff;
                }
                else if (colName.Equals(SolviFenConstants.FAX_COVER_SHEET))
                {
                    gv_FaxQueue.DisplayLayout.Bands[0].Columns["CoverFile"].Width += widthDiff;
                }

            }
        }

        private void gv_FaxQueue_AfterColPosChanged(object sender, AfterColPosChangedEventArgs e)
        {
            // Layout changes made during the first load are not saved.
            if (!_isFirstLoad)
            {
                if (e.ColumnHeaders[0].Column.Key == "Phone" || e.ColumnHeaders[0].Column.Key == "ToName" || e.ColumnHeaders[0].Column.Key == "FaxStatus" || e.ColumnHeaders[0].Column.Key == "DisplayFaxTime")
                {
                    // The first moved header is checked. If it is one of the four listed keys and
                    // was hidden, it is shown again, the user is told it cannot be removed, and
                    // the layout is not saved.
                    if (e.ColumnHeaders[0].Column.Hidden)
                    {
                        e.ColumnHeaders[0].Column.Hidden = false;
                        MessageBoxEx.ShowInformationMessage(string.Format(MessageFactory.GetString("Unable_Remove_Column"), e.ColumnHeaders[0].Caption));
                        return;
                    }
                }

                // Any other move or hide is saved at once.
                gv_FaxQueue.SaveLayout();
            }
        }       

        private void gv_FaxQueue_BeforeColumnChooserDisplayed(object sender, BeforeColumnChooserDisplayedEventArgs e)
        {
            // Makes the column chooser list columns in the same order as the grid.
            e.Dialog.ColumnChooserControl.ColumnDisplayOrder = Infragistics.Win.UltraWinGrid.ColumnDisplayOrder.SameAsGrid;
        }
        #endregion
        #endregion

        private void FaxAdminView_Shown(object sender, EventArgs e)
        {
            // The status callback is subscribed before LoadSession, so messages raised during
            // authentication reach the status bar.
            SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.updateStatus += new DbLoginLib.Util.UpdateStatus(this.UpdateStatus);
            this.LoadSession();

        }

        /// <summary>
        /// On success, reports ready, sets the password tools, and loads the startup environment
        /// and its language. AfterLogon runs only when SolviFenConstants.hServer is non-zero;
        /// otherwise the method ends without calling it. On failure, AfterLogon(false) runs and the
        /// form closes.
        /// </summary>
        private void LoadSession()
        {
            this.UpdateStatus(MessageFactory.GetString("Authenticate_UserLogin"));

            bool login = SolviFen.Presentation.Helpers.SolviFenViewHelper.DbLIAuthenticationProcess();
            if (login == true)
            {
                this.UpdateStatus(MessageFactory.GetString("Authenticate_Ready"));
                EnableChangePassword();
                m_runningEvn = SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetStartupEnvironment();
                m_runningLanguage = SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetCurLanguage(m_runningEvn);
                // m_runningLanguage already equals the argument, so ChangeLanguage takes its
                // unchanged branch. The call still applies the culture and populates the data.
                this.ChangeLanguage(m_runningLanguage);
                if (SolviFenConstants.hServer != 0)
                {
                    this.AfterLogon(SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.m_loggedon);
                    return;
                }
            }
            else
            {
                this.AfterLogon(false);
                this.Close();
            }
        }

        /// <summary>
        /// Prompts the current user to log on again through the login library and handles its
        /// return code. The server name and port are read from the registry, defaulting to
        /// localhost and 32000, and are only shown in the status bar.
        /// </summary>
        private void LogbackInSelection()
        {
            string errMsg = "";
            int nDBCode = 0;
            int nNativeError = 0;

            string dlBIProtocol = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerName", "localhost");
            string dlBIService = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerPort", "32000");
            this.UpdateStatus(MessageFactory.GetString("Authenticate_On") + " " + dlBIProtocol + ":" + dlBIService);

            // The current language is handed to the login object before the prompt, and a null
            // password argument is passed to the logon call.
            SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.CurrLanguage = m_runningLanguage;
            int rc = SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.DbLIManualInterventionLogon(SolviFen.Presentation.Helpers.SolviFenViewHelper.m_dblilogon.GetUserName(), null, ref nDBCode, ref nNativeError, ref errMsg);

            // Return code 0 shows the error and calls AfterLogon(false), but the form stays open.
            // Code 1 reports NoChange. Code -1 shows any error text and closes the form. Any other
            // value calls AfterLogon(true). The caller then compares user names to decide what
            // changed.
            if (rc == 0) // Failed Login
            {
                MessageBoxEx.ShowErrorMessage(errMsg, MessageFactory.GetString("Authenticate_DbLogin_Title"));
                this.AfterLogon(false);

            }
            else if (rc == 1) // Login worked
            {
                this.UpdateStatus(MessageFactory.GetString("NoChange"));
                return;
            }
            else if (rc == -1)
            {
                if (errMsg != "")
                {
                    MessageBoxEx.ShowErrorMessage(errMsg, "DbLogin Authenticate");
                }
                this.Close();
            }
            else // Should be OK
            {
                this.AfterLogon(true);

            }
        }
    }
}

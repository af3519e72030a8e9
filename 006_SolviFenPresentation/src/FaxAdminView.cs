/*
 * Hosts the fax administration window, which shows a tree of fax queue categories beside a grid of
 * faxes and turns toolbar and menu commands on or off to match the login, the server connection
 * and the selected fax. The constructor restores window placement, InitializeInstance creates the
 * business components, and PopulateData builds the tree, prepares the commands and loads the first
 * view. Most enabling decisions read the shared _selectedFax field, the current grid selection or
 * SolviFenConstants.hServer, where zero means no server connection. SetEnableControls sets one
 * broad enabled state for many commands, and the narrower SetVisibilityFor methods then refine it
 * from the selected fax's status.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Drawing.Printing;
using System.Threading;
using System.Windows.Forms;
using System.Security.Permissions;
using System.Security;
using ZALBEREN.Globalization;
using ZALBEREN.CustomControls;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Shared;
using System.Security.Principal;
using System.Security.AccessControl;
using SolviFen.BusinessEntities;
using SolviFen.BusinessLogic;
using SolviFen.Presentation.Helpers;
using DbLoginLib;

namespace SolviFen.Presentation {
    public partial class FaxAdminView : BaseForm {

        /// <summary>
        /// Business components are created in InitializeInstance rather than here, so they are null
        /// until that override runs.
        /// </summary>
        private ServerBC _serverBC;
        private FaxBC _faxBC;
        private FaxSettingBC _faxSettingBC;
        private ColumnPropertyBC _columnPropertyBC;
        /// <summary>
        /// Both queues are emptied together in SetServerDisconnectedEnvironment when the server
        /// connection is lost.
        /// </summary>
        private FaxQueue _faxQueue;
        private FaxQueue _filterFaxQueue;
        /// <summary>
        /// The single fax whose status drives print, cancel, retry and requeue. It is set by
        /// SelectFirstListItem and cleared by SetEnableControls.
        /// </summary>
        private Fax _selectedFax;

        private string _searchParameter = string.Empty;
        private string _columnCompare = string.Empty;
        private string _currentFaxQueue;

        private ColumnProperty[] _availableColumns;
        /// <summary>
        /// Both counters are reset to 1 by SetInitilizeData each time data is loaded with a live
        /// server.
        /// </summary>
        private int _timeCounter;
        private int _timeDuration;
        private List<String> printFaxes = new List<String>();
        private int _currentPrintPage;
        private int _totalPages;
        private bool _intialRowSelect;

        private Boolean _isFirstLoad = true;
        /// <summary>
        /// Registry key under which the constructor reads the saved window state, position and
        /// size.
        /// </summary>
        private String _registrySettingsMainForm = @"HKEY_CURRENT_USER\Software\Version One\SolviFen\Settings\FaxAdmin";
        private String m_runningEvn;
        private String m_runningLanguage;
        private UltraTreeNode rootNode;
        private Hashtable m_hasParam = new Hashtable();
        private int m_pagecount;
        public int _pageCount;

        private System.ComponentModel.IContainer components;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager tbManager;
        private System.Windows.Forms.Panel FaxAdmin_Fill_Panel;
        private System.Windows.Forms.SplitContainer splitContainer;
        private Infragistics.Win.Misc.UltraLabel lbFaxQuery;
        private Infragistics.Win.Misc.UltraLabel lbFaxQueue;
        private Infragistics.Win.UltraWinTree.UltraTree tvFaxQueue;
        private System.Windows.Forms.Timer tmQueueReqUpdate;
        private System.Windows.Forms.BindingSource faxBindingSource;
        private ZALBEREN.CustomControls.UltraGridCustom gv_FaxQueue;
        public Infragistics.Win.UltraWinStatusBar.UltraStatusBar sbFaxAdmin;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FaxAdmin_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FaxAdmin_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FaxAdmin_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FaxAdmin_Toolbars_Dock_Area_Bottom;

        public FaxAdminView() {
            InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);

            // The last argument of each call is the fallback, so a form with no saved settings
            // opens Normal at left 155, top 50, 1070 wide and 660 high.
            WindowState = (FormWindowState)RegistrySettingsHelper.GetSetting(_registrySettingsMainForm, "State", (int)FormWindowState.Normal);
            this.Left = RegistrySettingsHelper.GetSetting(_registrySettingsMainForm, "Left", 155);
            this.Top = RegistrySettingsHelper.GetSetting(_registrySettingsMainForm, "Top", 50);
            this.Width = RegistrySettingsHelper.GetSetting(_registrySettingsMainForm, "Width", 1070);
            this.Height = RegistrySettingsHelper.GetSetting(_registrySettingsMainForm, "Height", 660);
        }

        /// <summary>
        /// PopulateData relies on these components, because SetInitilizeData calls _faxBC and
        /// _faxSettingBC, so they must exist before data is loaded.
        /// </summary>
        protected override void InitializeInstance() {
            _columnPropertyBC = new ColumnPropertyBC();
            _serverBC = new ServerBC();
            _faxSettingBC = new FaxSettingBC();
            _faxBC = new FaxBC();
            _faxQueue = new FaxQueue();
            _filterFaxQueue = new FaxQueue();
            tvFaxQueue.LostFocus += new System.EventHandler(tvFaxQueue_LostFocus);
            tvFaxQueue.GotFocus += new System.EventHandler(tvFaxQueue_GotFocus);

            base.InitializeInstance();
        }

        protected override void PopulateData() {
            // The tree is built first because SelectWholeFaxQueue, reached through
            // SetInitilizeData, indexes tvFaxQueue.Nodes by the FAX_QUEUE key that MakeFaxViewTree
            // adds.
            MakeFaxViewTree();
            MakeColumns();
            // Selection-dependent commands are disabled here so that SetInitilizeData starts from
            // a known state before it may switch commands on or off.
            InitializeMenuItems();
            SetInitilizeData();
            base.PopulateData();
        }

        /// <summary>
        /// Enables the account commands after a successful logon and disables them otherwise, then
        /// applies the same flag to the general commands.
        /// </summary>
        private void AfterLogon(bool loggedOn) {
            if(loggedOn) {

                tbManager.Tools["mniChangeEnvironment"].SharedProps.Enabled = true;
                tbManager.Tools["btnChangeEnvironment"].SharedProps.Enabled = true;

                // Password change stays off for guest users and for the two local login types, and
                // is enabled for every other login type.
                if(SolviFenViewHelper.m_dblilogon.IsGuestUser() || ((SolviFenViewHelper.m_dblilogon.DefaultLoginType == Session.LoginTypes.DbLocal) ||
                    (SolviFenViewHelper.m_dblilogon.DefaultLoginType == Session.LoginTypes.SolviFenLocal)))
                {
                    tbManager.Tools["mniChangePassword"].SharedProps.Enabled = false;
                    tbManager.Tools["btnChangePassword"].SharedProps.Enabled = false;
                }
                else
                {
                    tbManager.Tools["mniChangePassword"].SharedProps.Enabled = true;
                    tbManager.Tools["btnChangePassword"].SharedProps.Enabled = true;
                }
                tbManager.Tools["mniChangeLanguage"].SharedProps.Enabled = true;
                tbManager.Tools["btnChangeLanguage"].SharedProps.Enabled = true;
                
            }
            else {
                tbManager.Tools["mniChangeEnvironment"].SharedProps.Enabled = false;
                tbManager.Tools["mniChangePassword"].SharedProps.Enabled = false;
                tbManager.Tools["mniChangeLanguage"].SharedProps.Enabled = false;

                tbManager.Tools["btnChangeEnvironment"].SharedProps.Enabled = false;
                tbManager.Tools["btnChangePassword"].SharedProps.Enabled = false;
                tbManager.Tools["btnChangeLanguage"].SharedProps.Enabled = false;
            }
            // This also clears _selectedFax, so any status-based enabling has to be run again
            // after the call.
            SetEnableControls(loggedOn);
        }

        #region Presentation Methods

        #region ToolBar and Menu Items
        /// <summary>
        /// Disables print, view and fax action commands until a fax is selected.
        /// </summary>
        private void InitializeMenuItems() {
            //File
            tbManager.Tools["btmPrint"].SharedProps.Enabled = false;
            tbManager.Tools["btcPrintSelection"].SharedProps.Enabled = false;
            //View
            tbManager.Tools["btmFaxDisplay"].SharedProps.Enabled = false;
            tbManager.Tools["btmFaxLog"].SharedProps.Enabled = false;
            tbManager.Tools["btmFaxDetails"].SharedProps.Enabled = false;
            //Tools
            tbManager.Tools["btmCancelFax"].SharedProps.Enabled = false;
            tbManager.Tools["btmRetryFax"].SharedProps.Enabled = false;
            tbManager.Tools["btnQueueFax"].SharedProps.Enabled = false;
        }

        /// <summary>
        /// Shows or hides the administration commands and syncs the three display filter state
        /// buttons with the stored filter.
        /// </summary>
        private void SetAvailableMenuItems() {
            if(SolviFenConstants.AdministrationMode) {

                tbManager.Tools["btmEditConfiguration"].SharedProps.Visible = true;
                tbManager.Tools["btmCommunicationConfig"].SharedProps.Visible = true;
                tbManager.Tools["btmSystemPhonebook"].SharedProps.Visible = true;
                tbManager.Tools["btmStart"].SharedProps.Visible = true;
                tbManager.Tools["btmStop"].SharedProps.Visible = true;
                tbManager.Tools["btmAuditMaintaince"].SharedProps.Visible = true;
                tbManager.Tools["btmAllFaxes"].SharedProps.Visible = true;

                // The server status is written to a temporary file and then read back as text.
                // Start and Stop are enabled or disabled from that text only when the returned
                // status is positive. Otherwise their enabled state is left as it was.
                string path = _faxSettingBC.GetTemporaryConfigFilePath((int)FileFolderType.MAIN, "SS");
                int ssStatus = _faxBC.DbCSFaxStatus(SolviFenConstants.hServer, path);
                
                if(ssStatus > 0) {
                    string info = System.IO.File.ReadAllText(path);
                    // If the text contains "NOT running", only Start is enabled. Any other text
                    // enables only Stop.
                    if(info.Contains("NOT running")) {
                        tbManager.Tools["btmStart"].SharedProps.Enabled = true;
                        tbManager.Tools["btmStop"].SharedProps.Enabled = false;
                        
                    }
                    else {
                        tbManager.Tools["btmStart"].SharedProps.Enabled = false;
                        tbManager.Tools["btmStop"].SharedProps.Enabled = true;
                    }
                }
            }
            else {
                tbManager.Tools["btmEditConfiguration"].SharedProps.Visible = false;
                tbManager.Tools["btmCommunicationConfig"].SharedProps.Visible = false;
                tbManager.Tools["btmSystemPhonebook"].SharedProps.Visible = false;
                tbManager.Tools["btmStart"].SharedProps.Visible = false;
                tbManager.Tools["btmStop"].SharedProps.Visible = false;
                tbManager.Tools["btmAuditMaintaince"].SharedProps.Visible = false;
                tbManager.Tools["btmAllFaxes"].SharedProps.Visible = false;
            }
            // btmAllFaxes is hidden outside administration mode, but it is still checked here when
            // the stored filter is AllFaxes.
            StateButtonTool btnClient = tbManager.Tools["btnClientFaxes"] as StateButtonTool;
            StateButtonTool btnMyFaxes = tbManager.Tools["btmMyFaxes"] as StateButtonTool;
            StateButtonTool btnAll = tbManager.Tools["btmAllFaxes"] as StateButtonTool;

            ToolbarsEventManager eventManager = tbManager.EventManager;
            // ToolValueChanged events are off while Checked is set so that syncing the buttons
            // does not fire the filter-change handlers. They are turned back on at the end.
            eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, false);
            int displayfilter = _faxBC.GetDisplayFilter();
            if(displayfilter == (int)FilterFaxType.MyFaxes) {
                btnMyFaxes.Checked = true;
                btnClient.Checked = false;
                btnAll.Checked = false;
            }
            else if(displayfilter == (int)FilterFaxType.ClientFaxes) {
                btnMyFaxes.Checked = false;
                btnClient.Checked = true;
                btnAll.Checked = false;
            }
            else if(displayfilter == (int)FilterFaxType.AllFaxes) {
                btnMyFaxes.Checked = false;
                btnClient.Checked = false;
                btnAll.Checked = true;
            }
            eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
        }

        #region FileMenu
        /// <summary>
        /// Print is allowed only for statuses outside the five listed. With no selected fax, both
        /// print commands are disabled.
        /// </summary>
        private void SetVisibilityForFileMenuItems() {
            if(_selectedFax == null) {
                tbManager.Tools["btmPrint"].SharedProps.Enabled = false;
                tbManager.Tools["btcPrintSelection"].SharedProps.Enabled = false;
                return;
            }

            string faxStatus = _selectedFax.FaxStatus;
            // Statuses are compared with localized strings from MessageFactory, so FaxStatus must
            // carry the same localized text for these checks to match.
            if(faxStatus != MessageFactory.GetString("Faxed_Failed") &&
                faxStatus != MessageFactory.GetString("Faxed_Incomplete") &&
                faxStatus != MessageFactory.GetString("Faxed_Queued") &&
                faxStatus != MessageFactory.GetString("Faxed_Cancelled") &&
                faxStatus != MessageFactory.GetString("Faxed_OnHold")) {
                tbManager.Tools["btmPrint"].SharedProps.Enabled = true;
                tbManager.Tools["btcPrintSelection"].SharedProps.Enabled = true;
            }
            else {
                tbManager.Tools["btmPrint"].SharedProps.Enabled = false;
                tbManager.Tools["btcPrintSelection"].SharedProps.Enabled = false;
            }
        }
        #endregion

        #region ViewMenu
        /// <summary>
        /// View commands need exactly one selected grid row. Zero rows or two or more rows disable
        /// all three, whatever _selectedFax holds.
        /// </summary>
        private void SetVisibilityForViewMenuItems() {
            List<Fax> faxes = GetSelectedFaxes();
            if(faxes.Count > 1) {
                tbManager.Tools["btmFaxLog"].SharedProps.Enabled = false;
                tbManager.Tools["btmFaxDisplay"].SharedProps.Enabled = false;
                tbManager.Tools["btmFaxDetails"].SharedProps.Enabled = false;
            }
            else if(faxes.Count == 0) {
                tbManager.Tools["btmFaxLog"].SharedProps.Enabled = false;
                tbManager.Tools["btmFaxDisplay"].SharedProps.Enabled = false;
                tbManager.Tools["btmFaxDetails"].SharedProps.Enabled = false;
            }
            else {
                tbManager.Tools["btmFaxLog"].SharedProps.Enabled = true;
                tbManager.Tools["btmFaxDisplay"].SharedProps.Enabled = true;
                tbManager.Tools["btmFaxDetails"].SharedProps.Enabled = true;
            }
        }
        #endregion

        #region CommunicationsMenu
        /// <summary>
        /// A zero server handle means disconnected, which allows only Reconnect. Any other value
        /// allows only Disconnect.
        /// </summary>
        private void SetVisibilityForCommunicationMenuItems() {
            if(SolviFenConstants.hServer == 0) {
                tbManager.Tools["btmServerReconnect"].SharedProps.Enabled = true;
                tbManager.Tools["btmServerDisconnect"].SharedProps.Enabled = false;
            }
            else {
                tbManager.Tools["btmServerReconnect"].SharedProps.Enabled = false;
                tbManager.Tools["btmServerDisconnect"].SharedProps.Enabled = true;
            }
        }
        #endregion
        #region ToolsMenu
        /// <summary>
        /// With no selected fax, all three commands are disabled. Incomplete allows Cancel and
        /// Requeue. Queued, Retrying and Processing allow only Cancel. OK and Cancelled allow Retry
        /// and Requeue. Failed allows all three. Any other status disables all three.
        /// </summary>
        private void SetVisibilityForToolMenuItems() {
            // All three flags start false so that a null _selectedFax leaves every command
            // disabled.
            Boolean isCancelEnable = false;
            Boolean isRetryEnable = false;
            Boolean isRequeueEnable = false;
            if(_selectedFax != null) {
                isCancelEnable = true;
                isRetryEnable = true;
                isRequeueEnable = true;

                if(_selectedFax.FaxStatus == MessageFactory.GetString("Faxed_Failed")) {
                    //Leave the default values so all options are available
                }
                else if(_selectedFax.FaxStatus == MessageFactory.GetString("Faxed_Incomplete")) {
                    isRetryEnable = false;
                }
                else if(_selectedFax.FaxStatus == MessageFactory.GetString("Faxed_Queued") ||
                   _selectedFax.FaxStatus == MessageFactory.GetString("Faxed_Retrying") ||
                   _selectedFax.FaxStatus == MessageFactory.GetString("Faxed_Processing")) {
                    isRetryEnable = false;
                    isRequeueEnable = false;
                }
                else if(_selectedFax.FaxStatus == MessageFactory.GetString("Faxed_OK") ||
                    _selectedFax.FaxStatus == MessageFactory.GetString("Faxed_Cancelled")) {
                    isCancelEnable = false;
                }
                else {
                    isCancelEnable = false;
                    isRetryEnable = false;
                    isRequeueEnable = false;
                }
            }
            tbManager.Tools["btmRetryFax"].SharedProps.Enabled = isRetryEnable;
            tbManager.Tools["btnQueueFax"].SharedProps.Enabled = isRequeueEnable;
            tbManager.Tools["btmCancelFax"].SharedProps.Enabled = isCancelEnable;
        }


        #region ContextMenus
        /// <summary>
        /// Sets up the grid context menu. The view entries depend on how many rows are selected,
        /// and the action entries use the same status rules as SetVisibilityForToolMenuItems.
        /// </summary>
        private void SetVisibilityForFaxViewConfigContextMenu() {
            List<Fax> faxes = GetSelectedFaxes();
            // With no rows selected the method returns at once and leaves every context entry as
            // it was.
            if(faxes.Count == 0) return;
            if(faxes.Count == 1) {

                tbManager.Tools["btcFaxLog"].SharedProps.Enabled = true;
                tbManager.Tools["btcFaxDisplay"].SharedProps.Enabled = true;
                tbManager.Tools["btcFaxDetails"].SharedProps.Enabled = true;

            }
            else if(faxes.Count > 1) {
                tbManager.Tools["btcFaxLog"].SharedProps.Enabled = false;
                tbManager.Tools["btcFaxDisplay"].SharedProps.Enabled = false;
                tbManager.Tools["btcFaxDetails"].SharedProps.Enabled = false;
            }

            // The action entries follow _selectedFax alone, not every selected row. For example,
            // if two rows are selected and _selectedFax is Failed, Retry is enabled even when the
            // other row is Queued.
            Boolean isCancelEnable = false;
            Boolean isRetryEnable = false;
            Boolean isRequeueEnable = false;
            if(_selectedFax != null) {
                isCancelEnable = true;
                isRetryEnable = true;
                isRequeueEnable = true;

                if(_selectedFax.FaxStatus == MessageFactory.GetString("Faxed_Failed")) {
                    //Leave the default values so all options are available
                }
                else if(_selectedFax.FaxStatus == MessageFactory.GetString("Faxed_Incomplete")) {
                    isRetryEnable = false;
                }
                else if(_selectedFax.FaxStatus == MessageFactory.GetString("Faxed_Queued") ||
                    _selectedFax.FaxStatus == MessageFactory.GetString("Faxed_Retrying") ||
                    _selectedFax.FaxStatus == MessageFactory.GetString("Faxed_Processing")) {
                    isRetryEnable = false;
                    isRequeueEnable = false;
                }
                else if(_selectedFax.FaxStatus == MessageFactory.GetString("Faxed_OK") ||
                    _selectedFax.FaxStatus == MessageFactory.GetString("Faxed_Cancelled")) {
                    isCancelEnable = false;
                }
                else {
                    isCancelEnable = false;
                    isRetryEnable = false;
                    isRequeueEnable = false;
                }
            }
            tbManager.Tools["btcRetry"].SharedProps.Enabled = isRetryEnable;
            tbManager.Tools["btcRequeue"].SharedProps.Enabled = isRequeueEnable;
            tbManager.Tools["btcCancel"].SharedProps.Enabled = isCancelEnable;
        }
        #endregion
        #endregion
        /// <summary>
        /// Applies one enabled flag to most commands without looking at fax status. Clearing
        /// _selectedFax first means any later status check treats the view as having no fax
        /// selected.
        /// </summary>
        private void SetEnableControls(Boolean flag) {
            _selectedFax = null;
            tbManager.Tools["btmPrint"].SharedProps.Enabled = flag;
            tbManager.Tools["btcPrintSelection"].SharedProps.Enabled = flag;
            tbManager.Tools["btmNewFax"].SharedProps.Enabled = flag;
            tbManager.Tools["buttonNewFax"].SharedProps.Enabled = flag;
            tbManager.Tools["btmQueueRefresh"].SharedProps.Enabled = flag;
            tbManager.Tools["buttonRefresh"].SharedProps.Enabled = flag;
            tbManager.Tools["btmMyFaxes"].SharedProps.Enabled = flag;
            tbManager.Tools["btnClientFaxes"].SharedProps.Enabled = flag;
            tbManager.Tools["btmAllFaxes"].SharedProps.Enabled = flag;
            tbManager.Tools["btmFaxDisplay"].SharedProps.Enabled = flag;
            tbManager.Tools["btmFaxLog"].SharedProps.Enabled = flag;
            tbManager.Tools["btmFaxDetails"].SharedProps.Enabled = flag;
            tbManager.Tools["btmSystemPhonebook"].SharedProps.Enabled = flag;
            tbManager.Tools["btmAuditMaintaince"].SharedProps.Enabled = flag;
            tbManager.Tools["btmEditConfiguration"].SharedProps.Enabled = flag;
            tbManager.Tools["btmCommunicationConfig"].SharedProps.Enabled = flag;
            tbManager.Tools["btmCoverSheets"].SharedProps.Enabled = flag;
            tbManager.Tools["btmOverlays"].SharedProps.Enabled = flag;
            tbManager.Tools["btmCancelFax"].SharedProps.Enabled = flag;
            tbManager.Tools["btmRetryFax"].SharedProps.Enabled = flag;
            tbManager.Tools["btnQueueFax"].SharedProps.Enabled = flag;
            tbManager.Tools["btmOptions"].SharedProps.Enabled = flag;
            tbManager.Tools["btmStart"].SharedProps.Enabled = flag;
            tbManager.Tools["btmStop"].SharedProps.Enabled = flag;
            tbManager.Tools["btmViewSchedulerStatus"].SharedProps.Enabled = flag;
            tbManager.Tools["btmViewSchedulerLog"].SharedProps.Enabled = flag;
        }
        #endregion

        /// <summary>
        /// Loads the initial view. Without a server handle it disables the controls and stops
        /// there, leaving the queue unselected and the refresh rate unset.
        /// </summary>
        private void SetInitilizeData() {

            if(SolviFenConstants.hServer == 0) {
                SetEnableControls(false);
                return;
            }

            SolviFenConstants.EditNodeNumber = false;
            // Both refresh counters restart at 1 each time this runs.
            _timeCounter = _timeDuration = 1;

            SetAvailableMenuItems();

            // The whole queue is selected only while the queue has not yet been accessed.
            // Otherwise the grid keeps what it already shows.
            if(!_faxBC._IsQueueAccessed) {
                SelectWholeFaxQueue();
            }

            // The first row is chosen before cleanup so that _selectedFax reflects the grid even
            // if cleanup then shows an error.
            SelectFirstListItem();
            CleanUpFailedFaxes();

            SetRefreshRate();


        }

        /// <summary>
        /// Marks the root node as selected, records it as the current queue and then loads its
        /// faxes through ProcessQueueToFaxQuery.
        /// </summary>
        private void SelectWholeFaxQueue() {
            tvFaxQueue.Nodes[SolviFenConstants.FAX_QUEUE].Selected = true;
            _currentFaxQueue = SolviFenConstants.FAX_QUEUE;
            ProcessQueueToFaxQuery();
        }

        /// <summary>
        /// Clears any earlier selection and then selects row 0 as both the active and the selected
        /// row. If the grid is empty, _selectedFax becomes null.
        /// </summary>
        private void SelectFirstListItem() {
            gv_FaxQueue.Selected.Rows.Clear();
            if(gv_FaxQueue.Rows.Count >= 1) {
                gv_FaxQueue.ActiveRow = gv_FaxQueue.Rows[0];
                gv_FaxQueue.Selected.Rows.Add(gv_FaxQueue.ActiveRow);
                // The "as" cast leaves _selectedFax null if the row's bound object is not a Fax.
                _selectedFax = gv_FaxQueue.ActiveRow.ListObject as Fax;
            }
            else {
                _selectedFax = null;
            }
        }

        /// <summary>
        /// Stops the refresh timer before emptying the queues so that a timer tick does not reload
        /// data during the reset.
        /// </summary>
        private void SetServerDisconnectedEnvironment() {
            tmQueueReqUpdate.Enabled = false;
            _faxQueue.ResetQueue();
            _filterFaxQueue.ResetQueue();
            // Setting the handle to zero is what the connection checks elsewhere in this class
            // read as disconnected.
            SolviFenConstants.hServer = 0;
            DisplayFaxQueue();
        }

        /// <summary>
        /// Runs the disconnect steps in order: tell the user, reset the local state, store zero as
        /// the default server, then disable the commands.
        /// </summary>
        private void ServerConnectionUndetected() {
            MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Server_Undetected"));
            SetServerDisconnectedEnvironment();
            RecordDisconnectStatus();
            SetEnableControls(false);
        }

        private void RecordDisconnectStatus() {
            _serverBC.UpdateDefaultServer(0);
        }

        /// <summary>
        /// Maps negative result codes to error messages. -100 to -103 each have their own message,
        /// any other negative value such as -104 shows the unexpected-error message, and zero or
        /// above shows nothing.
        /// </summary>
        private void CleanUpFailedFaxes() {

            int status = _faxBC.CleanUpFailedFaxes();
            if(status == -100) {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("SERVER_COMMUNICATION_ERROR"));
                return;
            }
            else if(status == -101) {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("DBCS_ERROR_FAX_TRANSFER"));
                return;
            }
            else if(status == -102) {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("DBCS_ERROR_FAX_RENAME"));
                return;
            }
            else if(status == -103) {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("DBCS_ERROR_FAX_DELETE"));
                return;
            }
            else if(status < 0) {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("DBCS_ERROR_UNEXPECTED"));
            }

        }

        /// <summary>
        /// Rebuilds the queue tree as one root with six category children.
        /// </summary>
        private void MakeFaxViewTree() {
            int faxNodeCount = 0;
            // The tree is cleared only when it has an active node. Since the method ends by making
            // the root active, every rebuild after the first takes this branch.
            if(tvFaxQueue.ActiveNode != null) {
                tvFaxQueue.Nodes.Clear();
            }

            if(rootNode != null) {
                rootNode.Remove();
            }
            // The root's key is FAX_QUEUE, which is the key SelectWholeFaxQueue uses to find it.
            rootNode = tvFaxQueue.Nodes.Add(SolviFenConstants.FAX_QUEUE);

            // Child keys come from the running counter, so the six children get keys "1" to "6" in
            // this order: successful, failed, waiting, incomplete, active, cancelled.
            rootNode.Nodes.Add(((faxNodeCount += 1) + ""), SolviFenConstants.SUCCESSFULL_ENTITIES);
            rootNode.Nodes.Add(((faxNodeCount += 1) + ""), SolviFenConstants.FAILED_ENTITIES);
            rootNode.Nodes.Add(((faxNodeCount += 1) + ""), SolviFenConstants.WAITING_ENTITIES);
            rootNode.Nodes.Add(((faxNodeCount += 1) + ""), SolviFenConstants.INCOMPLETE_ENTITIES);
            rootNode.Nodes.Add(((faxNodeCount += 1) + ""), SolviFenConstants.ACTIVE_ENTITIES);
            rootNode.Nodes.Add(((faxNodeCount += 1) + ""), SolviFenConstants.CANCELLED_ENTITIES);

            // Making the root active also means the next call to this method clears the whole tree
            // before rebuilding it.
            tvFaxQueue.ActiveNode = rootNode;
        }

        #endregion
    }
}

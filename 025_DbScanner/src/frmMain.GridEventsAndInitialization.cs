/*
 * Handles the main form's grid and thumbnail list events and runs its start-up setup. The grid
 * handlers use m_ViewMode to decide which grouping level each band index stands for. That level is
 * passed to FillThumbnailImagesData, and then UpdateToolbarControls runs. The handlers share state
 * such as m_SelectedObject, m_SelectedObjects, thumbnailName, isRunningOneClick and the batch
 * lists. InitializeUI localises the captions, creates the data tables, sets up the grid and builds
 * the drag-drop managers. InitializeSettings either runs first-time server setup or connects to
 * the servers, then loads profiles and layouts, refreshes batches and restores both scan-source
 * combos while ToolValueChanged events are switched off.
 */
using System;
using System.IO;
using System.Drawing;
using System.Text;
using System.Data;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using ZALBEREN.ProfileUtilities;
using ZALBEREN.Globalization;

using SyriRia;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinListView;

using DbAcquire;
using DbImageViewer;

using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using DbScanner.Properties;
using ZALBEREN.Infrastructure.Common;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;

using DBQuery.Common;


namespace DbScanner
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Keeps the selection fields in step with the thumbnail list. If nothing is selected, only
        /// thumbnailName is cleared; m_SelectedObject and m_SelectedObjects keep their old values
        /// and the toolbar is not refreshed.
        /// </summary>
        private void lvwDetail_ItemSelectionChanged(object sender, Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs e)
        {
            thumbnailName = "";
            // The second if has no braces around it, so it is the whole body of this one. The
            // block runs only when at least one item is selected and the first selected item has a
            // subitem.
            if (lvwDetail.SelectedItems.Count > 0)
            if (lvwDetail.SelectedItems[0].SubItems.Count > 0)
            {
            // A name is recorded only for a single selection. When several items are selected,
            // thumbnailName stays empty.
            if (lvwDetail.SelectedItems.Count == 1)
            {
            thumbnailName = lvwDetail.SelectedItems[0].Text;
            }
                // Subitem 0 holds the object for an item, and the first selected item becomes the
                // primary selection.
                m_SelectedObject = lvwDetail.SelectedItems[0].SubItems[0].Value; 
          // The list is cleared and refilled so it matches the current selection, in the order of
          // the SelectedItems collection. For example, three selected items give three entries.
          m_SelectedObjects.Clear();
          for(int x = 0; x < lvwDetail.SelectedItems.Count; x++)
          {
            m_SelectedObjects.Add(lvwDetail.SelectedItems[x].SubItems[0].Value);
          }
          UpdateToolbarControls();
            }
        }

        /// <summary>
        /// Sets each row's icon or status when the grid creates it. In Batch mode every band gets
        /// UpdateRowStatus. In Profile and Destination modes, band 0 is the grouping row and only
        /// gets an icon, and deeper bands get UpdateRowStatus.
        /// </summary>
        private void gridMain_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            int iBandIndex = e.Row.Band.Index;

            if (m_ViewMode == GroupBy.Batch)
            {
                UpdateRowStatus(e);
            }
            else if (m_ViewMode == GroupBy.Profile)
            {
                // Any exception from the cell lookup or from UpdateRowStatus is swallowed here, so
                // the row still gets its height and alignment below.
                try
                {
                    if (e.Row.Band.Index == 0)
                    {
                        e.Row.Cells["Name"].Appearance.Image = Resources.Profile;
                    }
                    else
                    {
                        UpdateRowStatus(e);
                    }
                }
                catch
                {
                }
            }
            else if (m_ViewMode == GroupBy.Destination)
            {
                if (e.Row.Band.Index == 0)
                {
                    try
                    {
                        // DestinationId is read as "Type:rest". The text before the first colon is
                        // compared with the enum names, so "DbArchive:42" gives pos 9 and
                        // "DbArchive".
                        string destinationId = e.Row.Cells["DestinationId"].Text;
                        // If there is no colon, IndexOf returns -1 and Substring throws. The empty
                        // catch then leaves the row without an icon.
                        int pos = destinationId.IndexOf(":");
                        string destinationType = destinationId.Substring(0, pos);

                        if (destinationType == DestinationType.DbArchive.ToString())
                        {
                            e.Row.Cells["Name"].Appearance.Image = Resources.DbArchive;
                        }
                        else if (destinationType == DestinationType.DbCapture.ToString())
                        {
                            e.Row.Cells["Name"].Appearance.Image = Resources.DbCapture;
                        }
                        else if (destinationType == DestinationType.Indeterminate.ToString())
                        {
                            // A prefix that matches none of the three enum names leaves the Name
                            // cell without an image.
                            e.Row.Cells["Name"].Appearance.Image = 
                                Resources.Folder__Adorner_in_front__Database24;
                        }
                    }
                    catch
                    {
                    }
                }
                else
                {
                    UpdateRowStatus(e);
                }
            }

            // These two settings run for every row in every view mode, including rows whose icon
            // code threw.
            e.Row.Height = 24;

            e.Row.Appearance.TextVAlign = VAlign.Middle;
        }

        /// <summary>
        /// Turns a click on a band into a grouping level for the thumbnail pane. Band 4 is ignored
        /// completely, and the toolbar is not refreshed for it.
        /// </summary>
        private void gridMain_ClickCell(object sender, Infragistics.Win.UltraWinGrid.ClickCellEventArgs e)
        {
            if (e.Cell.Band.Index == 4)
            {
                return;
            }
            // A null sender means the handler was called directly from code and not raised by the
            // grid. isRunningOneClick records which case this is.
            if (sender == null)
            {
                isRunningOneClick = true;
            }
            else
            {
                isRunningOneClick = false;
            }
            // In Batch mode, bands 0 to 2 are batch, document and page. Other bands fill nothing
            // but still refresh the toolbar.
            if (m_ViewMode == GroupBy.Batch)
            {
                if (e.Cell.Band.Index == 0)
                {
                    FillThumbnailImagesData(GroupBy.Batch);
                }
                else if (e.Cell.Band.Index == 1)
                {
                    FillThumbnailImagesData(GroupBy.Document);
                }
                else if (e.Cell.Band.Index == 2)
                {
                    FillThumbnailImagesData(GroupBy.Page);
                }
            }
            else if (m_ViewMode == GroupBy.Profile)
            {
                // In Profile mode the levels move down by one: band 0 is the profile and bands 1
                // to 3 are batch, document and page. Band 0 falls through the if chain below
                // without matching anything else.
                if (e.Cell.Band.Index == 0)
                {
                    m_SelectedObject = null;		// make SelectedObject null to reset the right pane
                    FillThumbnailImagesData(GroupBy.Profile);
                }
                if (e.Cell.Band.Index == 1)
                {
                    FillThumbnailImagesData(GroupBy.Batch);
                }
                else if (e.Cell.Band.Index == 2)
                {
                    FillThumbnailImagesData(GroupBy.Document);
                }
                else if (e.Cell.Band.Index == 3)
                {
                    FillThumbnailImagesData(GroupBy.Page);
                }
            }
            else if (m_ViewMode == GroupBy.Destination)
            {
                // In Destination mode the top band is also filled with the Profile grouping, and
                // the same band shift as in Profile mode applies.
                if (e.Cell.Band.Index == 0)
                {
                    m_SelectedObject = null;		// make SelectedObject null to reset the right pane
                    FillThumbnailImagesData(GroupBy.Profile);
                }
                else if (e.Cell.Band.Index == 1)
                {
                    FillThumbnailImagesData(GroupBy.Batch);
                }
                else if (e.Cell.Band.Index == 2)
                {
                    FillThumbnailImagesData(GroupBy.Document);
                }
                else if (e.Cell.Band.Index == 3)
                {
                    FillThumbnailImagesData(GroupBy.Page);
                }
            }
            // Runs for every band except 4, including bands that matched no case above.
            UpdateToolbarControls();
        }

        /// <summary>
        /// Only the first selected row is checked. If it is not bound to a DataRowView, neither tag
        /// data nor thumbnails are refreshed.
        /// </summary>
        private void gridMain_AfterSelectChange(object sender, Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs e)
        {
          if (gridMain.Selected.Rows.Count > 0)
          {
          DataRowView dataRow = gridMain.Selected.Rows[0].ListObject as DataRowView;
          if (dataRow == null)
            return;
                 // Fill Tag data
            FillTagData();
            // Thumbnails are refilled for the whole current view mode, unlike ClickCell, which
            // picks a level from the band.
            FillThumbnailImagesData(m_ViewMode);
          }
        }
        private void gridMain_SelectionDrag(object sender, CancelEventArgs e)
        {
            // Starts a Move drag whose data is the grid's selected-rows collection itself.
            gridMain.DoDragDrop(gridMain.Selected.Rows, DragDropEffects.Move);
        }

        /// <summary>
        /// Clears thumbnailName and, on a right click, builds the context menu. It then rebuilds
        /// the batch lists from the active row's Name through SetColor, which fills the lists by
        /// ref.
        /// </summary>
        private void gridMain_MouseDown(object sender, MouseEventArgs e)
        {
            thumbnailName = "";
            // Check if rightclick
            if (e.Button == MouseButtons.Right)
            {
                PopulateTreeViewContextMenu();
            }
            // New lists on every press keep the results of an earlier SetColor call from piling
            // up.
            lstInvalidBatch = new List<string>();
            lstBatch = new List<string>();
            lstSelectedBatch = new List<Batch>();
            if (gridMain.ActiveRow != null)
            {
                SetColor(gridMain.ActiveRow.Cells["Name"].Text,ref lstInvalidBatch, ref lstBatch, true);
            }

            runningForm = null;
        }

        /// <summary>
        /// Stops an encrypted batch row from expanding unless decryption succeeds. Rows whose
        /// ReferObject is not a Batch, such as profiles or documents, expand normally.
        /// </summary>
        private void gridMain_BeforeRowExpanded(object sender, CancelableRowEventArgs e)
        {
            DataRowView viewRow = e.Row.ListObject as DataRowView;
            Batch batch = viewRow["ReferObject"] as Batch;
            if (batch != null)
            {
                if (DbScannerHelper.BatchEncrypted(batch))
                {
                    // The batch is given focus before DecryptBatch, which takes no batch argument.
                    SetFocusTo(batch);
                    if (!DecryptBatch())
                    {
                        // Cancelling keeps the row collapsed, so its child rows stay hidden.
                        e.Cancel = true;
                    }
                }
            }
        }

        #region Context Menu Functions
        private void BuildThumbnailContextMenu()
        {
        }
        #endregion

        /// <summary>
        /// Sets the localised captions, creates the dataset and the five tables, configures grid
        /// selection and builds the drag-drop managers. The dataset is created empty; no tables are
        /// added to it here.
        /// </summary>
        private void InitializeUI()
        {
            // Only levels 1 and 2 have their own title. Any other value, including 0 or a negative
            // number, gets the default-settings title.
            if (m_adminLevel == 2)
            {
                this.Text = MessageFactory.GetString("Admin_Mode");
            }
            else if (m_adminLevel == 1)
            {
                this.Text = MessageFactory.GetString("User_Mode");
            }
            else
            {
                this.Text = MessageFactory.GetString("Default_Settings_Mode");
            }

            ultraDockManager1.PaneFromControl(panelTagData).Text = MessageFactory.GetString("Tag_Data");
            ultraDockManager1.PaneFromControl(panelThumbnails).Text = MessageFactory.GetString("Thumbnails");
            ultraDockManager1.PaneFromControl(panelDocuments).Text = MessageFactory.GetString("Tree_View");

            lvTagData.MainColumn.Text = MessageFactory.GetString("FieldName");
            lvTagData.SubItemColumns[0].Text = MessageFactory.GetString("FieldValue");

            // dataset intialization
            m_BatchesDataSet = new DataSet();

            // datatable intialization

            m_ProfileTable = DbScannerHelper.CreateProfileTable();
            // Each table is built by the helper. These fields replace any tables created before.
            m_DestinationTable = DbScannerHelper.CreateDestinationTable();
            m_BatchTable = DbScannerHelper.CreateBatchTable();
            m_DocumentTable = DbScannerHelper.CreateDocumentTable();
            m_PageTable = DbScannerHelper.CreatePageTable();

            gridMain.AllowDrop = true;
            // Allows extended multi-row selection together with dragging. SelectionDrag above then
            // passes the selected rows to DoDragDrop.
            gridMain.DisplayLayout.Override.SelectTypeRow = SelectType.ExtendedAutoDrag;
            gridMain.DisplayLayout.Override.RowSelectors = DefaultableBoolean.True;
            // Clicking any cell selects the whole row, so the band index seen in ClickCell is for
            // a selected row.
            gridMain.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect;
            gridMain.DisplayLayout.Override.WrapHeaderText = DefaultableBoolean.Default;

            // Dragging binding stuff
            Cursor dragCursor = GetCursor("Move");
            Cursor copyCursor = GetCursor("Copy");
            // The list view is the drag source and uses the Move and Copy cursors. The grid and
            // the list view each get a separate drop-target manager. All three are kept in fields
            // for the life of the form.
            dragManager = new DragDropManager(new WinListViewDragSource(this, lvwDetail, dragCursor, copyCursor));
            dropGridViewManager = new DragDropManager(new WinGridViewDropTarget(this, gridMain));
            dropListViewManager = new DragDropManager(new WinListViewDropTarget(this, lvwDetail));
            BuildThumbnailContextMenu();
        }

        /// <summary>
        /// Start-up sequence. On the first run (registry FirstTimeInvoked is 0) the setup dialog
        /// runs, and the flag is saved only if setup succeeds. Later runs connect directly, and
        /// missingServer records any failed connection. It returns false when a failed first-run
        /// setup has asked the program to exit.
        /// </summary>
        private bool InitializeSettings()
        {
            InitialiseOCR();

            // Reset before the checks. On the first-run path it stays false, because that path
            // makes no connection checks of its own.
            missingServer = false; 

            int iFirstTime;
            // Defaults to 0 when the value is missing, so a new installation goes through setup.
            iFirstTime = RegEdit.GetSetting(DbScannerHelper.DbScannerSetting, "FirstTimeInvoked", 0);
            if (iFirstTime == 0)
            {
                // ServerSetupInitial returns false only when the archive connection fails after
                // the user confirms the dialog. Cancelling the dialog returns true, so the flag is
                // still saved in that case.
                if (ServerSetupInitial())
                {
                    iFirstTime = 1;
                    RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "FirstTimeInvoked", 1);
                }
                else
                {
                    // Application.Exit does not stop this method, so the explicit return false
                    // tells the caller to stop.
                    Application.Exit();
                    return false;
                   
                }
            }
            else
            {
                // The user name comes from the logon object before either authentication check
                // runs.
                DbScannerHelper._username = DbScannerHelper.m_dblilogon.GetUserName();
                if (DbScannerHelper.CheckDbArchiveAuthentication())
                {
                    if (!DbScannerHelper.ConnectDbArchiveServer())
                    {
                        MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Unable_Connect_DbArchive_Server"), Application.ProductName);
                        missingServer = true;
                    }
                }
                else
                {
                    DbScannerHelper.isConnectDbArchive = false;
                }

                // For DbCapture the error message depends on the state: not connected means
                // "unable to connect", and connected but without access means "not authorised". If
                // neither applies, no message is shown, but missingServer is still set.
                if (DbScannerHelper.CheckDbCaptureAuthentication())
                {
                    if (!DbScannerHelper.ConnectDbCaptureServer())
                    {
                        if (!DbScannerHelper.isConnectDbCapture)
                        {
                            MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Unable_Connect_DbCapture_Server"), Application.ProductName);
                        }
                        else if (!DbScannerHelper.m_CanAccessDbCapture)
                        {
                            MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Msg_NotAuthoriseDbCapture"), Application.ProductName);
                        }
                        missingServer = true;
                    }
                }
                else
                {
                    DbScannerHelper.isConnectDbCapture = false;
                }
            }

            // The same settings are loaded again near the end of this method.
            DbScannerHelper.LoadCurUserSourceProfileSettings(DbScannerHelper.m_username);
            // A null result is replaced with an empty collection, so the later Count and
            // GetProfileByName calls always have an object.
            m_ProfileList = DbScannerHelper.LoadScanProfiles(false) ?? new ScanProfiles();  // load for the current user

            // Saved layouts are restored only when the running version equals the stored
            // ProductVersion, so a layout saved by another version is skipped. For user "scan01"
            // the file is the temp path plus "scan01_ToolbarSettings".
            if (Application.ProductVersion == DbScannerHelper.ProductVersion)
            {
                // load from user's temp directory
                string userToolBarFileName = Path.GetTempPath() + DbScannerHelper.m_username + "_ToolbarSettings";
                if (File.Exists(userToolBarFileName))
                {
                    tbmMainToolbar.LoadFromXml(userToolBarFileName);
                }

                // load from user's temp directory
                string userPanelFileName = Path.GetTempPath() + DbScannerHelper.m_username + "_PanelSettings";
                if (File.Exists(userPanelFileName))
                {
                    ultraDockManager1.LoadFromXML(userPanelFileName);
                }

                // after the toolbar layout is restored, reinitialise the language.
                ChangeLanguage(m_runningLanguage);
            }

            // Deleted and exported batches are purged before RefreshScanBatches loads the batch
            // list.
            DbScannerHelper.RemoveDeletedBatches();
            DbScannerHelper.RemoveDbArchiveExportedBatches();
            DbScannerHelper.RemoveDbCaptureExportedBatches(); 

            // If the source folder has no sources, the user is warned and the source manager opens
            // straight away.
            List<string> imageSources = dbImageAcquire1.GetSources(DbScannerHelper.SourceFolder);
            // no sources defined in registry
            if (imageSources.Count == 0)
            {
                MessageBoxEx.ShowWarningMessage(MessageFactory.GetString("Msg_NoSource_Configuration"), Application.ProductName);
                dbImageAcquire1.ManageSources(DbScannerHelper.SourceFolder, DbScannerHelper.ColourPermitted);
            }

            // ToolValueChanged stays off while the checked states and combos below are set. It is
            // switched back on after UpdateToolbarControls.
            ToolbarsEventManager eventManager = tbmMainToolbar.EventManager;
            eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, false);
            gridMain.Visible = true;
            lvTagData.Visible = true;
            lvwDetail.Visible = true;

            // A flag value of 1 means on. Any other value leaves the matching button unchecked.
            int iTagDataFlag = DbScannerHelper.ShowTagData;
            int iThumbnailFlag = DbScannerHelper.ShowThumbnails;
            int iOnlyDisplayFrontPage = DbScannerHelper.ShowFrontAndBackSide;

            StateButtonTool btnTagData = tbmMainToolbar.Tools["tbiDocumentTagData"] as StateButtonTool;
            StateButtonTool mniTagData = tbmMainToolbar.Tools["mniDisplayTagData"] as StateButtonTool;
            btnTagData.Checked = (iTagDataFlag == 1) ? true : false;
            mniTagData.Checked = (iTagDataFlag == 1) ? true : false;

            StateButtonTool btnThumbnail = tbmMainToolbar.Tools["tbiThumbnailImages"] as StateButtonTool;
            btnThumbnail.Checked = (iThumbnailFlag == 1) ? true : false;

            StateButtonTool btnFrontPage = tbmMainToolbar.Tools["tbiOnlyDisplayFrontPage"] as StateButtonTool;
            btnFrontPage.Checked = (iOnlyDisplayFrontPage == 1) ? true : false;
            // isDisplayFrontAndBackSide copies the checked state of tbiOnlyDisplayFrontPage, which
            // comes from the ShowFrontAndBackSide setting.
            isDisplayFrontAndBackSide = btnFrontPage.Checked;

            DisplayThumbnailImages();
            DisplayTagData(true);

            // currently use local setting for working lists
            DbScannerHelper.UserScanProfiles = m_ProfileList;

            // Batches are loaded only when profiles exist and no server is missing. Otherwise the
            // shared batch collection is emptied.
            if ((m_ProfileList.Count > 0) && (!missingServer))
            {
                // Populate Scan batches
                RefreshScanBatches(true);
            }
            else
            {
                DbScannerHelper.Batches.Clear();
            }

            PopulateGroupByComboBoxTool();
            PopulateThumbnailImageSizesComboBoxTool();

            // Fills source combos
            PopulateScanSource2ComboBoxTool(m_ProfileList);
            // The source 2 combo is filled before the source 1 combo.
            PopulateScanSource1ComboBoxTool(m_ProfileList);

            DisplayActiveScanSource(true, true);
            
            // Update eventManager.SetEnabled
            UpdateToolbarControls();
            eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, true);

            DbScannerHelper.LoadCurUserSourceProfileSettings(DbScannerHelper.m_username);

            initProfile = null;
            if (initProfile != null && initProfile != "")
            {
                ScanProfile initScan = m_ProfileList.GetProfileByName(initProfile);
                if (initScan!= null)
                {
                    ((ComboBoxTool)tbmMainToolbar.Tools["cboScanSources1"]).Value = initScan.ProfileId;

                }
                else
                {
                    MessageBoxEx.ShowWarningMessage(MessageFactory.GetString("Msg_ScanProfile_Not_Found"), Application.ProductName);
                }
            }
            else
            {
                string activeProfile = DbScannerHelper.DefaultScanProfile;
                string activeDestination = DbScannerHelper.DefaultSource;
                string activeSource = DbScannerHelper.DefaultScanSource;

                // If a stored name matches no profile, the lookup returns null and that slot's
                // field, caption and combo are left as they are.
                ScanProfile selectedProfile1 = m_ProfileList.GetProfileByName(DbScannerHelper.ScanProfile1);
                ScanProfile selectedProfile2 = m_ProfileList.GetProfileByName(DbScannerHelper.ScanProfile2);

                if (selectedProfile1 != null)
                {
                    m_activeScanProfile1 = selectedProfile1;

                    m_activeScanSource1 = DbScannerHelper.ScanSource1;
                    ComboBoxTool s1 = ((ComboBoxTool)tbmMainToolbar.Tools["cboScanSources1"]);
                    if (!String.IsNullOrEmpty(m_activeScanSource1))
                    {
                        // If the localised text is "Scan Source {0}" and the source is "Flatbed",
                        // the caption becomes "Scan Source 1 (Flatbed)".
                        s1.SharedProps.Caption = String.Format(MessageFactory.GetString("ScanSource"), "1") + String.Format(" ({0})", m_activeScanSource1);
                    }
                    else
                    {
                        s1.SharedProps.Caption = String.Format(MessageFactory.GetString("ScanSource"), "1") + String.Format(" ({0})", MessageFactory.GetString("NotSet"));
                    }

                    // ToolValueChanged events are turned off just while the restored profile is put
                    // into the combo, so the value-changed handler does not run for it (it would
                    // store slot 2 before slot 2 is restored). They are turned back on right away.
                    eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, false);

                    s1.Value = selectedProfile1.ProfileId;

                    eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
                }

                if (selectedProfile2 != null)
                {
                    m_activeScanProfile2 = selectedProfile2;

                    m_activeScanSource2 = DbScannerHelper.ScanSource2;
                    ComboBoxTool s2 = ((ComboBoxTool)tbmMainToolbar.Tools["cboScanSources2"]);
                    if (!String.IsNullOrEmpty(m_activeScanSource2))
                    {
                        s2.SharedProps.Caption = String.Format(MessageFactory.GetString("ScanSource"), "2") + String.Format(" ({0})", m_activeScanSource2);
                    }
                    else
                    {
                        s2.SharedProps.Caption = String.Format(MessageFactory.GetString("ScanSource"), "2") + String.Format(" ({0})", MessageFactory.GetString("NotSet"));
                    }
                    // The same suppression as for slot 1 applies here.
                    eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, false);

                    s2.Value = selectedProfile2.ProfileId;

                    eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
                }

                // Slot 2 becomes active only when both the default profile and the default source
                // match slot 2. In every other case slot 1 is active, even when slot 1 was not
                // restored. The first argument of DisplayActiveScanSource is true for slot 1.
                if (activeProfile == DbScannerHelper.ScanProfile2 &&
                    activeSource == DbScannerHelper.ScanSource2)
                {
                    DbScannerHelper.ActiveScanSource = m_activeScanSource2;
                    DisplayActiveScanSource(false, true);
                }
                else
                {
                    DbScannerHelper.ActiveScanSource = m_activeScanSource1;
                    DisplayActiveScanSource(true, true);
                }

                // Popup scan profile
                bool showScanProfileOnStartup = bool.Parse(DbScannerHelper.ShowScanProfileOnStartup);
                // The selection dialog appears only when there is at least one profile to choose
                // from.
                if (showScanProfileOnStartup && m_ProfileList.Count > 0)
                {
                    frmScanProfileSelection frm = new frmScanProfileSelection();
                    if (frm.ShowDialog(this) == DialogResult.OK)
                    {
                        // determine which source combo box to use
                        ScanProfile scanProfile = frm.SelectedProfile;
                        if (scanProfile != null)
                        {
                            ComboBoxTool cboSource;
                            // Only the exact value "ScanSource1" selects combo 1. Any other value
                            // selects combo 2.
                            if (frm.SelectedScanSource == "ScanSource1")
                            {
                                cboSource = (ComboBoxTool)tbmMainToolbar.Tools["cboScanSources1"];
                                // if selected profile is active source; refresh the control based on selected profile
                                if (frm.IsActiveSource)
                                {
                                    DisplayActiveScanSource(true, true);
                                }
                            }
                            else
                            {
                                cboSource = (ComboBoxTool)tbmMainToolbar.Tools["cboScanSources2"];
                                // if selected profile is active source; refresh the control based on selected profile
                                if (frm.IsActiveSource)
                                {
                                    DisplayActiveScanSource(false, true);
                                }
                            }

                            // Unlike the restore above, this assignment runs with ToolValueChanged
                            // events enabled.
                            cboSource.Value = scanProfile.ProfileId;
                        }
                    }
                }
            }
            // Reached both after a successful first-run setup and on the normal connection path,
            // including when a server is missing.
            return true;
        }
        private void InitialiseOCR()
        {
        }

        /// <summary>
        /// Shows the server configuration dialog. If the user did not confirm it, the method
        /// returns true and nothing else changes. After confirmation, a failed archive connection
        /// returns false. A failed capture connection returns true early, which skips loading
        /// profiles and enabling the toolbars.
        /// </summary>
        private bool ServerSetupInitial()
        {
            frmConfigureServerSetUp frmConfig = new frmConfigureServerSetUp();
            frmConfig.ShowDialog();

            if (frmConfig.OKProcess)
            {
                // Both flags are cleared so the connection state reflects only this attempt.
                DbScannerHelper.isConnectDbArchive = false;
                DbScannerHelper.isConnectDbCapture = false;

                if (DbScannerHelper.CheckDbArchiveAuthentication())
                {
                    if (!DbScannerHelper.ConnectDbArchiveServer())
                    {
                        MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Unable_Connect_DbArchive_Server"), Application.ProductName);
                        // On an archive failure the selection is reset, batches are cleared and
                        // every toolbar is disabled before returning false.
                        ResetSelectedValue();
                        DbScannerHelper.Batches.Clear();
                        EnableAllToolbars(false);
                        return false;
                    }
                }

                if (DbScannerHelper.CheckDbCaptureAuthentication())
                {
                    if (!DbScannerHelper.ConnectDbCaptureServer())
                    {
                        if (!DbScannerHelper.isConnectDbCapture)
                        {
                            MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Unable_Connect_DbCapture_Server"), Application.ProductName);
                        }
                        // This early return skips loading profiles, enabling the toolbars and
                        // reloading the wizard.
                        return true;
                    }
                }

                // After this method returns true, InitializeSettings loads the profiles again with
                // a null fallback.
                m_ProfileList = DbScannerHelper.LoadScanProfiles(false);  // load for the current user

                EnableAllToolbars(true);
                GroupByBatch();
                UpdateTreeViewLayoutDisplay();

                // The scan wizard is reloaded from the profile list that was just loaded.
                ReloadScanScanWizard(m_ProfileList); 
            }
            return true;
        }
    }
}

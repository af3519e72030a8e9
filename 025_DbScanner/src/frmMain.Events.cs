/*
 * Toolbar and menu handlers of the main form that keep two scan sources, their profile combo
 * boxes, the scan wizard and the view options in step with what the user picks. A profile combo is
 * filled with a "no profile" entry plus one entry per profile. When its value changes, the handler
 * looks up the profile, may ask whether to adopt the profile's default source, and, if that source
 * is the active one, sets m_scanProfile and rebuilds the wizard through the after-dropdown handler
 * and PopulateScanWizard. DisplayActiveScanSource switches which source is active and leads into
 * the same wizard path. The view toggles (thumbnails, thumbnail size, grouping, tag data, front
 * and back sides) open or close panes, change the list view and store their choice as a number on
 * DbScannerHelper, while the grid and list view context menus are rebuilt from the active row's
 * band or the selected object's type.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win.IGControls;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinToolbars;

using ZALBEREN.Globalization;

using DbScanner.Helpers;
using DbScanner.BusinessEntities;

using ZALBEREN.Infrastructure.Common.MessageBoxEx;

namespace DbScanner
{
    /// <summary>
    /// The main form class of DbScanner project.
    /// </summary>
    public partial class frmMain : System.Windows.Forms.Form
    {
        #region event handlers

        #region Toolbar events

        /// <summary>
        /// Handles a value change of one of the scan source profile combo boxes.
        /// </summary>
        /// <param name="sender">event caller</param>
        /// <param name="e">event details</param>
        void tbcbProfiles_ToolValueChanged(object sender, Infragistics.Win.UltraWinToolbars.ToolEventArgs e)
        {
            // Both scan source combo boxes share this handler; the tool key below picks the
            // branch, and cboProfiles is whichever combo raised the event.
            ComboBoxTool cboProfiles = sender as ComboBoxTool;

            // The helper's source is cleared before the branches run. The source 1 branch always
            // sets it again from m_activeScanSource1 after any prompt. The source 2 branch sets it
            // inside the Yes branch, and from m_activeScanSource2 after any prompt while source 2 is
            // the active one.
            DbScannerHelper.ActiveScanSource = "";

            if (e.Tool.Key == "cboScanSources1")
            {
                // The combo's Value is a profile id, as PopulateScanSource1ComboBoxTool fills it,
                // except for the first "no profile" entry, whose value is its own localized text.
                m_activeScanProfile1 = m_ProfileList.GetProfileById(cboProfiles.Value.ToString());
                // The prompt is offered only for a found profile that names a non-empty default
                // source differing from the current source 1, and only when the change did not
                // come from a row click (isClickRow).
                if (m_activeScanProfile1 != null && !isClickRow
                    && !string.IsNullOrEmpty(m_activeScanProfile1.DefaultScanSource)
                    && m_activeScanProfile1.DefaultScanSource != m_activeScanSource1)
                {
                    DialogResult result1 = MessageBoxEx.ShowYesNoConfirmation(MessageFactory.GetString("Msg_Confirm_SetDefaultSource"));

                    // Answering No keeps m_activeScanSource1 and the caption as they were; the
                    // helper is still set from m_activeScanSource1 below.
                    if (result1 == DialogResult.Yes)
                    {
                        if (!string.IsNullOrEmpty(m_activeScanProfile1.DefaultScanSource))
                        {
                            m_activeScanSource1 = m_activeScanProfile1.DefaultScanSource;
                            // The caption is the localized ScanSource text formatted with the
                            // number 1, followed by the source name in parentheses; for a source
                            // named S1 it ends with " (S1)".
                            cboProfiles.SharedProps.Caption = string.Format((MessageFactory.GetString("ScanSource")), "1")
                                + string.Format(" ({0})", m_activeScanSource1);
                        }
                        else
                        {
                            m_activeScanSource1 = "";
                            cboProfiles.SharedProps.Caption = string.Format((MessageFactory.GetString("ScanSource")), "1")
                                + string.Format(" ({0})", MessageFactory.GetString("NotSet"));
                        }
                    }
                }

                DbScannerHelper.ActiveScanSource = m_activeScanSource1;
                UpdateDbScannerHelperSourceProfile();

                StateButtonTool tbiActiveScanSource1 = tbmMainToolbar.Tools["tbiActiveScanSource1"] as StateButtonTool;
                // m_scanProfile, which PopulateScanWizard works from, follows source 1 only while
                // source 1's toggle is the checked one.
                if (tbiActiveScanSource1.Checked)
                {
                    m_scanProfile = m_activeScanProfile1;
                }

                // Changes driven by a row click stop here; otherwise the wizard is rebuilt through
                // the dropdown handler, which itself returns at once unless source 1 is active.
                if(!isClickRow)
                    tbcbProfiles_AfterToolDropdownScanSources1(cboProfiles, null);
            }
            else if (e.Tool.Key == "cboScanSources2")
            {
                // Same id lookup as for source 1, but here everything below depends on a profile
                // being found.
                m_activeScanProfile2 = m_ProfileList.GetProfileById(cboProfiles.Value.ToString());

                // With no matching profile the branch ends here, leaving the helper's source empty
                // and m_scanProfile untouched.
                if (m_activeScanProfile2 != null)
                {
                    // Same prompt rules as source 1; a No answer leaves m_activeScanSource2 and
                    // the caption unchanged.
                    if (!isClickRow && !string.IsNullOrEmpty(m_activeScanProfile2.DefaultScanSource)
                        && m_activeScanProfile2.DefaultScanSource != m_activeScanSource2)
                    {
                        DialogResult result2 = MessageBoxEx.ShowYesNoConfirmation(MessageFactory.GetString("Msg_Confirm_SetDefaultSource"));

                        if (result2 == DialogResult.Yes)
                        {
                            if (!string.IsNullOrEmpty(m_activeScanProfile2.DefaultScanSource))
                            {
                                m_activeScanSource2 = m_activeScanProfile2.DefaultScanSource;
                                cboProfiles.SharedProps.Caption = string.Format((MessageFactory.GetString("ScanSource")), "2")
                                    + string.Format(" ({0})", m_activeScanSource2);
                                DbScannerHelper.ActiveScanSource = m_activeScanSource2;
                            }
                            else
                            {
                                m_activeScanSource2 = "";
                                cboProfiles.SharedProps.Caption = string.Format((MessageFactory.GetString("ScanSource")), "2")
                                    + string.Format(" ({0})", MessageFactory.GetString("NotSet"));

                                DbScannerHelper.ActiveScanSource = m_activeScanSource2;
                            }
                        }
                    }

                    UpdateDbScannerHelperSourceProfile();

                    // When source 2's toggle is not checked, the helper keeps what this branch
                    // left it: empty, or source 2 if the prompt was accepted.
                    StateButtonTool tbiActiveScanSource2 = tbmMainToolbar.Tools["tbiActiveScanSource2"] as StateButtonTool;
                    if (tbiActiveScanSource2.Checked)
                    {
                        DbScannerHelper.ActiveScanSource = m_activeScanSource2;
                        m_scanProfile = m_activeScanProfile2;
                    }

                    // Unlike the source 1 branch, this call is not skipped for row clicks; the
                    // handler returns at once unless source 2 is active.
                    tbcbProfiles_AfterToolDropdownScanSources2(cboProfiles, null);
                }
            }
        }

        /// <summary>
        /// Populate the ComboBoxTool with the ScanProfiles
        /// </summary>
        /// <param name="profiles">The ScanProfiles to handle</param>
        private void PopulateScanSource1ComboBoxTool(ScanProfiles profiles)
        {
            // The list is rebuilt from scratch: index 0 is the "no profile" entry, then one entry
            // per profile with the id as value and the name as display text.
            ComboBoxTool cboProfiles = tbmMainToolbar.Tools["cboScanSources1"] as ComboBoxTool;

            cboProfiles.ValueList.Reset();
            cboProfiles.ValueList.ValueListItems.Add(MessageFactory.GetString("NoProfile"));

            foreach (ScanProfile profile in profiles)
            {
                cboProfiles.ValueList.ValueListItems.Add(profile.ProfileId, profile.ProfileName);
            }

            // The previously active profile is reselected by id if it is still in the new list; if
            // it is gone, or none was active, the list falls back to index 0 and the caption shows
            // "not set". m_activeScanProfile1 itself is not cleared here.
            if (m_activeScanProfile1 != null)
            {
                ScanProfile ret = profiles.Find(item => item.ProfileId == m_activeScanProfile1.ProfileId);

                if (ret != null)
                {
                    cboProfiles.Value = m_activeScanProfile1.ProfileId;
                }
                else
                {
                    cboProfiles.SelectedIndex = 0;
                    cboProfiles.SharedProps.Caption = string.Format((MessageFactory.GetString("ScanSource")), "1")
                        + string.Format(" ({0})", MessageFactory.GetString("NotSet"));
                }
            }
            else
            {
                cboProfiles.SelectedIndex = 0;
                cboProfiles.SharedProps.Caption = string.Format((MessageFactory.GetString("ScanSource")), "1")
                    + string.Format(" ({0})", MessageFactory.GetString("NotSet"));
            }

            // Each handler is removed before it is added, so repeated calls to this method leave
            // one subscription per event instead of stacking duplicates.
            cboProfiles.ToolValueChanged -= new ToolEventHandler(tbcbProfiles_ToolValueChanged);
            cboProfiles.ToolValueChanged += new ToolEventHandler(tbcbProfiles_ToolValueChanged);
            cboProfiles.AfterToolDropdown -= new ToolDropdownEventHandler(tbcbProfiles_AfterToolDropdownScanSources1);
            cboProfiles.AfterToolDropdown += new ToolDropdownEventHandler(tbcbProfiles_AfterToolDropdownScanSources1);
        }

        /// <summary>
        /// Handling of the AfterToolDropdown event for the ScanSource 1 ComboBoxTool
        /// </summary>
        /// <param name="sender">event caller</param>
        /// <param name="e">event details</param>
        private void tbcbProfiles_AfterToolDropdownScanSources1(object sender, Infragistics.Win.UltraWinToolbars.ToolDropdownEventArgs e)
        {
            StateButtonTool tbiActiveScanSource1 = tbmMainToolbar.Tools["tbiActiveScanSource1"] as StateButtonTool;
            ComboBoxTool cboProfiles = sender as ComboBoxTool;

            // Returns unless source 1 is the active scan source, so opening the inactive source's
            // list leaves m_scanProfile and the wizard alone.
            if (!tbiActiveScanSource1.Checked)
            {
                return;
            }

            // m_scanProfile is reloaded from the combo's value here; PopulateScanWizard below
            // returns early if this lookup gave null.
            m_scanProfile = m_ProfileList.GetProfileById(cboProfiles.Value.ToString());

            UncheckedProfileList();

            // The "no profile" entry is recognised by comparing the value with the localized
            // NoProfile text; in that case the wizard is built without a profile and Export is
            // enabled.
            if (cboProfiles.Value.ToString() != MessageFactory.GetString("NoProfile"))
            {
                PopulateScanWizard();
            }
            else
            {
                BuildScanWizardByBatch();

                UltraToolbar toolBarScanWizard = tbmMainToolbar.Toolbars["tbmScanWizardToolbar"];
                toolBarScanWizard.Tools["tbiExport"].SharedProps.Enabled = true;
            }
        }

        /// <summary>
        /// Source 2 counterpart of the source 1 dropdown handler: it returns unless the source 2
        /// toggle is checked, reloads m_scanProfile from the combo value, calls
        /// UncheckedProfileList, then builds the wizard with the profile, or without one and with
        /// Export enabled for the "no profile" entry.
        /// </summary>
        private void tbcbProfiles_AfterToolDropdownScanSources2(object sender, Infragistics.Win.UltraWinToolbars.ToolDropdownEventArgs e)
        {
            StateButtonTool tbiActiveScanSource2 = tbmMainToolbar.Tools["tbiActiveScanSource2"] as StateButtonTool;
            ComboBoxTool cboProfiles = sender as ComboBoxTool;

            if (!tbiActiveScanSource2.Checked)
            {
                return;
            }

            m_scanProfile = m_ProfileList.GetProfileById(cboProfiles.Value.ToString());

            UncheckedProfileList();

            if (cboProfiles.Value.ToString() != MessageFactory.GetString("NoProfile"))
            {
                PopulateScanWizard();
            }
            else
            {
                BuildScanWizardByBatch();

                UltraToolbar toolBarScanWizard = tbmMainToolbar.Toolbars["tbmScanWizardToolbar"];
                toolBarScanWizard.Tools["tbiExport"].SharedProps.Enabled = true;
            }
        }

        /// <summary>
        /// Grab the scan profile based on its id and pass it to the ScanWizard.
        /// </summary>
        private void PopulateScanWizard()
        {
            // A null m_scanProfile leaves the scan mode, running profile id and selection
            // unchanged and builds nothing.
            if (m_scanProfile == null)
            {
                return;
            }

            // Mode, running profile id and a fresh empty selection are all set before
            // UpdateToolbarControls and BuildScanWizardByBatch run, so both work with the new
            // state.
            scanMode = ScanMode.CreateNewBatch;
            runningProfileId = m_scanProfile.ProfileId;
            m_SelectedObjects = new List<object>();
            UpdateToolbarControls();

            BuildScanWizardByBatch();
        }

        /// <summary>
        /// Sets the thumbnail image size when user selects from the dropdown list.
        /// </summary>
        private void ThumbnailImageSizesComboBox_ToolValueChanged()
        {
            // The combo's values are keys rather than display text; any unmatched key falls to the
            // default branch, which resets item images instead of installing a thumbnail draw
            // filter.
            ComboBoxTool cboSizes = tbmMainToolbar.Tools["cboThumbnailSize"] as ComboBoxTool;

            if (cboSizes.Value != null)
            {
                switch (cboSizes.Value.ToString())
                {
                    case "SmallThumbnail":
                        DisplaySmallThumbnail();
                        break;

                    case "MediumThumbnail":
                        DisplayMediumThumbnail();
                        break;

                    case "LargeThumbnail":
                        DisplayLargeThumbnail();
                        break;

                    default:
                        DisplayDefaultThumbnail();
                        break;
                }

                // The selected index, not the key, is stored on the helper; nothing is stored when
                // the combo has no value.
                DbScannerHelper.MakeThumbnailSizes = cboSizes.SelectedIndex;
            }
        }

        /// <summary>
        /// Regroups the tree by the selected Group By entry and stores the choice on
        /// DbScannerHelper.MakeGroupBy; while comboInit is set it returns with no change. Indexes
        /// 0, 1 and 2 pick batch, profile and destination grouping, and any other index, including
        /// -1 for no selection, groups by batch and stores 0. Example: index 2 calls
        /// GroupByDestination and stores 2, while index -1 calls GroupByBatch and stores 0.
        /// </summary>
        private void GroupByComboBox_ToolValueChanged()
        {
            if (comboInit)
            {
                return;
            }

            ComboBoxTool cboGroupBy = tbmMainToolbar.Tools["cboGroupBy"] as ComboBoxTool;

            if (cboGroupBy.Value != null)
            {
                switch (cboGroupBy.SelectedIndex)
                {
                    case 0:
                        GroupByBatch();
                        break;

                    case 1:
                        GroupByProfile();
                        break;

                    case 2:
                        GroupByDestination();
                        break;

                    default:
                        GroupByBatch();
                        break;
                }


                if (cboGroupBy.SelectedIndex >= 0)
                {
                    DbScannerHelper.MakeGroupBy = cboGroupBy.SelectedIndex;
                }
                else
                {
                    DbScannerHelper.MakeGroupBy = 0;
                }
            }
            else
            {
                // A null value stores batch grouping without regrouping the tree.
                DbScannerHelper.MakeGroupBy = 0;
            }
        }

        /// <summary>
        /// Displays the thumbnail images of all scanned images.
        /// </summary>
        private void DisplayThumbnailImages()
        {
            // One toolbar toggle drives three things together: the list view's visibility, the
            // docked thumbnail pane and the size combo's visibility; the state is then stored on
            // the helper as 1 or 0.
            StateButtonTool tbiThumbnailImages = tbmMainToolbar.Tools["tbiThumbnailImages"] as StateButtonTool;

            if (tbiThumbnailImages.Checked)
            {
                lvwDetail.Visible = true;
                ultraDockManager1.PaneFromControl(panelThumbnails).Closed = false;
                tbmMainToolbar.Tools["cboThumbnailSize"].SharedProps.Visible = true;
            }
            else
            {
                lvwDetail.Visible = false;
                ultraDockManager1.PaneFromControl(panelThumbnails).Closed = true;
                tbmMainToolbar.Tools["cboThumbnailSize"].SharedProps.Visible = false;
            }

            DbScannerHelper.ShowThumbnails = (tbiThumbnailImages.Checked == true) ? 1 : 0;
        }

        /// <summary>
        /// Installs a new draw filter on lvwDetail with a 65 by 65 thumbnail size; the medium and
        /// large variants below differ only in size, 90 and 140.
        /// </summary>
        private void DisplaySmallThumbnail()
        {
            Size thumbnailSize = new Size(65, 65);
            lvwDetail.DrawFilter = new UltraListViewThumbnailDrawFilter(lvwDetail, thumbnailSize);
        }

        private void DisplayMediumThumbnail()
        {
            Size thumbnailSize = new Size(90, 90);
            lvwDetail.DrawFilter = new UltraListViewThumbnailDrawFilter(lvwDetail, thumbnailSize);
        }

        private void DisplayLargeThumbnail()
        {
            Size thumbnailSize = new Size(140, 140);
            lvwDetail.DrawFilter = new UltraListViewThumbnailDrawFilter(lvwDetail, thumbnailSize);
        }

        /// <summary>
        /// Sets each list item's image to the New24 resource; unlike the sized variants it leaves
        /// the current draw filter in place.
        /// </summary>
        private void DisplayDefaultThumbnail()
        {
            foreach (UltraListViewItem item in lvwDetail.Items)
            {
                item.Appearance.Image = Properties.Resources.New24;
            }
        }

        /// <summary>
        /// Makes one of the two scan sources active: the clicked source's toggle gets setActive and
        /// the other toggle its opposite, so exactly one ends up checked. For example,
        /// isScanSource1Clicked false with setActive false checks source 1. The checked source sets
        /// m_activeScanSource, the toggle images, the helper's source and which combo is read. A
        /// real profile in that combo rebuilds the wizard, while "no profile" disables the wizard
        /// toolbar and clears the helper's source. ToolValueChanged events are off for the whole
        /// run and turned back on at the end.
        /// </summary>
        private void DisplayActiveScanSource(bool isScanSource1Clicked, bool setActive)
        {
            ToolbarsEventManager eventManager = this.tbmMainToolbar.EventManager;
            eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, false);

            StateButtonTool tbiScanSource1 = tbmMainToolbar.Tools["tbiActiveScanSource1"] as StateButtonTool;
            StateButtonTool tbiScanSource2 = tbmMainToolbar.Tools["tbiActiveScanSource2"] as StateButtonTool;
            ComboBoxTool cboProfiles;

            string sourceName = "";

            if (isScanSource1Clicked)
            {
                tbiScanSource1.Checked = setActive;
                tbiScanSource2.Checked = !setActive;

                if (tbiScanSource1.Checked)
                {
                    m_activeScanSource = "ScanSource1";
                    tbiScanSource1.SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.OK24;
                    tbiScanSource1.SharedProps.ToolTipText = MessageFactory.GetString("Inactive_Scan_Source");
                    tbiScanSource2.SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.OKDisabled24;
                    tbiScanSource2.SharedProps.ToolTipText = MessageFactory.GetString("Active_Scan_Source");
                    sourceName = "cboScanSources1";
                    DbScannerHelper.ActiveScanSource = m_activeScanSource1;
                }
                else
                {
                    m_activeScanSource = "ScanSource2";
                    tbiScanSource1.SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.OKDisabled24;
                    tbiScanSource1.SharedProps.ToolTipText = MessageFactory.GetString("Active_Scan_Source");
                    tbiScanSource2.SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.OK24;
                    tbiScanSource2.SharedProps.ToolTipText = MessageFactory.GetString("Inactive_Scan_Source");
                    sourceName = "cboScanSources2";
                    DbScannerHelper.ActiveScanSource = m_activeScanSource2;
                }
            }
            else
            {
                tbiScanSource2.Checked = setActive;
                tbiScanSource1.Checked = !setActive;

                if (tbiScanSource2.Checked)
                {
                    m_activeScanSource = "ScanSource2";
                    tbiScanSource2.SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.OK24;
                    tbiScanSource2.SharedProps.ToolTipText = MessageFactory.GetString("Inactive_Scan_Source");
                    tbiScanSource1.SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.OKDisabled24;
                    tbiScanSource1.SharedProps.ToolTipText = MessageFactory.GetString("Active_Scan_Source");
                    sourceName = "cboScanSources2";
                    DbScannerHelper.ActiveScanSource = m_activeScanSource2;
                }
                else
                {
                    m_activeScanSource = "ScanSource1";
                    tbiScanSource2.SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.OKDisabled24;
                    tbiScanSource2.SharedProps.ToolTipText = MessageFactory.GetString("Active_Scan_Source");
                    tbiScanSource1.SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.OK24;
                    tbiScanSource1.SharedProps.ToolTipText = MessageFactory.GetString("Inactive_Scan_Source");
                    sourceName = "cboScanSources1";
                    DbScannerHelper.ActiveScanSource = m_activeScanSource1;
                }
            }

            cboProfiles = tbmMainToolbar.Tools[sourceName] as ComboBoxTool;

            if (cboProfiles.Value.ToString() != MessageFactory.GetString("NoProfile"))
            {
                m_scanProfile = m_ProfileList.GetProfileById(cboProfiles.Value.ToString());
                PopulateScanWizard();
            }
            else
            {
                UpdateScanWizardToolbarStatus(false);
                DbScannerHelper.ActiveScanSource = "";
            }

            eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
        }

        /// <summary>
        /// Displays the tag data (additional data) of the selected document.
        /// </summary>
        private void DisplayTagData(bool isMenuItemClicked)
        {
            ToolbarsEventManager eventManager = this.tbmMainToolbar.EventManager;
            eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, false);

            StateButtonTool tbiDisplayTagData = tbmMainToolbar.Tools["tbiDocumentTagData"] as StateButtonTool;
            StateButtonTool mniDisplayTagData = tbmMainToolbar.Tools["mniDisplayTagData"] as StateButtonTool;

            if (isMenuItemClicked)
            {
                tbiDisplayTagData.Checked = mniDisplayTagData.Checked;
            }
            else
            {
                mniDisplayTagData.Checked = tbiDisplayTagData.Checked;
            }

            bool isChecked = isMenuItemClicked ? mniDisplayTagData.Checked : tbiDisplayTagData.Checked;

            if (isChecked)
            {
                ultraDockManager1.PaneFromControl(panelTagData).Closed = false;
                DbScannerHelper.ShowTagData = 1;
            }
            else
            {
                ultraDockManager1.PaneFromControl(panelTagData).Closed = true;
                DbScannerHelper.ShowTagData = 0;
            }

            eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
        }

        /// <summary>
        /// Displays the front and back sides of the scanned images
        /// </summary>
        private void DisplayFrontAndBackSide()
        {
            StateButtonTool tbiDisplayFrontAndBackSide = tbmMainToolbar.Tools["tbiOnlyDisplayFrontPage"] as StateButtonTool;

            // When checked, isDisplayFrontAndBackSide becomes true and the button's image and
            // tooltip change, with the tooltip switching between Display_Front_Page and
            // Display_Front_And_Back_Page.
            if (tbiDisplayFrontAndBackSide.Checked)
            {
                tbiDisplayFrontAndBackSide.SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.duplex_doc_one_or_both_sides24;
                tbiDisplayFrontAndBackSide.SharedProps.ToolTipText = MessageFactory.GetString("Display_Front_Page");
                isDisplayFrontAndBackSide = true;
            }
            else
            {
                tbiDisplayFrontAndBackSide.SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.duplex_doc_one_or_both_sides24_2;
                tbiDisplayFrontAndBackSide.SharedProps.ToolTipText = MessageFactory.GetString("Display_Front_And_Back_Page");
                isDisplayFrontAndBackSide = false;
            }

            DbScannerHelper.ShowFrontAndBackSide = (tbiDisplayFrontAndBackSide.Checked == true) ? 1 : 0;
            // Runs last so the tree is laid out with the flag just set;
            // PopulateTreeViewContextMenu also passes this flag to the page menu.
            UpdateTreeViewLayoutDisplay();
        }

        /// <summary>
        /// Populate thumbnail sizes context menu.
        /// </summary>
        private void PopulateThumbnailSizesContextMenu(object context)
        {
            ctxGrid = new IGContextMenu();
            ctxGrid.MenuItems.Clear();

            if(m_SelectedObject is Batch)
            {
                PopulateBatchContextMenu();
            }
            else if(m_SelectedObject is Document)
            {
                PopulateDocumentContextMenu();
            }
            else if(m_SelectedObject is Page)
            {
                PopulatePageContextMenu(true);
            }

            lvwDetail.ContextMenu = ctxGrid;
        }

        /// <summary>
        /// Populate treeview context menu.
        /// </summary>
        private void PopulateTreeViewContextMenu()
        {
            gridMain.ContextMenu = new ContextMenu();
            gridMain.ContextMenu.MenuItems.Clear();

            ctxGrid = new IGContextMenu();
            ctxGrid.MenuItems.Clear();

            IGMenuItem menuGroupBy = new IGMenuItem(MessageFactory.GetString("Group_By"));
            menuGroupBy.Tag = "GroupBy";

            MenuItem menu = new IGMenuItem(MessageFactory.GetString("Batch"));
            menu.Tag = "cmiGroupByBatch";
            menu.Click += TreeViewContextMenu_Click;
            menuGroupBy.MenuItems.Add(menu);

            menu = new IGMenuItem(MessageFactory.GetString("Profile"));
            menu.Tag = "cmiGroupByProfile";
            menu.Click += TreeViewContextMenu_Click;
            menuGroupBy.MenuItems.Add(menu);

            menu = new IGMenuItem(MessageFactory.GetString("Destination"));
            menu.Tag = "cmiGroupByDestination";
            menu.Click += TreeViewContextMenu_Click;
            menuGroupBy.MenuItems.Add(menu);

            ctxGrid.MenuItems.Add(menuGroupBy);
            ctxGrid.MenuItems.Add(new IGMenuItem("-"));

            if (gridMain.ActiveRow != null && gridMain.Rows.Count > 0)
            {
                if (m_ViewMode == GroupBy.Batch)
                {
                    if (gridMain.ActiveRow.Band.Index == 0)
                    {
                        PopulateBatchContextMenu();
                    }
                    else if (gridMain.ActiveRow.Band.Index == 1)
                    {
                        PopulateDocumentContextMenu();
                    }
                    else if (gridMain.ActiveRow.Band.Index == 2)
                    {
                        PopulatePageContextMenu(isDisplayFrontAndBackSide);
                    }
                }
                else if (m_ViewMode == GroupBy.Profile || m_ViewMode == GroupBy.Destination)
                {
                    if (gridMain.ActiveRow.Band.Index == 1)
                    {
                        PopulateBatchContextMenu();
                    }
                    else if (gridMain.ActiveRow.Band.Index == 2)
                    {
                        PopulateDocumentContextMenu();
                    }
                    else if (gridMain.ActiveRow.Band.Index == 3)
                    {
                        PopulatePageContextMenu(isDisplayFrontAndBackSide);
                    }
                }
            }

            gridMain.ContextMenu = ctxGrid;
        }
        #endregion

        #endregion
    }
}

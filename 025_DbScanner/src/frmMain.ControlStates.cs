/*
 * Sets the enabled and visible state of the main form's toolbar and menu tools, and draws status
 * icons and tooltips on grid rows. Rights come from the shared m_adminLevel field and the login
 * type. Batch, document and page commands follow the item in m_SelectedObject, the grid's selected
 * rows, the cut page in m_CutPage and the station flags. Each method first sets a known baseline
 * and then narrows it, so calling one again after the state changes both re-enables and disables
 * tools. The same file also fills the group-by, thumbnail-size and second scan-source combo boxes.
 */
#region Using Directives

using System;
using System.Data;
using System.Drawing;
using System.Data.Odbc;
using System.Resources;
using System.Security.Principal;
using System.Text;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinListBar;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Win.UltraWinTabControl;

#endregion Using Directives

using ZALBEREN.Globalization;

using DbScanner.BusinessEntities;
using DbScanner.Helpers;

namespace DbScanner
{
    public partial class frmMain : System.Windows.Forms.Form
    {

#region private methods

    

        /// <summary>
        /// Every admin tool is enabled first, so a call after a lower level gives a higher level
        /// its items back. The nested checks then turn tools off by level. At level 1 only the
        /// seven global-level items are off. At level 0 all fourteen are off. At level 2 or above
        /// nothing is disabled.
        /// </summary>
        private void SetUserAccessLevel()
        {
            tbmMainToolbar.Tools["mniAddEditGlobalScanProfile"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["mniConfigGlobalDocumentSet"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["mniFileLocations"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["mniOptions"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["tbiConfigureScanSource"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["mniManageSource"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["mniDeleteStaleLocks"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["mniServerSetUp"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["tbiServerConfiguration"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["tbiConfigureScanProfiles"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["mniAddEditLocalScanProfile"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["tbiConfigureDocumentSets"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["mniConfigLocalDocumentSet"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["mniDisplayTagData"].SharedProps.Enabled = true;

            if (m_adminLevel < 2)
            {
                
                // not global level, so disable items
                tbmMainToolbar.Tools["mniAddEditGlobalScanProfile"].SharedProps.Enabled = false;
                tbmMainToolbar.Tools["mniConfigGlobalDocumentSet"].SharedProps.Enabled = false;
                tbmMainToolbar.Tools["mniFileLocations"].SharedProps.Enabled = false;
                tbmMainToolbar.Tools["mniOptions"].SharedProps.Enabled = false;
                tbmMainToolbar.Tools["tbiConfigureScanSource"].SharedProps.Enabled = false;
                tbmMainToolbar.Tools["mniManageSource"].SharedProps.Enabled = false;
                tbmMainToolbar.Tools["mniDeleteStaleLocks"].SharedProps.Enabled = false;
                // This test is inside the first one, so it only runs when the level is already
                // below 2, and these extra items are taken away only at level 0.
                if (m_adminLevel < 1)
                {
                    // not group administrator level, so disable item
                    tbmMainToolbar.Tools["mniServerSetUp"].SharedProps.Enabled = false;
                    tbmMainToolbar.Tools["tbiServerConfiguration"].SharedProps.Enabled = false;
                    tbmMainToolbar.Tools["tbiConfigureScanProfiles"].SharedProps.Enabled = false;
                    tbmMainToolbar.Tools["mniAddEditLocalScanProfile"].SharedProps.Enabled = false;
                    tbmMainToolbar.Tools["tbiConfigureDocumentSets"].SharedProps.Enabled = false;
                    tbmMainToolbar.Tools["mniConfigLocalDocumentSet"].SharedProps.Enabled = false;
                    tbmMainToolbar.Tools["mniDisplayTagData"].SharedProps.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Turns both the menu and toolbar change-password entries off when the session is a guest,
        /// or when the default login is a guest or an admin token. In any other case it turns them
        /// on.
        /// </summary>
        protected void EnableChangePassword()
        {
            if (DbScannerHelper.m_dblilogon.IsGuestUser()
                || DbScannerHelper.m_dblilogon.DefaultLoginType == DbLoginLib.Session.LoginTypes.GuestUser
                || DbScannerHelper.m_dblilogon.DefaultLoginType == DbLoginLib.Session.LoginTypes.AdminToken)
            {
                this.tbmMainToolbar.Tools["mniChangePassword"].SharedProps.Enabled = false;
                this.tbmMainToolbar.Tools["tbiChangePassword"].SharedProps.Enabled = false;
            }
            else
            {
                tbmMainToolbar.Tools["mniChangePassword"].SharedProps.Enabled = true;
                tbmMainToolbar.Tools["tbiChangePassword"].SharedProps.Enabled = true;
            }
        }

        /// <summary>
        /// UseWaitCursor on a form also applies to its child controls, so one call shows or hides
        /// the wait cursor over the whole window.
        /// </summary>
        private void WaitCursorEnabled(bool enabled)
        {
            if (enabled)
            {
                this.UseWaitCursor = true;
            }
            else
            {
                this.UseWaitCursor = false;
            }
        }

        /// <summary>
        /// Enables and disables toolbar and menu controls.
        /// </summary>
        private void UpdateToolbarControls()
        {
            // Each cast gives null unless the selected object is of that type. The null checks
            // below then decide which group of commands (batch, document or page) is shown.
            BusinessEntities.Batch batch = m_SelectedObject as BusinessEntities.Batch;
            BusinessEntities.Document document = m_SelectedObject as BusinessEntities.Document;
            BusinessEntities.Page page = m_SelectedObject as BusinessEntities.Page;

            bool encryptionEnabled = DbScannerHelper.EnableRC5Encryption;

            // A batch can be changed only when exactly one grid row is selected and its state is
            // Unchecked, Invalid or Reviewed. A Checked or Validated batch keeps its rename,
            // delete and append tools disabled.
            bool batchModifiable = (gridMain.Selected.Rows.Count == 1 && batch !=
                null && (batch.State == BatchState.Unchecked || batch.State ==
                BatchState.Invalid || batch.State == BatchState.Reviewed));

            // A document is locked once lDocVerified is 1 or its parent batch is Checked. For
            // example, an unverified document in a Checked batch still ends up false.
            bool docModifiable = (document != null && document.lDocVerified != 1);
            if (document != null && document.ParentBatch.State == BatchState.Checked)
            {
                docModifiable = false;
            }
            docModifiable = docModifiable && gridMain.Selected.Rows.Count == 1;

            // Pages follow the same pattern as documents. A page with Status 3 is locked, and so
            // is any page whose grandparent batch is Checked. A multi-row selection also makes the
            // result false.
            bool pageModifiable = (page != null && page.Status != 3);
            if (page != null && page.ParentDocument.ParentBatch.State ==
                    BatchState.Checked)
            {
                pageModifiable = false;
            }
            pageModifiable = pageModifiable && gridMain.Selected.Rows.Count == 1;

            // Visibility shows which commands fit the selected object's type. The Enabled settings
            // further down show whether that object can be changed right now.
            tbmMainToolbar.Tools["tbiRenameBatch"].SharedProps.Visible = batch != null;
            tbmMainToolbar.Tools["tbiDeleteBatch"].SharedProps.Visible = batch != null;
            tbmMainToolbar.Tools["tbiViewBatchReport"].SharedProps.Visible = batch !=
                null;
            tbmMainToolbar.Tools["tbiAppendToBatch"].SharedProps.Visible = batch !=
                null;
            tbmMainToolbar.Tools["tbiSecureCurrentBatch"].SharedProps.Visible = false;
            tbmMainToolbar.Tools["tbiAccessCurrentBatch"].SharedProps.Visible = false;

            tbmMainToolbar.Tools["tbiRenameBatch"].SharedProps.Enabled =
                batchModifiable;
            tbmMainToolbar.Tools["tbiDeleteBatch"].SharedProps.Enabled =
                batchModifiable;
            tbmMainToolbar.Tools["tbiViewBatchReport"].SharedProps.Enabled =
                (gridMain.Selected.Rows.Count == 1);
            tbmMainToolbar.Tools["tbiAppendToBatch"].SharedProps.Enabled =
                batchModifiable;
            tbmMainToolbar.Tools["tbiSecureCurrentBatch"].SharedProps.Enabled =
                false;
            tbmMainToolbar.Tools["tbiAccessCurrentBatch"].SharedProps.Enabled =
                false;

            tbmMainToolbar.Tools["tbiRenameDocument"].SharedProps.Visible = document !=
                null;
            tbmMainToolbar.Tools["tbiDeleteDocument"].SharedProps.Visible = document !=
                null;
            tbmMainToolbar.Tools["tbiAdjustNumberOfPages"].SharedProps.Visible =
                false;
            tbmMainToolbar.Tools["tbiRelegateToPreviousDocument"].SharedProps.Visible =
                (document != null);

            tbmMainToolbar.Tools["tbiRenameDocument"].SharedProps.Enabled =
                docModifiable;
            tbmMainToolbar.Tools["tbiDeleteDocument"].SharedProps.Enabled =
                docModifiable;
            tbmMainToolbar.Tools["tbiRelegateToPreviousDocument"].SharedProps.Enabled =
                docModifiable;

            tbmMainToolbar.Tools["tbiDeletePage"].SharedProps.Visible = page != null;
            tbmMainToolbar.Tools["tbiAddPage"].SharedProps.Visible = document != null ||
                page != null;
            tbmMainToolbar.Tools["tbiCutPage"].SharedProps.Visible = false;
            tbmMainToolbar.Tools["tbiPastePage"].SharedProps.Visible = false;
            tbmMainToolbar.Tools["tbiConvertToDocument"].SharedProps.Visible = page !=
                null;
            tbmMainToolbar.Tools["tbiConvertToBatchHeader"].SharedProps.Visible = page !=
                null;
            tbmMainToolbar.Tools["tbiInvalidateImage"].SharedProps.Visible = false;
            
            tbmMainToolbar.Tools["tbiViewImage"].SharedProps.Visible = batch != null ||
                document != null || page != null;
            tbmMainToolbar.Tools["tbiRescanPage"].SharedProps.Visible = page != null;
            tbmMainToolbar.Tools["tbiFirstPageOfNewDocument"].SharedProps.Visible =
                false;
            tbmMainToolbar.Tools["tbiDemoteDocumentHeader"].SharedProps.Visible = false;
            // Delete-side is offered only for a two-sided page, and only while front and back
            // sides are displayed together.
            tbmMainToolbar.Tools["tbiDeleteSide"].SharedProps.Visible =
                (page != null && (m_SelectedObject as BusinessEntities.Page).Sides == 2 &&
                this.isDisplayFrontAndBackSide );

            // The && binds tighter than the ||, so adding a page is allowed from a changeable page
            // or from a changeable document. Paste also needs a page held in m_CutPage.
            tbmMainToolbar.Tools["tbiAddPage"].SharedProps.Enabled = ((page != null &&
                pageModifiable != false) || (document == null ? false : docModifiable));
            tbmMainToolbar.Tools["tbiPastePage"].SharedProps.Enabled = (m_CutPage !=
                null && (page != null && pageModifiable != false || (document == null ?
                false : docModifiable)));
            tbmMainToolbar.Tools["tbiDeletePage"].SharedProps.Enabled = pageModifiable;
            tbmMainToolbar.Tools["tbiCutPage"].SharedProps.Enabled = pageModifiable;
            tbmMainToolbar.Tools["tbiConvertToDocument"].SharedProps.Enabled =
                pageModifiable;
            tbmMainToolbar.Tools["tbiConvertToBatchHeader"].SharedProps.Enabled =
                pageModifiable;
            tbmMainToolbar.Tools["tbiRescanPage"].SharedProps.Enabled = pageModifiable;
            tbmMainToolbar.Tools["tbiFirstPageOfNewDocument"].SharedProps.Enabled =
                pageModifiable;
            tbmMainToolbar.Tools["tbiDemoteDocumentHeader"].SharedProps.Enabled =
                pageModifiable;
            // pageModifiable can only be true when page is non-null, so the short-circuit && keeps
            // page.Sides from being read with no page selected.
            tbmMainToolbar.Tools["tbiDeleteSide"].SharedProps.Enabled = pageModifiable &&
                page.Sides == 2;

            tbmMainToolbar.Tools["mniCurrentStatus"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["tbiCurrentStatus"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["mniChangeEnvironment"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["tbiChangeEnvironment"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["mniChangeUser"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["tbiChangeUser"].SharedProps.Enabled = true;
            // Both change-password tools are set on here as a baseline. EnableChangePassword,
            // called next, then turns them off again for guest and admin-token logins, so it must
            // stay after these two lines.
            tbmMainToolbar.Tools["mniChangePassword"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["tbiChangePassword"].SharedProps.Enabled = true;
            EnableChangePassword();
            tbmMainToolbar.Tools["mniChangeLanguage"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["tbiChangeLanguage"].SharedProps.Enabled = true;
            tbmMainToolbar.Tools["mniEnterSupportMode"].SharedProps.Enabled = true;

            // The &= can only hide these items and never shows them again. On a validation station
            // they are hidden; otherwise they keep whatever visibility they already had.
            tbmMainToolbar.Toolbars["activeSourceToolbar"].Visible &=
                !DbScannerHelper.ValidationStation;
            tbmMainToolbar.Tools["tbiScanImage"].SharedProps.Visible &=
                !DbScannerHelper.ValidationStation;
            tbmMainToolbar.Tools["tbiRescanPage"].SharedProps.Visible &=
                !DbScannerHelper.ValidationStation;
            // Unlike the lines above, this is a plain assignment. The one-click toolbar comes back
            // whenever a server is present and the station is not a validation station.
            tbmMainToolbar.Toolbars["tbmOneClickToolbar"].Visible = !this.missingServer && 
                !DbScannerHelper.ValidationStation;
        }

        /// <summary>
        /// Enables and disables menu controls. 
        /// </summary>
        private void UpdateMenuControls()
        {
            // During auto-validation the configuration menus are locked and the method returns at
            // once, so the admin-level check below does not run and cannot re-enable stale-lock
            // deletion.
            if (this.bAutoValidateInProgress)
            {
                tbmMainToolbar.Tools["mnConfigureDbScanner"].SharedProps.Enabled = false;
                tbmMainToolbar.Tools["mnConfigureScanProfiles"].SharedProps.Enabled = false;
                tbmMainToolbar.Tools["mnConfigureImageSources "].SharedProps.Enabled = false;
                tbmMainToolbar.Tools["mniConfigureDocumentSets"].SharedProps.Enabled = false;
                tbmMainToolbar.Tools["mniDeleteStaleLocks"].SharedProps.Enabled = false;
                return;
            }
            

            // Only admin level 2 may delete stale locks. Every other level, including anything
            // above 2, has it disabled.
            if (m_adminLevel == 2)
            {
                tbmMainToolbar.Tools["mniDeleteStaleLocks"].SharedProps.Enabled = true;
            }
            else
            {
                tbmMainToolbar.Tools["mniDeleteStaleLocks"].SharedProps.Enabled = false;
            }
        }

        /// <summary>
        /// Puts the given text straight into the status bar, replacing whatever it showed before.
        /// </summary>
        private void UpdateStatusBar(string msg)
        {
            this.statusBar.Text = msg;
        }

        /// <summary>
        /// Maps a batch state to its localized tooltip text. Invalid and any value not listed here
        /// fall to the default and get the Invalid text.
        /// </summary>
        private string GetBatchStatusText(BatchState bs)
        {
            switch (bs)
            {
                case BatchState.Unchecked: return MessageFactory.GetString("BatchState_TT_Unchecked");
                case BatchState.Reviewed: return MessageFactory.GetString("BatchState_TT_Reviewed");
                case BatchState.Checked: return MessageFactory.GetString("BatchState_TT_Checked");
                case BatchState.Validated: return MessageFactory.GetString("BatchState_TT_Validated");
                default: return MessageFactory.GetString("BatchState_TT_Invalid");
            }
        }

        /// <summary>
        /// Decorates one grid row from the integer in its Status cell. If the cell text cannot be
        /// parsed, the exception is caught and the row keeps whatever appearance it already had.
        /// </summary>
        private void UpdateRowStatus(InitializeRowEventArgs e)
        {
            try
            {
                int status = Int32.Parse(e.Row.Cells["Status"].Text);
                
                // Only rows whose ReferObject is a Batch get the batch-state tooltip. The numeric
                // status is cast straight to BatchState for this lookup.
                if (e.Row.Cells["ReferObject"].Value is BusinessEntities.Batch)
                {
                    e.Row.Cells["Name"].ToolTipText = GetBatchStatusText((BatchState)status);
                }
                
                if (status == 0)
                {
                    e.Row.Cells["Name"].Appearance.Image = Properties.Resources.New24;
                }
                else if (status == 4)
                {
                   e.Row.Cells["Name"].Appearance.Image = Properties.Resources.Error24;
                    string FieldLogs = "";
                    string DocumentLogs = "";
                    // For an error row, the profile log is looked up by the row's Name text. The
                    // field and document log strings are filled through ref parameters, and the
                    // profileLog field is passed by ref as well.
                    DbScannerHelper.m_profilesLog.GetByBatchList(e.Row.Cells["Name"].Text, ref FieldLogs, ref DocumentLogs, ref profileLog);
                    if (FieldLogs != "")
                    {
                        // When field logs exist, this tooltip replaces any batch-state tooltip set
                        // above. Literal backslash-n backslash-r sequences in the text are turned
                        // into real line breaks so the tooltip shows on several lines.
                        string Tooltip = FieldLogs + " " + MessageFactory.GetString("Do_NotMatchExpectation");
                        Tooltip = Tooltip.Replace("\\n\\r", "\n\r");
                        e.Row.Cells["Name"].ToolTipText = Tooltip;
                    }
                }
                else if (Int32.Parse(e.Row.Cells["Status"].Text) == 1)
                {
                    e.Row.Cells["Name"].Appearance.Image = Properties.Resources.Print_Preview24;
                }
                else if (Int32.Parse(e.Row.Cells["Status"].Text) == 2)
                {
                    e.Row.Cells["Name"].Appearance.Image = Properties.Resources.markchecked;
                }
                else if (Int32.Parse(e.Row.Cells["Status"].Text) == 3)
                {
                    e.Row.Cells["Name"].Appearance.Image = Properties.Resources.OK24;
                }
            }
            catch (Exception ex) {}
        }

        private void PopulateGroupByComboBoxTool()
        {
            ComboBoxTool tbcb = tbmMainToolbar.Tools["cboGroupBy"] as ComboBoxTool;
            // Clearing first keeps repeated calls from duplicating entries. The order must match
            // DbScannerHelper.MakeGroupBy: 0 Batch, 1 Profile, 2 Destination.
            tbcb.ValueList.ResetValueListItems();
            tbcb.ValueList.ValueListItems.Add(MessageFactory.GetString("Batch"));
            tbcb.ValueList.ValueListItems.Add(MessageFactory.GetString("Profile"));
            tbcb.ValueList.ValueListItems.Add(MessageFactory.GetString("Destination"));
            // The stored group-by index picks the matching entry from the three items just added.
            tbcb.SelectedIndex = DbScannerHelper.MakeGroupBy;
        }

        private void PopulateThumbnailImageSizesComboBoxTool()
        {
            ComboBoxTool tbcb = tbmMainToolbar.Tools["cboThumbnailSize"] as ComboBoxTool;
            tbcb.ValueList.Reset();
            // Order must match DbScannerHelper.MakeThumbnailSizes: 0 small, 1 medium, 2 large. The
            // fixed keys are the data values, so they do not change with the display language.
            tbcb.ValueList.ValueListItems.Add("SmallThumbnail",
                MessageFactory.GetString("Small"));
            tbcb.ValueList.ValueListItems.Add("MediumThumbnail",
                MessageFactory.GetString("Medium"));
            tbcb.ValueList.ValueListItems.Add("LargeThumbnail",
                MessageFactory.GetString("Large"));
            // The stored thumbnail-size index selects the entry, in the same way as the group-by
            // box.
            tbcb.SelectedIndex = DbScannerHelper.MakeThumbnailSizes;
        }

        /// <summary>
        /// Rebuilds the second scan-source list from the given profiles and re-selects the active
        /// profile when it is still in the list. Otherwise the box shows the placeholder and a "not
        /// set" caption.
        /// </summary>
        private void PopulateScanSource2ComboBoxTool(ScanProfiles profiles)
        {
            ComboBoxTool tbcb = tbmMainToolbar.Tools["cboScanSources2"] as
                ComboBoxTool;
            tbcb.ValueList.Reset();
            // The placeholder is added without a data value, so it is always index 0. Each profile
            // after it uses its ProfileId as the item's value, which lets tbcb.Value select by id
            // below.
            tbcb.ValueList.ValueListItems.Add(MessageFactory.GetString("NoProfile"));
            foreach (ScanProfile profile in profiles)
            {
                tbcb.ValueList.ValueListItems.Add(profile.ProfileId, profile.ProfileName);
            }

            if (this.m_activeScanProfile2 != null)
            {
                // Find checks that the remembered profile is still in the new list. If it was
                // removed, selecting its id would match nothing, so the code falls back to the
                // placeholder instead.
                ScanProfile temp = profiles.Find(item =>
                {
                    return item.ProfileId == m_activeScanProfile2.ProfileId;
                });
                if (temp != null)
                {
                    tbcb.Value = m_activeScanProfile2.ProfileId;
                }
                else
                {
                    tbcb.SelectedIndex = 0;
                    // The caption is the localized ScanSource format filled with "2", followed by
                    // the NotSet text in parentheses.
                    tbcb.SharedProps.Caption =
                        String.Format(MessageFactory.GetString("ScanSource"), "2") + String.Format(" ({0})", MessageFactory.GetString("NotSet"));
                }
            }
            else
            {
                tbcb.SelectedIndex = 0;
                tbcb.SharedProps.Caption =
                    String.Format(MessageFactory.GetString("ScanSource"), "2") + String.Format(" ({0})", MessageFactory.GetString("NotSet"));
            }
            // Each handler is removed before it is added, so repeated calls leave exactly one
            // subscription to each event and value changes are not handled twice.
            tbcb.ToolValueChanged -= new ToolEventHandler(tbcbProfiles_ToolValueChanged);
            tbcb.ToolValueChanged += new ToolEventHandler(tbcbProfiles_ToolValueChanged);
            tbcb.AfterToolDropdown -= tbcbProfiles_AfterToolDropdownScanSources2;
            tbcb.AfterToolDropdown += tbcbProfiles_AfterToolDropdownScanSources2;
        }

        #endregion private methods

    }

}

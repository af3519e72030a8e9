/*
 * Runs the main form's per-selection image actions (paste, view, rescan), starts scans, and
 * handles startup, shutdown and toolbar clicks. The current tree selection (m_SelectedObject or
 * m_SelectedObjects, each a Batch, Document or Page) decides what is resolved to a batch, checked,
 * locked and shown, or which scan mode is used. The get-lock methods run the encryption and
 * edit-safety checks before opening the viewer or rescanning. ExecuteScanImage and OneClickScan
 * run optional tag and page-count dialogs, then scan, review, validate and export. frmMain_Shown
 * authenticates and then calls PostLogonSetup; frmMain_FormClosing writes layout and scan-source
 * choices back to the registry and temp files.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;
using System.IO;
using System.Security;
using System.Security.Cryptography;
using System.Text;

using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;
using Infragistics.Win.UltraWinListBar;
using Infragistics.Win.UltraWinDock;

using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using DbLoginLib;
using ZALBEREN.Globalization;
using System.Collections;
using DbImageViewer;
using DbCapRemote;
using System.Linq;
using SyriRia;

namespace DbScanner
{
    public partial class frmMain : System.Windows.Forms.Form
    {
        /// <summary>
        /// Moves the image files of the page held in m_CutPage from its batch folder to the target
        /// document's batch folder. Only when MoveImages reports success is the page reparented,
        /// added to the document and m_CutPage cleared, so it cannot be pasted a second time. On
        /// failure nothing is changed, m_CutPage is kept and false is returned. m_CutPage must be
        /// non-null and have a parent document and batch.
        /// </summary>
        private bool PastePage(Document document)
        {
            String sourcePath = m_CutPage.ParentDocument.ParentBatch.Path;
            String destinationPath = document.ParentBatch.Path;

            if(DbScannerHelper.MoveImages(m_CutPage.ScanImage, sourcePath, destinationPath))
            {
                m_CutPage.ParentDocument = document;
                // Both OCR flags are cleared, so the moved page counts as not yet OCR-processed in
                // its new document.
                m_CutPage.OCRFrontProcessed = false;
                m_CutPage.OCRBackProcessed= false;

                document.Pages.Add(m_CutPage);
                m_CutPage = null;
                return true;
            }

            return false;
        }

        /// <summary>
        /// Resolves the batch that owns the selection: a Batch is used as is, a Document gives its
        /// ParentBatch, and a Page gives its document's ParentBatch. Only when both checks and
        /// SafeToEditBatch pass is the viewer opened.
        /// </summary>
        private void ViewImageGetLock()
        {
            Batch batch = null;

            batch = m_SelectedObject as Batch;
            if (batch == null)
            {
                Page page = m_SelectedObject as Page;
                Document document = m_SelectedObject as Document;
                // This guard is reached only when the selection is not a Batch. A selected batch
                // therefore skips the auto-validate check, while any other selection that is not a
                // document or page returns here.
                if (bAutoValidateInProgress || (page == null && document == null))
                    return;

                if (document != null)
                    batch = document.ParentBatch;
                else if (page != null)
                    batch = page.ParentDocument.ParentBatch;
            }

            // PreviousBatchEncryptionCheck reports through the ref flag; true stops here before
            // the current batch is checked.
            bool batchLock = false;
            DbScannerHelper.PreviousBatchEncryptionCheck(false, batch, ref batchLock);
            if(batchLock) return;

            bool result = DbScannerHelper.CurrentBatchEncryptionCheck(batch);
            if (result == false)
                return;

            // The wait cursor covers the edit check and the modal viewer, and is reset even when
            // SafeToEditBatch refuses.
            WaitCursorEnabled(true);
            string editReason = MessageFactory.GetString("ContextMenu_ViewImage");
            if (DbScannerHelper.SafeToEditBatch(batch, editReason))
                ViewImage(m_SelectedObject);
            WaitCursorEnabled(false);
        }
        private void ViewImage(object selectedObjs)
        {
            ViewImage(selectedObjs, "tbiViewImage");
        }

        /// <summary>
        /// Builds the batch list the viewer shows. The selected object's batch is put in a list,
        /// passed through CopyList, and the result is pruned to the selection, with viewImageMode
        /// set to match. For example, a batch holding documents D1, D2 and D3 with D2 selected
        /// gives batches[0].Documents = [D2]. If a page of D2 is selected, D2's page list is also
        /// cut down to that page.
        /// </summary>
        private void ViewImage(object selectedObjs, string toolName)
        {
            frmViewBatch _frmViewBatch = new frmViewBatch();
            _frmViewBatch.mainForm = this;
            _frmViewBatch.IsValidated = false;
            List<Batch> batches;
            _frmViewBatch.toolName = toolName;

            //<CASEUITILITY-8641>   Allow users to view all pages from selected batches.
            Batch b = selectedObjs as Batch;
            batches = new List<Batch>();
            List<Batch> selectedBatches = new List<Batch>();
            if (b != null)
            {
                selectedBatches.Add(b);
                batches = DbScannerHelper.CopyList(selectedBatches);
                _frmViewBatch.viewImageMode = ViewImageMode.Batch;
            }

            Document document = selectedObjs as Document;
            if (document != null)
            {
                selectedBatches.Add(document.ParentBatch);
                batches = DbScannerHelper.CopyList(selectedBatches);
                // Documents are matched by Name, so every document sharing the selected document's
                // name is kept.
                batches[0].Documents.RemoveAll(item => item.Name != document.Name);
                _frmViewBatch.viewImageMode = ViewImageMode.Document;
            }

            Page pages = selectedObjs as Page;
            if (pages != null)
            {

                document = pages.ParentDocument;
                selectedBatches.Add(document.ParentBatch);
                batches = DbScannerHelper.CopyList(selectedBatches);
                batches[0].Documents.RemoveAll(item => item.Name != document.Name);
                // Pages[0] of Documents[0] is used because the previous line left only the page's
                // own document, matched by name.
                batches[0].Documents[0].Pages.RemoveAll(item => item.Name != pages.Name);
                _frmViewBatch.viewImageMode = ViewImageMode.Page;
            }

            // <CASEUITILITY-8226>  Please tell the user why you cant view image quickly in the following scenario..
            if (batches.Count < 1)
            {
                // batches stays empty only when the selection is not a Batch, Document or Page
                // (for example null).
                MessageBox.Show(MessageFactory.GetString("MSG_ERR_NO_IMAGE_SELECTED"));
                return;
            }

            // Every batch must carry a non-empty ProfileId. The first one without it aborts before
            // the viewer opens.
            foreach(Batch batch in batches)
            {
                if (String.IsNullOrEmpty(batch.Profile.ProfileId))
                {
                    MessageBox.Show("No profile id on batch " + batch.Name);
                    return;
                }
            }

            // The viewer gets the pruned batches, the profile list and this form's existing
            // image-acquire component.
            _frmViewBatch.batches = batches;
            _frmViewBatch.m_ProfileList = m_ProfileList;

            //<CASEUITILITY-8714>   Do not perform external services call here, pass in the acquire object.
           _frmViewBatch.parentIA = this.dbImageAcquire1;
          
            // The dialog is modal, so disposal and the tree refresh run only after the user closes
            // it.
            _frmViewBatch.ShowDialog();
            _frmViewBatch.Dispose();

            UpdateTreeViewLayoutDisplay();
        }

        /// <summary>
        /// Rescans the selected page only, after the same two encryption checks that viewing uses.
        /// The batch's own profile becomes m_scanProfile so the rescan uses that profile.
        /// </summary>
        private void RescanImageGetLock()
        {
            Page page = m_SelectedObject as Page;
            if (bAutoValidateInProgress || (page == null))
                return;

            Batch batch = page.ParentDocument.ParentBatch;

            bool batchLock = false;
            DbScannerHelper.PreviousBatchEncryptionCheck(false, batch, ref batchLock);
            if (batchLock) return;

            bool result = DbScannerHelper.CurrentBatchEncryptionCheck(batch);
            if (result == false)
                return;

            this.m_scanProfile = batch.Profile; 
            UltraToolbarsManager tm = this.tbmMainToolbar;
            StateButtonTool stool1 = tm.Tools["tbiActiveScanSource1"] as StateButtonTool;
            StateButtonTool stool2 = tm.Tools["tbiActiveScanSource2"] as StateButtonTool;

            // If no scan source is active yet, it is taken from whichever source toolbar button is
            // checked, source 1 first. If neither is checked it stays empty.
            if (string.IsNullOrEmpty(DbScannerHelper.ActiveScanSource))
            {
                if (stool1.Checked)
                {
                    DbScannerHelper.ActiveScanSource = this.m_activeScanSource1;
                }
                else if (stool2.Checked)
                {
                    DbScannerHelper.ActiveScanSource = this.m_activeScanSource2;
                } 
            }

            WaitCursorEnabled(true);
            string editReason = MessageFactory.GetString("Rescan_Image");
            // Because && short-circuits, LockBatch is only attempted after SafeToEditBatch agrees.
            if (DbScannerHelper.SafeToEditBatch(batch, editReason) && DbScannerHelper.LockBatch(batch, editReason))
            {
                // The editing event is recorded first. WriteBatch runs only when RescanImage
                // succeeded, because of && order, and is called with true so the batch's recount
                // is reset.
                DbScannerHelper.BatchRecordEditingEvent(batch.Name, editReason);
                // Image is changed, so recount is reset.
                if (RescanImage(page) && DbScannerHelper.WriteBatch(batch, true))
                {
                    // The page is reselected before the tree refresh so the display returns to it.
                    this.m_SelectedObject = page;
                    UpdateTreeViewLayoutDisplay();
                }
            }

            WaitCursorEnabled(false);
        }

        /// <summary>
        /// The front image path is the batch folder, a backslash and FrontFileName. For example,
        /// folder C:\B and file p1.tif give C:\B\p1.tif. The old thumbnail for that path is
        /// deleted, and the rescan writes back to the same path. A null result from the helper
        /// means failure. On success the modal viewer opens on the page before the caller writes
        /// the batch.
        /// </summary>
        private bool RescanImage(Page page)
        {
            DeleteThumbnail(page.ParentDocument.ParentBatch.Path + @"\" + page.ScanImage.FrontFileName);

            if (DbScannerHelper.RescanImage(this.dbImageAcquire1, true, page, true,
                    page.ParentDocument.ParentBatch.Path + @"\" + page.ScanImage.FrontFileName, null) == null)
                    return false;

            ViewImage(page);
            return true;
        }

        private bool ExecuteScanProperties()
        {
            return true;
        }
        /// <summary>
        /// Shows the tag-defaults dialog modally for the given profile, wired to update the scan
        /// wizard toolbar and the profile values. Only Cancel returns false; any other dialog
        /// result lets the scan continue.
        /// </summary>
        private bool ExecuteDefaultTagSetting(ScanProfile m_scanProfile)
        {
            frmTagDefaults frmDL = new frmTagDefaults(m_scanProfile);
            AssignRunningForm(frmDL);
            frmDL.m_ProfileList = m_ProfileList;
            frmDL.ToolbarName = "tbiDefaultTagSetting";
            frmDL.scanMode = this.scanMode;
            frmDL.setScanWizardToolbarStatus += new Ultils.SetScanWizardToolbarStatus(SetScanWizardToolbarStatus);
            frmDL.UpdateScanProfileValue += new Ultils.UpdateScanProfileValue(UpdateScanProfileValue);

            if (frmDL.ShowDialog(this) == DialogResult.Cancel)
                return false;

            return true;
        }
        /// <summary>
        /// Unlike the tag dialog, any result other than OK stops the scan here. For example, a
        /// dialog closed with Abort stops here but would pass the tag dialog.
        /// </summary>
        private bool ExecutePageCountEntry()
        {
            frmPageCountChecking frmP = new frmPageCountChecking();
            frmP.ToolbarName ="tbiDocumentPageCountEntry";
            frmP.expectedBatch = expectedBatch;
            frmP.scanMode = this.scanMode;

            if (frmP.ShowDialog() != DialogResult.OK)
                return false;

            return true;
        }
        /// <summary>
        /// Opens the page-count dialog modelessly with "SetExpected" set, then returns true at once
        /// without waiting for input. The expected document count is seeded from
        /// LastNumOfDocEntered, and the actual batch, document and page counts are zeroed.
        /// </summary>
        private bool oldExecutePageCountEntry()
        {
            //possibe pre-set value here
            Hashtable argus= new Hashtable();
            argus.Add("SetExpected", "1"); // set Expected batch True
            Hashtable results= new Hashtable();

            frmPageCountChecking frmP = new frmPageCountChecking(argus);
            AssignRunningForm(frmP);
            expectedBatch.NumOfDocument = DbScannerHelper.LastNumOfDocEntered ;
            frmP.expectedBatch = expectedBatch ;
            actualBatch.NumOfBatch = 0;
            actualBatch.NumOfDocument = 0;
            actualBatch.NumOfPage = 0;
            frmP.actualBatch = actualBatch ;
            frmP.ToolbarName ="tbiDocumentPageCountEntry";
            frmP.scanMode = this.scanMode;
            frmP.setScanWizardToolbarStatus+=new Ultils.SetScanWizardToolbarStatus(SetScanWizardToolbarStatus)    ;
            frmP.Show(this);
            return true;

        }

        /// <summary>
        /// Chooses the scan mode from the selection and may replace m_SelectedObject with the
        /// target of an append. For a single selection, a Document gives AppendToBatch with its
        /// batch as the target, a Page gives AppendToDocument with its document, and anything else
        /// gives CreateNewBatch. For a multi-selection, only pages or only documents give the same
        /// append modes, and any mix gives CreateNewBatch.
        /// </summary>
        private void SelectScanModeBySelection()
        {
            if (m_SelectedObjects == null || m_SelectedObjects.Count < 1)
            {
                if (m_SelectedObject == null)
                {
                    this.scanMode = ScanMode.CreateNewBatch;
                }
                else if(m_SelectedObject is Batch)
                {
                    this.scanMode = ScanMode.CreateNewBatch;
                }
                else if (m_SelectedObject is Document)
                {
                    this.scanMode = ScanMode.AppendToBatch; 
                    m_SelectedObject = ((Document)m_SelectedObject).ParentBatch;

                }
                else if (m_SelectedObject is Page)
                {
                    this.scanMode = ScanMode.AppendToDocument;
                    m_SelectedObject = ((Page)m_SelectedObject).ParentDocument; 
                }
                else
                {
                    this.scanMode = ScanMode.CreateNewBatch;
                }
            }
            else
            {
                bool hasBatch = false;
                bool hasDocument = false;
                bool hasPage = false;
                foreach (Object obj in m_SelectedObjects)
                {
                   if(obj is Batch)
                   {
                       hasBatch = true;
                   }
                   if (obj is Document)
                   {
                       hasDocument = true;
                   }
                   if(obj is Page)
                   {
                       hasPage= true;
                   }
                }
                if (hasPage && !hasDocument && !hasBatch)
                {
                    this.scanMode = ScanMode.AppendToDocument;
                    // All selected items are pages in this branch, so the cast holds; the first
                    // page's document is the target. For example, two pages from different
                    // documents append to the first page's document.
                    m_SelectedObject = ((Page)(m_SelectedObjects[0])).ParentDocument; 
                }
                else if (hasDocument && !hasPage && !hasBatch)
                {
                    this.scanMode = ScanMode.AppendToBatch;
                    m_SelectedObject = ((Document)(m_SelectedObjects[0])).ParentBatch; 
                }
                else
                {
                    this.scanMode = ScanMode.CreateNewBatch;
                }
            }
            // For a new batch the profile follows the active source: exactly "ScanSource1" picks
            // profile 1, and any other value, empty included, picks profile 2.
            if (this.scanMode == ScanMode.CreateNewBatch)
            {
                if (m_activeScanSource == "ScanSource1")
                {
                    this.m_scanProfile = m_activeScanProfile1;
                }
                else
                {
                    this.m_scanProfile = m_activeScanProfile2;
                }
            }
          
        }

       
        /// <summary>
        /// Entry point for scanning. It checks profile access first; the error message reads
        /// Tables[0] of the current profile. In one-click mode it runs the optional tag and
        /// page-count dialogs, sets OneClick and returns ScanImage's result, skipping
        /// selection-based mode choice and export. Otherwise the append modes hand off to the batch
        /// or document get-lock methods and return true. New batches run the same dialogs, then
        /// scan.
        /// </summary>
        private bool ExecuteScanImage(bool oneClickMode)
        {
            if (CheckProfileAccess() == false)
            {
                MessageBox.Show(String.Format(MessageFactory.GetString("ERR_TABLE_NOT_FOUND", "Cannot find table {0} - check access permissions"), this.m_scanProfile.Tables[0].DisplayName));
                return false;
            }
            if (oneClickMode)
            {
                ExecuteScanProperties();
                if (m_scanProfile.ReviewTagBeforeScan)
                {
                    if (!ExecuteDefaultTagSetting(m_scanProfile))
                    {
                        return false;
                    }
                }
                if (m_scanProfile.PageCountChecking)
                {
                    if (!ExecutePageCountEntry())
                    {
                        return false;
                    }

                }
                scanMode = ScanMode.OneClick;
                return ScanImage();

            }
            SelectScanModeBySelection();
            if (m_scanProfile == null)
            {
                MessageBox.Show(MessageFactory.GetString("SelectScanProfile"));
                return false;
            }
            if (scanMode == ScanMode.AppendToBatch)
            {
                BatchAppendPagesGetLock();
                return true;
            }
            if (scanMode == ScanMode.AppendToDocument)
            {
                DocumentAddPageGetLock();
                return true;
            }
            if (scanMode == ScanMode.CreateNewBatch)
            {
                ExecuteScanProperties();
                if (m_scanProfile.ReviewTagBeforeScan)
                {
                    if (!ExecuteDefaultTagSetting(m_scanProfile))
                    {
                        return false;
                    }
                }
                if (m_scanProfile.PageCountChecking)
                {
                    if (!ExecutePageCountEntry())
                    {
                        return false;
                    }

                }
            }
            if (ScanImage())
            {
                // After a scan, the selected batches whose profile has AutoExport and whose state
                // is Validated are exported together, and the tree is refreshed.
                if (lstBatch.Count > 0)
                {
                    List<Batch> toExportBatch = new List<Batch>();
                    foreach (Batch curb in lstSelectedBatch)
                    {
                        if (curb.Profile.AutoExport && (curb.State == BatchState.Validated))
                        {
                            toExportBatch.Add(curb);
                        }
                    }
                    if (toExportBatch.Count > 0)
                    {
                        if (!oneClickMode)
                        {
                            Export(toExportBatch);
                            UpdateTreeViewLayoutDisplay();
                        }
                    }
                }
            }
            // In this path only a failed access check, a missing profile or a declined dialog
            // gives false. ScanImage's result does not change the return value.
            return true;
        }
        /// <summary>
        /// Loads the profiles again, picks the one with the given id and switches the active scan
        /// source to that profile's default for the scan. The old source is put back only when the
        /// scan succeeded and the old name was non-empty. The scan wizard and tree are rebuilt at
        /// the end whatever the outcome.
        /// </summary>
        private void OneClickScan(String profileId)
        {

            m_ProfileList = DbScannerHelper.LoadScanProfiles(false);
            if (m_ProfileList == null)
            {
                MessageBox.Show(MessageFactory.GetString("Msg_ScanProfile_Not_Found"));
                return;
            }
            m_scanProfile = m_ProfileList.GetProfileById(profileId);
            string oldSourceName = DbScannerHelper.ActiveScanSource;
            DbScannerHelper.ActiveScanSource = m_scanProfile.DefaultScanSource;

            if (ExecuteScanImage(true) == true)
            {
                if (!string.IsNullOrEmpty(oldSourceName))
                {
                    DbScannerHelper.ActiveScanSource = oldSourceName;
                } 
                if (lstBatch.Count > 1)
                {
                    MessageBox.Show("Multiple batch not yet done for one click");
                }
                else
                {
                    if (m_SelectedObject != null)
                    {
                        String batchName;
                        Batch selectedBatch = m_SelectedObject as Batch;
                        if (selectedBatch == null)
                        {
                            MessageBox.Show("Selected object is not a batch: Aborting");
                        }
                        else
                        {
                            batchName = selectedBatch.Name;

                            // The chain continues unless the profile uses page-count checking and
                            // the batch ended up Invalid.
                            bool proceed = !(selectedBatch.Profile.PageCountChecking == true && selectedBatch.State == BatchState.Invalid);
                            if (proceed && selectedBatch.Profile.ImageReviewRequired == true)
                            {
                                ImageReview("tbiImageReview",false);
                                // After review the batch is looked up again by name in
                                // DbScannerHelper.Batches, so the state checks use that instance.
                                // Anything other than Reviewed or Validated stops validation.
                                selectedBatch = DbScannerHelper.Batches.Find(item => item.Name == batchName);
                                m_SelectedObject = selectedBatch;
                                m_SelectedObjects.Clear();
                                m_SelectedObjects.Add(selectedBatch);
                                if ((selectedBatch.State != BatchState.Reviewed) && (selectedBatch.State != BatchState.Validated))
                                {
                                    proceed = false;
                                }

                            }
                            if (proceed)
                            {
                                // After validation the batch is fetched by name again. It is
                                // exported here only when its profile does not auto-export and its
                                // state is Validated.
                                ValidateImages( );
                                selectedBatch = DbScannerHelper.Batches.Find(item => item.Name == batchName);
                                m_SelectedObject = selectedBatch;
                                m_SelectedObjects.Clear();
                                if (selectedBatch != null)
                                {
                                    m_SelectedObjects.Add(selectedBatch);
                                    if ((selectedBatch.State == BatchState.Reviewed) || (selectedBatch.State == BatchState.Validated))
                                    {
                                        if ((selectedBatch.Profile.AutoExport == false) && (selectedBatch.State == BatchState.Validated))
                                        {
                                            List<Batch> lstb = new List<Batch>();
                                            lstb.Add(selectedBatch);
                                            Export(lstb);
                                        }
                                    }
                                }
                            }
                        }

                    }
                }
            }
            BuildScanWizardByBatch();
            UpdateTreeViewLayoutDisplay();


        }
    

        /// <summary>
        /// Finishes setup after login, in order. It reads the environment, language and admin level
        /// from the session, clears the source, profile and profile list, and applies the language
        /// with comboInit true only around ChangeLanguage. It then builds the UI, and
        /// InitializeSettings returning false stops everything after that point. The remaining
        /// steps prepare the toolbars and the active profile, hook session status updates, seed the
        /// expected document count and clear the selection.
        /// </summary>
        private void PostLogonSetup()
        {
            WaitCursorEnabled(true);

            m_runningEvn = DbScannerHelper.m_dblilogon.GetStartupEnvironment();
            m_runningLanguage = DbScannerHelper.m_dblilogon.GetCurLanguage(m_runningEvn);
            m_adminLevel = DbScannerHelper.GetUserAdminLevel();

            this.m_activeScanSource = "";
            this.m_scanProfile = null;
            this.m_ProfileList = null;

            comboInit = true;
            ChangeLanguage(m_runningLanguage);
            comboInit = false;

            this.InitializeUI();

            if (!InitializeSettings())
                return;

            (tbmMainToolbar.Tools["mniEnterSupportMode"]).SharedProps.Visible = false;

            EnableScanWizardToolbar(false);
           

            // initialize One Click toolbar
            BuildOneClickToolbar();


            // Build active profile name into m_ScanProfile
            if (this.m_scanProfile == null)
            {
                // Same rule as for new batches: only "ScanSource1" picks profile 1, and any other
                // value picks profile 2.
                if (this.m_activeScanSource == "ScanSource1")
                {
                    this.m_scanProfile = m_activeScanProfile1;
                }
                else
                {
                    this.m_scanProfile = m_activeScanProfile2;
                }
            }
            SetUserAccessLevel();
            EnableChangePassword();

            DbLoginLib.Session dbLogin = DbScannerHelper.m_dblilogon;
            // Status updates from the login session are routed to this form's UpdateStatus
            // handler.
            dbLogin.updateStatus += new DbLoginLib.Util.UpdateStatus(UpdateStatus);

            this.expectedBatch = new ExpectedBatch();
            this.expectedBatch.NumOfDocument = DbScannerHelper.LastNumOfDocEntered;

            WaitCursorEnabled(false);
            m_SelectedObjects.Clear();
            BuildScanWizardByBatch();
            (tbmMainToolbar.Tools["mniSecureBatches"]).SharedProps.Visible = false;
            tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Text = MessageFactory.GetString("ScanWizardToolbar");
        }

        /// <summary>
        /// Loads the current user's registry settings before anything else. When the login library
        /// is in use and no login has succeeded yet, it authenticates with the stored server, port
        /// and credentials. On failure the form is disposed and setup never runs. On success the
        /// flag is set, so a later Shown call skips authentication.
        /// </summary>
        private void frmMain_Shown(Object sender, EventArgs e)
        {
            //update settings
            DbScannerHelper.LoadCurUserRegistrySettings();


            if (DbScannerHelper.UseDbLogin())
            {
                if (isLoginSucc == true)
                {   
                }
                else
                {
                    if (DbScannerHelper.DbLIAuthenticationProcess(this.servername, this.serverport, userlogin, userpassword) == false)
                    {
                        this.Dispose();
                        return;
                    }
                    else
                    {
                        this.isLoginSucc = true;
                    }
                }
            }
            PostLogonSetup();
        }

        /// <summary>
        /// Copies each slot's profile name and source name into the helper. A slot with no profile
        /// gets both names blanked, even if a source was chosen.
        /// </summary>
        private void UpdateDbScannerHelperSourceProfile()
        {
            if (m_activeScanProfile1 != null)
            {
                DbScannerHelper.ScanProfile1 = m_activeScanProfile1.ProfileName;
                DbScannerHelper.ScanSource1 = m_activeScanSource1;
            }
            else
            {
                DbScannerHelper.ScanProfile1 = "";
                DbScannerHelper.ScanSource1 = "";
            }

            if (m_activeScanProfile2 != null)
            {
                DbScannerHelper.ScanProfile2 = m_activeScanProfile2.ProfileName;
                DbScannerHelper.ScanSource2 = m_activeScanSource2;
            }
            else
            {
                DbScannerHelper.ScanProfile2 = "";
                DbScannerHelper.ScanSource2 = "";
            }
        }

        /// <summary>
        /// Saves window bounds only in the Normal state, so maximized or minimized sizes are not
        /// stored; the state itself is always saved as an int. The active slot ("ScanSource1" or
        /// otherwise slot 2) supplies the default profile and source names. All helper properties
        /// are set before SaveCurUserRegistrySettings writes them.
        /// </summary>
        private void frmMain_FormClosing(object sender, FormClosingEventArgs e)
        {
           
                if (this.WindowState == FormWindowState.Normal)
                {
                    RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "Left", this.Left);
                    RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "Top", this.Top);
                    RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "Width", this.Width);
                    RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "Height", this.Height);
                }
                RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "State", (int)this.WindowState);

                // keep track of scan source
                String currentScanProfileName = "";
                String currentScanSourceName = "";
                if (m_activeScanSource == "ScanSource1")
                {
                    if (m_activeScanProfile1 != null)
                        currentScanProfileName = m_activeScanProfile1.ProfileName;
                    currentScanSourceName = m_activeScanSource1;
                }
                else
                {
                    if (m_activeScanProfile2 != null)
                        currentScanProfileName = m_activeScanProfile2.ProfileName;
                    currentScanSourceName = m_activeScanSource2;

                }
                DbScannerHelper.DefaultScanProfile = currentScanProfileName;
                DbScannerHelper.DefaultSource = m_activeScanSource;
                DbScannerHelper.DefaultScanSource = currentScanSourceName;

                UpdateDbScannerHelperSourceProfile();
                DbScannerHelper.SaveCurUserRegistrySettings();


                // The toolbar layout is saved only when missingServer is false. The dock layout
                // below is always saved. Each goes to a temp-folder file named after the user, and
                // any existing file is deleted first.
                if(!missingServer)
                {
                // save tool bar layout
                string tempFileName = Path.GetTempPath() + DbScannerHelper.m_username + "_ToolbarSettings";
                if (File.Exists(tempFileName) == true)
                    File.Delete(tempFileName);
                tbmMainToolbar.SaveAsXml(tempFileName, true);
                }


                // save dock manager  layout
                string tempFileName2 = Path.GetTempPath() + @DbScannerHelper.m_username + "_PanelSettings";
                if (File.Exists(tempFileName2) == true)
                    File.Delete(tempFileName2);
                ultraDockManager1.SaveAsXML(tempFileName2);
                

            // The capture session is closed, and the login session is ended only when the login
            // library is in use.
            DbScannerHelper.CloseDbCaptureSession();
            if (DbScannerHelper.UseDbLogin())
            {
                DbScannerHelper.m_dblilogon.EndSession();
          
        }
        }


        #region Toolbar Menu Events
        /// <summary>
        /// Only the thumbnail-size and group-by combo boxes react to value changes; other tools are
        /// ignored.
        /// </summary>
        private void tbmMainToolbar_ToolValueChanged(object sender, ToolEventArgs e)
        {
            if (e.Tool.Key == "cboThumbnailSize")
            {
                ThumbnailImageSizesComboBox_ToolValueChanged();
            }

            if (e.Tool.Key == "cboGroupBy")
            {
                GroupByComboBox_ToolValueChanged();
            }
        }

        private void tbmMainToolbar_BeforeToolDropdown(object sender, BeforeToolDropdownEventArgs e)
        {
            // Menu item states are refreshed before any toolbar dropdown opens, so they match the
            // current selection.
            UpdateMenuControls();
        }

        /// <summary>
        /// A key containing oneClickId marks a one-click button, whose Tag in the one-click toolbar
        /// holds the profile id to scan with. All other keys go to ExecuteCommand.
        /// </summary>
        private void tbmMainToolbar_ToolClick(object sender, ToolClickEventArgs e)
        {
            if (e.Tool.Key.IndexOf(oneClickId) > -1)
            {
                scanMode = ScanMode.OneClick;

                String profileId = tbmMainToolbar.Toolbars["tbmOneClickToolbar"].Tools[e.Tool.Key].SharedProps.Tag.ToString();
                OneClickScan(profileId);
                return;
            }
            ExecuteCommand(e.Tool.Key);
        }

        #endregion

    }

}

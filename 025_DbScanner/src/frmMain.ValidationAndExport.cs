/*
 * Drives the review, validation and export steps of the main scanner form for whatever the user
 * has selected in its tree or grid. The selection is held in m_SelectedObjects and
 * m_SelectedObject as a mix of Batch, Document and Page objects, and each public method first maps
 * these items to their owning batches. ImageReview either hands off to ValidateImages or opens a
 * viewer, then deletes documents left with no pages and batches left with no documents.
 * ValidateImages marks batches that need no tag review as validated and opens a review dialog for
 * the rest. It then passes validated batches whose profile asks for automatic export to Export,
 * which moves them out of DbScannerHelper.Batches and hands them with the archive folder to
 * ExportToServer.
 */
using System;
using System.IO;
using System.Linq;
using System.Data;
using System.Text;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Net.Mime;
using System.Collections.Generic;
using System.Security.Principal;
using System.Collections;


using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinGrid;


using DbAcquire;
using DbImageViewer;
using ZALBEREN.ProfileUtilities;

using DbLoginLib;

using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using DBQuery.BusinessEntity;

using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using SkinSoft.VisualStyler;
using System.Data.OleDb;

namespace DbScanner
{
    public partial class frmMain : System.Windows.Forms.Form
    {

        #region general

        /// <summary>
        /// Opens the page-count checking dialog for the given toolbar entry, passing the expected
        /// and actual batch values, the scan mode and the selected batch list. When
        /// ViewEnteredValues is "1" outside one-click mode, the list is first rebuilt from the
        /// single m_SelectedObject: a batch is taken as is, a document contributes its parent batch
        /// and a page its document's parent batch. The tree is redrawn only when the dialog returns
        /// OK.
        /// </summary>
        public void AdjustDocumentPageCount(string toolName, string ViewEnteredValues)
        {
            frmPageCountChecking newfrmChecking = new frmPageCountChecking(new Hashtable() { { "ViewEnteredValues", ViewEnteredValues } });

            AssignRunningForm(newfrmChecking);

            newfrmChecking.expectedBatch = this.expectedBatch;
            newfrmChecking.actualBatch = this.actualBatch;
            newfrmChecking.ToolbarName = toolName;

            // In one-click mode, or for any other ViewEnteredValues, lstSelectedBatch is passed on
            // as it stands.
            if (this.scanMode != ScanMode.OneClick && ViewEnteredValues == "1")
            {
                this.lstSelectedBatch = new List<Batch>();
                Batch oBatch;
                oBatch = m_SelectedObject as Batch;
                if (oBatch != null)
                {
                    this.lstSelectedBatch.Add(oBatch);
                }
                Document oDoc;
                oDoc = m_SelectedObject as Document;
                if (oDoc != null)
                {
                    this.lstSelectedBatch.Add(oDoc.ParentBatch);
                }

                Page oPage;
                oPage = m_SelectedObject as Page;
                if (oPage != null)
                {
                    this.lstSelectedBatch.Add(oPage.ParentDocument.ParentBatch);
                }

            }

            newfrmChecking.lstSelectedBatch = DbScannerHelper.CopyList(this.lstSelectedBatch);
            
            newfrmChecking.scanMode = this.scanMode;

            if (newfrmChecking.ShowDialog(this) == DialogResult.OK)
            {

                this.UpdateTreeViewLayoutDisplay();

            };
        }


        /// <summary>
        /// Reports whether the current selection holds only one kind of object and, for batches,
        /// whether they also share one profile id. Each counter is a 0/1 flag for presence, not a
        /// count, so their sum is the number of distinct kinds seen. A null selection gives false;
        /// a single item, or an empty list, gives true.
        /// </summary>
        public bool IsSelectionSameType(bool treatPagesAsDocuments)
        {
            int batchCount = 0;
            int docCount = 0;
            int pageCount = 0;
            string profileId = "";

            if (m_SelectedObjects == null) return false;
            if (m_SelectedObjects.Count == 1) return true;

            foreach (object item in m_SelectedObjects)
            {
                Batch oBatch = item as Batch;
                Document oDocument = item as Document;
                DbScanner.BusinessEntities.Page oPage = item as DbScanner.BusinessEntities.Page;
                if (oBatch != null) batchCount = 1;
                if (oDocument != null) docCount = 1;
                if (oPage != null) pageCount = 1;
            }

            // With treatPagesAsDocuments, pages count as documents: two documents plus one page
            // give docCount 1 and pageCount 0, a sum of 1 and true, while without the flag the sum
            // is 2 and the result is false.
            if (treatPagesAsDocuments && pageCount > 0)
            {
                docCount = 1;
                pageCount = 0;
            }

            if (batchCount + docCount + pageCount > 1)
                return false;

            // No batches means the selection is all documents or all pages, so no profile
            // comparison is needed.
            if (batchCount == 0)
                return true;

            // Reaching here means batchCount is 1 and the other two flags are 0, so every item is
            // a Batch and oBatch is never null. The first batch's ProfileId is remembered and each
            // later one must match it, so batches of two profiles return false.
            foreach (object item in m_SelectedObjects)
            {
                Batch oBatch = item as Batch;
                {
                    if (profileId != "")
                    {
                        if (oBatch.Profile.ProfileId != profileId)
                            return false;
                    }
                    profileId = oBatch.Profile.ProfileId;
                }
            }
            return true;
        }

        /// <summary>
        /// Default overload used by ValidateImages and ImageReview, in which pages and documents
        /// may be mixed.
        /// </summary>
        public bool IsSelectionSameType()
        {
            return IsSelectionSameType(true);
        }

        /// <summary>
        /// True only when every selected item is a Batch; an empty list also returns true, a null
        /// selection false.
        /// </summary>
        public bool IsSelectionBatchOnly()
        {
            if (m_SelectedObjects == null) return false;
            foreach (object item in m_SelectedObjects)
            {
                Batch oBatch = item as Batch;
                if (oBatch == null) return false;
            }
            return true;
        }


        /// <summary>
        /// Only documents whose batch profile has TagValidation None and whose lDocVerified is 0
        /// are moved to 3. A selected page or document affects only its own document, while a
        /// selected batch affects all of its documents. ValidateImages runs this before asking
        /// whether auto-validation is needed.
        /// </summary>
        public void PreValidateSelectedDocuments()
        {
            if (m_SelectedObjects == null || m_SelectedObjects.Count < 1) return;

            Batch oParentBatch;
            Document oDocument;

            foreach (object item in m_SelectedObjects)
            {
                Batch oBatch = item as Batch;
                Document oTmpDoc = item as Document;
                DbScanner.BusinessEntities.Page oTmpPage = item as DbScanner.BusinessEntities.Page;
                if (oTmpPage != null || oTmpDoc != null)
                {
                    if (oTmpPage != null) oDocument = oTmpPage.ParentDocument;
                    else oDocument = oTmpDoc;
                    oParentBatch = oDocument.ParentBatch;
                    if (oParentBatch.Profile.TagValidation == TagValidationType.None && oDocument.lDocVerified == 0)
                    {
                        oDocument.lDocVerified = 3;
                    }
                }
                else if (oBatch != null)
                {
                    if (oBatch.Profile.TagValidation == TagValidationType.None)
                    {
                        foreach (Document doc in oBatch.Documents)
                        {
                            if (doc.lDocVerified == 0)
                            {
                                doc.lDocVerified = 3;
                            }
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Validates the selection. After the guards and PreValidateSelectedDocuments, an optional
        /// auto-validation dialog can end the run on Cancel. Each selected item is then sorted by
        /// its batch's profile: batches with TagValidation None go to doneBatches and are set to
        /// Validated directly, others go to validateBatches and are shown in the review dialog.
        /// Afterwards any touched batch whose documents all have lDocVerified 1 becomes Validated,
        /// and validated batches with AutoExport are exported.
        /// </summary>
        public void ValidateImages()
        {
            if (this.gridMain.Rows.Count < 1) return;
            if (!IsSelectionSameType()) return;

            PreValidateSelectedDocuments();

            frmAutoValidate frmAutoValidate = new frmAutoValidate();
            frmAutoValidate.initialObjects = m_SelectedObjects;

            if (frmAutoValidate.NeedAutoValidate())
            {
                // On Cancel the display is refreshed and nothing else runs, so no batch status
                // changes and nothing is exported.
                if (frmAutoValidate.ShowDialog() == DialogResult.Cancel)
                {
                    UpdateTreeViewLayoutDisplay();
                    PopulateScanWizard();
                    return;
                }
            }

            List<Batch> doneBatches = new List<Batch>();
            List<Batch> validateBatches = new List<Batch>();

            // lstTmpBatches keeps the name of every batch the selection touched, without
            // duplicates, whether or not it needs work; the later status and export passes look
            // batches up again by these names.
            List<string> lstTmpBatches = new List<string>();
            List<object> selectionToConsider = DbScannerHelper.CopyList(m_SelectedObjects);
            Batch parentBatch = null;
            // validateMode follows the last item in the selection (Page, Document or Batch), so in
            // a mixed selection whichever kind came last decides the mode.
            ViewImageMode validateMode = ViewImageMode.Batch;
            foreach (object item in selectionToConsider)
            {
                Batch oBatch = item as Batch;
                Document oTmpDoc = item as Document;
                DbScanner.BusinessEntities.Page oTmpPage = item as DbScanner.BusinessEntities.Page;
                if (oTmpPage != null || oTmpDoc != null)
                {
                    if (oTmpPage != null)
                    {
                        validateMode = ViewImageMode.Page;
                        oTmpDoc = oTmpPage.ParentDocument;
                    }
                    else
                    {
                        validateMode = ViewImageMode.Document;
                    }
                    if (lstTmpBatches.IndexOf(oTmpDoc.ParentBatch.Name) < 0)
                        lstTmpBatches.Add(oTmpDoc.ParentBatch.Name);
                    parentBatch = oTmpDoc.ParentBatch;
                    // A document is only considered while its batch is not yet Validated, it is
                    // not at lDocVerified 1 and its destination is known.
                    if (oTmpDoc.ParentBatch.State != BatchState.Validated
                        && oTmpDoc.lDocVerified != 1
                        && oTmpDoc.DestinationType != DestinationType.Indeterminate)
                    {
                        if (oTmpDoc.ParentBatch.Profile.TagValidation == TagValidationType.None)
                        {
                            if (doneBatches.IndexOf(oTmpDoc.ParentBatch) < 0)
                                doneBatches.Add(oTmpDoc.ParentBatch);
                        }
                        else
                        {
                            Batch vBatch = oTmpDoc.ParentBatch;
                            if (validateBatches.IndexOf(vBatch) < 0)
                            {
                                validateBatches.Add(vBatch);
                                // The parent batch itself goes into validateBatches, so this narrows
                                // that batch's document list to the selected documents of that batch
                                // that are still to be reviewed.
                                vBatch.Documents.RemoveAll(delegate(Document doc)
                                {
                                    // A document is kept only if the selection contains it,
                                    // directly or through one of its pages, matched by batch and
                                    // name, and it is neither verified nor indeterminate. Example:
                                    // selecting document A and a page of document C in a batch of
                                    // A, B and C leaves A and C. Because this runs when the batch
                                    // first enters validateBatches, matching uses the whole
                                    // selection, not just the items seen so far.
                                    return !selectionToConsider.Exists(delegate(object sel)
                                    {
                                        Document selDoc = sel as Document;
                                        DbScanner.BusinessEntities.Page selPage = sel as DbScanner.BusinessEntities.Page;
                                        if (selPage != null) selDoc = selPage.ParentDocument;
                                        return selDoc != null && selDoc.ParentBatch == vBatch && selDoc.Name == doc.Name;
                                    }) || doc.lDocVerified == 1 || doc.DestinationType == DestinationType.Indeterminate;
                                });
                            }
                        }
                    }
                }
                else if (oBatch != null)
                {
                    validateMode = ViewImageMode.Batch;
                    if (lstTmpBatches.IndexOf(oBatch.Name) < 0)
                        lstTmpBatches.Add(oBatch.Name);
                    if (oBatch.State != BatchState.Validated)
                    {
                        if (oBatch.Profile.TagValidation == TagValidationType.None)
                        {
                            if (doneBatches.IndexOf(oBatch) < 0)
                                doneBatches.Add(oBatch);
                        }
                        else
                        {
                            // A selected batch is added without a duplicate check, and the next
                            // lines drop its verified and indeterminate documents from the batch
                            // object itself.
                            validateBatches.Add(oBatch);
                            oBatch = validateBatches[validateBatches.Count - 1];
                            oBatch.Documents.RemoveAll((Document doc) => { return (doc.lDocVerified == 1); });
                            oBatch.Documents.RemoveAll((Document doc) => { return (doc.DestinationType == DestinationType.Indeterminate); });

                            // A batch with nothing left to review is taken out of the review list
                            // but kept in parentBatch for the indeterminate-only message below.
                            if (oBatch.Documents.Count < 1)
                            {
                                parentBatch = oBatch;
                                validateBatches.Remove(oBatch);
                            }
                        }
                    }
                }
            }
            if (validateBatches.Count > 0)
            {
                frmViewBatch newfrmViewBatch = new frmViewBatch();
                
                newfrmViewBatch.mainForm = this;
                
                newfrmViewBatch.IsValidated = true;
                newfrmViewBatch.viewImageMode = validateMode;
                newfrmViewBatch.batches = validateBatches;
                // Every batch in the review must have a profile id; otherwise a message is shown
                // and the method returns before the status updates and export that follow.
                foreach (Batch oBatch in validateBatches)
                {
                    if (String.IsNullOrEmpty(oBatch.Profile.ProfileId))
                    {
                        MessageBox.Show("No profile id on batch " + oBatch.Name);
                        return;
                    }
                }

                newfrmViewBatch.m_ProfileList = this.m_ProfileList;

                // The dialog is tied to this form's scan wizard toolbar handler, its profile
                // update handler and its image acquire control before it is shown.
                AssignRunningForm(newfrmViewBatch);
                newfrmViewBatch.ToolbarName = "tbiTagValidation";
                newfrmViewBatch.scanMode = this.scanMode;
                newfrmViewBatch.setScanWizardToolbarStatus += new DbScanner.Helpers.Ultils.SetScanWizardToolbarStatus(this.SetScanWizardToolbarStatus);
                
                newfrmViewBatch.UpdateScanProfileValue += new Helpers.Ultils.UpdateScanProfileValue(UpdateScanProfileValue);
                
                newfrmViewBatch.parentIA = this.dbImageAcquire1;
                
                try
                {
                    newfrmViewBatch.ShowDialog(this);
                }
                catch (Exception ex)
                {
                    // Exceptions from the dialog are shown as text, so the status and export steps
                    // below still run.
                    MessageBox.Show(ex.ToString());
                }
                // Disposed once closed: under Mono an undisposed review window is laid out again from
                // the finalizer of a message box it owned, which ends the program.
                newfrmViewBatch.Dispose();
                
            }
            else if (doneBatches.Count == 0 && lstTmpBatches.Count == 1 && parentBatch != null && parentBatch.Profile.Destination == DestinationType.Indeterminate)
            {
                // The message appears only when nothing went to review, no batch was
                // auto-validated, exactly one batch was touched and that batch's profile
                // destination is indeterminate.
                MessageBox.Show(MessageFactory.GetString("frmMain.ValidateIndeterminate", "There is nothing to validate, all documents are valid or indeterminate"), Application.ProductName);
            }

            // Batches needing no tag review are marked Validated by name in one call; a batch
            // reached through several documents is listed once.
            if (doneBatches.Count > 0)
            {
                List<string> batchesToConsider = new List<string>();
                foreach (Batch batch in doneBatches)
                {
                    if (batchesToConsider.IndexOf(batch.Name) < 0) batchesToConsider.Add(batch.Name);
                }
                DbScannerHelper.UpdateBatchesStatus(batchesToConsider, BatchState.Validated, ref errMsg);
            }

            List<Batch> batchesToExport = new List<Batch>();
            List<string> done = new List<string>();
            // Batches are fetched again from DbScannerHelper.Batches by name, so the state after
            // the review dialog is what counts. A batch not yet Validated whose documents all have
            // lDocVerified 1 is marked Validated here, while one unverified document keeps it
            // open. A batch with no documents also passes, since Find then returns null.
            foreach (string batchName in lstTmpBatches)
            {
                Batch itemBatch = DbScannerHelper.Batches.Find(delegate(Batch item) { return item.Name == batchName; });
                if (itemBatch != null && itemBatch.State != BatchState.Validated)
                {
                    Document doc = itemBatch.Documents.Find(delegate(Document item) { return item.lDocVerified != 1; });
                    if (doc == null)
                        done.Add(itemBatch.Name);
                }
            }
            if (done.Count > 0)
            {
                string errMsg = "";
                DbScannerHelper.UpdateBatchesStatus(done, BatchState.Validated, ref errMsg);
            }

            // Only batches that are Validated at this point and whose profile has AutoExport are
            // exported, again looked up by name.
            foreach (string batchName in lstTmpBatches)
            {
                Batch itemBatch = DbScannerHelper.Batches.Find(delegate(Batch item) { return item.Name == batchName; });
                if (itemBatch != null && itemBatch.Profile.AutoExport && itemBatch.State == BatchState.Validated)
                {
                    batchesToExport.Add(itemBatch);
                }
            }

            if (batchesToExport.Count > 0)
            {
                Export(batchesToExport);
            }

            // After the run lstSelectedBatch is emptied and m_SelectedObject points at the Batches
            // entry with the first reviewed batch's name, or becomes null when Find has no match.
            if (lstSelectedBatch != null) lstSelectedBatch.Clear();
            this.UpdateTreeViewLayoutDisplay();
            this.PopulateScanWizard();
            if (validateBatches.Count > 0)
            {
                m_SelectedObject = DbScannerHelper.Batches.Find(delegate(Batch item) { return item.Name == validateBatches[0].Name; });
            }
        }

        /// <summary>
        /// Entry point for the image review toolbar tools. Collects the names of the batches owning
        /// the selected items, then runs ValidateImages for tbiTagValidation or ViewImage on the
        /// first selected object for any other tool. Afterwards every document of those batches
        /// with no pages is deleted, then every batch with no documents, which also covers batches
        /// the first pass emptied.
        /// </summary>
        public void ImageReview(string toolName, bool IsValidated)
        {
            if (this.gridMain.Rows == null) return;
            if (m_SelectedObjects == null || m_SelectedObjects.Count < 1) return;
            if (this.gridMain.Rows.Count < 1) return;
            if (!IsSelectionSameType()) return;
            List<string> batchesToConsider = new List<string>();
            // Items that are neither batch, document nor page are skipped, and a batch reached
            // through several items is recorded once.
            foreach (object item in m_SelectedObjects)
            {
                Batch parentBatch;
                {
                    Batch oBatch = item as Batch;
                    Document oDocument = item as Document;
                    Page oPage = item as Page;
                    if (oPage != null)
                    {
                        parentBatch = oPage.ParentDocument.ParentBatch;
                    }
                    else if (oDocument != null)
                    {
                        parentBatch = oDocument.ParentBatch; 
                    }
                    else
                    {
                        if (oBatch != null) { parentBatch = oBatch; }
                        else { continue; }
                    }
                }
                if (batchesToConsider.IndexOf(parentBatch.Name) < 0) { batchesToConsider.Add(parentBatch.Name); }
            }

            if (toolName == "tbiTagValidation") { ValidateImages(); }
            else
            {
                ViewImage(m_SelectedObjects[0], toolName);

            }

            {
                bool hasDeleted = false;
                foreach (string batchName in batchesToConsider)
                {
                    Batch batchToConsider = DbScannerHelper.Batches.Find(delegate(Batch item) { return item.Name == batchName; });
                    if (batchToConsider != null)
                    {
                        // i is advanced only past documents that still have pages.
                        // DeleteDocumentGetLock acts on m_SelectedObject, so the document is made
                        // current first, and after the call the same index is examined again
                        // rather than moving on.
                        for (int i = 0; i < batchToConsider.Documents.Count; )
                        {
                            if (batchToConsider.Documents[i].Pages.Count < 1)
                            {
                                hasDeleted = true;
                                m_SelectedObject = batchToConsider.Documents[i];
                                
                                DeleteDocumentGetLock();
                                
                                if (DbScannerHelper.Batches.Find(delegate(Batch item) { return item.Name == batchName; }) != null)
                                {
                                    continue;
                                }
                            }
                            else
                            {
                                i++;
                            }
                        }                        
                    }
                }
                // Names are looked up again, so a batch already gone from DbScannerHelper.Batches
                // is skipped.
                foreach (string batchName in batchesToConsider)
                {
                    Batch batchToConsider = DbScannerHelper.Batches.Find(delegate(Batch item) { return item.Name == batchName; });
                    if (batchToConsider != null && batchToConsider.Documents.Count < 1)
                    {
                        m_SelectedObject = batchToConsider;
                        DeleteBatchGetLock();
                        hasDeleted = true;
                    }
                }
                // After any deletion the whole selection is cleared and nothing stays current;
                // otherwise the first selected item becomes current again, since the earlier steps
                // may have changed m_SelectedObject.
                if (hasDeleted)
                {
                    m_SelectedObjects.Clear();
                    m_SelectedObject = null;
                    return;
                }
                if (m_SelectedObjects == null || m_SelectedObjects.Count < 1)
                {
                    m_SelectedObject = null;
                    return;
                }
                m_SelectedObject = m_SelectedObjects[0];

            }

        }
        /// <summary>
        /// Review path that shows the batch viewer directly. When lstSelectedBatch is empty it is
        /// filled from the selection, and selected documents and pages replace the contents of
        /// their parent batch so the viewer gets only them. After the viewer closes, batches that
        /// are Validated with AutoExport are exported and the first remaining batch becomes
        /// current.
        /// </summary>
        private void oldImageReview(string toolName, bool IsValidated)
        {
            {
                frmViewBatch newfrmViewBatch = new frmViewBatch();
                newfrmViewBatch.IsValidated = IsValidated;
                newfrmViewBatch.viewImageMode = ViewImageMode.Batch;
                if (lstSelectedBatch.Count == 0)
                {
                    lstSelectedBatch = new List<Batch>();
                    bool hasAddedDocument = false;

                    List<object> viewingObjects = DbScannerHelper.CopyList(m_SelectedObjects);
                    foreach(object oItem in viewingObjects)
                    {
                        Batch oBatch = oItem as Batch;
                        if (oBatch != null)
                        {
                            lstSelectedBatch.Add(oBatch);
                        }
                        else
                        {
                            Document oDocument = oItem as Document;
                            if (oDocument != null)
                            {
                                // hasAddedDocument is shared by documents and pages, so only the
                                // first of them clears a list and later items are appended.
                                // Example: selecting documents D1 and D2 of one batch clears that
                                // batch once and leaves it holding D1 and D2.
                                if (!hasAddedDocument)
                                {
                                    oDocument.ParentBatch.Documents.Clear();
                                    hasAddedDocument = true;
                                }
                                oBatch = oDocument.ParentBatch;
                                oBatch.Documents.Add(oDocument);
                            }
                            Page oPage = oItem as Page;
                            if (oPage != null)
                            {
                                if (!hasAddedDocument)
                                {
                                    oPage.ParentDocument.Pages.Clear();
                                    oPage.ParentDocument.ParentBatch.Documents.Clear();
                                    oPage.ParentDocument.ParentBatch.Documents.Add(oPage.ParentDocument);
                                    hasAddedDocument = true;
                                }

                                oPage.ParentDocument.Pages.Add(oPage);
                                oBatch = oPage.ParentDocument.ParentBatch;
                            }

                            // The parent batch is added once for each selected document or page,
                            // so one batch can appear several times.
                            lstSelectedBatch.Add(oBatch);
                        }
                    }
                }
                List<Batch> validateBatches = new List<Batch>();
                validateBatches = DbScannerHelper.CopyList(lstSelectedBatch);
                newfrmViewBatch.batches = validateBatches;

                AssignRunningForm(newfrmViewBatch);
                newfrmViewBatch.ToolbarName = toolName;
                newfrmViewBatch.scanMode = this.scanMode;
                newfrmViewBatch.setScanWizardToolbarStatus += new DbScanner.Helpers.Ultils.SetScanWizardToolbarStatus(this.SetScanWizardToolbarStatus);
                newfrmViewBatch.UpdateScanProfileValue += new DbScanner.Helpers.Ultils.UpdateScanProfileValue(UpdateScanProfileValue);

                newfrmViewBatch.parentIA = this.dbImageAcquire1;
                newfrmViewBatch.ShowDialog(this);
                newfrmViewBatch.Dispose();
                
                // The loop runs over a new list so validateBatches can lose auto-exported batches
                // inside it; what remains decides which batch is selected afterwards.
                List<Batch> auto = new List<Batch>();
                foreach (Batch item in new List<Batch>(validateBatches))
                {
                    if (item.Profile.AutoExport && item.State == BatchState.Validated)
                    {
                        auto.Add(item);                            
                        validateBatches.Remove(item);
                    }
                }

                if (auto.Count > 0)
                {
                    Export(auto);
                }

                if (lstSelectedBatch != null) lstSelectedBatch.Clear();
                this.UpdateTreeViewLayoutDisplay();
                this.PopulateScanWizard();
                if (validateBatches.Count > 0)
                {
                    m_SelectedObject = DbScannerHelper.Batches.Find(delegate(Batch item) { return item.Name == validateBatches[0].Name; });
                }
            }
        }

        /// <summary>
        /// Exports batches to the configured folders. The batches come from the argument when it is
        /// given, otherwise from the selection outside one-click mode, or from lstSelectedBatch in
        /// one-click mode. Each destination folder those batches need must be set and exist, or a
        /// message is shown and nothing is exported. Each batch that is Validated in
        /// DbScannerHelper.Batches goes to ExportBatches and is removed from that list when this
        /// succeeds, and all of them then go to ExportToServer with the archive folder.
        /// </summary>
        public void Export(List<Batch> batchesToConsider)
        {
            bool hasDbDestination = false;
            bool hasArchiveDestination = false;
            bool exportOK = true;


            WaitCursorEnabled(true);



            List<Batch> batchesForExport = new List<Batch>();
            List<string> batchName = new List<string>();
            List<Batch> currentBatches = new List<Batch>();
            if (batchesToConsider != null)
            {
                currentBatches = DbScannerHelper.CopyList(batchesToConsider);
            }
            else
            {
                if (this.scanMode != ScanMode.OneClick)
                {
                    // Each selected page or document contributes its parent batch, once per item,
                    // so one batch can appear more than once here.
                    foreach (object item in m_SelectedObjects)
                    {
                        Batch oBatch = item as Batch;
                        if (oBatch == null)
                        {
                            Document oDocument = item as Document;
                            if (oDocument == null)
                            {
                                Page oPage = item as Page;
                                if (oPage != null) oBatch = oPage.ParentDocument.ParentBatch;
                            }
                            else oBatch = oDocument.ParentBatch;
                        }

                        if (oBatch != null)
                        {
                            currentBatches.Add(oBatch);
                        }
                    }
                }
                else
                {
                    currentBatches = DbScannerHelper.CopyList(this.lstSelectedBatch);
                }
            }
            if (currentBatches != null)
            {
                // A DbCapture destination needs the capture folder; any other destination,
                // indeterminate included, needs the archive folder.
                foreach (Batch item in currentBatches)
                {
                    if (item.Profile.Destination == DestinationType.DbCapture)
                    {
                        hasDbDestination = true;
                    }
                    else
                    {
                        hasArchiveDestination = true;
                    }
                }
            }
            if (hasDbDestination)
            {
                if (String.IsNullOrEmpty(DbScannerHelper.BatchExportToDbCaptureFolder) ||
                    !Directory.Exists(DbScannerHelper.BatchExportToDbCaptureFolder))
                {
                    exportOK = false;
                }
            }
            if (hasArchiveDestination)
            {
                if (String.IsNullOrEmpty(DbScannerHelper.BatchExportToDbArchiveFolder) ||
                    !Directory.Exists(DbScannerHelper.BatchExportToDbArchiveFolder))
                {
                    exportOK = false;
                }
            }
            string exportDirName = DbScannerHelper.BatchExportToDbArchiveFolder;
            if (!exportOK)
            {
                MessageBoxEx.ShowInformationMessage(MessageFactory.GetString("SetupExportFolder"), Application.ProductName);
                WaitCursorEnabled(false);
                return;
            }

            {
                // The progress maximum is the number of documents in validated batches: two
                // validated batches of 3 and 5 documents plus one unvalidated batch give 8. The
                // progress window is shown only when there is at least one batch.
                int max = 0;
                foreach (Batch item in currentBatches)
                {
                    if (item.State == BatchState.Validated)
                    {
                        max = max + item.Documents.Count;
                    }
                }
                DbScannerHelper.progressBar = new frmProgress();
                DbScannerHelper.progressBar.max = max;
                DbScannerHelper.progressBar.value = 0;
                DbScannerHelper.progressBar.Text = MessageFactory.GetString("Moving_To_Export", "Moving files to export");
                if (currentBatches.Count > 0)
                {
                    DbScannerHelper.progressBar.Show(this);
                }

                foreach (Batch oBatch in currentBatches)
                {
                    // Batches are matched by name in DbScannerHelper.Batches, so the entry held
                    // there is exported rather than the passed object. A batch is listed for the
                    // server step even when ExportBatches returns false; only on true is it
                    // removed from the batch list.
                    Batch sourceBatch = DbScannerHelper.Batches.Find(delegate(Batch item) { return item.Name == oBatch.Name; });
                    if (sourceBatch != null && sourceBatch.State == BatchState.Validated)
                    {
                        batchesForExport.Add(sourceBatch);
                        batchName.Add(sourceBatch.Name);
                        // Exporting needs
                        if (DbScannerHelper.ExportBatches(sourceBatch))
                        {
                            DbScannerHelper.Batches.Remove(sourceBatch);
                        }
                    }
                }
                if (currentBatches.Count > 0)
                {
                    DbScannerHelper.progressBar.Hide();
                }

                // Queued window messages are processed before the server step runs.
                Application.DoEvents();
                if (currentBatches.Count >= 0)
                {
                    DbScannerHelper.ExportToServer(batchesForExport, exportDirName);
                    WaitCursorEnabled(false);
                }

                // After export the display is refreshed, the scan mode is reset to CreateNewBatch,
                // the Undo button of the scan wizard toolbar is disabled and lstSelectedBatch is
                // replaced by an empty list.
                this.UpdateTreeViewLayoutDisplay();
                this.PopulateScanWizard();

                // Disable Undo Click
                scanMode = ScanMode.CreateNewBatch;
                var undo = (ButtonTool)tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiUndo"];
                undo.SharedProps.Enabled = false;
		WaitCursorEnabled(false);
                lstSelectedBatch = new List<Batch>();
            }

        }
        #endregion

        /// <summary>
        /// On a right click over an item of the detail list, makes that item current: the object
        /// stored in its first sub item becomes m_SelectedObject, its text becomes thumbnailName,
        /// and the thumbnail size context menu is filled for it. Clicks on empty space, or with
        /// other buttons, change nothing.
        /// </summary>
        private void lvwDetail_MouseDown(object sender, MouseEventArgs e)
        {            
            if (e.Button == MouseButtons.Right)
            {
                Point p = new Point(e.X, e.Y);
                UltraListView lvw = sender as UltraListView;
                UltraListViewItem item = lvw.ItemFromPoint(p, true);
                if (item != null)
                {
                    
                    m_SelectedObject = item.SubItems[0].Value;
                    
                    thumbnailName = item.Text;

                    this.PopulateThumbnailSizesContextMenu(item);
                }

                
            }

        }

    }
}

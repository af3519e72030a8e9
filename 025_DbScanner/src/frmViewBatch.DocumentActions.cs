/*
 * Holds the document-level actions of the batch viewer: validating and advancing through
 * documents, deleting pages, promoting a page to a new document or merging a document into the
 * previous one, and switching the image viewers' banding modes. Most edits start by resolving the
 * current page or document inside a fresh copy of DbScannerHelper.Batches, matched by name and
 * front image file name. The edit is made on that copy and written back through the helper. The
 * form then replaces its entry in this.batches and reloads the view through LoadData and LoadPage.
 * documentIndex, batchIndex and _pageIndex are 1-based, so list access always subtracts one.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Shared;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using DbImageViewer;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;

namespace DbScanner
{
    public partial class frmViewBatch : Form
    {
        // Validate
        private void Validate(string ValidateAction)
        {
            // When tag validation is Both or Auto and the document does not yet hold the value 3
            // that a successful lookup writes, SaveChanges is called with true; otherwise it is
            // called with no argument. A failed save stops validation.
            DbScannerHelper.ValidateAction = ValidateAction;
            if ((this.batch.Profile.TagValidation == TagValidationType.Both ||  this.batch.Profile.TagValidation == TagValidationType.Auto) && document.lDocVerified != 3)
            {
                if (!SaveChanges(true))
                    return;
            }
            else if (!SaveChanges())
                return;

            // An invalid batch must pass the page-count dialog first. Validation continues only
            // when the dialog closes with OK and sets its Tag to "OK"; cancelling returns
            // silently, while OK without the "OK" tag shows the failure message.
            if (this.batch.State == BatchState.Invalid)
            {
                frmPageCountChecking frm = new frmPageCountChecking(new Hashtable { { "ViewEnteredValues", 1 } });
                frm.ToolbarName = "tbiAdjustDocumentPageCount";
                frm.lstSelectedBatch = DbScannerHelper.CopyList(this.batches);
                frm.scanMode = ScanMode.AppendToBatch;
                frm.ShowDialog(this);
                if (frm.DialogResult == System.Windows.Forms.DialogResult.OK)
                {
                    if ((string)frm.Tag != "OK")
                    {
                        MessageBoxEx.ShowInformationMessage(MessageFactory.GetString("Accept_Error_ValidationFailed"),System.Windows.Forms.Application.ProductName);
                        return;
                    }
                }
                else
                {
                    return;
                }
            }

            // tag lookup
            if (this.batch.Profile.TagValidation == TagValidationType.Both || this.batch.Profile.TagValidation == TagValidationType.Auto)
            {
                // The lookup only runs for documents not already marked 3, so a document verified
                // on an earlier pass is not looked up again.
                if (document.lDocVerified != 3)
                {
                    if (this.ExecuteLookup(false))
                    {
                        document.lDocVerified = 3;
                    }
                }
            }

            // If the lookup failed, lDocVerified is still not 3, so the method stops here and the
            // user stays on this document.
            if (this.batch.Profile.TagValidation == TagValidationType.Both || this.batch.Profile.TagValidation == TagValidationType.Auto)
            {
                if (document.lDocVerified != 3)
                    return;
            }

            // Saves a second time so that the lookup's result is persisted before the status is
            // updated.
            if (!SaveChanges())
                return;            

            UpdateDocumentState(StatusCode.VERIFIED_SUCCESS);

            // Continue to go to next document
            documentIndex++;
            // The next document always opens on its first page; isNewDoc is set before LoadPage
            // runs.
            _pageIndex = 1;
            isNewDoc = true;
            // documentIndex is 1-based. For example, with 3 documents, finishing document 3 raises
            // the index to 4, which is greater than 3, so the completion message is shown and the
            // form closes.
            if (documentIndex <= this.batch.Documents.Count)
            {
                document = this.batch.Documents[documentIndex - 1];
                _pageCount = document.Pages.Count;
                this.LoadPage();
            }
            else
            {
                MessageBoxEx.ShowInformationMessage(MessageFactory.GetString("ValidationProcessComplete"), System.Windows.Forms.Application.ProductName);
                this.Close();
            }
        }

        /// <summary>
        /// Opens the page-count dialog modally on a copy of this.batches for the given toolbar
        /// tool; the dialog's result is not read here.
        /// </summary>
        public void AdjustDocumentPageCount(string toolName, String ViewEnteredValues)
        {
            Hashtable ht = new Hashtable();
            ht.Add("ViewEnteredValues", ViewEnteredValues);

            frmPageCountChecking frm = new frmPageCountChecking(ht);

            frm.ToolbarName = toolName;
            frm.lstSelectedBatch = DbScannerHelper.CopyList(this.batches);
            frm.scanMode = ScanMode.AppendToBatch;

            frm.ShowDialog(this);
        }

        /// <summary>
        /// Looks up the page in a fresh batch copy, matching by document name and then by front
        /// image file name, and passes it to the main form's locked delete. It then re-reads the
        /// batch to see the result.
        /// </summary>
        private void newDeletePageGetLock(Page page)
        {
            WaitCursorEnabled(true);
            Batch b = GetOriginalBatch(page.ParentDocument.ParentBatch);
            Document d = b.Documents.Find(item => item.Name == page.ParentDocument.Name);
            Page delPage = d.Pages.Find(item => item.ScanImage.FrontFileName == page.ScanImage.FrontFileName);
            this.mainForm.DeletePageGetLock(delPage);

            b = GetOriginalBatch(b);
            // A null batch here means the batch is gone from DbScannerHelper.Batches after the
            // delete, so there is nothing left to show.
            if (b == null)
            {
                this.Close();
                return;
            }
            this.batch = b;
            this.batches[batchIndex - 1] = this.batch;            

            // remove doc page
            if (this.batch.Documents[documentIndex - 1].Pages.Count < 1)
            {
                // A document left with no pages is dropped, which may push documentIndex past the
                // end of the list.
                this.batch.Documents.Remove(this.batch.Documents[documentIndex - 1]);
            }
            
            // Process of Page Deletion
            if (documentIndex > this.batch.Documents.Count)
            {
                // When the batch is down to one document with no pages, that document is cleared
                // and the main form deletes the whole batch before the viewer closes.
                if (b.Documents.Count == 1 && b.Documents[0].Pages.Count == 0)
                {
                    b.Documents.Clear();
                    this.mainForm.DeleteBatchGetLock(b);
                }
                this.Close();
                return;
            }
            else
            {
                LoadData(batchIndex, documentIndex);
                // After a delete the view opens on the last remaining page of the current
                // document.
                _pageIndex = this.document.Pages.Count;
                this.LoadPage();
            }
            
            WaitCursorEnabled(false);
        }

        /// <summary>
        /// Deletes the page through DbScannerHelper.DeletePageGetLock. Only when that succeeds does
        /// it remove the page from the form's own batch and reload the view; on failure, nothing
        /// except the wait cursor changes.
        /// </summary>
        private void DeletePageGetLock(Page page)
        {
            WaitCursorEnabled(true);

            Batch b = this.GetOriginalBatch(page.ParentDocument.ParentBatch);
            Document d = b.Documents.Find(item => item.Name == page.ParentDocument.Name);
            Page p = d.Pages.Find(item => item.ScanImage.FrontFileName == page.ScanImage.FrontFileName);  
            bool isOk = DbScannerHelper.DeletePageGetLock(p); 
            if (isOk)
            {                
                List<Batch> lstSelectedBatch = DbScannerHelper.CopyList(DbScannerHelper.Batches);

                // FROM BATCH
                if (viewImageMode == ViewImageMode.Batch)
                {
                    // In Batch mode the form holds the whole batch, so the page's document is
                    // found by name. In Document and Page modes the form's batch holds only the
                    // viewed document at index 0.
                    d = this.batch.Documents.Find(item => item.Name == page.ParentDocument.Name );
                    d.Pages.RemoveAll(item => item.Name == page.Name);
                    this.batches[batchIndex - 1] = this.batch;
                }
                else if (viewImageMode == ViewImageMode.Document)
                {
                    this.batch.Documents[0].Pages.RemoveAll(item => item.Name == page.Name);
                    this.batches[batchIndex - 1] = this.batch;
                }
                else if (viewImageMode == ViewImageMode.Page)
                {
                    this.batch.Documents[0].Pages.RemoveAll(item => item.Name == page.Name);
                    this.batches[batchIndex - 1] = this.batch;
                    // In Page mode the form shows a single page, so Next is disabled once that
                    // page is removed.
                    this.tbmMain.Tools["tbiNext"].SharedProps.Enabled = false;
                }

                DbScannerHelper.DeletePage(page); 
                // Update batch.lg file
                DbScannerHelper.UpdateLogBatch(this.batch.Name);                

                b = this.GetOriginalBatch(this.batch);
                // remove doc page
                if (this.batch.Documents[documentIndex - 1].Pages.Count < 1)
                {
                    // Same rule as in newDeletePageGetLock: a document emptied by the delete is
                    // removed, and an index beyond the last document closes the form.
                    this.batch.Documents.Remove(this.batch.Documents[documentIndex - 1]);
                }

                // Process of Page Deletion
                if (documentIndex > this.batch.Documents.Count)
                {                    
                    this.Close();
                    return;
                }
                else
                {
                    LoadData(batchIndex, documentIndex);
                    _pageIndex = this.document.Pages.Count;
                    this.LoadPage();
                }
            }

            WaitCursorEnabled(false);
        }

        /// <summary>
        /// Asks for confirmation and returns true only on Yes. removeFiles and the helper's
        /// MoveDeletedImages setting are passed to Page.Delete; on No, nothing is changed.
        /// </summary>
        private bool DeletePage(Page page, bool removeFiles)
        {
            DialogResult result = MessageBox.Show(MessageFactory.GetString("Page_Delete_Confirm"),
                          MessageFactory.GetString("Delete_Page"),
                          MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);

            if (result == DialogResult.Yes)
            {
                bool flag = DbScannerHelper.MoveDeletedImages;
                page.Delete(removeFiles, flag);
                return true;
            }
            return false;
        }

        public void ConvertToDocument()
        {
            // The first page already starts a document, so it cannot be promoted; _pageIndex is
            // 1-based.
            if (this._pageIndex == 1)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("ERR_ALREADY_FIRST_PAGE_DOC", "This is already the first page of a document"));
                return;
            }

            Batch batch = GetOriginalBatch(page.ParentDocument.ParentBatch);
            Document doc = batch.Documents.Find(item => item.Name == this.page.ParentDocument.Name); 
            // The page is located in a fresh batch copy by the front image file name, and this
            // copy is what gets promoted and written.
            Page origPage = doc.Pages.Find(item => item.ScanImage.FrontFileName == this.page.ScanImage.FrontFileName);
           
            // document from page
            Document promdoc = DbScannerHelper.PromoteToDocument(origPage, "");

            // A null result from PromoteToDocument ends the action without writing anything.
            if (promdoc == null)
                return;  
         
            // Save the new batch
            errMsg = "";
            // Batch.Write reports problems through errMsg, so it is cleared first; any non-empty
            // text afterwards aborts before the in-memory batches are updated.
            batch.Write(batch.Path + "\\" + batch.Name, ref errMsg);

            if (errMsg != "")
            {
                MessageBoxEx.ShowErrorMessage(errMsg, System.Windows.Forms.Application.ProductName);
                return;
            }
            DbScannerHelper.UpdateBatches(batch);            

            List<Batch> lstSelectedBatch = DbScannerHelper.CopyList(DbScannerHelper.Batches);
            if (this.viewImageMode == ViewImageMode.Batch)
            {
                // In Batch mode the new document follows the current one, so documentIndex is
                // advanced to show it, and Next is enabled.
                this.batch = lstSelectedBatch.Find(item => item.Name == this.batch.Name);
                this.batches[batchIndex - 1] = this.batch;

                // update index
                this.documentIndex++;
                
                this.tbmMain.Tools["tbiNext"].SharedProps.Enabled=true;
            }
            else if (this.viewImageMode == ViewImageMode.Document)
            {
                this.batch = lstSelectedBatch.Find(item => item.Name == this.batch.Name);
                // In Document and Page modes the form's batch is trimmed to the viewed document
                // (and in Page mode to the viewed page), the log is updated, and the form closes
                // instead of reloading.
                this.batch.Documents.RemoveAll(item => item.Name != this.document.Name);
                this.batches[batchIndex - 1] = this.batch;
                this.tbmMain.Tools["tbiNext"].SharedProps.Enabled = false;

                DbScannerHelper.UpdateLogBatch(this.batch.Name);
                this.Close();
                return;
            }
            else if (this.viewImageMode == ViewImageMode.Page)
            {
                this.batch = lstSelectedBatch.Find(item => item.Name == this.batch.Name);
                this.batch.Documents.RemoveAll(item => item.Name != this.document.Name);
                this.batch.Documents[0].Pages.RemoveAll(item => item.Name != this.page.Name);
                this.batches[batchIndex - 1] = this.batch;

                this.tbmMain.Tools["tbiNext"].SharedProps.Enabled = false;
                DbScannerHelper.UpdateLogBatch(this.batch.Name);
                this.Close();
                return;
            }

            // Update lg file            
            DbScannerHelper.UpdateLogBatch(this.batch.Name);
            
            LoadData(batchIndex, documentIndex);
            // The view opens the promoted document at its first page.
            _pageIndex = 1;
            this.LoadPage();            
        }

        public void RelegateToPreDoc()
        {            
            Batch batch = GetOriginalBatch(page.ParentDocument.ParentBatch);
            Document doc = batch.Documents.Find(item => item.Name == this.document.Name);
            // index is the 0-based list position of the current document; 0 means it is the first
            // document and has no previous document to merge into, so nothing happens.
            int index = batch.Documents.FindIndex(item => item.Name == this.document.Name);
            if (index > 0)
            {
                // Set before merging from the previous document's page count. For example, if the
                // previous document has 4 pages, _pageIndex becomes 5.
                _pageIndex = batch.Documents[index - 1].Pages.Count + 1;
                doc.RelegateDoc(batch.Documents[index - 1]);

                errMsg = "";
                batch.Write(batch.Path + "\\" + batch.Name, ref errMsg);

                if (errMsg != "")
                {
                    MessageBoxEx.ShowErrorMessage(errMsg, System.Windows.Forms.Application.ProductName);
                    return;
                }
                DbScannerHelper.UpdateBatches(batch);

                // Update lg file       
                DbScannerHelper.UpdateLogBatch(this.batch.Name);

                // unless viewing the whole batch, must close
                if (this.viewImageMode != ViewImageMode.Batch)
                {
                    this.Close();
                    return;
                }

                // repopulate batches
                documentIndex = index;
                // documentIndex is 1-based, so setting it to the 0-based index selects the
                // previous document. For example, a current document at position 2 (the third)
                // gives documentIndex 2, the second document, which is the merge target.
                List<Batch> lstSelectedBatch = DbScannerHelper.CopyList(DbScannerHelper.Batches);
                this.batch = lstSelectedBatch.Find(item => item.Name == this.batch.Name);
                this.batches[batchIndex - 1] = this.batch;

                LoadData(batchIndex, documentIndex);

                this.LoadPage();
            }
        }

        /// <summary>
        /// Points each page's ParentDocument back at d.
        /// </summary>
        public void SanityCheckParents(Document d)
        {
            foreach (Page p in d.Pages)
            {
                p.ParentDocument = d;
            }
        }

        /// <summary>
        /// Re-links every document to b and every page to its document, so that ParentDocument and
        /// ParentBatch on the returned objects refer to the same objects that are being edited.
        /// </summary>
        public void SanityCheckParents(Batch b)
        {
            foreach (Document d in b.Documents)
            {
                this.SanityCheckParents(d);
                d.ParentBatch = b;
            }
        }
        /// <summary>
        /// Returns the batch with the same name from a fresh copy of DbScannerHelper.Batches, with
        /// its parent links rebuilt, or null if no batch has that name.
        /// </summary>
        public Batch GetOriginalBatch(Batch b)
        {
            List<Batch> list = DbScannerHelper.CopyList(DbScannerHelper.Batches);
            Batch batch = list.Find((Batch item) => item.Name == b.Name);
            if (batch != null)
                SanityCheckParents(batch);
            return batch;
        }

        public void UpdateBatch()
        { 
            // Reloads the helper's batch list first, so that the copy taken below reflects what is
            // stored.
            DbScannerHelper.ReadBatches(false, false);       

            List<Batch> lstSelectedBatch = DbScannerHelper.CopyList(DbScannerHelper.Batches);
            this.batch = lstSelectedBatch.Find(item => item.Name == this.batch.Name);
            this.batches[batchIndex - 1] = this.batch;           
        }

        private void SelectOnlyMode()
        {
            // Annotation mode on gives BandDrawn and off gives NoBanding. The back viewer is only
            // changed and refreshed while it is visible.
            bool flag = ((this.tbmMain.Tools["tbcAnnotationMode"]) as StateButtonTool).Checked;
            if (flag)
            {
                this.imvFront.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.BandDrawn;
            }
            else
            {
                this.imvFront.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.NoBanding;
            }
            this.imvFront.RefreshImage();
            if (this.imvBack.Visible)
            {
                if (flag)
                {
                    this.imvBack.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.BandDrawn;
                }
                else
                {
                    this.imvBack.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.NoBanding;
                }
                this.imvBack.RefreshImage();
            }
        }

        // Perform Update on Batch State
        public void UpdateBatchState(BatchState batchState)
        {
            // Collects the names of changed batches so the helper can update all of their statuses
            // in a single call, which reports through errMsg.
            List<string> batchNames = new List<string>();

            errMsg = "";
            
            foreach (Batch b in this.batches)
            {
                // Unchecked and Validated are applied to every batch. Any other state skips
                // batches that are already Validated. For example, setting Invalid on a validated
                // batch and an unchecked batch changes only the unchecked one.
                switch (batchState)
                {
                    case BatchState.Unchecked:
                    case BatchState.Validated:
                        break;
                    default:
                        if (b.State == BatchState.Validated)
                            continue;
                        break;
                }

                batchNames.Add(b.Name);
                b.State = batchState;
            }

            DbScannerHelper.UpdateBatchesStatus(batchNames, batchState, ref errMsg);        
        }

        public void UpdateDocumentState(StatusCode statusCode)
        {   
            // Cleared so that only an error from this call is left in errMsg.
            errMsg = "";
            DbScannerHelper.UpdateDocumentStatus(this.batch, this.document, StatusCode.VERIFIED_SUCCESS, ref errMsg);          
        }

        private void InsertAnnotationCommand()
        {
            // Annotation mode is only switched when annotations are graphical.
            if (!this._isAnnotationGraphical)
            {
                return;
            }
            this.SetAnnotationMode();
        }

        private void SetGraphicZoomMode()
        {
            // The reverse of SelectOnlyMode: zoom mode checked turns banding off, and unchecked
            // draws bands. The viewers are not refreshed here.
            bool flag = ((this.tbmMain.Tools["tbcZoomMode"]) as StateButtonTool).Checked;
            if (flag)
            {
                this.imvFront.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.NoBanding;
            }
            else
            {
                this.imvFront.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.BandDrawn;
            }
            if (this.imvBack.Visible)
            {
                if (flag)
                {
                    this.imvBack.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.NoBanding;
                }
                else
                {
                    this.imvBack.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.BandDrawn;
                }
            }
        }

        private void SetAnnotationMode()
        {
            // Keeps the menu item's checked state in step with the toolbar button before applying
            // AnnotationDrawn or BandDrawn to the viewers.
            bool flag = ((this.tbmMain.Tools["tbiInsertAnnotation"]) as StateButtonTool).Checked;

            this.SetStateButtonChecked(new string[] { "mniInsertAnnotation" }, flag);
            if (flag)
            {
                this.imvFront.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.AnnotationDrawn;
            }
            else
            {
                imvFront.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.BandDrawn;
            }

            this.imvFront.RefreshImage();
            if (this.imvBack.Visible)
            {
                if (flag)
                {
                    this.imvBack.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.AnnotationDrawn;
                }
                else
                {
                    this.imvBack.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.BandDrawn;
                }
                this.imvBack.RefreshImage();
            }
        }

        private void imvFront_Click(Object sender, EventArgs e)
        {
            // Clicks are ignored while annotation mode is on, so drawing an annotation does not
            // also zoom.
            bool flag = ((this.tbmMain.Tools["tbcAnnotationMode"]) as StateButtonTool).Checked;
            if (flag)
            {
                return;
            }

            // _isZoomIn is nullable: null means no zoom tool is active, true zooms in and false
            // zooms out.
            if (_isZoomIn != null)
            {
                if (_isZoomIn.Value)
                    this.ZoomIn();
                else
                    this.ZoomOut();
            }
        }

        /// <summary>
        /// After a zoom region has been drawn on either viewer, the zoom toolbar buttons are reset.
        /// </summary>
        private void imvFront_ZoomRegionDrawn()
        {
            ResetZoomButton();
        }

        private void imvBack_ZoomRegionDrawn()
        {
            ResetZoomButton();
        }

        /// <summary>
        /// Returns null if either name is null. It falls back to fieldName when the document type,
        /// the field or its display name is missing or empty.
        /// </summary>
        private string GetFieldDisplayName(string docName, string fieldName)
        {
            if (docName == null || fieldName == null)
                return null;

            DBQuery.BusinessEntity.DocumentType documentType = DbScannerHelper.BuildDocumentTypeField(docName);
            if (documentType == null)
            {
                return fieldName;
            }
            DBQuery.BusinessEntity.Field field = documentType.Fields.Find(item => item.FieldName == fieldName);
            if (field == null)
            {
                return fieldName;
            }
            if (string.IsNullOrEmpty(field.FieldDisplayName))
            {
                return fieldName;
            } return field.FieldDisplayName;
        }

        /// <summary>
        /// Finds the destination table that matches the document's DestinationName in the profile
        /// with the batch's profile id, and returns that table's Fields list. It returns null if
        /// the profile list, the profile or the table is missing.
        /// </summary>
        private List<DestinationField> GetOriginalDestinationFields(Document document)
        {
            if (document == null || this.m_ProfileList == null)
                return null;

            ScanProfile profile = this.m_ProfileList.GetProfileById(document.ParentBatch.Profile.ProfileId);
            if (profile == null)
                return null;

            DestinationTable table = profile.Tables.Find(item => item.TableName == document.DestinationName);
            if (table == null)
                return null;

            return table.Fields;
        }
    } // End class frmViewBatch
} // End namespace DbScanner

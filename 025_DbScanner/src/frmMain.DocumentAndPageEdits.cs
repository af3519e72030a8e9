/*
 * Batch, document and page editing commands for the main scanner form, driven by the current
 * selection in m_SelectedObject. Most commands come as a pair: a ...GetLock method gets the
 * target, returns early while auto-validation runs, and for content-changing edits first runs the
 * previous and current batch encryption checks. It then takes the batch lock through
 * DbScannerHelper (SafeToEditBatch, then LockBatch), records the editing event and calls a worker
 * method that makes the change, often through a dialog. If the worker succeeds, the batch is saved
 * with WriteBatch and the tree view is refreshed, all inside WaitCursorEnabled(true/false).
 * Workers often move the selection by assigning m_SelectedObject, and CutPage and PastePageGetLock
 * share the cut page through m_CutPage.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.Linq;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Security.Principal;
using System.Text;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using ZALBEREN.ProfileUtilities;
using DbAcquire;
using DbImageViewer;
using DbScanner.Properties;
using DbCapCommon;
using DbCapRemote;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using DBQuery.BusinessEntity;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListBar;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinToolbars;
using DbLoginLib;
using SkinSoft.VisualStyler;
using Font = System.Drawing.Font;
using SyriRia;
using Image = System.Drawing.Image;
namespace DbScanner
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Appends newly scanned pages to the selected batch; does nothing unless a Batch is
        /// selected and auto-validation is idle.
        /// </summary>
        private void BatchAppendPagesGetLock()
        {
            Batch selectedBatch = m_SelectedObject as Batch;
            if (bAutoValidateInProgress || selectedBatch == null)
            {
                return;
            }
            // PreviousBatchEncryptionCheck reports through the ref flag; when it comes back true,
            // the command stops before any lock is taken.
            bool alreadyEncrypted = false;
            DbScannerHelper.PreviousBatchEncryptionCheck(false, selectedBatch, ref alreadyEncrypted);
            if (alreadyEncrypted)
            {
                return;
            }

            if (!DbScannerHelper.CurrentBatchEncryptionCheck(selectedBatch))
            {
                return;
            }

            WaitCursorEnabled(true);
            string lockReason = MessageFactory.GetString("Batch_Append_Pages");
            // The lock is taken in two steps: SafeToEditBatch must pass before LockBatch is tried,
            // and a false from either skips the scan entirely.
            if (DbScannerHelper.SafeToEditBatch(selectedBatch, lockReason))
            {
                if (DbScannerHelper.LockBatch(selectedBatch, lockReason))
                {
                    DbScannerHelper.BatchRecordEditingEvent(selectedBatch.Name, lockReason);
                    // The scan runs between taking the lock and saving, so the lock is confirmed
                    // again afterwards; only if it is still held is the batch written, otherwise
                    // the user is warned of lost data and the batch list is reloaded.
                    if (this.BatchAppendPages(selectedBatch))
                    {
                        if (DbScannerHelper.BatchLockedByCurrentUser(selectedBatch.Name))
                        {
                            DbScannerHelper.WriteBatch(selectedBatch, true);
                            UpdateTreeViewLayoutDisplay();
                        }
                        else
                        {
                            MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Batch_LostData_Warning"), MessageFactory.GetString("Add_Page"));
                            RefreshScanBatches(false);
                        }
                    }
                }
            }
            WaitCursorEnabled(false);
        }

        /// <summary>
        /// Sets the form-level scanMode and m_scanProfile before calling ScanImage, so the scan
        /// appends to the whole batch and uses that batch's own profile; the result of ScanImage is
        /// passed straight back.
        /// </summary>
        private bool BatchAppendPages(Batch batch)
        {
            scanMode = ScanMode.AppendToBatch;
            m_scanProfile = batch.Profile;

            return ScanImage();
        }

        /// <summary>
        /// Encrypts the selected batch using the encryption level read from the machine registry,
        /// and returns true only when the helper's result is positive.
        /// </summary>
        private bool EncryptBatch()
        {
            Batch selectedBatch = m_SelectedObject as Batch;
            if (bAutoValidateInProgress || selectedBatch == null)
                return false;

            int dcaEncryptionLevel = RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbArchive\\Main", "EncryptionLevel", 0);
            string message = string.Format(MessageFactory.GetString("Secure_Batch"), selectedBatch.Name);
            bool confirmationResult = false;
            string encryptFailureMessage = string.Empty;
            // Thumbnail data is cleared before the helper runs and refilled after it, together
            // with the toolbar, whatever the outcome, so the view matches the batch's state
            // afterwards.
            ClearThumbnailImagesData();
            int result = DbScannerHelper.EncryptBatchProcess(selectedBatch, message, dcaEncryptionLevel,
            ref confirmationResult, ref encryptFailureMessage);
            UpdateToolbarControls();
            FillThumbnailImagesData(m_ViewMode);
            // The active grid row is collapsed after encryption, even when encryption failed.
            if (gridMain.ActiveRow != null)
            {
                gridMain.ActiveRow.Expanded = false;
            }
            // A result of zero returns false without a message; only a negative result shows the
            // failure text the helper filled in through the ref argument.
            if (result <= 0)
            {
                if (result < 0)
                {
                    MessageBoxEx.ShowErrorMessage(encryptFailureMessage, "DbScanner");
                }
                return false;
            }
            return true;
        }

        /// <summary>
        /// Decrypts the selected batch with the same clear-then-refill handling of thumbnails as
        /// EncryptBatch.
        /// </summary>
        private bool DecryptBatch()
        {
            Batch selectedBatch = m_SelectedObject as Batch;
            if (bAutoValidateInProgress || selectedBatch == null)
                return false;

            ClearThumbnailImagesData();
            string decryptFailureMessage = string.Empty;
            int result = DbScannerHelper.DecryptBatchProcess(selectedBatch, ref decryptFailureMessage);
            UpdateToolbarControls();
            FillThumbnailImagesData(m_ViewMode);
            // Only a result of exactly -1 shows the helper's failure message; zero or any other
            // negative value returns false silently.
            if (result <= 0)
            {
                if (result == -1)
                {
                    MessageBoxEx.ShowErrorMessage(decryptFailureMessage, "DbScanner");
                }
                return false;
            }
            return true;
        }

        /// <summary>
        /// Scans pages onto a document; if a Page is selected instead of a Document, the page's
        /// parent document becomes the target.
        /// </summary>
        private void DocumentAddPageGetLock()
        {
            Document selectedDocument = m_SelectedObject as Document;

            if (selectedDocument == null)
            {
                Page selectedPage = m_SelectedObject as Page;
                if (selectedPage != null)
                    selectedDocument = selectedPage.ParentDocument;
            }
            if (bAutoValidateInProgress || selectedDocument == null)
            {
                return;
            }

            // Both encryption checks run against the document's parent batch, because locking and
            // saving work per batch, not per document.
            bool alreadyEncrypted = false;
            DbScannerHelper.PreviousBatchEncryptionCheck(false, selectedDocument.ParentBatch, ref alreadyEncrypted);
            if (alreadyEncrypted)
            {
                return;
            }

            if (!DbScannerHelper.CurrentBatchEncryptionCheck(selectedDocument.ParentBatch))
            {
                return;
            }

            WaitCursorEnabled(true);
            string lockReason = MessageFactory.GetString("Document_Add_Page");
            if (DbScannerHelper.SafeToEditBatch(selectedDocument.ParentBatch, lockReason))
            {
                if (DbScannerHelper.LockBatch(selectedDocument.ParentBatch, lockReason))
                {
                    DbScannerHelper.BatchRecordEditingEvent(selectedDocument.ParentBatch.Name, lockReason);
                    // As with appending to a batch, the lock is checked again after the scan, and
                    // the batch is saved only if this user still holds it.
                    if (this.DocumentAddPage(selectedDocument))
                    {
                        if (DbScannerHelper.BatchLockedByCurrentUser(selectedDocument.ParentBatch.Name))
                        {
                            DbScannerHelper.WriteBatch(selectedDocument.ParentBatch, true);
                            UpdateTreeViewLayoutDisplay();
                        }
                        else
                        {
                            MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Batch_LostData_Warning"), MessageFactory.GetString("Add_Page"));
                            RefreshScanBatches(false);
                        }
                    }
                }
            }
            WaitCursorEnabled(false);
        }

        /// <summary>
        /// Sets scanMode to AppendToPage and takes the profile from the document's parent batch
        /// before ScanImage runs.
        /// </summary>
        private bool DocumentAddPage(Document document)
        {
            scanMode = ScanMode.AppendToPage;
            m_scanProfile = document.ParentBatch.Profile;
            return ScanImage();
        }

        /// <summary>
        /// Renames the selected document under the batch lock; no encryption checks are done for a
        /// rename.
        /// </summary>
        private void RenameDocumentGetLock()
        {
            Document selectedDocument = m_SelectedObject as Document;
            if (bAutoValidateInProgress || selectedDocument == null)
            {
                return;
            }
            WaitCursorEnabled(true);
            string lockReason = MessageFactory.GetString("Rename_Document");
            if (DbScannerHelper.SafeToEditBatch(selectedDocument.ParentBatch, lockReason))
            {
                if (DbScannerHelper.LockBatch(selectedDocument.ParentBatch, lockReason))
                {
                    LockFile lockFile = new LockFile();
                    // The editing event is recorded only after a successful rename, unlike the
                    // other commands, which record it right after locking.
                    if (this.RenameDocument(selectedDocument))
                    {
                        DbScannerHelper.BatchRecordEditingEvent(selectedDocument.ParentBatch.Name, lockReason);
                        if (DbScannerHelper.WriteBatch(selectedDocument.ParentBatch, true))
                        {
                            UpdateTreeViewLayoutDisplay();
                        }
                    }
                    else
                    {
                        // When the rename is cancelled or unchanged, the lock file for this batch
                        // id is deleted so the batch is not left locked.
                        lockFile.SetLockBatchId(DbScannerHelper.DbScannerSetting, selectedDocument.ParentBatch.Name);
                        lockFile.DeleteLockFile();
                    }
                }
            }
            WaitCursorEnabled(false);
        }

        /// <summary>
        /// Shows an input box prefilled with the current name and loops until the user cancels or a
        /// valid new name is accepted; returns true only when document.Name was changed.
        /// </summary>
        private bool RenameDocument(Document document)
        {
            frmInputBox frm = new frmInputBox(MessageFactory.GetString("Rename_Document"), MessageFactory.GetString("Document_Enter_New_Name"));
            frm.UpdatedValue = document.Name;
            bool cancel = false;

            do
            {
                DialogResult frmResult = frm.ShowDialog();
                if (frmResult == DialogResult.OK)
                {
                    string newdocName = frm.UpdatedValue;
                    // An empty name, or the same name in another case, ends the rename with false;
                    // for example renaming "Invoice" to "INVOICE" changes nothing.
                    if (string.IsNullOrEmpty(newdocName) || newdocName.ToUpper() == document.Name.ToUpper())
                    {
                        return false;
                    }
                    // A name that already exists in the batch, or a lost batch lock, shows an
                    // error inside the dialog and shows it again instead of closing.
                    if (DbScannerHelper.DocumentExists(document.ParentBatch.Documents, newdocName))
                    {
                        frm.SetError(string.Format(MessageFactory.GetString("Document_Rename_ExistedName_Error"), newdocName));
                    }
                    else if (!DbScannerHelper.BatchLockedByCurrentUser(document.ParentBatch.Name))
                    {
                        frm.SetError(MessageFactory.GetString("Batch_LostData_Warning"));
                    }
                    else
                    {
                        document.Name = frm.UpdatedValue;
                        return true;
                    }
                }
                else
                {
                    cancel = true;
                }
            } while (!cancel);
            return false;
        }

        /// <summary>
        /// Deletes the given document without reading the selection; when it is the batch's only
        /// document, the document list is cleared and the whole batch is deleted instead.
        /// </summary>
        private void DeleteDocumentGetLock(Document selectedDocument)
        {
            if (bAutoValidateInProgress || selectedDocument == null)
            {
                return;
            }
            // The single-document path goes straight to DeleteBatchGetLock, before any encryption
            // check or confirmation in this method.
            Batch selectedBatch = selectedDocument.ParentBatch;
            if (selectedBatch.Documents.Count == 1)
            {
                selectedBatch.Documents.Clear();
                DeleteBatchGetLock(selectedBatch);
            }
            else
            {
                bool alreadyEncrypted = false;
                DbScannerHelper.PreviousBatchEncryptionCheck(false, selectedBatch, ref alreadyEncrypted);
                if (alreadyEncrypted)
                {
                    return;
                }

                if (!DbScannerHelper.CurrentBatchEncryptionCheck(selectedBatch))
                {
                    return;
                }

                WaitCursorEnabled(true);
                string lockReason = MessageFactory.GetString("Delete_Operation");
                if (DbScannerHelper.SafeToEditBatch(selectedBatch, lockReason))
                {
                    if (DbScannerHelper.LockBatch(selectedBatch, lockReason))
                    {
                        DbScannerHelper.BatchRecordEditingEvent(selectedBatch.Name, lockReason);
                        // The batch is written and its log updated only if the user confirmed the
                        // deletion; this overload does no UI refresh.
                        if (this.DeleteDocument(selectedDocument, true))
                        {
                            if (DbScannerHelper.WriteBatch(selectedBatch, true))
                            {
                                DbScannerHelper.UpdateLogBatch(selectedBatch.Name);
                            }
                        }
                    }
                }
                WaitCursorEnabled(false);
            }
        }

        /// <summary>
        /// Deletes the selected document and, on success, selects its batch and refreshes the tree.
        /// </summary>
        private void DeleteDocumentGetLock()
        {
            Document selectedDocument = m_SelectedObject as Document;
            if (bAutoValidateInProgress || selectedDocument == null)
            {
                return;
            }
            Batch selectedBatch = selectedDocument.ParentBatch;
            // When this is the last document, the batch is made the current selection before
            // calling the parameterless DeleteBatchGetLock, which works from the selection.
            if (selectedBatch.Documents.Count == 1)
            {
                selectedBatch.Documents.Clear();
                m_SelectedObject = selectedBatch;
                DeleteBatchGetLock();
            }
            else
            {
                bool alreadyEncrypted = false;
                DbScannerHelper.PreviousBatchEncryptionCheck(false, selectedBatch, ref alreadyEncrypted);
                if (alreadyEncrypted)
                {
                    return;
                }

                if (!DbScannerHelper.CurrentBatchEncryptionCheck(selectedBatch))
                {
                    return;
                }

                WaitCursorEnabled(true);
                string lockReason = MessageFactory.GetString("Delete_Operation");
                if (DbScannerHelper.SafeToEditBatch(selectedBatch, lockReason))
                {
                    if (DbScannerHelper.LockBatch(selectedBatch, lockReason))
                    {
                        DbScannerHelper.BatchRecordEditingEvent(selectedBatch.Name, lockReason);
                        if (this.DeleteDocument(selectedDocument, true))
                        {
                            if (DbScannerHelper.WriteBatch(selectedBatch, true))
                            {
                                DbScannerHelper.UpdateLogBatch(selectedBatch.Name);
                                m_SelectedObject = selectedBatch;
                                UpdateTreeViewLayoutDisplay();
                            }
                        }
                        else
                        {
                            // If the deletion was declined, the thumbnails are refilled here,
                            // since DeleteDocument has not cleared them in that case.
                            FillThumbnailImagesData(m_ViewMode);
                        }
                    }
                }
                WaitCursorEnabled(false);
            }
        }

        /// <summary>
        /// Asks for confirmation only when the document has pages; an empty document is deleted
        /// without a prompt. Returns true once Document.Delete has been called.
        /// </summary>
        private bool DeleteDocument(Document document, bool removeFiles)
        {
            DialogResult result;
            if (document.Pages.Count > 0)
            {
                result = MessageBox.Show(MessageFactory.GetString("Document_Delete_Confirm"), MessageFactory.GetString("Delete_Document"), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
            }
            else
            {
                result = DialogResult.Yes;
            }
            if (result == DialogResult.Yes)
            {
                ClearThumbnailImagesData();
                // MoveDeletedImages is converted with Convert.ToBoolean and passed to Delete
                // together with removeFiles.
                bool moveImages = Convert.ToBoolean(DbScannerHelper.MoveDeletedImages);
                document.Delete(removeFiles, moveImages);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Sets how many pages the selected document should expect; no encryption checks are done
        /// for this command.
        /// </summary>
        private void AdjustNumberOfPagesGetLock()
        {
            Document selectedDocument = m_SelectedObject as Document;
            if (bAutoValidateInProgress || selectedDocument == null)
            {
                return;
            }
            WaitCursorEnabled(true);
            string lockReason = MessageFactory.GetString("Adjust_Number_Of_Pages");
            if (DbScannerHelper.SafeToEditBatch(selectedDocument.ParentBatch, lockReason))
            {
                if (DbScannerHelper.LockBatch(selectedDocument.ParentBatch, lockReason))
                {
                    DbScannerHelper.BatchRecordEditingEvent(selectedDocument.ParentBatch.Name, lockReason);
                    // The batch is written whenever the lock is still held, even if the user
                    // cancelled the dialog and PagesToExpect was left unchanged.
                    this.AdjustNumberOfPages(selectedDocument);
                    if (DbScannerHelper.BatchLockedByCurrentUser(selectedDocument.ParentBatch.Name))
                    {
                        DbScannerHelper.WriteBatch(selectedDocument.ParentBatch, true);
                        UpdateTreeViewLayoutDisplay();
                    }
                    else
                    {
                        MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Batch_LostData_Warning"), MessageFactory.GetString("Adjust_Number_Of_Pages"));
                        RefreshScanBatches(false);
                    }
                }
            }
            WaitCursorEnabled(false);
        }

        /// <summary>
        /// Loops the input box until a value parses or the user cancels; the box starts at "0".
        /// </summary>
        private void AdjustNumberOfPages(Document document)
        {
            bool cancel = false;

            frmInputBox frm = new frmInputBox(MessageFactory.GetString("Adjust_Number_Of_Pages"), MessageFactory.GetString("Adjust_Number_Of_Pages_Enter_Number"));
            frm.UpdatedValue = "0";

            do
            {
                DialogResult frmResult = frm.ShowDialog();
                if (frmResult == DialogResult.OK)
                {
                    byte newPageCount = 0;
                    try
                    {
                        // byte.Parse limits the count to 0–255: "12" is stored, while "300" or
                        // "abc" throws, shows Invalid_Value and shows the box again.
                        newPageCount = byte.Parse(frm.UpdatedValue);
                        document.PagesToExpect = newPageCount;
                        cancel = true;
                    }
                    catch
                    {
                        frm.SetError(MessageFactory.GetString("Invalid_Value"));
                    }
                }
                else
                {
                    cancel = true;
                }
            } while (!cancel);
            frm.Close();
        }


        /// <summary>
        /// Moves the selected document into the document before it, based on the grid order, and
        /// saves the batch only when that move happened.
        /// </summary>
        private void RelegatePageToPreviousDocumentGetLock()
        {
            Document selectedRelegateDocument = m_SelectedObject as Document;
            if (bAutoValidateInProgress || selectedRelegateDocument == null)
            {
                return;
            }
            WaitCursorEnabled(true);
            string lockReason = MessageFactory.GetString("Relegate_Page_To_Previous_Document");
            if (DbScannerHelper.SafeToEditBatch(selectedRelegateDocument.ParentBatch, lockReason))
            {
                if (DbScannerHelper.LockBatch(selectedRelegateDocument.ParentBatch, lockReason))
                {
                    DbScannerHelper.BatchRecordEditingEvent(selectedRelegateDocument.ParentBatch.Name, lockReason);
                    if (this.RelegatePageToPreviousDocument(selectedRelegateDocument))
                    {
                        DbScannerHelper.WriteBatch(selectedRelegateDocument.ParentBatch, true);
                        UpdateTreeViewLayoutDisplay();
                    }
                }
            }
            WaitCursorEnabled(false);
        }

        /// <summary>
        /// Finds the previous document from the grid, not the batch model: the sibling row just
        /// before the active row in the parent row's first child band.
        /// </summary>
        private bool RelegatePageToPreviousDocument(Document document)
        {
            Document previousDocument = null;
            int activeDocumentIndex = gridMain.ActiveRow.Index;

            // For an active row at index 2, row 1 is read; at index 0 there is no previous
            // document and false is returned, so nothing is written.
            if (activeDocumentIndex > 0)
            {
                var rowV = gridMain.ActiveRow.ParentRow.ChildBands[0].Rows[activeDocumentIndex - 1].ListObject as DataRowView;
                // The row's DataRowView column "ReferObject" holds the Document object bound to
                // that grid row.
                previousDocument = rowV["ReferObject"] as Document;
            }

            if (previousDocument != null)
            {
                document.RelegateDoc(previousDocument);
                // After RelegateDoc the previous document becomes the selection, since the
                // relegated one has been merged into it.
                m_SelectedObject = previousDocument;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Splits a document by making the selected page the first page of a new document.
        /// </summary>
        private void ConvertToDocumentGetLock()
        {
            Page selectedPage = m_SelectedObject as Page;
            if (bAutoValidateInProgress || selectedPage == null)
            {
                return;
            }
            // A page at index 0 already starts its document, so it is refused with an error and no
            // lock is taken.
            if (selectedPage.ParentDocument.Pages.IndexOf(selectedPage) == 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("ERR_ALREADY_FIRST_PAGE_DOC", "This is already the first page of a document"));
            }
            else
            {
                WaitCursorEnabled(true);
                string lockReason = MessageFactory.GetString("Convert_To_Document");
                Batch selectedBatch = selectedPage.ParentDocument.ParentBatch;
                if (DbScannerHelper.SafeToEditBatch(selectedBatch, lockReason))
                {
                    if (DbScannerHelper.LockBatch(selectedBatch, lockReason))
                    {
                        DbScannerHelper.BatchRecordEditingEvent(selectedBatch.Name, lockReason);
                        if (this.ConvertToDocument(selectedPage))
                        {
                            if (DbScannerHelper.BatchLockedByCurrentUser(selectedBatch.Name))
                            {
                                if (DbScannerHelper.WriteBatch(selectedBatch, true))
                                {
                                    UpdateTreeViewLayoutDisplay();
                                    // After saving, if exactly one grid row is selected, all its
                                    // child rows are expanded so the new document structure shows.
                                    SelectedRowsCollection selectedRows = this.gridMain.Selected.Rows;
                                    if (selectedRows.Count == 1)
                                    {
                                        UltraGridRow gridRow = selectedRows[0];
                                        gridRow.ExpandAll();
                                    }
                                }
                            }
                            else
                            {
                                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Batch_LostData_Warning"), MessageFactory.GetString("Convert_To_Document "));
                                RefreshScanBatches(false);
                            }
                        }
                    }
                }
                WaitCursorEnabled(false);
            }
        }

        /// <summary>
        /// PromoteToDocument is called with an empty second argument; a null result means the
        /// promotion failed and false is returned.
        /// </summary>
        private bool ConvertToDocument(Page page)
        {
            Document promotedDoc = DbScannerHelper.PromoteToDocument(page, "");
            if (promotedDoc != null)
            {
                // On success the batch log is updated and the new document becomes the selection
                // before the caller saves the batch.
                DbScannerHelper.UpdateLogBatch(promotedDoc.ParentBatch.Name);
                m_SelectedObject = promotedDoc;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Splits the batch at the selected page, which becomes the start of a new batch.
        /// </summary>
        private void ConvertToBatchHeaderGetLock()
        {
            Page selectedPage = m_SelectedObject as Page;
            if (bAutoValidateInProgress || selectedPage == null)
            {
                return;
            }
            WaitCursorEnabled(true);
            string lockReason = MessageFactory.GetString("Convert_To_Batch");
            Batch selectedBatch = selectedPage.ParentDocument.ParentBatch;

            // Only the first page of the first document is refused; the first page of any later
            // document can still start a new batch.
            if (selectedBatch.Documents.IndexOf(selectedPage.ParentDocument) == 0 &&
                selectedPage.ParentDocument.Pages.IndexOf(selectedPage) == 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("ERR_ALREADY_FIRST_PAGE_DOC", "This is already the first page of a document"));
                return;
            }

            if (DbScannerHelper.SafeToEditBatch(selectedBatch, lockReason))
            {
                if (DbScannerHelper.LockBatch(selectedBatch, lockReason))
                {
                    DbScannerHelper.BatchRecordEditingEvent(selectedBatch.Name, lockReason);
                    if (this.ConvertToBatchHeader(selectedPage))
                    {
                        if (DbScannerHelper.BatchLockedByCurrentUser(selectedBatch.Name))
                        {
                            if (DbScannerHelper.WriteBatch(selectedBatch, true))
                            {
                                UpdateTreeViewLayoutDisplay();
                            }
                        }
                        else
                        {
                            MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Batch_LostData_Warning"), MessageFactory.GetString("Convert_To_Batch"));
                            RefreshScanBatches(false);
                        }
                    }
                }
            }
            WaitCursorEnabled(false);
        }

        /// <summary>
        /// Promotes the page into a new batch, saves it, registers it in DbScannerHelper.Batches
        /// and updates the log of both the new and the source batch.
        /// </summary>
        private bool ConvertToBatchHeader(Page page)
        {
            object p;

            // CopyList is called before promotion; if its result is a Page, the source batch's log
            // is updated through that object's parent document afterwards.
            p = DbScannerHelper.CopyList(page);
            Batch promotedBatch = DbScannerHelper.PromoteToBatch(page, "");
            if (promotedBatch != null)
            {
                // The new batch is saved here, separately from the source batch, which the caller
                // writes; if this save fails, false is returned and neither the selection nor the
                // batch list changes.
                if (DbScannerHelper.WriteBatch(promotedBatch, true))
                {
                    m_SelectedObject = promotedBatch;
                    DbScannerHelper.Batches.Add(promotedBatch);
                    DbScannerHelper.UpdateLogBatch(promotedBatch.Name);

                    if (p is Page)
                    {
                        DbScannerHelper.UpdateLogBatch((p as Page).ParentDocument.ParentBatch.Name);
                    }

                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Removes one side (front or back image) of the selected page and, after saving, selects
        /// the page's document.
        /// </summary>
        private void DeleteSideGetLock()
        {
            Page selectedPage = m_SelectedObject as Page;

            if (bAutoValidateInProgress || selectedPage == null)
            {
                return;
            }
            Batch selectedBatch = selectedPage.ParentDocument.ParentBatch;
            Document selectedDocument = selectedPage.ParentDocument;

            bool alreadyEncrypted = false;
            DbScannerHelper.PreviousBatchEncryptionCheck(false, selectedBatch, ref alreadyEncrypted);
            if (alreadyEncrypted)
            {
                return;
            }

            if (!DbScannerHelper.CurrentBatchEncryptionCheck(selectedBatch))
            {
                return;
            }

            WaitCursorEnabled(true);
            string lockReason = MessageFactory.GetString("Delete_Operation");
            if (DbScannerHelper.SafeToEditBatch(selectedBatch, lockReason))
            {
                if (DbScannerHelper.LockBatch(selectedBatch, lockReason))
                {
                    DbScannerHelper.BatchRecordEditingEvent(selectedBatch.Name, lockReason);
                    if (this.DeleteSide(selectedPage, true))
                    {
                        if (DbScannerHelper.WriteBatch(selectedBatch, true))
                        {
                            m_SelectedObject = selectedDocument;
                            UpdateTreeViewLayoutDisplay();
                        }
                    }
                }
            }
            WaitCursorEnabled(false);
        }

        /// <summary>
        /// Confirms with the user, then works out which side is meant from the active grid row's
        /// Name, or from thumbnailName when that is set.
        /// </summary>
        private bool DeleteSide(Page page, bool removeFiles)
        {
            DialogResult Result = MessageBox.Show(MessageFactory.GetString("Side_Delete_Confirm"), MessageFactory.GetString("Delete_Side"), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
            if (Result == DialogResult.Yes)
            {
                string pageName = (gridMain.ActiveRow.ListObject as DataRowView)["Name"].ToString();
                if (!string.IsNullOrEmpty(thumbnailName))
                {
                    pageName = thumbnailName;
                }
                // A name ending in "F" means the front is deleted: the back file moves into the
                // front slot and the back is cleared, so for "Page1F" the former back image
                // becomes the only side. Any other name clears just the back.
                if (pageName.EndsWith("F")) //front needs to be deleted
                {
                    page.ScanImage.FrontFileName = page.ScanImage.BackFileName;
                    page.ScanImage.BackFileName = String.Empty;
                }
                else
                {
                    page.ScanImage.BackFileName = String.Empty;
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Points a document at a new table, only when its batch profile's destination is
        /// Indeterminate; an empty newTable opens the table picker first.
        /// </summary>
        private void ChangeDocumentDestination(Document doc, string newTable, bool saveChanges)
        {
            if (doc == null) return;

            if (doc.ParentBatch.Profile.Destination != DestinationType.Indeterminate)
                return;

            frmSelectTable frm;
            if (string.IsNullOrEmpty(newTable))
            {
                frm = new frmSelectTable();
                if (frm.ShowDialog() != DialogResult.OK || string.IsNullOrEmpty(frm.tableName))
                    return;
                newTable = frm.tableName;
            }

            // Builds the new field list from the table's fields that are not hidden, carrying over
            // a default value from any existing field with the same FieldName; for example an old
            // "Amount" default of "0" is kept, and new fields start without one.
            List<DestinationField> destinationFields = new List<DestinationField>();
            DocumentType docType = DbScannerHelper.BuildDocumentTypeField(newTable);
            foreach (DBQuery.BusinessEntity.Field resultField in docType.Fields)
            {
                if (!resultField.IsHidden)
                {
                    var dField = new DestinationField();
                    dField.FieldName = resultField.FieldName;
                    dField.DisplayName = resultField.FieldDisplayName;

                    List<DestinationField> fl = doc.DestinationFields;
                    DestinationField df = fl.Find((item) => item.FieldName == resultField.FieldName);
                    if (df != null)
                        dField.DefaultValue = df.DefaultValue;

                    destinationFields.Add(dField);
                }
            }

            // Only with saveChanges set is the document changed and saved; the old fields, name
            // and type are saved first so they can be put back.
            if (saveChanges == true)
            {
                WaitCursorEnabled(true);
                string lockReason = MessageFactory.GetString("Change_Table", "Change Table");
                if (DbScannerHelper.SafeToEditBatch(doc.ParentBatch, lockReason))
                {
                    if (DbScannerHelper.LockBatch(doc.ParentBatch, lockReason))
                    {
                        DbScannerHelper.BatchRecordEditingEvent(doc.ParentBatch.Name, lockReason);

                        var oldFields = doc.DestinationFields;
                        string oldName = doc.DestinationName;
                        DestinationType oldType = doc.DestinationType;

                        doc.DestinationFields = destinationFields;
                        doc.DestinationType = DestinationType.DbArchive;
                        doc.DestinationName = docType.DocumentTypeName;

                        // If WriteBatch fails, the earlier destination values are restored; that
                        // failure, like failing to get the lock, ends with the Failed_Change_Table
                        // message.
                        if (DbScannerHelper.WriteBatch(doc.ParentBatch, true))
                        {
                            UpdateTreeViewLayoutDisplay();
                            WaitCursorEnabled(false);
                            return;
                        }
                        else
                        {
                            doc.DestinationFields = oldFields;
                            doc.DestinationType = oldType;
                            doc.DestinationName = oldName;
                        }
                    }
                }
                MessageBox.Show(MessageFactory.GetString("Failed_Change_Table"));
                WaitCursorEnabled(false);
            }
        }
        /// <summary>
        /// Changes the table for every selected item: a selected batch adds all its documents, and
        /// a selected document adds itself.
        /// </summary>
        private void ChangeDestination()
        {
            List<Document> docsToChange = new List<Document>();
            if (m_SelectedObjects == null || m_SelectedObjects.Count < 1)
            {
                // With no multi-selection, the single selection is wrapped into a new
                // m_SelectedObjects list, which stays assigned after this call.
                if (m_SelectedObject == null)
                {
                    return;
                }
                m_SelectedObjects = new List<object>();
                m_SelectedObjects.Add(m_SelectedObject);
            }
            foreach (var item in m_SelectedObjects)
            {
                Batch batch = item as Batch;
                Document document = item as Document;
                if (batch != null)
                {
                    docsToChange.AddRange(batch.Documents);
                }
                if (document != null)
                {
                    docsToChange.Add(document);
                }
            }
            if (docsToChange.Count < 1) return;

            // The table is asked for once, and that name is passed to each document with
            // saveChanges set, so each is locked and saved on its own.
            frmSelectTable frm = new frmSelectTable();
            if (frm.ShowDialog() != DialogResult.OK || string.IsNullOrEmpty(frm.tableName))
                return;

            foreach (var item in docsToChange)
            {
                ChangeDocumentDestination(item, frm.tableName, true);
            }
        }

        /// <summary>
        /// Deletes the selected page, turning into a document delete when it is the document's only
        /// page.
        /// </summary>
        private void DeletePageGetLock()
        {
            Page selectedPage = m_SelectedObject as Page;
            if (bAutoValidateInProgress || selectedPage == null)
            {
                return;
            }
            // Thumbnails are cleared up front; they are refilled at the end only if the helper's
            // page deletion fails.
            ClearThumbnailImagesData();
            Document selectedDocument = selectedPage.ParentDocument;
            // For the last page, the document becomes the selection and the parameterless
            // DeleteDocumentGetLock takes over, including its confirmation and batch-level
            // handling.
            if (selectedDocument.Pages.Count == 1)
            {
                m_SelectedObject = selectedDocument;
                DeleteDocumentGetLock();
                return;
            }
            else if (DbScannerHelper.DeletePageGetLock(selectedPage))
            {
                DbScannerHelper.UpdateLogBatch(selectedDocument.ParentBatch.Name);
                m_SelectedObject = selectedDocument;
                UpdateTreeViewLayoutDisplay();
                return;
            }
            FillThumbnailImagesData(m_ViewMode);
        }

        /// <summary>
        /// Deletes the given page without reading the selection or changing any thumbnail,
        /// selection or tree display; the last page of a document leads to deleting the document
        /// through the overload that takes a Document.
        /// </summary>
        public void DeletePageGetLock(Page selectedPage)
        {
            if (bAutoValidateInProgress || selectedPage == null)
            {
                return;
            }
            Document selectedDocument = selectedPage.ParentDocument;
            if (selectedDocument.Pages.Count == 1)
            {
                this.DeleteDocumentGetLock(selectedDocument);
                return;
            }
            else if (DbScannerHelper.DeletePageGetLock(selectedPage))
            {
                DbScannerHelper.UpdateLogBatch(selectedDocument.ParentBatch.Name);
                return;
            }
        }

        /// <summary>
        /// Cuts the selected page under the batch lock and saves the batch without it; the page is
        /// kept in m_CutPage for a later paste.
        /// </summary>
        private void CutPageGetLock()
        {
            Page selectedPage = m_SelectedObject as Page;
            if (bAutoValidateInProgress || selectedPage == null)
            {
                return;
            }
            WaitCursorEnabled(true);
            string lockReason = MessageFactory.GetString("Cut_Operation");
            Batch selectedBatch = selectedPage.ParentDocument.ParentBatch;
            if (DbScannerHelper.SafeToEditBatch(selectedBatch, lockReason))
            {
                if (DbScannerHelper.LockBatch(selectedBatch, lockReason))
                {
                    DbScannerHelper.BatchRecordEditingEvent(selectedBatch.Name, lockReason);
                    // CutPage always changes the document, so WriteBatch is called straight after
                    // it with no success check.
                    this.CutPage(selectedPage);
                    if (DbScannerHelper.WriteBatch(selectedBatch, true))
                    {
                        UpdateTreeViewLayoutDisplay();
                    }
                }
            }
            WaitCursorEnabled(false);
        }

        /// <summary>
        /// Stores the page in m_CutPage before removing it from its document's page list, so it can
        /// still be reached after the removal.
        /// </summary>
        private void CutPage(Page page)
        {
            m_CutPage = page;
            page.ParentDocument.Pages.Remove(page);
        }

        /// <summary>
        /// Pastes the page held in m_CutPage into the selected document, or into the parent
        /// document when a page is selected; does nothing if nothing has been cut.
        /// </summary>
        private void PastePageGetLock()
        {
            Page selectedPage = m_SelectedObject as Page;
            Document selectedDocument = m_SelectedObject as Document;
            if (bAutoValidateInProgress || ((selectedPage == null) && (selectedDocument == null)) || m_CutPage == null)
            {
                return;
            }
            WaitCursorEnabled(true);
            string lockReason = MessageFactory.GetString("Paste_Operation");
            Document doc = selectedDocument;
            if (selectedPage != null)
            {
                doc = selectedPage.ParentDocument;
            }
            if (doc == null)
            {
                return;
            }
            if (DbScannerHelper.SafeToEditBatch(doc.ParentBatch, lockReason))
            {
                if (DbScannerHelper.LockBatch(doc.ParentBatch, lockReason))
                {
                    DbScannerHelper.BatchRecordEditingEvent(doc.ParentBatch.Name, lockReason);
                    // The batch is saved and the target document selected only when PastePage
                    // reports success.
                    if (this.PastePage(doc))
                    {
                        if (DbScannerHelper.WriteBatch(doc.ParentBatch, true))
                        {
                            m_SelectedObject = doc;
                            UpdateTreeViewLayoutDisplay();
                        }
                    }
                }
            }
            WaitCursorEnabled(false);
        }
    }
}

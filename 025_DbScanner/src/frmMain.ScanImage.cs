/*
 * This partial form code turns one scan run into batches, documents and pages on disk.
 * PopulateScanWizardToolbar sets which toolbar tools are shown and enabled for the active scan
 * profile. ScanImage picks a scan source and acquires sheets through DbScannerHelper.ScanImage. It
 * then walks each kept sheet, using barcodes, the profile and scanMode to decide when to open a
 * batch or document, and moves the images into the batch folder as Page objects. Touched batches
 * are collected by name, logged, written, added to DbScannerHelper.Batches and selected, and the
 * tree view is refreshed. CreateNewBatch, GetBatch, GetDocument and CreateNewDocument supply the
 * objects the loop fills, sharing form fields such as m_scanProfile, scanMode, m_SelectedObject,
 * actualBatch and docSetDetail.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;
using Infragistics.Win.UltraWinToolbars;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using ZALBEREN.Globalization;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;

namespace DbScanner
{
    /// <summary>
    /// Main screen of the application.
    /// </summary>
    public partial class frmMain : System.Windows.Forms.Form
    {
        /// <summary>
        /// Enables/Disables toolbars on the UltraToolbarsManager tbmMainToolbar.
        /// </summary>
        /// <param name="scanProfile">The current ScanProfile</param>
        protected void PopulateScanWizardToolbar(ScanProfile scanProfile)
        {

            // With a null profile nothing is touched, so every tool keeps whatever visibility and
            // enabled state it already had.
            if (scanProfile != null)
            {
                //Scan properties
                tbmMainToolbar.Tools["tbiScanProperties"].SharedProps.Visible = false;//by default instead of showing it, auto show it
                tbmMainToolbar.Tools["tbiScanProperties"].SharedProps.Enabled = true; //ensure that the user is able to open the properties at any time

                //tagging
                tbmMainToolbar.Tools["tbiDefaultTagSetting"].SharedProps.Visible = scanProfile.ReviewTagBeforeScan;
                tbmMainToolbar.Tools["tbiDefaultTagSetting"].SharedProps.Enabled = false; //the button is enabled only when the user selects a batch node

                tbmMainToolbar.Tools["tbiScanImage"].SharedProps.Visible = !DbScannerHelper.ValidationStation; //shouldn't be visible in validation station
                tbmMainToolbar.Tools["tbiScanImage"].SharedProps.Enabled = true;   //ensure that the user is able to start scanning at any time unless the user selects a batch node, then the button will be disabled (because we don't want to let the user modify an existing batch)
                #region Batch Actions
                //image review
                tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiImageReview"].SharedProps.Visible = scanProfile.ImageReviewRequired;
                tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiImageReview"].SharedProps.Enabled = false; //disabled by default

                //page count
                tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiAdjustDocumentPageCount"].SharedProps.Visible = scanProfile.PageCountChecking;
                tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiAdjustDocumentPageCount"].SharedProps.Enabled = false; //disabled by default

                //tag validation
                tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiTagValidation"].SharedProps.Visible = true; //always visible
                // Unlike the other batch actions, which start disabled, this tool's enabled state
                // comes straight from AllowTagValidation when the toolbar is populated.
                tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiTagValidation"].SharedProps.Enabled = AllowTagValidation();

                //export
                tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiExport"].SharedProps.Visible = true;
                tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiExport"].SharedProps.Enabled = true; // ensure that the user is able to export a batch(s) any time

                tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiUndo"].SharedProps.Visible = true;
                tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiUndo"].SharedProps.Enabled = false; //initially, can't undo anything
                #endregion
            }
        }
        /// <summary>
        /// Sets DisplayName to null on every destination field of each document whose
        /// DestinationType is Indeterminate; documents of any other type are left alone, and a null
        /// batch is ignored. ScanImage calls this on the batch it selects after writing.
        /// </summary>
        private void ClearFieldDisplayNames(Batch b)
        {
            if (b == null)
                return;

            foreach (Document d in b.Documents)
            {
                if (d.DestinationType == DestinationType.Indeterminate)
                {
                    foreach (DestinationField item in d.DestinationFields)
                    {
                        item.DisplayName = null;
                    }
                }
            }
        }
        #region Scan
        /// <summary>
        /// Returns false when no scan source is chosen, no profile is loaded, no sheets come back
        /// or an exception is thrown during processing. Otherwise it returns true, even if some
        /// batch writes failed, because those failures are only reported in a message box.
        /// </summary>
        protected bool ScanImage()
        {
            StateButtonTool activeScanSource1 = tbmMainToolbar.Tools["tbiActiveScanSource1"] as StateButtonTool;
            StateButtonTool activeScanSource2 = tbmMainToolbar.Tools["tbiActiveScanSource2"] as StateButtonTool;
            string scanSource = "";
            
            // A scan source already set in DbScannerHelper.ActiveScanSource takes precedence over
            // the toolbar. Otherwise the first checked state button decides, so source 1 wins when
            // both are checked.
            if (String.IsNullOrEmpty(DbScannerHelper.ActiveScanSource))
            {
                if(activeScanSource1.Checked)
                    scanSource =  m_activeScanSource1;
                else if (activeScanSource2.Checked)
                    scanSource = m_activeScanSource2;

                // Reached when neither toolbar button is checked, or the chosen field is empty;
                // the user is told to pick a source and nothing is scanned.
                if (scanSource == "")
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("SelectScanSource"), Application.ProductName);
                    return false;
                }
            }
            else
            {
                scanSource = DbScannerHelper.ActiveScanSource;
            }

            // The profile is checked only after the source, so a missing source is the error
            // reported when both are missing.
            if (m_scanProfile == null)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("SelectScanProfile"), Application.ProductName);
                return false;
            }


            string sourceFolder = DbScannerHelper.SourceFolder;
            string sourceTarget = DbScannerHelper.SourceTarget;
            bool bAppend = false;
            // bLookForBarcode starts from the profile and is switched off in AppendToPage mode;
            // the loop uses it when deciding whether batch or document header sheets are
            // discarded.
            bool bLookForBarcode = m_scanProfile.LookForBarcode;
            //cannot be set to 'Discard Batch Header' if appending
            if (scanMode == ScanMode.AppendToPage)
            {
                bAppend = true; //append objects that can hold more than one page
                bLookForBarcode = false; //cannot catch barcodes when appended to a page
            }
            bool bMix = false;


            // Acquisition runs before the wait cursor is set. Each returned page carries front and
            // back file names, barcode lists and discard flags that drive the loop below.
            List<DbAcquire.Page> acquiredPages = DbScannerHelper.ScanImage(dbImageAcquire1, sourceFolder, scanSource, 
                m_scanProfile.DuplexByDefault, m_scanProfile.LookForBarcode, 
                bAppend, sourceTarget, true, bMix );

            // Every return path after this point turns the wait cursor off again.
            WaitCursorEnabled(true);

            string BatchDir = "";
            if (!DbScannerHelper.GetBatchDir(ref BatchDir))
                BatchDir = Application.StartupPath;
            string BatchPrefix = DbScannerHelper.BatchPrefix;
            if (BatchPrefix == "")
                BatchPrefix = "ODC";

            int BatchNumber = DbScannerHelper.NextBatchNumber;
            int iPage = 1;
            string pageName = "pg";
            string frontFileName = "";
            string backFileName = "";
            int DocIndex = 1;
            string defaultDocName = "Doc";
            string front = "F";
            string back = "B";
            int currentSet = 0;
            string prevSeparationBarcode = "";
            int i = 0;
            int j = 0;
            int setCount = 0;
            string message = "";
            int nPagesScanned = 0;
            int nSheetDiscarded = 0;
            // htBatch maps batch name to the latest Batch instance so each touched batch is logged
            // and written once. htDocumentName holds batch name concatenated with document name to
            // detect documents already placed. htSeparationType records which document set names
            // already have a document in the current batch.
            Hashtable htBatch = new Hashtable();
            Hashtable htDocumentName = new Hashtable();
            Hashtable htSeparationType = new Hashtable();
            // These selection lists are replaced before the page count is checked, so the previous
            // selection is cleared even when the scan returns no pages.
            lstSelectedBatch = new List<Batch>();
            m_SelectedObjects = new List<object>();
            // Snapshot of the first table's field defaults, taken before any sheet is processed.
            // Example: a field with default "A" and DataPropagation false that is changed while
            // handling sheet 1 gets "A" back at the start of sheet 2, while a propagating field
            // keeps its changed value.
            List<string> defaultValues = new List<string>(m_scanProfile.Tables[0].Fields.Count);
            StateButtonTool thumbnailActive = tbmMainToolbar.Tools["tbiThumbnailImages"] as StateButtonTool;
            bool bCreateThumbnail = thumbnailActive.Checked;

            for (i = 0; i < m_scanProfile.Tables[0].Fields.Count; i++)
            {
                defaultValues.Add(m_scanProfile.Tables[0].Fields[i].DefaultValue);
            }

            // The progress form exists on every path but is shown only when pages were acquired.
            frmProgress progress = new frmProgress();
            if (acquiredPages.Count > 0)
            {
                try
                {
                    lstBatch = new List<string>();
                    // Placeholder batch and document; the first kept sheet always has j == 0, so
                    // the batch branch replaces them before any page is added.
                    Batch batch = new Batch();
                    Document doc = new Document(batch);
                    // Starts at the startup folder and is replaced on the first kept sheet, either
                    // by CreateNewBatch or from the selected batch's Path.
                    System.IO.DirectoryInfo batchDir = new System.IO.DirectoryInfo(System.Windows.Forms.Application.StartupPath);
                    progress.max = acquiredPages.Count;
                    progress.value = 0;
                    progress.Text = MessageFactory.GetString("Processing_Images", "Processing Images"); 
                    progress.Show(this); 
                    // j counts kept sheets only, so j == 0 marks the first sheet that survives the
                    // discard test rather than the first acquired page.
                    foreach (DbAcquire.Page ap in acquiredPages)
                    { 
                        // The progress bar advances for every acquired page, including sheets
                        // skipped as fully discarded.
                        progress.value = progress.value + 1; 
                        progress.Refresh(); 
                        // skip pages that are discarded
                        if (ap.FrontDiscarded == false || (ap.BackDiscarded == false && String.IsNullOrEmpty(ap.BackFileName) == false))
                        {
                            //exchange front and back page if front page is discarded and yet back page is not discarded
                            if (ap.FrontDiscarded == true && ap.BackDiscarded == false)
                            {
                                // After the swap the sheet is handled as front-only: the kept
                                // image gets an F file name and its barcodes are read as front
                                // barcodes, while the emptied back list adds nothing.
                                ap.FrontFileName = ap.BackFileName;
                                ap.FrontBarcodes = ap.BackBarcodes;

                                ap.FrontDiscarded = false;
                                ap.BackDiscarded = true;
                                ap.BackBarcodes = new List<DbAcquire.Barcode>();
                                ap.BackFileName = "";
                            }

                            // Per-sheet results of barcode processing. A non-empty
                            // separationBarcode opens a new batch, a non-empty batchBarcodeString
                            // becomes the new document's name, a non-empty docBarcodeString can
                            // open a new document, and nDocStatus stays -1 unless processing
                            // changes it.
                            string barcodeInfo = "";
                            string batchBarcodeString = "";
                            string docBarcodeString = "";
                            string separationBarcode = "";
                            string[] separationBarcodeData = null;
                            int nDocStatus = -1;
                            // These two flags mark a header sheet; when either is set no Page is
                            // created for the sheet and the batch or document image is marked as
                            // discarded.
                            bool discardBatchHeader = false;
                            bool NoDocumentLevelBarcode = false;
                            // Front and back barcodes feed the same ref variables in that order,
                            // so values read from the back can add to or replace those read from
                            // the front.
                            DbScannerHelper.ProcessBarcode(ap.FrontBarcodes, ref separationBarcode, ref barcodeInfo, ref batchBarcodeString, ref docBarcodeString, ref separationBarcodeData, ref nDocStatus, m_scanProfile.DetectUnknowBarcode);
                            DbScannerHelper.ProcessBarcode(ap.BackBarcodes, ref separationBarcode, ref barcodeInfo, ref batchBarcodeString, ref docBarcodeString, ref separationBarcodeData, ref nDocStatus, m_scanProfile.DetectUnknowBarcode);
                            // Restores non-propagating defaults from the snapshot before this
                            // sheet's barcodes are applied, so one sheet's barcode values do not
                            // leak into the next.
                            for (i = 0; i < defaultValues.Count; i++)
                            {
                                if (m_scanProfile.Tables[0].Fields[i].DataPropagation == false)
                                    m_scanProfile.Tables[0].Fields[i].DefaultValue = defaultValues[i];
                            }
                            //Get new default value from barcodes
                            PopulateFieldsFromBarcodes(ap.FrontBarcodes);
                            // Runs after the restore, so values taken from this sheet's barcodes
                            // override the defaults for this sheet.
                            PopulateFieldsFromBarcodes(ap.BackBarcodes);
                            //Create new batch
                            if (j == 0 || (j != 0 && separationBarcode != ""))
                            {
                                // A batch boundary comes on the first kept sheet and on any later
                                // sheet with a separation barcode. CreateNewBatch and OneClick
                                // make a fresh batch folder named from barcodeInfo; other modes
                                // reuse the selected batch and continue its page numbering from
                                // GetNextPageName.
                                if (scanMode == ScanMode.CreateNewBatch || scanMode == ScanMode.OneClick)
                                {
                                    CreateNewBatch(ref batch, ref batchDir, barcodeInfo);
                                    iPage = 1;
                                }
                                else
                                {
                                    GetBatch(ref batch);
                                    batchDir = new System.IO.DirectoryInfo(batch.Path);
                                    iPage = DbScannerHelper.GetNextPageName(batch);
                                    // Clearing the separation barcode in append modes means it
                                    // neither triggers the batch header discard nor sets the batch
                                    // image below.
                                    separationBarcode = "";
                                }
                                // Document numbering, the document set position and the recorded
                                // set names start over for every batch boundary.
                                DocIndex = 1;
                                currentSet = 0;
                                htSeparationType = new Hashtable();
                                doc = new Document(batch);
                                // The separation sheet is dropped only when barcode lookup is
                                // active and the profile asks to discard the batch header; it is
                                // then counted in nSheetDiscarded.
                                if (separationBarcode != "")
                                {
                                    //batch level barcode, excluding from the document
                                    if (bLookForBarcode && m_scanProfile.DiscardBatchHeader)
                                    {
                                        nSheetDiscarded++;
                                        discardBatchHeader = true;
                                    }
                                }

                            }
                            //Create new document
                            if (m_scanProfile.Destination != DestinationType.DocumentSet)
                            {
                                // Append modes put the sheet into the selected document, and
                                // clearing docBarcodeString stops both a new document and the
                                // document header discard for this sheet.
                                if (scanMode == ScanMode.AppendToDocument || scanMode == ScanMode.AppendToPage)
                                {
                                    GetDocument(ref doc);
                                    docBarcodeString = "";
                                }
                                else if (j == 0 || (m_scanProfile.OnePagePerDocument == true) || (j != 0 && docBarcodeString != "" || j != 0 && docBarcodeString == "" && separationBarcode != ""))
                                {
                                    // Without a barcode-supplied name, documents are named "Doc"
                                    // plus DocIndex, for example Doc1 then Doc2; DocIndex resets
                                    // to 1 for each new batch and GetUniqueDocumentName may still
                                    // change the final name.
                                    if (batchBarcodeString == "")
                                    {
                                        batchBarcodeString = defaultDocName + DocIndex;
                                        DocIndex++;
                                    }
                                    // prevSeparationBarcode holds the name of the last document
                                    // created while page verification tracking is on, so a sheet
                                    // whose document barcode yields that same name stays in the
                                    // current document. OnePagePerDocument and the listed literal
                                    // barcode values always force a new document.
                                    if (j == 0 || (j != 0 && docBarcodeString != "" && prevSeparationBarcode != batchBarcodeString || (j != 0 && docBarcodeString == "" && separationBarcode != "") || docBarcodeString == "XX" || docBarcodeString == "YY" || (docBarcodeString != "" && prevSeparationBarcode != batchBarcodeString) || (separationBarcode == "ZZ" || m_scanProfile.OnePagePerDocument == true)))
                                    {
                                        doc = new Document(batch);
                                        doc.Name = DbScannerHelper.GetUniqueDocumentName(batch, batchBarcodeString, defaultDocName, scanMode);
                                        CreateNewDocument(ref batch, ref doc);
                                        // actualBatch counters accumulate over every batch in this
                                        // scan and are handed to WriteLogBatch once the loop ends.
                                        actualBatch.NumOfDocument++;
                                        //turn on page verification if page bar code level = ZZ
                                        if (bLookForBarcode && m_scanProfile.DetectUnknowBarcode && m_scanProfile.SeparationBarcodeChange)
                                            prevSeparationBarcode = batchBarcodeString;
                                    }


                                }
                                // A document header sheet is dropped when nDocStatus is 1, or when
                                // it is -1 with barcode lookup active and DiscardDocumentHeader
                                // set; it still starts the document above but gets no Page.
                                if (docBarcodeString != "" && (nDocStatus == 1 || (nDocStatus == -1 && bLookForBarcode != false && m_scanProfile.DiscardDocumentHeader == true)))
                                {
                                    //document level barcode
                                    nSheetDiscarded++;
                                    NoDocumentLevelBarcode = true;
                                }

                            }//DocumentSet
                            else
                            {
                                if (scanMode == ScanMode.AppendToDocument || scanMode == ScanMode.AppendToPage)
                                {
                                    GetDocument(ref doc);
                                    docBarcodeString = "";
                                }
                                else
                                {
                                    // currentSet indexes m_scanProfile.Tables; the detail is
                                    // reloaded only while that index is in range, otherwise the
                                    // previous docSetDetail is reused.
                                    if (currentSet < m_scanProfile.Tables.Count)
                                    {
                                        docSetDetail = new DocumentSetDetail();
                                        DbScannerHelper.GetDocumentSetDetail(m_scanProfile, m_scanProfile.Tables[currentSet].TableName, ref docSetDetail);
                                    }

                                    if (docSetDetail.Separation == SeparationType.PageNum)
                                    {
                                        // Page-count separation opens a document when the set has
                                        // none yet, its document is empty, or it already holds
                                        // NumOfPage pages. Example with NumOfPage 2: sheets 1 and
                                        // 2 fill set 0, the check near the loop end advances
                                        // currentSet, and sheet 3 opens set 1.
                                        if (batch.Documents.Count <= currentSet || batch.Documents[currentSet].Pages.Count == 0 || (batch.Documents[currentSet].Pages.Count == docSetDetail.NumOfPage))
                                        {
                                            doc = new Document(batch);
                                            // CreateNewDocument does not overwrite DestinationName
                                            // for DocumentSet profiles, so this value, set only
                                            // when the set has a name, is the one kept.
                                            if (docSetDetail.Name != "")
                                                doc.DestinationName = docSetDetail.Destination;
                                            batchBarcodeString = defaultDocName + DocIndex;
                                            doc.Name = DbScannerHelper.GetUniqueDocumentName(batch, batchBarcodeString, defaultDocName, scanMode);
                                            CreateNewDocument(ref batch, ref doc, docSetDetail.Id);
                                            actualBatch.NumOfDocument++;
                                            DocIndex++;
                                        }
                                    }
                                    else if (docSetDetail.Separation == SeparationType.Barcode)
                                    {
                                        // setCount is incremented for each sheet handled under
                                        // barcode separation and is not reset at batch boundaries.
                                        setCount++;
                                        if (j == 0 || (j != 0 && docBarcodeString != "" && prevSeparationBarcode != batchBarcodeString || (j != 0 && docBarcodeString == "" && separationBarcode != "") || htSeparationType.Contains(docSetDetail.Name) == false))
                                        {

                                            if (batchBarcodeString == "")
                                            {
                                                batchBarcodeString = defaultDocName + DocIndex;
                                                DocIndex++;
                                            }
                                            // setCount == 1 lets the first barcode-separated sheet
                                            // open a document even without a document barcode;
                                            // currentSet is advanced only from the second such
                                            // sheet on, so the first document belongs to set 0.
                                            if (docBarcodeString == "XX" || docBarcodeString == "YY" || (docBarcodeString != "" && prevSeparationBarcode != batchBarcodeString) || (separationBarcode == "ZZ" || (docBarcodeString == "" && setCount == 1)))
                                            {
                                                if (setCount > 1)
                                                    currentSet++;
                                                if (currentSet < m_scanProfile.Tables.Count)
                                                {
                                                    docSetDetail = new DocumentSetDetail();
                                                    DbScannerHelper.GetDocumentSetDetail(m_scanProfile, m_scanProfile.Tables[currentSet].TableName, ref docSetDetail);
                                                }
                                                doc = new Document(batch);
                                                doc.DestinationName = docSetDetail.Destination;
                                                doc.Name = DbScannerHelper.GetUniqueDocumentName(batch, batchBarcodeString, defaultDocName, scanMode);
                                                CreateNewDocument(ref batch, ref doc, docSetDetail.Id);
                                                actualBatch.NumOfDocument++;
                                                //turn on page verification if page bar code level = ZZ
                                                if (bLookForBarcode && m_scanProfile.DetectUnknowBarcode && m_scanProfile.SeparationBarcodeChange)
                                                    prevSeparationBarcode = batchBarcodeString;
                                            }

                                            if (docBarcodeString != "")
                                            {
                                                if (nDocStatus == 1 || (nDocStatus == -1 && bLookForBarcode != false && m_scanProfile.DiscardDocumentHeader == true))
                                                {
                                                    //document level barcode
                                                    nSheetDiscarded++;
                                                    // Recording the set name here means the not-yet-seen
                                                    // test above no longer fires for later sheets of the
                                                    // same set.
                                                    if (htSeparationType.Contains(docSetDetail.Name) == false)
                                                        htSeparationType.Add(docSetDetail.Name, "");
                                                    NoDocumentLevelBarcode = true;
                                                }
                                            }
                                        }

                                    }
                                    // Every sheet records its set name, so once a set has a
                                    // document, further sheets join it unless a barcode rule opens
                                    // a new one.
                                    if (htSeparationType.Contains(docSetDetail.Name) == false)
                                        htSeparationType.Add(docSetDetail.Name, "");

                                }

                            }//else (DocumentSet)



                            // Images are copied into the batch folder as pg plus iPage plus F or B
                            // plus the source extension, overwriting any file of that name; for
                            // example iPage 3 with a .tif front becomes pg3F.tif. The source file
                            // is deleted after copying.
                            if (ap.FrontDiscarded == false && ap.FrontFileName != null && ap.FrontFileName != "")
                            {
                                FileInfo fi = new FileInfo(ap.FrontFileName);
                                frontFileName = pageName + iPage + front + fi.Extension;
                                fi.CopyTo(batchDir.FullName + "\\" + frontFileName, true);
                                fi.Delete(); //delete from source directory so that it's not picked up again later
                                if (bCreateThumbnail == true)
                                    GetThumbnail(batchDir.FullName + "\\" + frontFileName);
                                nPagesScanned++;
                            }
                            else
                                frontFileName = "";
                            if (ap.BackDiscarded == false && ap.BackFileName != null && ap.BackFileName != "")
                            {
                                FileInfo fi = new FileInfo(ap.BackFileName);
                                backFileName = pageName + iPage + back + fi.Extension;
                                fi.CopyTo(batchDir.FullName + "\\" + backFileName, true);
                                fi.Delete(); //delete from source directory so that it's not picked up again later
                                if (bCreateThumbnail == true)
                                    GetThumbnail(batchDir.FullName + "\\" + backFileName);
                                nPagesScanned++;
                            }
                            else
                                backFileName = "";
                            // Discard is overwritten on every sheet, so the batch ends up holding
                            // the value from the last sheet processed into it, while its front
                            // image name changes only on separation sheets.
                            batch.ScanImage.Discard = discardBatchHeader;
                            if (separationBarcode != "")
                            {
                                if (discardBatchHeader == false)
                                    batch.ScanImage.FrontFileName = frontFileName;
                                else
                                    batch.ScanImage.FrontFileName = "";
                            }
                                

                            // As with the batch, the document's Discard and DiscardFrontPage
                            // reflect the last sheet added to it; the image name is set only when
                            // a document barcode was read.
                            doc.ScanImage.Discard = NoDocumentLevelBarcode;
                            doc.DiscardFrontPage = NoDocumentLevelBarcode;
                            if (docBarcodeString != "")
                            {
                                if (NoDocumentLevelBarcode == false)
                                    doc.ScanImage.FrontFileName = frontFileName;
                                else
                                    doc.ScanImage.FrontFileName = "";
                            }

                            // Header sheets still have their images copied and still advance
                            // iPage, so page names can skip numbers; a discarded batch header on
                            // iPage 1 makes the first real Page "2".
                            if (discardBatchHeader == false && NoDocumentLevelBarcode == false)
                            {
                                Page page = new Page(doc);
                                page.Name = iPage.ToString();
                                page.Expanded = false;
                                page.ScanImage.FrontFileName = frontFileName;
                                page.ScanImage.BackFileName = backFileName;
                                page.ScanImage.FrontRotation = (int)(m_scanProfile.Rotation);
                                page.ScanImage.BackRotation = (int)(m_scanProfile.Rotation);
                                page.ScanImage.FrontImageOk = false;	// these flag are used to tell whether this
                                page.ScanImage.BackImageOk = false;		// page need to be double checked or not
                                doc.Pages.Add(page);

                                actualBatch.NumOfPage++;
                            }
                            // Documents are added or replaced by name. The key is a plain
                            // concatenation of batch and document names, and the same document
                            // object may be stored again on every sheet.
                            if (batch.Documents.Count == 0)
                            {
                                batch.Documents.Add(doc);
                                htDocumentName.Add(batch.Name + doc.Name, "1");
                            }
                            else if (htDocumentName.Contains(batch.Name + doc.Name) == false)
                            {
                                htDocumentName.Add(batch.Name + doc.Name, "1");
                                int index = batch.Documents.FindIndex(item => item.Name == doc.Name);
                                if (index >= 0)
                                    batch.Documents[index] = doc;
                                else
                                    batch.Documents.Add(doc);
                            }
                            else
                            {
                                //if document is reempacted
                                int index = batch.Documents.FindIndex(item => item.Name == doc.Name);
                                // A name already seen for which no document matches replaces the
                                // last document in the batch instead of adding a new one.
                                if (index >= 0)
                                    batch.Documents[index] = doc;
                                else
                                    batch.Documents[batch.Documents.Count - 1] = doc;
                            }

                            //keep track of path and batch for writing to disk later
                            string batchPath = batch.Name;
                            // Storing the current instance each time keeps the hashtable pointing
                            // at the latest object for that batch name.
                            if (htBatch.Contains(batchPath) == false)
                                htBatch.Add(batchPath, batch);
                            else
                                htBatch[batchPath] = batch;
                            // Page-count sets move on once the set's document reaches NumOfPage
                            // pages; currentSet is used directly as the index into
                            // batch.Documents.
                            if ((m_scanProfile.Destination == DestinationType.DocumentSet && docSetDetail.Separation == SeparationType.PageNum) && (batch.Documents[currentSet].Pages.Count == docSetDetail.NumOfPage))
                                currentSet++;

                            // Both counters move only for kept sheets, giving every kept sheet a
                            // distinct file name within the batch.
                            iPage++;
                            j++;
                        }
                    }//foreach

                    // nPagesScanned counts image files copied, front and back separately, and
                    // nSheetDiscarded counts dropped header sheets.
                    progress.Hide();
                    DbScannerHelper.WriteLogBatch(htBatch, actualBatch, expectedBatch, nPagesScanned, nSheetDiscarded);
                    //write to sql temp files
                    foreach (string path in htBatch.Keys)
                    {
                        // Each batch's Profile is looked up again by ProfileName before writing,
                        // so the validation check below uses that stored profile rather than
                        // m_scanProfile.
                        Batch b = htBatch[path] as Batch;
                        string batchFullPath = b.Path + "\\" + b.Name;
                        b.Profile = DbScannerHelper.FindProfile(b.ProfileName);

                        // New batches skip straight to Validated when their profile has a known
                        // destination and needs no image review, page count check or tag
                        // validation; others keep their current state.
                        if ((scanMode == ScanMode.OneClick || scanMode == ScanMode.CreateNewBatch) && (b.Profile.Destination != DestinationType.Indeterminate && b.Profile.ImageReviewRequired == false && b.Profile.PageCountChecking == false && b.Profile.TagValidation == TagValidationType.None))
                            b.State = BatchState.Validated;
                        // A failed write only shows the returned message; that batch is left out
                        // of the selection lists and the remaining batches are still written.
                        bool bWriteOk = b.Write(batchFullPath, ref message);
                        if (bWriteOk)
                        {
                            lstBatch.Add(b.Name);
                            lstSelectedBatch.Add(b);
                            m_SelectedObjects.Add(b);
                        }
                        else
                        {
                            MessageBox.Show(message);
                        }
                    }
                    // The written batches are appended to the shared list as a group only when the
                    // first one's name is not listed yet.
                    if (DbScannerHelper.Batches.FindIndex(item => item.Name == lstSelectedBatch[0].Name) < 0)
                        DbScannerHelper.Batches.AddRange(lstSelectedBatch);
                    // The selection points at the instance held in DbScannerHelper.Batches, which
                    // may differ from the object just written.
                    m_SelectedObject = DbScannerHelper.Batches.Find(item => item.Name == lstSelectedBatch[0].Name);

                    if (scanMode == ScanMode.OneClick || scanMode == ScanMode.CreateNewBatch)
                    {
                        WaitCursorEnabled(false);
                        // The batch report opens only for new-batch modes with page count
                        // checking, and it is modal, so the tree view updates after it closes.
                        if (m_scanProfile.PageCountChecking)
                        {
                            frmViewBatchReport frm = new frmViewBatchReport(lstBatch);
                            frm.ShowDialog();
                        }
                    }
                    ClearFieldDisplayNames(m_SelectedObject as Batch);
                    UpdateTreeViewLayoutDisplay();
                }
                catch (Exception exp)
                {
                    // Any exception in the loop or while writing ends processing here; files
                    // already moved into batch folders stay there and the source copies are
                    // already gone.
                    progress.Hide();
                    MessageBox.Show(MessageFactory.GetString("CouldNotRW") + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace);
                    DbScannerHelper.AppendErrorText("ScanImage1(): " + exp.StackTrace);
                    WaitCursorEnabled(false);
                    
                    return false;
                }
            }
            else
            {
                // No pages acquired: returns false without any message.
                WaitCursorEnabled(false);
                return false;
            }
            WaitCursorEnabled(false);
            return true;
        }
        #endregion
        #region Ultiities
        /// <summary>
        /// Replaces the caller's batch and batchDir with a new batch in its own folder. With an
        /// empty batchName the name is the prefix, a space and NextBatchNumber, made unique, and
        /// the counter is advanced; for example prefix "" and number 7 give "ODC 7" and the next
        /// number becomes 8.
        /// </summary>
        public void CreateNewBatch(ref Batch batch, ref System.IO.DirectoryInfo batchDir, string batchName)
        {
            batch = new Batch();
            string BatchDir = "";
            if (!DbScannerHelper.GetBatchDir(ref BatchDir))
            {
                // When no batch folder is configured the startup folder is used and stored as
                // BatchScanningFolder, so later calls use the same place.
                BatchDir = Application.StartupPath;
                DbScannerHelper.BatchScanningFolder = BatchDir;
            }
            string BatchPrefix = DbScannerHelper.BatchPrefix;
            if (BatchPrefix == "")
                BatchPrefix = "ODC";

            int BatchNumber = DbScannerHelper.NextBatchNumber;
            // ExpectedBatchNumber is always 1, while ExpectedDocNumbers comes from the form's
            // expectedBatch.
            int batch_number = 1;

            
            // Only DbCapture profiles use the capture server and port; every other destination
            // gets the archive server and port.
            if (m_scanProfile.Destination == DestinationType.DbCapture)
            {
                batch.ServerName = DbScannerHelper.DbCaptureServer;
                batch.ServerPort = DbScannerHelper.DbCapturePort;
            }
            else
            {
                batch.ServerName = DbScannerHelper.DbArchiveServer;
                batch.ServerPort = DbScannerHelper.DbArchivePort;
            }
            batch.ScanUser = DbScannerHelper.m_dblilogon.GetUserName();
            batch.ScanDate = Ultils.ConvertToUKDateString(DateTime.Now);
            // The scan time uses a 24-hour clock, for example 14:05:09.
            batch.ScanTime = DateTime.Now.ToString("HH:mm:ss");

            batch.ProfileName = m_scanProfile.ProfileName;
            batch.State = BatchState.Unchecked;
            batch.Expanded = true;
            batch.ExpectedBatchNumber = batch_number;
            batch.ExpectedDocNumbers = expectedBatch.NumOfDocument;
            if (batchName == "")
            {
                batch.Name = BatchPrefix + " " + BatchNumber;
                batch.Name = DbScannerHelper.GetUniqueBatchName(batch.Name);
                BatchNumber++;
                DbScannerHelper.NextBatchNumber = BatchNumber;
            }
            else
            {
                batch.Name = DbScannerHelper.GetUniqueBatchName(batchName);
            }
            batch.ScanImage.FrontFileName = "";
            batch.ScanImage.BackFileName = "";
            batch.ScanImage.FrontRotation = (int)(m_scanProfile.Rotation);
            batch.ScanImage.BackRotation = (int)(m_scanProfile.Rotation);
            batch.ScanImage.FrontImageOk = false;	// these flag are used to tell whether this
            batch.ScanImage.BackImageOk = false;		// page need to be double checked or not
            batchDir = new System.IO.DirectoryInfo(BatchDir + "\\" + batch.Name);
            // An existing folder at the batch path is deleted with all its contents before being
            // recreated empty.
            if (System.IO.Directory.Exists(batchDir.FullName))
                System.IO.Directory.Delete(batchDir.FullName, true);
            batchDir.Create();
            batch.FolderName = batchDir.FullName;
            batch.Path = batchDir.FullName;
            batch.Id = batch.Name; //this happens to be unique, so might as well assign the unique id here!
        }
        /// <summary>
        /// Takes the batch from the selected batch, or the parent of a selected document or page;
        /// with nothing suitable selected the caller's batch stays as it was.
        /// </summary>
        public void GetBatch(ref Batch batch)
        {
            Batch b = m_SelectedObject as Batch;
            if (b != null)
                batch = b;
            Document d = m_SelectedObject as Document;
            if (d != null)
                batch = d.ParentBatch;
            Page p = m_SelectedObject as Page;
            if (p != null)
            {
                batch = p.ParentDocument.ParentBatch;
            }

        }
        /// <summary>
        /// Takes the selected document, or the parent document of a selected page; with a batch or
        /// nothing selected the caller's document is unchanged, so sheets go into whichever
        /// document was current.
        /// </summary>
        public void GetDocument(ref Document document)
        {
            Document d = m_SelectedObject as Document;
            if (d != null)
                document = d;
            Page p = m_SelectedObject as Page;
            if (p != null)
            {
                document = p.ParentDocument;
            }
        }
        /// <summary>
        /// Resets a document's state, rotation and image flags and builds its destination fields.
        /// tableID matters only for DocumentSet profiles, where it chooses the table.
        /// </summary>
        public void CreateNewDocument(ref Batch batch, ref Document doc, string tableID)
        {
            doc.DestinationType = m_scanProfile.Destination;
            // DestinationName comes from the first table: its TableName for Indeterminate and
            // DbArchive, its DisplayName for DbCapture, and it is left untouched for DocumentSet.
            if (m_scanProfile.Destination == DestinationType.Indeterminate || m_scanProfile.Destination == DestinationType.DbArchive)
            {
                doc.DestinationName = m_scanProfile.Tables[0].TableName;
            }
            else if (m_scanProfile.Destination == DestinationType.DbCapture)
            {
                doc.DestinationName = m_scanProfile.Tables[0].DisplayName;
            }

            // An empty tableID falls back to DestinationName.
            if (tableID == "")
                tableID = doc.DestinationName;
            
            
            doc.Expanded = false;
            doc.lDocVerified = 0;
            doc.DocVerifiedMsg = "";
            doc.NumPages = 0;
            doc.OCRFrontEnabled = false;
            doc.OCRBackEnabled = false;
            doc.OCRFrontProcessed = false;
            doc.OCRBackProcessed = false;
            doc.DiscardFrontPage = false; //when number of pages is checked, this is to indicate that the document should be discarded
            
            doc.AdjustNumOfPage = 0; //when number of pages is checked, and the page needs to be deleted, we discard the page instead as setting the number of page to 0 will cause other troubles
            
            doc.ScanImage.FrontFileName = "";
            doc.ScanImage.BackFileName = "";
            doc.ScanImage.FrontRotation = (int)(m_scanProfile.Rotation);
            doc.ScanImage.BackRotation = (int)(m_scanProfile.Rotation);
            doc.ScanImage.FrontImageOk = false;	// these flag are used to tell whether this
            doc.ScanImage.BackImageOk = false;		// page need to be double checked or not

            // Non-set profiles always use the first table's fields, and the defaults are built
            // from batch and document names, so doc.Name must be set before this call, as
            // ScanImage does.
            if (m_scanProfile.Destination != DestinationType.DocumentSet)
            {
                doc.DestinationFields = DbScannerHelper.BuildDefaultValue(m_scanProfile.Tables[0].Fields, batch.Name, doc.Name);

                return;
            }
            // Document sets look up the table whose TableName equals tableID; when none matches,
            // DestinationFields is left as it was.
            DestinationTable table = m_scanProfile.Tables.Find(item => item.TableName == tableID);
            if (table != null)
            {
                doc.DestinationFields = DbScannerHelper.BuildDefaultValue(table.Fields, batch.Name, doc.Name);
            }
        }
        #endregion
    }
}

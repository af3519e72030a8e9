/*
 * Builds the DataTable rows for a batch, document and page tree from the shared _batches list, and
 * moves documents and pages between batches together with their image files. Rows are grouped
 * either by batch/profile or by destination. Each batch's profile comes from FindProfile, and
 * destination ids come from GetDestinationId or GetDestinationsInBatch. The composed id strings
 * ("type:name", "batch:doc", "batch:doc:PgN") link child rows to their parent rows. The file also
 * checks field values through _TestFieldValidEx and localizes the resulting messages, and it
 * generates unique document and batch names. It keeps a profile log in an XML file that is read
 * into and written from the shared m_profilesLog, which GetAllProfilesLog reloads before the log
 * is looked up or saved.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Data;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;

using DbScanner.BusinessEntities;
using System.Windows.Forms;
using System.Resources;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using ZALBEREN.ProfileUtilities;
using DbAcquire;
using DBQuery.BusinessEntity;
using System.Xml;
using System.Xml.Linq;
using System.Xml.XPath;

namespace DbScanner.Helpers
{
    public static partial class DbScannerHelper
    {
        #region Public Methods (Shared)
        /////////////////////////////////////////////////////////
        //// Get data for Batch, Document, Page
        /////////////////////////////////////////////////////////
        public static bool GetBatchesData(bool displayFrontAndBackSide, GroupBy groupBy, ref DataTable batchTable, ref DataTable documentTable, ref DataTable pageTable, ref DataTable profileTable, ref DataTable destinationTable)
        {
            // profiles and destdetails are shared by all batches in the loop, so each profile and
            // each destination id gets exactly one row in profileTable and destinationTable.
            List<ScanProfile> profiles = new List<ScanProfile>();
            List<string> destdetails = new List<string>();
            ScanProfile profile = null;
            // batchno numbers the per-destination copies of one batch and is reset to 1 for every
            // batch, giving ids such as "Name(1)" and "Name(2)".
            int batchno = 0;

            // foreach batch
            foreach (Batch batch in _batches)
            {
                // The looked-up profile is stored on the batch itself. A batch with no profile, or
                // with a profile that has no tables, is skipped and adds no rows at all.
                batch.Profile = profile = FindProfile(batch.ProfileName);
                if (profile != null && profile.Tables.Count > 0)
                {
                    batchno = 1;
                    string destinationName = string.Empty;
                    string destinationId = string.Empty;
                    string batchId = string.Empty;
                    string documentId = string.Empty;
                    string pageId = string.Empty;
                    //// Group by Batch or Profile or Destination
                    if (groupBy == GroupBy.Batch || groupBy == GroupBy.Profile)
                    {
                        // add Profile
                        if (!profiles.Contains(batch.Profile))
                        {
                            profiles.Add(batch.Profile);
                            profileTable.Rows.Add(new Object[] { batch.Profile.ProfileName, batch.Profile.ProfileName, batch.Profile });
                        }

                        //// add first/default destination
                        
                        destinationId = GetDestinationId(batch.Profile, profile.Tables[0], ref destinationName);
                        // In this grouping only the profile's first table supplies the
                        // destination, so each batch row points to exactly one destination.
                        if (!destdetails.Contains(destinationId))
                        {
                            destdetails.Add(destinationId);
                            destinationTable.Rows.Add(new Object[] { destinationId, destinationName, destinationId });
                        }

                        // Batch row columns are: id, name, state as int, scan time, document
                        // count, total pages, the Batch object, profile name, destination id and
                        // destination names. Holding the Batch object lets a row lead back to the
                        // entity.
                        batchTable.Rows.Add(new Object[] { batch.Id, batch.Name, (int)batch.State, batch.ScanDateTime, batch.Documents.Count, batch.TotalPages, batch, batch.Profile.ProfileName, destinationId, batch.DestinationsName });

                        int nDocNumber = 0;
                        string strPageName = string.Empty;
                        foreach (Document doc in batch.Documents)
                        {
                            // documentId is also written as the parent key of every page row added
                            // for this document.
                            documentId = batch.Name + ":" + doc.Name;

                           
                            // A document with lDocVerified equal to 1 gets status 3 in the fourth
                            // column; any other value gets 0.
                            if (doc.lDocVerified == 1)
                            {
                                documentTable.Rows.Add(new Object[] { documentId, batch.Id, doc.DisplayName, 3, doc });
                            }
                            else
                            {
                                documentTable.Rows.Add(new Object[] { documentId, batch.Id, doc.DisplayName, 0, doc });
                            }
                            // nDocNumber counts pages within one document and restarts at 1 for
                            // each document, so the third page of a document is named "Pg3".
                            nDocNumber = 1;

                            foreach (Page page in doc.Pages)
                            {
                                // When sides are shown separately, a page with both files gives
                                // two rows, "PgNF" and "PgNB", that share the same Page object. A
                                // page with only a front file gives one "F" row. A page without a
                                // front file gives no row but still uses up a number.
                                if (displayFrontAndBackSide)
                                {
                                    if (!string.IsNullOrEmpty(page.ScanImage.FrontFileName) && !string.IsNullOrEmpty(page.ScanImage.BackFileName))
                                    {
                                        strPageName = "Pg" + nDocNumber + "F";
                                        pageId = batch.Id + ":" + doc.Name + ":" + strPageName;
                                        pageTable.Rows.Add(new Object[] { pageId, documentId, strPageName, page.Status, page });

                                        strPageName = "Pg" + nDocNumber + "B";
                                        pageId = batch.Id + ":" + doc.Name + ":" + strPageName;
                                        pageTable.Rows.Add(new Object[] { pageId, documentId, strPageName, page.Status, page });
                                    }
                                    else if (!string.IsNullOrEmpty(page.ScanImage.FrontFileName) && string.IsNullOrEmpty(page.ScanImage.BackFileName))
                                    {
                                        strPageName = "Pg" + nDocNumber + "F";
                                        pageId = batch.Id + ":" + doc.Name + ":" + strPageName;
                                        pageTable.Rows.Add(new Object[] { pageId, documentId, strPageName, page.Status, page });
                                    }
                                }
                                else
                                {
                                    // In combined mode each page gets one row. A page with Sides
                                    // equal to 2 takes the FRONT_AND_BACK_PAGE_TYPE suffix and any
                                    // other side count takes "F"; for example, a two-sided second
                                    // page is "Pg2" plus that suffix.
                                    if(page.Sides == 2)
                                        strPageName = "Pg" + nDocNumber + FRONT_AND_BACK_PAGE_TYPE;
                                    else
                                        strPageName = "Pg" + nDocNumber + "F";

                                    pageId = batch.Id + ":" + doc.Name + ":" + strPageName;
                                    pageTable.Rows.Add(new Object[] { pageId, documentId, strPageName, page.Status, page });
                                }
                                // page.Name is set to the number without a side suffix, so page
                                // names follow the current order each time the tables are rebuilt.
                                page.Name = "Pg" + nDocNumber;
                                nDocNumber++;
                            }
                        }
                    }
                    else if (groupBy == GroupBy.Destination)
                    {
                        //// add Profile
                        if (!profiles.Contains(batch.Profile))
                        {
                            profiles.Add(batch.Profile);
                            profileTable.Rows.Add(new Object[] { batch.Profile.ProfileName, batch.Profile.ProfileName, batch.Profile });
                        }

                        // When grouping by destination, a batch gets one batch row per distinct
                        // destination its documents use, and each row lists only the documents for
                        // that destination.
                        foreach (KeyValuePair<string, string> item in GetDestinationsInBatch(batch))
                        {
                            destinationId = item.Key;

                            //// add Destination/Document Set
                            if (!destdetails.Contains(destinationId))
                            {
                                destdetails.Add(destinationId);
                                // An empty destination name falls back to the id as the display
                                // text.
                                if (item.Value == "")
                                    destinationTable.Rows.Add(new Object[] { destinationId, destinationId, destinationId });
                                else
                                    destinationTable.Rows.Add(new Object[] { destinationId, item.Value, destinationId });
                            }


                            // Example: batch "B" whose documents use two destinations yields rows
                            // "B(1)" and "B(2)". The numbered id keeps the keys distinct when one
                            // batch appears under several destinations.
                            batchId = batch.Name + "(" + batchno++ + ")";
                            batchTable.Rows.Add(new Object[] { batchId, batch.Name, (int)batch.State, batch.ScanDateTime, batch.Documents.Count, batch.TotalPages, batch, batch.Profile.ProfileName, destinationId, batch.DestinationsName });

                            int nDocNumber = 0;
                            string strPageName = string.Empty;
                            foreach (Document doc in batch.Documents)
                            {
                                // Only documents whose DestinationId equals the current key are
                                // listed under this batch copy.
                                if (doc.DestinationId == destinationId)
                                {
                                    // Document ids use the numbered batch id here, so the same
                                    // document name stays unique across the copies of one batch.
                                    documentId = batchId + ":" + doc.Name;
                                    
                                    if (doc.lDocVerified==1)
                                    {
                                        documentTable.Rows.Add(new Object[] { documentId, batchId, doc.DisplayName,3, doc });
                                    }
                                    else
                                    {
                                        documentTable.Rows.Add(new Object[] { documentId, batchId, doc.DisplayName,0, doc });
                                    }
                                    // Page numbering, side handling and page naming below follow
                                    // the same rules as in the batch/profile branch.
                                    nDocNumber = 1;
                                    foreach (Page page in doc.Pages)
                                    {
                                        if (displayFrontAndBackSide)
                                        {
                                            if (!string.IsNullOrEmpty(page.ScanImage.FrontFileName) && !string.IsNullOrEmpty(page.ScanImage.BackFileName))
                                            {
                                                strPageName = "Pg" + nDocNumber + "F";
                                                pageId = batch.Id + ":" + doc.Name + ":" + strPageName;
                                                pageTable.Rows.Add(new Object[] { pageId, documentId, strPageName, page.Status, page });

                                                strPageName = "Pg" + nDocNumber + "B";
                                                pageId = batch.Id + ":" + doc.Name + ":" + strPageName;
                                                pageTable.Rows.Add(new Object[] { pageId, documentId, strPageName, page.Status, page });
                                            }
                                            else if (!string.IsNullOrEmpty(page.ScanImage.FrontFileName) && string.IsNullOrEmpty(page.ScanImage.BackFileName))
                                            {
                                                strPageName = "Pg" + nDocNumber + "F";
                                                pageId = batch.Id + ":" + doc.Name + ":" + strPageName;
                                                pageTable.Rows.Add(new Object[] { pageId, documentId, strPageName, page.Status, page });
                                            }
                                        }
                                        else
                                        {
                                            if (page.Sides == 2)
                                                strPageName = "Pg" + nDocNumber + FRONT_AND_BACK_PAGE_TYPE;
                                            else
                                                strPageName = "Pg" + nDocNumber + "F";

                                            pageId = batch.Id + ":" + doc.Name + ":" + strPageName;
                                            pageTable.Rows.Add(new Object[] { pageId, documentId, strPageName, page.Status, page });
                                        }
                                        page.Name = "Pg" + nDocNumber;
                                        nDocNumber++;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // The result is true in every case; skipped batches are not reported to the caller.
            return true;
        }

        /////////////////////////////////////////////////////////
        //// Get data for Batch, Document, Page
        /////////////////////////////////////////////////////////

        public static bool GetBatchesCheckingData(ref DataTable batchTable, ref DataTable documentTable, ref DataTable pageTable, List<string> lstInvalidBatch, ref DbScanner.BusinessEntities.ProfileLog profileLog)
        {
            // BatchCnt sums document counts and DocCnt sums page counts; they fill the Actual
            // column of the document-total and page-total rows.
            int BatchCnt = 0;
            int DocCnt   = 0;

            // Only batches whose names appear in lstInvalidBatch take part.
            List<Batch> batches = _batches.FindAll(delegate(Batch item) { return lstInvalidBatch.Contains(item.Name); });

            // Three summary rows come first, keyed by fixed strings that are found again below
            // with Rows.Find. Rows.Find needs batchTable to have a primary key on that column.
            batchTable.Rows.Add(new Object[] { "1xaZ22T", MessageFactory.GetString("Total_Batches"), 0, "", batches.Count });
            batchTable.Rows.Add(new Object[] { "d$2zSXV", MessageFactory.GetString("Total_Documents"), 0, "", "" });
            batchTable.Rows.Add(new Object[] { "rhN&*Xg", MessageFactory.GetString("Total_Pages"), 0, "", "" });

            

            foreach (Batch batch in batches)
            {
                // A batch with no profile, or a profile without tables, ends the method with
                // false; rows already added stay in the tables.
                batch.Profile = FindProfile(batch.ProfileName);
                if (batch.Profile == null || batch.Profile.Tables.Count == 0)
                {
                    return false;
                }
                string profileId = String.Empty;
                string destinationId = string.Empty;
                string destinationName = string.Empty;
                string documentId = string.Empty;

                destinationId = GetDestinationId(batch.Profile, batch.Profile.Tables[0], ref destinationName);
                // A batch with a null Id is keyed by its name. The second column reads as the
                // batch name, a colon, the document count and the localized word for documents.
                batchTable.Rows.Add(new Object[] { batch.Id == null ? batch.Name : batch.Id, batch.Name + ": " + batch.Documents.Count + " " + MessageFactory.GetString("TreeView_Documents"), (int)batch.State, "", "" });
                BatchCnt += batch.Documents.Count;

                documentId = string.Empty;
                foreach (Document doc in batch.Documents)
                {
                    documentId = batch.Name + ":" + doc.Name;
                    // Document rows here carry the code from GetDocVerificationCode rather than
                    // the fixed 0 or 3 used by GetBatchesData.
                    documentTable.Rows.Add(new Object[] { documentId, batch.Id, doc.DisplayName,doc.GetDocVerificationCode() });
                    DocCnt += doc.Pages.Count;
                    
                }
                
                // The log file is reloaded and its actual counts recomputed for every batch in the
                // loop. The totals below are rewritten with the running sums, so after the last
                // batch they hold the full totals.
                GetAllProfilesLog();

                // GetByBatchName receives the whole invalid-batch list. Zero expected values are
                // filled in with the batch count and with the document count summed so far.
                profileLog = m_profilesLog.GetByBatchName(lstInvalidBatch);
                if (profileLog != null)
                {
                    if (profileLog.ExpBatch == 0)
                        profileLog.ExpBatch = batches.Count;

                    if (profileLog.ExpDoc == 0)
                        profileLog.ExpDoc = BatchCnt;
                }

                // The batch-total row gets an Expected value only when a log was found; its Actual
                // value was set when the row was added.
                DataRow row = batchTable.Rows.Find("1xaZ22T");
                if (row != null && profileLog != null)
                {
                    row["Expected"] = profileLog.ExpBatch;
                }

                row = batchTable.Rows.Find("d$2zSXV");
                if (row != null)
                {
                    row["Actual"] = BatchCnt;
                    if (profileLog != null)
                        row["Expected"] = profileLog.ExpDoc;
                }
                row = batchTable.Rows.Find("rhN&*Xg");
                if (row != null)
                {
                    row["Actual"] = DocCnt;
                    if (profileLog != null)
                        row["Expected"] = profileLog.ExpPage;
                }
            }

            return true;
        }

        /// <summary>
        /// Compares the text with each enum member's ToString exactly and case-sensitively. Any
        /// other text, including an empty string, gives Indeterminate.
        /// </summary>
        public static DestinationType GetDestinationType(string destination)
        {
            if (destination == DestinationType.DbArchive.ToString())
            {
                return DestinationType.DbArchive;
            }
            else if (destination == DestinationType.DbCapture.ToString())
            {
                return DestinationType.DbCapture;
            }
            else if (destination == DestinationType.DocumentSet.ToString())
            {
                return DestinationType.DocumentSet;
            }
            else
            {
                return DestinationType.Indeterminate;
            }
        }

        /// <summary>
        /// Builds the "type:name" id and the display name for a profile's destination table.
        /// Example: a DbArchive profile with table "Invoices" gives "DbArchive:Invoices" and the
        /// name "Invoices".
        /// </summary>
        private static String GetDestinationId(ScanProfile p, DestinationTable d, ref string destinationName)
        {

            String id = string.Empty;

            if (p.Destination == DestinationType.Indeterminate)
            {
                // Indeterminate profiles all share the id "Indeterminate:Indeterminate".
                id = DestinationType.Indeterminate + ":" + DestinationType.Indeterminate.ToString();
                destinationName = DestinationType.Indeterminate.ToString();
            }
            else if (p.Destination == DestinationType.DbArchive)
            {
                id =  p.Destination + ":" + d.TableName;
                destinationName = d.TableName;
            }
            else if (p.Destination ==DestinationType.DbCapture)
            {
                // An empty DisplayName is replaced by TableName on the table object itself, so the
                // change stays on the profile's table after this call.
                if (d.DisplayName == "")
                    d.DisplayName = d.TableName;
                id =  p.Destination + ":" + d.DisplayName;
                destinationName = d.DisplayName;
            }
            else if (p.Destination== DestinationType.DocumentSet)
            {
                // Document sets take the DbArchive prefix with the matching detail's Destination,
                // the same form GetDestinationsInBatch builds for DocumentSet documents. If no
                // detail matches, the newly constructed DocumentSetDetail is used unchanged.
                DocumentSetDetail docSetDetail = new DocumentSetDetail();
                GetDocumentSetDetail(p, d.TableName, ref docSetDetail);
                id =  DestinationType.DbArchive + ":" + docSetDetail.Destination;
                destinationName = docSetDetail.Destination;
            }
            return id;
        }
       
        /// <summary>
        /// Collects the distinct destination ids used by a batch's documents, each mapped to a
        /// destination name. The first document seen with an id decides that id's name.
        /// </summary>
        private static Dictionary<string, string> GetDestinationsInBatch(Batch batch)
        {
            Dictionary<string, string> destinations = new Dictionary<string, string>();
            string destinationId = string.Empty;

            foreach (Document d in batch.Documents)
            {
                destinationId = d.DestinationId;

                if (d.DestinationType == DestinationType.DocumentSet)
                {
                   // DocumentSet documents are keyed as DbArchive plus their destination name,
                   // matching the ids GetDestinationId produces for document-set profiles.
                   destinationId = DestinationType.DbArchive + ":" + d.DestinationName;
                }
                
                if (!destinations.ContainsKey(destinationId))
                {
                    destinations.Add(destinationId, d.DestinationName);
                 }
            }
            return destinations;
        }

        /// <summary>
        /// Loads document sets with LoadDocumentSets(false) and picks the set given by
        /// profile.SelectedTable. It then takes the first detail whose Id equals id; if none
        /// matches, docSetDetail keeps the value the caller passed.
        /// </summary>
        public static void GetDocumentSetDetail(ScanProfile profile, string id, ref DocumentSetDetail docSetDetail)
        {
            DocumentSets docSets = LoadDocumentSets(false);
            DocumentSet docSet = docSets.GetByID(profile.SelectedTable);
            foreach (DocumentSetDetail d in docSet.Documents)
            {
                if (id == d.Id)
                {
                    docSetDetail = d;
                    break;
                }
            }
        }


        /// <summary>
        /// Flattens the destination fields of every document in every batch into one list, in batch
        /// order and then document order.
        /// </summary>
        public static List<DestinationField> GetAllTagData()
        {
            List<DestinationField> lstTable = new List<DestinationField>();

            foreach (Batch item in _batches)
            {
                foreach (Document doc in item.Documents)
                {
                    foreach (DestinationField destField in doc.DestinationFields)
                    {
                        lstTable.Add(destField);
                    }
                }
            }

            return lstTable;
        }

        public static bool MoveDocumentsToBatch(List<Object> dragDocuments, Batch dropBatch, GroupBy groupBy, string destinationId)
        {
            // Null or empty input, or a missing target batch, returns false before anything
            // changes.
            if (dragDocuments == null || dragDocuments.Count == 0 || dropBatch == null)
            {
                return false;
            }
            // destinationId must be in "type:name" form and contain ':'. Example:
            // "DbArchive:Invoices" splits into type text "DbArchive" and name "Invoices".
            if (groupBy == GroupBy.Destination && !string.IsNullOrEmpty(destinationId))
            {
                int destinationIndex = destinationId.IndexOf(':');
                string destinationName = destinationId.Substring(destinationIndex + 1);
                DestinationType destinationType = DbScannerHelper.GetDestinationType(destinationId.Substring(0, destinationIndex));
                bool bDestinationChanged = false;
                // Only a document that already has a determinate destination differing in type or
                // name triggers the confirmation; Indeterminate documents move without asking.
                foreach(Document d in dragDocuments)
                {
                    if (d.DestinationType != DestinationType.Indeterminate && (d.DestinationType != destinationType || d.DestinationName != destinationName))
                    {
                        bDestinationChanged = true;
                        break;
                    }
                }
                if (bDestinationChanged)
                {
                    DialogResult resultUpdate = MessageBoxEx.ShowYesNoConfirmation(MessageFactory.GetString("Tag_Data_Changing_Confirm"));
                    // Declining the confirmation cancels the whole move with false, before any
                    // document is touched.
                    if (resultUpdate != DialogResult.Yes)
                    {
                        return false;
                    }
                }
                // Every dragged document takes the target destination. Its field list is reloaded
                // for the drop batch's profile, replacing the list it had before.
                foreach (Document d in dragDocuments)
                {
                    d.DestinationName = destinationName;
                    d.DestinationType = destinationType;
                    d.DestinationFields = DbScannerHelper.LoadDestinationFields(dropBatch.Profile.ProfileName, destinationName, destinationType);
                }
            }
            {
                // This block runs in every grouping mode, after any destination handling above.
                string dragBatchPath = string.Empty;
                string dropBatchPath = dropBatch.Path; 
                foreach (Document d in dragDocuments)
                {
                    dragBatchPath = d.ParentBatch.Path;
                    Batch sourceBatch = d.ParentBatch;
                    // The document leaves its old batch before the name check, so dropping it on
                    // its own batch does not make it clash with itself.
                    sourceBatch.Documents.Remove(d);
                    d.ParentBatch = dropBatch;
                    // A name already used in the target (ignoring case) is replaced with a fresh
                    // name from GenerateDocumentName with the NEW_DOC prefix.
                    if (DocumentExists(dropBatch.Documents, d.Name))
                    {
                        d.Name = GenerateDocumentName(dropBatch.Documents, NEW_DOC);
                    }
                    dropBatch.Documents.Add(d);
                    // The image files of the document and of each page move from the source batch
                    // folder to the target folder. The move in memory does not depend on
                    // MoveImages' result.
                    MoveImages(d.ScanImage, dragBatchPath, dropBatchPath);
                    foreach (Page p in d.Pages)
                    {
                        MoveImages(p.ScanImage, dragBatchPath, dropBatchPath);
                    }
                }
                return true;
            } 
        }

        /// <summary>
        /// Appends the dragged pages to the end of the target document, re-parents them and moves
        /// their image files between the two batch folders. Null or empty input, or a null target,
        /// does nothing.
        /// </summary>
        public static void MovePagesToDocument(List<Object> dragPages, Document dropDocument)
        {
            if (dragPages == null || dragPages.Count == 0 || dropDocument == null)
            {
                return;
            }
            string dragDocPath = string.Empty;
            string dropDocPath = dropDocument.ParentBatch.Path;
            foreach (Page d in dragPages)
            {
                dragDocPath = d.ParentDocument.ParentBatch.Path;
                Document sourceDoc = d.ParentDocument;
                sourceDoc.Pages.Remove(d);
                d.ParentDocument = dropDocument;
                dropDocument.Pages.Add(d);
                MoveImages(d.ScanImage, dragDocPath, dropDocPath);
            }
        }

        public static void MovePagesToPage(List<Object> dragPages, Page dropPage)
        {
            if (dragPages == null || dragPages.Count == 0 || dropPage == null)
            {
                return;
            }
            Document dropDocument = dropPage.ParentDocument;
            // The insert position is taken before the dragged pages leave this document, and moves
            // back by one for each dragged page that sat ahead of it.
            int insertIndex = dropDocument.Pages.IndexOf(dropPage); ;
            // Example: pages [A,B,C,D], with A dragged onto C. insertIndex starts at 2; A sits at
            // 0, so it drops to 1. After removal the list is [B,C,D], and inserting A at 1 gives
            // [B,A,C,D].
            foreach (Page d in dragPages)
            {
                int index = dropDocument.Pages.IndexOf(d);
                if (index >= 0 && index < insertIndex)
                    insertIndex--;
                dropDocument.Pages.Remove(d);
            }
            string sourcePath = string.Empty;
            {
                string destPath = dropPage.ParentDocument.ParentBatch.Path;
                // Each page is removed from its own document; for pages already taken out above
                // there is nothing left to remove. The page is then re-parented, its images are
                // moved, and it is inserted at successive positions, so dragged pages keep their
                // drag order.
                foreach (Page d in dragPages)
                {
                    sourcePath = d.ParentDocument.ParentBatch.Path;
                    d.ParentDocument.Pages.Remove(d);
                    d.ParentDocument = dropDocument;
                    MoveImages(d.ScanImage, sourcePath, destPath);
                    dropDocument.Pages.Insert(insertIndex, d);
                    insertIndex++;
                }
            }
        }

        ///' <summary>
        ///' Move the image files.
        ///' </summary>
        ///' <param name="si">ScanImage</param>
        ///' <param name="sourceDir">Source Path</param>
        ///' <param name="destDir">Destination Path</param>
        public static bool MoveImages(ScanImage si, string sourceDir, string destDir)
        {
            // A null image or an empty folder gives false. Folders that are equal ignoring case
            // give true without touching any file. Otherwise the front file and then the back file
            // move, either may be renamed in si, and any exception gives false.
            try
            {
                if (si == null || string.IsNullOrEmpty(sourceDir) || string.IsNullOrEmpty(destDir))
                {
                    return false;
                }
                if (sourceDir.ToUpper() == destDir.ToUpper())
                {
                    return true;
                }
                string FileName = string.Empty;
                string RealFileName = string.Empty;
                if (!string.IsNullOrEmpty(si.FrontFileName))
                {
                    FileName = Path.Combine(sourceDir, si.FrontFileName);
                    RealFileName = Path.Combine(destDir, si.FrontFileName);
                    MoveFile(si,FileName, RealFileName);
                }
                if (!string.IsNullOrEmpty(si.BackFileName))
                {
                    FileName = Path.Combine(sourceDir, si.BackFileName);
                    RealFileName = Path.Combine(destDir, si.BackFileName);
                    MoveFile(si,FileName, RealFileName);
                }
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Moves the file, adding a count before the extension until the target name is free, and
        /// writes the new name back into the image's front or back name. Example: if "img.tif"
        /// exists the target becomes "img_1.tif"; if that exists too, the name is built from it,
        /// giving "img_1_2.tif".
        /// </summary>
        private static void MoveFile(ScanImage si,String sourceFileName, string destFileName)
        {
            // A source file that does not exist is skipped without any error.
            if (File.Exists(sourceFileName))
            {
                // The side is decided once, before renaming. When the front and back names are
                // equal, the file counts as the front side.
                bool isBackSide = Path.GetFileName(sourceFileName) == si.BackFileName && Path.GetFileName(sourceFileName) != si.FrontFileName;
                bool exists = false;
                int count = 1;
                string nFile = string.Empty;
                do
                {
                    exists = File.Exists(destFileName);
                    if (exists)
                    {
                        nFile = Path.GetFileNameWithoutExtension(destFileName) + "_" + count + Path.GetExtension(destFileName);
                        if (isBackSide)
                            si.BackFileName = nFile;
                        else
                            si.FrontFileName = nFile;
                        destFileName = Path.Combine(Path.GetDirectoryName(destFileName), nFile);
                        count++;
                    }
                } while (exists);
                File.Move(sourceFileName, destFileName);
            }
        }

        ///' <summary>
        ///' Check if the document name exists.
        ///' </summary>
        ///' <param name="list">Documents</param>
        ///' <param name="documentName">Document Name</param>
        public static bool DocumentExists(List<Document> list, string documentName)
        {
            // Names are compared after ToUpper, so "doc1" and "DOC1" count as the same name.
            foreach (Document doc in list)
            {
                if (doc.Name.ToUpper() == documentName.ToUpper())
                {
                    return true;
                }
            }
            return false;
        }

        ///' <summary>
        ///' Generate the document name.
        ///' </summary>
        ///' <param name="list">Documents</param>
        ///' <param name="prefixDoc">Prefix of document name</param>
        public static string GenerateDocumentName(List<Document> list, string prefixDoc)
        {
            // Starts at prefix plus 1 and, while the name is taken, reads the digits of the
            // current name and adds one. Example: with prefix "Doc", and "Doc1" and "Doc2"
            // present, the result is "Doc3".
            int newDoc = 1;
            string docName = prefixDoc + newDoc;
            bool exists = false;
            do
            {
                exists = DocumentExists(list, docName);
                if (exists)
                {
                    string docN = String.Join(null, Regex.Split(docName, "[^\\d]"));
                    Int32.TryParse(docN, out newDoc);
                    newDoc++;
                    docName = prefixDoc + newDoc.ToString();
                }
            } while (exists);
            return docName;
        }

        ///' <summary>
        ///' Generate the batch name.
        ///' </summary>
        public static string GenerateBatchName()
        {
            // Uses BatchPrefix, or "ODC" when it is empty, and starts counting at NextBatchNumber;
            // for example, if "ODC 5" exists the name becomes "ODC 6". The free number is stored
            // back, so the next call returns the same name until a batch with that name exists.
            string bPrefix = BatchPrefix;
            bPrefix = string.IsNullOrEmpty(bPrefix) ? "ODC" : bPrefix;
            int nBatch = NextBatchNumber;
            string batchName = bPrefix + " " + nBatch;
            bool exists = false;
            do
            {
                exists = BatchExists(batchName);
                if (exists)
                {
                    nBatch++;
                    batchName = bPrefix + " " + nBatch.ToString();
                }
            } while (exists);
            NextBatchNumber = nBatch;
            return batchName;
        }
		/// <summary>
		/// Finds the type handle from the document type name and checks the value at the given
		/// field position using internal names. The result is an empty string when the value is
		/// valid, otherwise the message text.
		/// </summary>
		public static string ValidateCurrentCell(string value, int position, string docTypeName)
		{
			int rfs = DbScannerHelper.RfsFromName(docTypeName);
			return TestFieldValidExNew(rfs, position, value, true);
		}
		/// <summary>
		/// Walks the session's document types, gets each handle through GetCachedDocumentTypeN by
		/// position, and returns the first handle whose name matches exactly. If no type matches,
		/// the result is 0.
		/// </summary>
		public static int RfsFromName(string dn)
		{
			int rfs = -1;
			for (int i = 0; i < _session.DocumentTypes.DocumentTypeList.Count; i++)
			{
				rfs = GetCachedDocumentTypeN(_session.DocumentTypes.DocumentTypeList[i].Position);
				if (GetDocumentTypeName(rfs) == dn)
					return rfs;
			}
			return 0;
		}
        /// <summary>
        /// A positive result means the value is valid and is returned at once. Otherwise buf holds
        /// the message lines: the first line is kept as is, and each later "code:message" line has
        /// its message looked up under "CVF_" plus the message, with the original text as the
        /// fallback.
        /// </summary>
        private static int TestFieldValidEx(int rfs, int n, string fieldValue, int useDisplayNames, StringBuilder buf)
        {
            int ret = _TestFieldValidEx(rfs, n, fieldValue, useDisplayNames, buf);
            if (ret > 0)
            {
                return ret;
            }
            // handle parsed message if it's required, second chance for localization
            string[] messages = buf.ToString().Replace("\r", "").Split('\n');
            string err = "";
            string errmsg = "";
            string resLines = "";
            for (int i = 0; i < messages.Length; i++)
            {
                if (i == 0)
                {
                    resLines = messages[i];
                    continue;
                }
                int j = messages[i].IndexOf(':');
                if (j >= 0)
                {
                    err = messages[i].Substring(0, j);
                    errmsg = messages[i].Substring(j + 1);
                    // This message has extra text after its fixed 24-character start, so only that
                    // start is translated and the remainder is appended unchanged.
                    if(errmsg.StartsWith("Value is not valid UTF-8")){
                        errmsg = MessageFactory.GetString("CVF_Value is not valid UTF-8","Value is not valid UTF-8") + errmsg.Substring(24);
                    } else {
                        errmsg = MessageFactory.GetString("CVF_" + errmsg, errmsg);
                    }
                    resLines = resLines + "\r\n" + err + ":" + errmsg;
                }
                else
                {
                    resLines = resLines + "\r\n" + messages[i];
                }
            }
            // buf is rewritten in place with the lines joined by CRLF, so the caller reads the
            // localized text from it.
            buf.Remove(0, buf.Length).Append(resLines);
            return ret;
        }
        /// <summary>
        /// Fills a buffer with a capacity of 128 characters. A positive return means the name was
        /// written; any other return gives an empty string.
        /// </summary>
        public static string GetDocumentTypeName(int typeHandle)
        {
            StringBuilder buffer = new StringBuilder(128);
            int retVal = 0;
            retVal = DbCSGetDocumentTypeName(typeHandle, buffer, buffer.Capacity);
            if (retVal > 0)
            {
                return buffer.ToString();
            }
            return String.Empty;
        }
        /// <summary>
        /// useInternalNames true passes 0 as useDisplayNames, and false passes 1. A valid value
        /// gives an empty string; otherwise the message left in the 4096-capacity buffer is
        /// returned.
        /// </summary>
        public static string TestFieldValidExNew(int rfs, int n, string fieldValue, bool useInternalNames)
        {
            StringBuilder buf = new StringBuilder(4096);
            int ret = 0;
            if (useInternalNames)
            {
                ret = TestFieldValidEx(rfs, n, fieldValue, 0, buf);
            }
            else
            {
                ret = TestFieldValidEx(rfs, n, fieldValue, 1, buf);
            }
            if (ret > 0)
            {
                return String.Empty;
            }
            else
            {
                return buf.ToString();
            }
        }
        /// <summary>
        /// Reads barcodes from a file name: the extension is removed, the name is split on '-', and
        /// the second part is split on '&amp;'. Example: "scan-123&amp;456.tif" gives barcodes
        /// "123" and "456", each with Type "4". Fewer than two parts gives an empty list.
        /// </summary>
        public static List<Barcode> GetBatch(string name)
        {
            FileInfo fi = new FileInfo(name);
            string[] n = fi.Name.Replace(fi.Extension, "").Split('-');
            List<Barcode> barcodes = new List<Barcode>();
            if (n.Length < 2)
            {
                return barcodes;
            }
            n = n[1].Split('&');

            foreach (var item in n)
            {
                Barcode bc = new Barcode();
                bc.Value = item;
                bc.Type = "4";
                barcodes.Add(bc);
            }
           

            return barcodes;
        }

        /// <summary>
        /// Uses the folder from GetBatchDir, or the startup folder when that fails. It creates the
        /// folder, and a file holding an empty "Profiles" root, when they are missing, so callers
        /// can always load the path it returns.
        /// </summary>
        public static string GetDataErrorPath()
        {
            string fileName = "batchchecking.xml";
            string dataPath = "";
            if (!GetBatchDir(ref dataPath))
                dataPath = Application.StartupPath;
            if (!Directory.Exists(dataPath))
                Directory.CreateDirectory(dataPath);

            string filePath = dataPath + "/" + fileName;
            if (!File.Exists(filePath))
            {
                XElement xmlTree = new XElement("Profiles");
                xmlTree.Save(filePath);
            }
           
            return filePath;
        } 

        /// <summary>
        /// Loads the XML with no resolver for external references, writes it back out to a string,
        /// and deserializes that string into a new ProfilesLog that replaces m_profilesLog.
        /// </summary>
        public static void ReadProfilesLog()
        {
            m_profilesLog = new ProfilesLog();
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.Load(GetDataErrorPath());
            System.IO.StringWriter sw = new System.IO.StringWriter();
            System.Xml.XmlTextWriter tx = new XmlTextWriter(sw);
            doc.WriteTo(tx);
            string strXmlDocument = sw.ToString();
            m_profilesLog = (ProfilesLog)DeserializeObject(strXmlDocument, typeof(ProfilesLog));
        }

        /// <summary>
        /// Reloads m_profilesLog from the file, then sets each log's actual batch, document and
        /// page counts from the batches currently in _batches. Any exception is only recorded
        /// through AppendErrorText.
        /// </summary>
        public static void GetAllProfilesLog()
        {
            try
            {
                ProfilesLog profileLogList = new ProfilesLog();

                m_profilesLog = new ProfilesLog();
                ReadProfilesLog();
                int actBatch = 0,
                    actDoc = 0,
                    actPage = 0;

                foreach (ProfileLog p in m_profilesLog)
                {
                    // The counters are reset for each log because GetTotalBatch adds to them
                    // instead of resetting them.
                    actBatch = 0;
                    actDoc = 0;
                    actPage = 0;
                    GetTotalBatch(p.InvalidBatches, ref actBatch, ref actDoc, ref actPage);
                    p.ActBatch = actBatch;
                    p.ActDoc = actDoc;
                    p.ActPage = actPage;
                }
            }
            catch (System.Exception ex)
            {
                AppendErrorText("GetAllProfilesLog(): " + ex.Message);
            }
        }

        /// <summary>
        /// Returns the first loaded log that lists batchName among its invalid batches, with its
        /// actual counts refreshed first, or null if none does. m_profilesLog must already be
        /// loaded.
        /// </summary>
        public static ProfileLog GetProfileLogByBatch(string batchName)
        {
            int actBatch = 0,
                actDoc = 0,
                actPage = 0;


            foreach (ProfileLog p in m_profilesLog)
            {
                List<InvalidBatch> invBatches = p.InvalidBatches;
                InvalidBatch invbatch = invBatches.Find(delegate(InvalidBatch item) { return item.Name == batchName; });
                if (invbatch != null)
                {
                    actBatch = 0;
                    actDoc = 0;
                    actPage = 0;
                    GetTotalBatch(p.InvalidBatches, ref actBatch, ref actDoc, ref actPage);
                    p.ActBatch = actBatch;
                    p.ActDoc = actDoc;
                    p.ActPage = actPage;
                    return p;
                }
            }
            return null;
        }
        /// <summary>
        /// Adds to the counters passed in: one batch per invalid batch still present in _batches,
        /// plus that batch's documents and pages. Invalid batches that are no longer loaded add
        /// nothing.
        /// </summary>
        public static void GetTotalBatch(List<InvalidBatch> invBatches, ref int actBatch, ref int actDoc, ref int actPage)
        {
            try
            {
                foreach (InvalidBatch invBatch in invBatches)
                {                
                    Batch b = _batches.Find(delegate(Batch item) { return item.Name == invBatch.Name; });
                    if (b != null)
                    {
                        actBatch++;
                        actDoc += b.Documents.Count;
                        foreach (Document item in b.Documents)
                        {
                            actPage += item.Pages.Count;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                AppendErrorText("GetTotalBatch(): " + ex.Message);
            }
        }
     
        /// <summary>
        /// Replaces the loaded log that has the same Id, drops logs with no invalid batches, and
        /// writes the whole list to the file from GetDataErrorPath. Any exception message goes to
        /// errMsg and to the error text.
        /// </summary>
        public static void SaveProfilesLog(ProfileLog profileLog, ref string errMsg)
        {
            try
            {
                int profileLogIndx = m_profilesLog.FindIndex(item => item.Id == profileLog.Id);
                if (profileLogIndx >= 0 )
                {
                    m_profilesLog[profileLogIndx] = profileLog;
                }
                // Because empty logs are removed here, a log whose invalid batches have all been
                // cleared disappears from the file.
                m_profilesLog.RemoveAll(item => item.InvalidBatches.Count == 0);
                string objSer = SerializeObject(m_profilesLog, typeof(ProfilesLog)).Trim();
                // SaveLog is called for the single log with an empty string, separately from
                // writing the whole list to the file below.
                if (profileLog !=null)
                    SaveLog(profileLog, "");

                XmlDocument doc = new XmlDocument();
                doc.LoadXml(objSer);
                doc.Save(GetDataErrorPath());
            }
            catch (System.Exception ex)
            {
                errMsg = ex.Message;
                AppendErrorText("SaveProfilesLog(): " + ex.Message);
            }
        }
        #endregion

    }
}

/*
 * Keeps scanned batches, their status flags and their profile logs in step between the shared
 * in-memory lists (`_batches`, `Batches`, `m_profilesLog`) and the files under the batch folder
 * that GetBatchDir resolves. Status changes follow one pattern: edit the live batch found by name
 * in `_batches`, write it with `batch.Write`, and only if that left errMsg empty, swap it into
 * both lists through UpdateBatches. Profile logs are serialized, reparsed as XML and saved to
 * GetDataErrorPath. Other helpers parse separator barcodes, make batch, document and page names
 * unique, build checking tables and default field values, and lock, read, view, rescan or export
 * batches. Most failures end up in a ref errMsg string or in the error log that AppendErrorText
 * appends to.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Data;
using DbLoginLib;
using DbScanner.BusinessEntities;
using System.Windows.Forms;
using DbCapAdmin;
using ZALBEREN.Globalization;

namespace DbScanner.Helpers
{
    public static partial class DbScannerHelper
    {
        #region Archive Dll Function


        #endregion

        #region Biz functions


        /// <summary>
        /// SaveLog
        /// </summary>
        public static void SaveLog(ProfileLog profileLog, string pfileName)
        {
            // Every exception below is caught and sent to AppendErrorText, so a caller never
            // learns that the summary log was not written.
            try
            {
                // Read Current Batch Fold
                string m_currentBatchFolder = "";
                // Without a resolvable batch folder there is nowhere to put the log, so it returns
                // without any message.
                if (!GetBatchDir(ref m_currentBatchFolder))
                {
                    return;
                }

                // Read profile settings
                ScanProfiles scanProfiles = LoadScanProfiles(false);
                // The profile is needed only for its ProfileName, which goes into the default log
                // file name.
                ScanProfile scanProfile = scanProfiles.GetProfileById(profileLog.ProfileId);
                // Summary logs go into a "log" subfolder of the batch folder, which is created the
                // first time it is needed.
                DirectoryInfo folder = new DirectoryInfo(m_currentBatchFolder + "\\log");
                if (!Directory.Exists(folder.FullName))
                {
                    folder.Create();
                }
                string filename = "";

                // A non-empty pfileName is used exactly as given. Otherwise the name is the scan
                // time as MMddyyyyhhmmss (hh is a 12-hour hour), then the profile name, then
                // ".log", all inside the log folder.
                if (pfileName != "")
                    filename = pfileName;
                else
                    filename = Path.Combine(folder.FullName, String.Format("{0:MMddyyyyhhmmss}", DateTime.Parse(profileLog.ScanDateTime)) + scanProfile.ProfileName) + ".log";

                string tab5 = "     ";
                // An existing file is left as it is: nothing is appended or rewritten, so the
                // first summary written under a name is the one that stays.
                if (!File.Exists(filename))
                {
                    using (StreamWriter sw = new StreamWriter(filename))
                    {
                        sw.WriteLine("------------------" + MessageFactory.GetString("TotalSummary") + "------------------");
                        sw.WriteLine(tab5 + MessageFactory.GetString("NumOfBatchesInScan") + ": " + profileLog.ActBatch);
                        sw.WriteLine(tab5 + MessageFactory.GetString("NumOfDocumentsInScan") + ": " + profileLog.ActDoc);
                        sw.WriteLine(tab5 + MessageFactory.GetString("NumOfPagesInScan") + ": " + profileLog.ActPage);
                        sw.WriteLine(tab5 + MessageFactory.GetString("NumOfSidesStored") + ": " + profileLog.PageSide);
                        sw.WriteLine(tab5 + MessageFactory.GetString("NumOfDiscardedPages") + ": " + profileLog.DiscardedPage);

                        sw.WriteLine("------------------" + MessageFactory.GetString("BatchSummary") + "------------------");
                        // Only invalid batches that are still loaded in `_batches` get a section.
                        // A name with no matching live batch is skipped without any output.
                        foreach (InvalidBatch invBatch in profileLog.InvalidBatches)
                        {
                            Batch b = _batches.Find(item => item.Name == invBatch.Name);
                            if (b != null)
                            {
                                sw.WriteLine(tab5 + b.Name + ": " + b.Documents.Count + " " + MessageFactory.GetString("TreeView_Documents"));
                                foreach (Document d in b.Documents)
                                {
                                    // Sides are totalled per document. For example, pages with 2,
                                    // 1 and 2 sides produce "3 Pages: 5 Sides" on the line below.
                                    int sidesCount = 0;
                                    foreach (Page p in d.Pages)
                                    {
                                        sidesCount += p.Sides;
                                    }
                                    sw.WriteLine(tab5 + "     " + d.Name + ": " + d.Pages.Count + " " + MessageFactory.GetString("TreeView_Pages") + ": " + sidesCount + " " + MessageFactory.GetString("Sides"));
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                AppendErrorText("SaveLog(): " + ex.Message);
            }
        }

        /// <summary>
        /// RemoveErrors
        /// </summary>
        public static void RemoveErrors(ref ProfilesLog profilesLog, List<string> lstInvalidBatch, ref string errMsg)
        {
            // Finds the first ProfileLog that lists any of the given batch names as invalid. The
            // found flag breaks out of both loops, so only that one log is removed even if later
            // logs match too.
            bool found = false;
            ProfileLog pfLog = null;
            foreach (ProfileLog log in profilesLog)
            {
                if (found) break;
                foreach (InvalidBatch invBatch in log.InvalidBatches)
                {
                    if (found) break;
                    if (lstInvalidBatch.Contains(invBatch.Name))
                    {
                        found = true;
                        pfLog = log;
                    }
                }
            }

            // Remove log item
            if (pfLog != null)
                profilesLog.Remove(pfLog);

            // Write data to file
            System.Xml.XmlDocument xDoc;

            // The whole collection is serialized and saved again even when no log matched and
            // nothing was removed.
            string serializeData = SerializeObject(profilesLog, typeof(ProfilesLog)).Trim();

            // Only XmlException is caught and returned through errMsg. Errors of any other type,
            // from serializing or from writing the file, reach the caller.
            try
            {
                xDoc = new System.Xml.XmlDocument();
                xDoc.LoadXml(serializeData);

                xDoc.Save(GetDataErrorPath());
            }
            catch (System.Xml.XmlException xmlEx)
            {
                errMsg = xmlEx.Message;
            }

        }

        /// <summary>
        /// UpdateProfilesLog
        /// </summary>
        public static void UpdateProfilesLog(List<string> lstInvalidBatch, ExpectedBatch expectedBatch, ref string errMsg)
        {
            bool found = false;
            // GetAllProfilesLog is called before the loop reads `m_profilesLog`; the loop and the
            // save below both work on that field.
            GetAllProfilesLog();

            // Load the ExpBatch, ExpPage, ExpDoc with the newly input values
            try
            {
                // Like RemoveErrors, this stops at the first log naming any of the given batches,
                // so only that log gets the expected counts.
                foreach (ProfileLog log in m_profilesLog)
                {
                    if (found) break;
                    foreach (InvalidBatch invBatch in log.InvalidBatches)
                    {
                        if (found) break;
                        if (lstInvalidBatch.Contains(invBatch.Name))
                        {
                            found = true;
                            log.ExpBatch = expectedBatch.NumOfBatch;
                            log.ExpDoc = expectedBatch.NumOfDocument;
                            log.ExpPage = expectedBatch.NumOfPage;
                        }
                    }
                }

                // Save the ExpBatch, ExpPage, ExpDoc to the Log file
                string serializeData = SerializeObject(m_profilesLog, typeof(ProfilesLog)).Trim();
                System.Xml.XmlDocument xDoc = new System.Xml.XmlDocument();
                xDoc.LoadXml(serializeData);

                // The full collection is written back, including the logs that were not changed.
                xDoc.Save(GetDataErrorPath());
            }
            catch (System.Xml.XmlException xmlEx)
            {
                // An XML failure is both returned to the caller and recorded in the batch folder's
                // error log.
                errMsg = xmlEx.Message;
                AppendErrorText("UpdateProfilesLog(): " + xmlEx.Message);
            }
        }

        /// <summary>
        /// UpdateBatchesStatus
        /// </summary>
        public static void UpdateBatchesStatus(List<string> lstBatches, BatchState batchState, ref string errMsg)
        {
            // errMsg is cleared first, so callers can treat an empty string as success. An empty
            // batch list then returns before any folder check.
            errMsg = "";
            if (lstBatches.Count == 0) return;


            string m_currentBatchFolder = "";
            // The batch folder has to resolve even though its path is not used further here. On
            // failure the message names the folder value that was tried.
            if (!GetBatchDir(ref m_currentBatchFolder))
            {
                errMsg = MessageFactory.GetString("InvalidFolder") + " " + m_currentBatchFolder;
                return;
            }

            // Names with no batch in `_batches` are skipped without any error.
            foreach (string batchName in lstBatches)
            {
                Batch batch = _batches.Find(item => item.Name == batchName);
                if (batch != null)
                {
                    batch.State = batchState;
                    // Only the Validated state changes image flags and marks documents. Any other
                    // state is stored and written without touching them.
                    if (batch.State == BatchState.Validated)
                    {
                        batch.ScanImage.FrontImageOk = true;
                        batch.ScanImage.BackImageOk = true;
                        foreach (Document doc in batch.Documents)
                        {
                            // Each document is marked verified with the value 1, the same value
                            // UpdateDocumentStatus later treats as the done Status.
                            doc.lDocVerified = 1;
                            bool display = false;
                            // The display flag works out as follows: "tbiExecuteLookup" with Auto
                            // tag validation gives true, with Both or any other setting gives
                            // false; "tbiValidate" gives true; any other action leaves it false.
                            if (ValidateAction == "tbiExecuteLookup")
                            {
                                if (batch.Profile.TagValidation == TagValidationType.Auto)
                                {
                                    display = true;
                                }
                                else if (batch.Profile.TagValidation == TagValidationType.Both)
                                {
                                    display = false;
                                }
                            }
                            else if (ValidateAction == "tbiValidate")
                            {
                                display = true;
                            }

                            // The document and all of its pages get the same front and back flag,
                            // while the batch itself was set to true above.
                            doc.ScanImage.FrontImageOk = display;
                            doc.ScanImage.BackImageOk = display;
                            foreach (Page pg in doc.Pages)
                            {
                                pg.ScanImage.FrontImageOk = display;
                                pg.ScanImage.BackImageOk = display;
                            }
                        }
                    }
                    // The batch is written to Path\Name, and the in-memory lists are updated only
                    // when Write leaves errMsg empty. errMsg is not cleared between batches in
                    // this loop.
                    batch.Write(batch.Path + "\\" + batch.Name, ref errMsg);
                    if (errMsg == "")
                        UpdateBatches(batch);
                }

            }
        }

        /// <summary>
        /// Sets one document's verification code in two places: the live copy found by name in
        /// `_batches`, and the batch and document objects passed in, so both show the same flags.
        /// If no document then has a Status other than 1, the batch becomes Validated.
        /// </summary>
        public static void UpdateDocumentStatus(Batch batch, DbScanner.BusinessEntities.Document document, StatusCode statusCode, ref string errMsg)
        {
            try
            {
                errMsg = "";
                // A batch or document with an empty name returns at once, with errMsg already
                // cleared.
                if (batch.Name == "" || document.Name == "") return;

                string m_currentBatchFolder = "";
                if (!GetBatchDir(ref m_currentBatchFolder))
                {
                    errMsg = MessageFactory.GetString("InvalidFolder") + " " + m_currentBatchFolder;
                    return;
                }
                // The live batch is found by name, not by reference. Its image flags are set to
                // true even if the document cannot be found below.
                Batch batch2 = _batches.Find(item => item.Name == batch.Name);
                if (batch2 != null)
                {
                    batch2.ScanImage.FrontImageOk = true;
                    batch2.ScanImage.BackImageOk = true;
                    Document doc = batch2.Documents.Find(item => item.Name == document.Name);
                    if (doc != null)
                    {
                        // The same integer status code is stored on the live document and on the
                        // caller's document.
                        doc.lDocVerified = (int)statusCode;
                        document.lDocVerified = (int)statusCode;

                        // This uses the same display rule as UpdateBatchesStatus: Auto lookup or
                        // "tbiValidate" gives true, everything else false.
                        bool display = false;
                        if (ValidateAction == "tbiExecuteLookup")
                        {
                            if (batch2.Profile.TagValidation == TagValidationType.Auto)
                            {
                                display = true;
                            }
                            else if (batch2.Profile.TagValidation == TagValidationType.Both)
                            {
                                display = false;
                            }
                        }
                        else if (ValidateAction == "tbiValidate")
                        {
                            display = true;
                        }

                        doc.ScanImage.FrontImageOk = display;
                        doc.ScanImage.BackImageOk = display;
                        document.ScanImage.FrontImageOk = display;
                        document.ScanImage.BackImageOk = display;
                        foreach (Page pg in doc.Pages)
                        {
                            pg.ScanImage.FrontImageOk = display;
                            pg.ScanImage.BackImageOk = display;
                        }

                        foreach (Page pg in document.Pages)
                        {
                            pg.ScanImage.FrontImageOk = display;
                            pg.ScanImage.BackImageOk = display;
                        }
                    }

                    // The batch counts as validated when every document has Status 1. A batch with
                    // no documents also passes, because Find then returns null.
                    doc = batch2.Documents.Find(d => d.Status != 1);
                    if (doc == null)
                    {
                        batch2.State = BatchState.Validated;
                        batch.State = BatchState.Validated;
                    }

                    // The live batch is written and swapped into the lists, even when the document
                    // was not found.
                    batch2.Write(batch2.Path + "\\" + batch2.Name, ref errMsg);
                    if (errMsg == "")
                        UpdateBatches(batch2);
                }
            }
            catch (Exception ex)
            {
                // Any exception is returned through errMsg rather than thrown.
                errMsg = ex.Message;
            }
        }

        /// <summary>
        /// ProcessBarcode
        /// </summary>
        public static void ProcessBarcode(List<DbAcquire.Barcode> barcodes, ref string batchSeparator, ref string batchName, ref string docName, ref string documentSeparator, ref string[] fieldValue, ref int discard, bool detectUnknownBarcode)
        {
            // Results come back through the ref parameters. When several barcodes set the same
            // output, the last one processed wins.
            foreach (DbAcquire.Barcode barcode in barcodes)
            {
                int i = 0;
                // Removes control characters with codes 1 to 31 and keeps NUL. i only moves
                // forward when nothing was removed, so runs of control characters are all
                // stripped: "AB\t\rC" becomes "ABC".
                while (i < barcode.Value.Length)
                {
                    if (barcode.Value[i] < ' ' && barcode.Value[i] > '\0')
                    {
                        barcode.Value = barcode.Value.Remove(i, 1);
                    }
                    else
                    {
                        i++;
                    }
                }

                // A '$' anywhere makes the barcode a field list. The first character is dropped,
                // then the rest is split on '$', so "$A$B" gives ["A", "B"].
                if (barcode.Value.Contains("$"))
                {
                    fieldValue = barcode.Value.Remove(0, 1).Split('$');
                }
                else if (!barcode.Value.StartsWith("PP ", StringComparison.CurrentCultureIgnoreCase))
                {
                    // Values that start with "PP " (in any case) are skipped above. For DISCARD,
                    // the first character is dropped and the rest is split on '%': "DISCARD%3"
                    // gives "ISCARD" and "3", so discard becomes 3. A value with no '%' or a
                    // non-numeric count throws, and nothing in this method catches it.
                    if (barcode.Value.StartsWith("DISCARD"))
                    {
                        string[] discardInfo = barcode.Value.Remove(0, 1).Split('%');
                        discard = int.Parse(discardInfo[1]);
                    }
                    else
                    {
                        // The keyword is the text before the first space and the value is
                        // everything after it, so it may itself contain spaces.
                        if (barcode.Value.Contains(' '))
                        {
                            string barcodeFirstKeyword = barcode.Value.Substring(0, barcode.Value.IndexOf(' '));
                            string barcodeValue = barcode.Value.Substring(barcode.Value.IndexOf(' ') + 1);
                            // "ZZ Batch7" sets the batch separator and batchName to "Batch7". "ZZ
                            // " with nothing after it sets only the separator.
                            if (barcodeFirstKeyword == "ZZ")
                            {
                                batchSeparator = barcodeFirstKeyword;
                                if (barcodeValue.Length > 0)
                                    batchName = barcodeValue;
                            }
                            else if (barcodeFirstKeyword == "XX")
                            {
                                // An XX barcode marks a new document and, when it carries text,
                                // also names it.
                                documentSeparator = barcodeFirstKeyword;

                                if (barcodeValue.Length > 0)
                                    docName = barcodeValue;
                            }
                            else if (barcodeFirstKeyword == "YY")
                            {
                                // A YY barcode marks a new document and keeps the current document
                                // name.
                                documentSeparator = barcodeFirstKeyword;
                            }
                            else if (detectUnknownBarcode)
                            {
                                // Any other keyword counts as a separator only when
                                // detectUnknownBarcode is set. The whole barcode text then serves
                                // as both the separator and the document name.
                                documentSeparator = barcode.Value;
                                docName = barcode.Value;
                            }
                            else
                            {
                                // With detection off, an unknown keyword clears any separator set
                                // by an earlier barcode in the same list.
                                documentSeparator = "";
                            }
                        }
                        else if (detectUnknownBarcode)
                        {
                            // A value with no space, including a bare "ZZ", is handled as unknown
                            // here. With detection off it changes nothing.
                            documentSeparator = barcode.Value;
                            docName = barcode.Value;
                        }
                    }
                }
            }
        }

        public static string GetUniqueBatchName(string batchName)
        {
            // Names are checked against the copy of Batches that CopyList returns.
            List<Batch> existingBatches = CopyList(Batches);
            bool found = false;
            int serialNumber = 0;
            string name;

            do
            {
                //This code will look through the batches in existingBatches list
                //if there is any Batch Name that is the same as batchName,
                //it will attach "_serialNumber" until it no longer finds any Batches
                //with the same name.
                //Example: C4_001, C4_002(if serialNumber = 0), C4_001_1, C4_001_2(if serialNumber = 1). etc.
                name = batchName;
                if (serialNumber > 0)
                {
                    name = batchName + "_" + serialNumber;
                }

                // The name comparison is exact and case-sensitive. With "C4" and "C4_1" taken, the
                // loop tries C4, then C4_1, and returns "C4_2".
                if (existingBatches.Find(item => item.Name == name) != null)
                {
                    serialNumber++;
                    found = false;
                }
                else
                {
                    found = true;
                }

            } while (!found);

            return name;
        }

        /// <summary>
        /// Uniqueness is checked only against the documents in the given batch. The same name in
        /// another batch does not count.
        /// </summary>
        public static string GetUniqueDocumentName(Batch batch, string docName, string docPrefix, ScanMode scanMode)
        {
            bool found = false;
            int serialNumber = 0;
            string name;

            do
            {
                //This code will look through the documents in current batch
                //if there is any Doc Name that is the same as docName,
                //it will attach "_serialNumber" until it no longer finds any Docs
                //with the same name.
                //Example: C4_Doc001, C4_Doc002(if serialNumber = 0), C4_Doc001_1, C4_Doc001_2(if serialNumber = 1). etc.
                name = docName;
                if (serialNumber > 0)
                {
                    name = docName + "_" + serialNumber;
                }
                // The comparison is exact and case-sensitive. The first untaken candidate,
                // starting with docName unchanged, is returned.
                if (batch.Documents.Find(item => item.Name == name) != null)
                {
                    serialNumber++;
                    found = false;
                }
                else
                {
                    found = true;
                }

            } while (!found);

            return name;
        }

        /// <summary>
        /// Returns one more than the highest page number found in front-image file names. The name
        /// is read as two leading characters, then the number, then "F.": "AB12F.tif" gives 12, so
        /// the result is 13. With no usable names the result is 1.
        /// </summary>
        public static int GetNextPageName(Batch batch)
        {
            int pageName = 0;
            string pageNo = "";

            foreach (Document doc in batch.Documents)
            {
                foreach (Page page in doc.Pages)
                {
                    if (!string.IsNullOrEmpty(page.ScanImage.FrontFileName))
                    {
                        try
                        {
                            // A name shorter than two characters, or one without "F.", throws
                            // inside the try and is skipped by the empty catch. A non-numeric
                            // middle part is skipped the same way.
                            pageNo = page.ScanImage.FrontFileName.Substring(2);
                            pageNo = pageNo.Substring(0, pageNo.IndexOf("F."));
                            if (pageName < int.Parse(pageNo))
                                pageName = int.Parse(pageNo);
                        }
                        catch { }
                    }
                }
            }

            pageName++;

            return pageName;
        }


        /// <summary>
        /// ProcessBarcode1
        /// </summary>
        public static void ProcessBarcode1(List<DbAcquire.Barcode> barcodes, ref string batchSeparator, ref string docName, ref string documentSeparator, bool detectUnknownBarcode)
        {
            // A simpler parser than ProcessBarcode: it strips no control characters, has no '$' or
            // DISCARD handling, and takes only the first space-separated token as the keyword.
            foreach (DbAcquire.Barcode barcode in barcodes)
            {
                string[] tokens = barcode.Value.Split(' ');
                // String.Split always returns at least one element, so this test always passes.
                if (tokens.Length > 0)
                {
                    if (tokens[0] == "ZZ")
                    {
                        // Unlike ProcessBarcode, ZZ here sets only the batch separator and never a
                        // batch name.
                        batchSeparator = tokens[0];
                    }
                    else
                    {
                        if (tokens[0] == "XX")
                        {
                            // Only the second token becomes the name, so "XX My Doc" gives "My".
                            if (tokens.Length > 1)
                                docName = tokens[1];
                            documentSeparator = tokens[0];
                        }
                        else if (tokens[0] == "YY")
                        {
                            documentSeparator = tokens[0];
                        }
                        else if (detectUnknownBarcode)
                        {
                            // Unknown barcodes set the fixed separator "unknown" instead of the
                            // barcode text.
                            documentSeparator = "unknown";
                        }
                        else
                        {
                            documentSeparator = "";
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Builds an empty batch table with string Expected and Actual columns and an integer
        /// status.
        /// </summary>
        public static DataTable CreateBatchCheckingTable()
        {
            DataTable tbl = new DataTable(BATCH_TABLE_NAME);

            tbl.Columns.Add(BATCH_ID_F, typeof(string));
            tbl.Columns.Add(NAME_F, typeof(string));
            tbl.Columns.Add(STATUS_F, typeof(int));
            tbl.Columns.Add("Expected", typeof(string));
            tbl.Columns.Add("Actual", typeof(string));

            // Making the batch id the primary key means adding a second row with the same id
            // throws a ConstraintException.
            DataColumn[] pk = new DataColumn[1];
            pk[0] = tbl.Columns[BATCH_ID_F];
            tbl.PrimaryKey = pk;

            return tbl;
        }

        public static DataTable CreateDocumentCheckingTable()
        {
            // The document table has no primary key and stores status as a string, unlike the
            // integer status column of the batch table.
            return new DataTable(DOCUMENT_TABLE_NAME)
            {
                Columns =
                {
                    {DOCUMENT_ID_F, typeof(string)},
                    {BATCH_ID_F, typeof(string)},
                    {NAME_F, typeof(string)},
                    {STATUS_F, typeof(string)}
                }
            };
        }

        /// <summary>
        /// Makes a copy by serializing the whole object graph with BinaryFormatter and reading it
        /// back. Every type reached must be serializable, or Serialize throws. The caller gets an
        /// object and has to cast it.
        /// </summary>
        public static object CopyList(object source)
        {
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            System.Runtime.Serialization.Formatters.Binary.BinaryFormatter formatter =
                new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            formatter.Serialize(stream, source);
            stream.Position = 0;
            return formatter.Deserialize(stream);
        }

        public static string ConvertUKToLocalDate(string s)
        {
            try
            {
                // Only the first tab-separated field is treated as a date. The other fields are
                // joined back unchanged.
                string[] arr = s.Split('\t');
                // The field is read in en-GB order, so "03/04/..." means day 3, month 4. It is
                // then written as a short date in the current culture. Any parse failure returns
                // the input unchanged.
                DateTime date = DateTime.Parse(arr[0], System.Globalization.CultureInfo.GetCultureInfo("en-gb"));
                arr[0] = date.ToShortDateString();
                return String.Join("\t", arr);
            }
            catch
            {
                return s;
            }
        }

        public static string ConvertLocalToUKDate(string s)
        {
            try
            {

                // Parses in the current culture and writes day/month/year without leading zeros,
                // so day 5 of month 7 becomes "5/7/" plus the year. Any time part is dropped, and
                // unparsable text comes back as it was.
                DateTime dt = DateTime.Parse(s);
                return String.Format("{0}/{1}/{2}", dt.Day, dt.Month, dt.Year);
            }
            catch
            {
                return s;
            }

        }

        public static List<DbAcquire.Page> ScanImage(DbAcquire.DbImageAcquire dbImageAcquire, string sourcesFolder, string sourceName, bool duplexByDefault, bool lookForBarcode,
            bool singlePage, string targetFolder, bool colorPermitted, bool configure)
        {
            // Passes every argument straight through to ImageAcquire and returns its page list.
            DbAcquire.DbImageAcquire dbAcq = dbImageAcquire;
            List<DbAcquire.Page> pages = dbAcq.ImageAcquire(sourcesFolder, sourceName, duplexByDefault, lookForBarcode,
                singlePage, targetFolder, colorPermitted, configure);

            return pages;
        }

        public static string MakeCopyFile(string filename)
        {
            FileInfo fileInfo = new FileInfo(filename);
            // The copy goes into the user's ApplicationData folder. Its name is the current tick
            // count plus the original extension, and its full path is returned.
            string profileDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
            filename = profileDirectory + "\\" + DateTime.Now.Ticks + fileInfo.Extension;
            // CopyTo is called without overwrite, so it throws if that path already exists or the
            // source file is missing.
            fileInfo.CopyTo(filename);
            return filename;
        }

        /// <summary>
        /// Shows a dialog over a copy of the selected batch, document or page. The copy is trimmed
        /// so only the selected item remains, and the view mode matches the type of the selection.
        /// </summary>
        public static void ViewImage(object selectedObjs)
        {
            frmViewBatch batchDetail = new frmViewBatch();
            Batch batch = selectedObjs as Batch;
            List<Batch> copiedBatches = new List<Batch>();
            List<Batch> batches = new List<Batch>();
            // When selectedObjs is none of Batch, Document or Page, the dialog gets an empty batch
            // list.
            if (batch != null)
            {
                batches.Add(batch);
                copiedBatches = DbScannerHelper.CopyList(batches);
                batchDetail.viewImageMode = ViewImageMode.Batch;
            }

            Document document = selectedObjs as Document;
            if (document != null)
            {
                batches.Add(document.ParentBatch);
                copiedBatches = DbScannerHelper.CopyList(batches);
                // Only documents with the selected name stay in the copied batch.
                copiedBatches[0].Documents.RemoveAll(item => item.Name != document.Name);
                batchDetail.viewImageMode = ViewImageMode.Document;
            }

            Page page = selectedObjs as Page;
            if (page != null)
            {
                document = page.ParentDocument;
                batches.Add(document.ParentBatch);
                copiedBatches = DbScannerHelper.CopyList(batches);
                copiedBatches[0].Documents.RemoveAll(item => item.Name != document.Name);
                // After the document filter, Documents[0] is the selected document. Its pages are
                // then filtered down to the selected page name.
                copiedBatches[0].Documents[0].Pages.RemoveAll(item => item.Name != page.Name);
                batchDetail.viewImageMode = ViewImageMode.Page;
            }

            batchDetail.batches = copiedBatches;
            batchDetail.ShowDialog();
        }

        public static Page RescanImage(DbAcquire.DbImageAcquire dbImageAcquire, bool fromMainScreen, Page page, bool isFront, string fileName, DbImageViewer.uctlImageViewer imv)
        {
            // Without an active scan source it shows an error and returns null instead of the
            // page.
            if (string.IsNullOrEmpty(ActiveScanSource))
            {
                ZALBEREN.Infrastructure.Common.MessageBoxEx.MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("SelectScanSource"), Application.ProductName);
                return null;
            }
            //add the page images into the targetdirectory
            string sourceFolder = SourceFolder;
            string sourceName = ActiveScanSource;
            string imageFolder = SourceTarget;

            // Scans exactly one page, simplex, without barcode reading, colour or source
            // configuration, into the configured target folder.
            List<DbAcquire.Page> l = ScanImage(dbImageAcquire, sourceFolder, sourceName, false, false, true, imageFolder, false, false);

            if (l.Count > 0)
            {
                // Only the front image of the first page is used. It overwrites fileName and the
                // scanned file is then deleted.
                DbAcquire.Page dbAcqPage = l[0];
                FileInfo info = new FileInfo(dbAcqPage.FrontFileName);
                info.CopyTo(fileName, true);
                info.Delete();
                // The viewer is reloaded only when the rescan was not started from the main
                // screen.
                if (!fromMainScreen)
                {
                    imv.CloseImage();
                    imv.FileName = fileName;
                    imv.RefreshImage();
                }
            }
            // Returns the same page it was given. The rescan itself only replaces the image file
            // on disk.
            return page;
        }


        public static List<DestinationField> BuildDefaultValue(List<DestinationField> destinationFields, string batchName, string docName)
        {
            List<DestinationField> dFs = new List<DestinationField>();
            foreach (DestinationField field in destinationFields)
            {
                // Each field is copied into a new DestinationField, so replacing placeholders
                // never changes the profile's own DefaultValue.
                DestinationField dF = new DestinationField();
                dF.BatchHeader = field.BatchHeader;
                dF.DataPropagation = field.DataPropagation;
                dF.DefaultValue = field.DefaultValue;
                dF.DisableOnViewScreen = field.DisableOnViewScreen;
                dF.DisplayName = field.DisplayName;
                dF.DocumentHeader = field.DocumentHeader;
                dF.FieldLogMsg = field.FieldLogMsg;
                dF.FieldlStatus = field.FieldlStatus;
                dF.FieldName = field.FieldName;
                dF.InputType = field.InputType;
                dF.ItemList = field.ItemList;
                dF.PassedServerLookup = field.PassedServerLookup;

                // Placeholders must match exactly, including case. ##DATEEXT1## combines the short
                // date and the short time with a space between them.
                switch (dF.DefaultValue)
                {
                    case "##DATE##":
                        {
                            dF.DefaultValue = DateTime.Now.ToShortDateString();
                            break;
                        }
                    case "##DATEEXT1##":
                        {
                            dF.DefaultValue = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString();
                            break;
                        }
                    case "##TIME##":
                        {
                            dF.DefaultValue = DateTime.Now.ToShortTimeString();
                            break;
                        }
                    case "##USER##":
                        {
                            dF.DefaultValue = m_dblilogon.GetUserName();
                            break;
                        }
                    case "##BATCHNAME##":
                        {
                            dF.DefaultValue = batchName;
                            break;
                        }
                    // ##FILENAME## is replaced with an empty string.
                    case "##FILENAME##":
                        {
                            dF.DefaultValue = "";
                            break;
                        }
                    default:
                        {
                            // Any other default is replaced by the batch name for batch-header
                            // fields, or by the document name for document-header fields. The
                            // batch header is checked first, and all other fields keep their
                            // configured default.
                            if (dF.BatchHeader)
                            {
                                dF.DefaultValue = batchName;
                            }
                            else if (dF.DocumentHeader)
                            {
                                dF.DefaultValue = docName;
                            }
                            break;
                        }
                }
                dFs.Add(dF);
            }
            return dFs;
        }

        public static bool ReadBatch(ref Batch batch, ref string batchErr)
        {
            string batchFile = Path.Combine(batch.Path, batch.Name);
            // If the batch file at Path\Name cannot be read, the batch is deleted with the
            // read-error message and the method returns false.
            if (!batch.Get(batchFile, false, ref batchErr))
            {
                batch.Delete(MessageFactory.GetString("Batch_Read_Error"));
                return false;
            }


            LockFile lfile = new LockFile();
            lfile.SetLockBatchId(DbScannerSetting, batch.Name);
            string sOwner = "";
            string sName = "";
            string sComputerName = "";
            int iAcquireAppID = 0;
            // A return value of 0 marks the batch as locked and stores the owner, name, app id and
            // computer joined by commas. Any other value leaves Locked as it was, and the method
            // returns true either way.
            int retval = lfile.CurrentSessionOwnsLock(ref sOwner, ref sName, ref iAcquireAppID, ref sComputerName);
            if (retval == 0)
            {
                batch.Locked = true;
                batch.LockData = sOwner + "," + sName + "," + iAcquireAppID + "," + sComputerName;
            }


            return true;
        }

        public static bool DbCSLookup(int connection, ref string fileName, string tag)
        {
            // Calls the four-argument DbCSLookup with 5 and treats any negative return as failure.
            int rc = DbCSLookup(connection, fileName, tag, 5);
            if (rc < 0) return false;
            return true;
        }

        public static bool ArchiveDefExists(int connection, string tableName)
        {
            int rc = DbCSHasServerDefFile(connection, tableName);

            // Only a positive return counts as an existing definition. Zero and negative values
            // give false.
            if (rc > 0)
                return true;
            return false;

        }

        public static bool PassServerForLookup(ScanProfile scanProfile, string fieldName)
        {
            // Only the first table of the profile is searched. A field that is missing there gives
            // false.
            DestinationField field = scanProfile.Tables[0].Fields.Find(item => item.FieldName == fieldName);
            if ((field != null) && field.PassedServerLookup)
            {
                return true;
            }
            else return false;
        }

        public static void UpdateBatches(Batch originalBatch)
        {
            // The index found in Batches is also used for `_batches`, so both lists have to hold
            // the same batches in the same order. A name not found in Batches changes nothing.
            int batchIndex = Batches.FindIndex(item => item.Name == originalBatch.Name);
            if (batchIndex >= 0)
            {
                Batches[batchIndex] = originalBatch;
                _batches[batchIndex] = originalBatch;
            }
        }

        public static bool ExportBatches(Batch batch)
        {
            string originalStatePath = "";
            string targetPath = "";
            // Export runs only if the batch is safe to edit and the lock succeeds. Otherwise the
            // method returns true without exporting.
            if (SafeToEditBatch(batch, originalStatePath))
            {
                if (LockBatch(batch, originalStatePath))
                {
                    BatchRecordEditingEvent(batch.Name, originalStatePath);

                    // The export stamp uses a day/month/year date and a 12-hour time without an
                    // AM/PM marker. The stamp is set and logged before the target folder is
                    // chosen.
                    batch.ExportDate = string.Format("{0:dd/MM/yyyy}", DateTime.Now);
                    batch.ExportTime = string.Format("{0:hh:mm:ss}", DateTime.Now);
                    batch.ExportUser = m_dblilogon.GetUserName();
                    batch.LogExport();

                    // Silent mode always uses SilentModeExportDir. Otherwise the folder depends on
                    // whether the profile's destination is DbCapture.
                    if (!isSilentMode)
                    {
                        if (batch.Profile.Destination == DestinationType.DbCapture)
                        {
                            targetPath = BatchExportToDbCaptureFolder;
                        }
                        else
                        {
                            targetPath = BatchExportToDbArchiveFolder;
                        }
                    }
                    else
                    {
                        targetPath = SilentModeExportDir;
                    }

                    // The result of Export is returned only on this path.
                    return batch.Export(targetPath);
                }
            }
            return true;
        }

        public static void AppendText(string fileName, string data)
        {
            // Opens the file in append mode, creating it if it does not exist. An empty data
            // string opens the file but writes nothing.
            using (StreamWriter sw = new StreamWriter(fileName,true))
            {
                if (data != "")
                    sw.WriteLine(data);
                sw.Dispose();
                sw.Close();
            }
        }

        public static void AppendErrorText(string data)
        {
            // Read Current Batch Fold
            string m_currentBatchFolder = "";
            // Errors are dropped silently when the batch folder cannot be resolved or the log
            // cannot be opened. This method must not throw, because SaveLog calls it from its
            // catch block.
            if (!GetBatchDir(ref m_currentBatchFolder))
            {
                return;
            }

            string errLog = Path.Combine(m_currentBatchFolder, ErrorLog);
            StreamWriter sw;
            try
            {
                sw = new StreamWriter(errLog, true);
            }
            catch
            {
                return;
            }
           
            using (sw)
            {
                if (data != "")
                    sw.WriteLine("[" + string.Format("{0:dd-MM-yyyy HH:mm:ss}", DateTime.Now) + "]: " + data.Replace("\r\n", ""));
                sw.Dispose();
                sw.Close();
            }
        }

        public static void DeletePage(Page pg)
        {
            // The page is removed from the live batch found by the names of its parent batch and
            // document. Every page in that document with the same name is removed.
            Batch batch = _batches.Find(item => item.Name == pg.ParentDocument.ParentBatch.Name);
            if (batch != null)
            {
                Document doc = batch.Documents.Find(item => item.Name == pg.ParentDocument.Name);
                if (doc != null)
                {
                    doc.Pages.RemoveAll(item => item.Name == pg.Name);
                }
            }
        }


        public static int GetDbCaptureDataType(string name, ProfileData profileCapture)
        {
            // Returns the data type of the first field with an exactly matching name, or 0 when
            // none matches.
            foreach (FieldData fieldCapture in profileCapture.Fields)
            {
                if (name == fieldCapture.Name)
                {
                    return fieldCapture.DataType;
                }
            }

            return 0;
        }

        public static string GetNextItem(string processedToolbarName)
        {
            // Returns the name of the toolbar after the given one in `oneClickToolbars`, or ""
            // when the name is not found or is the last one.
            int index = DbScannerHelper.oneClickToolbars.FindIndex(item => item.Name == processedToolbarName);
            if (index >= 0 && index + 1 < DbScannerHelper.oneClickToolbars.Count)
            {
                return DbScannerHelper.oneClickToolbars[index + 1].Name;
            }
            return "";
        }

        #endregion
    }
}

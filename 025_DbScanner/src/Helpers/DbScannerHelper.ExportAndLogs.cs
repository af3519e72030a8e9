/*
 * Holds the scanner's shared static settings and helpers: folder and server settings, batch
 * export, recursive folder copying, per-profile log bookkeeping that counts batches, documents,
 * pages and page sides and sets batch states, and plain-text log writing, followed by the enums
 * and small data classes the scanner uses. ExportToServer gathers DocExportInfo items from the
 * export folders and either shows them in a modal form or, in silent mode, passes them straight to
 * ProcessExport. ProcessExport sends each item, then lowers the matching profile log's counts and
 * saves it. WriteLogBatch and UpdateLogBatch both reload the profile logs through
 * GetAllProfilesLog first, then read or add entries in m_profilesLog, change batch states through
 * UpdateBatchesStatus and persist through SaveProfilesLog. The static fields isSilentMode,
 * _batches, m_profilesLog and oneClickToolbars are shared by all of these methods.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms.VisualStyles;
using System.Xml.Serialization;
using DbArchiveExport;
using DbScanner.BusinessEntities;
using DBQuery.BusinessLogic;
using Infragistics.Win;
using System.Collections.Generic;
using DbScanner.Helpers;
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Text;
using System.Drawing.Printing;
using Infragistics.Win.UltraWinGrid;
using System.Drawing.Imaging;
using System.IO;
using System.Net.Security;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinToolbars;
using DbCapCommon;
using Infragistics.Win.UltraWinSchedule;
using System.Xml.Serialization;
using ZALBEREN.Globalization;
using DBQuery.BusinessLogic;
using SyriRia;
using System.Web.Services;
using System.Xml.Xsl;       //-V603
using System.Xml.Linq;      //-V603
using System.Xml;







namespace DbScanner.Helpers
{
    public static partial class DbScannerHelper
    {

        #region "Variable Declaration"

        /// <summary>
        /// These public static strings start out equal to their own names and can be reassigned.
        /// ExportToServer and GetBatchDir treat BatchExportToDbArchiveFolder,
        /// BatchExportToDbCaptureFolder and BatchScanningFolder as directory paths, and GetBatchDir
        /// returns false while BatchScanningFolder does not name an existing directory.
        /// </summary>
        public static string BatchDeletedFolder = "BatchDeletedFolder";
        public static string BatchExportToDbArchiveFolder = "BatchExportToDbArchiveFolder";
        public static string BatchExportToDbCaptureFolder = "BatchExportToDbCaptureFolder";
        public static string BatchExportedToDbArchiveFolder = "BatchExportedToDbArchiveFolder";
        public static string BatchExportedToDbCaptureFolder = "BatchExportedToDbCaptureFolder";
        public static string BatchPrefix = "BatchPrefix";
        public static string BatchScanningFolder = "BatchScanningFolder";
        public static int DbArchivePort = 31417;
        public static string DbArchiveServer = "DbArchiveServer";
        public static string DbCaptureServer = "DbCaptureServer";
        public static string DefaultFileImportFolder = "DefaultFileImportFolder";
        public static string DefaultScanProfile = "DefaultScanProfile";
        public static string DefaultScanSource = "DefaultScanSource";
        /// <summary>
        /// The scan profile and source slots start empty and are only given values by assignment.
        /// </summary>
        public static string ScanProfile1 = "";
        public static string ScanProfile2 = "";
        public static string ScanSource1 = "";
        public static string ScanSource2 = "";
        /// <summary>
        /// Stays null until some caller assigns a progress form.
        /// </summary>
        public static frmProgress progressBar = null;
        public static bool EnableRC5Encryption = false;
        /// <summary>
        /// Starts at 0, and no member of the GroupBy enum has the value 0, since GroupBy starts at
        /// 1.
        /// </summary>
        public static int MakeGroupBy = 0;
        private static int mNextBatchNumber = 0;
        public static int NextBatchNumber = 0;
        public static string ProductVersion = "";

        /// <summary>
        /// Holds a registry path under HKEY_CURRENT_USER as a plain string. The key names that
        /// follow are also plain strings.
        /// </summary>
        public static string DbScannerSetting = @"HKEY_CURRENT_USER\Software\ExampleVendor\DbScanner"; //19527
        public static string ShowScanProfileOnStartup = "ShowScanProfileOnStartup";  //19527
        public static string DefaultSource = "DefaultSource";
        public static string DbScannerLog = "DbScanner.log";
        public static string ErrorLog = "error.log";


        /// <summary>
        /// These session and business objects are created once, when the class is first used, and
        /// every caller of DbScannerHelper shares them.
        /// </summary>
        public static DbLoginLib.Session m_dblilogon = new DbLoginLib.Session();
        static private ServerBC _serverBC = new ServerBC();
        static private SessionBC _sessionBC = new SessionBC();
        static private DocumentTypeBC _documentTypeBC = new DocumentTypeBC();

        public static bool isConnectDbArchive = false;
        public static int m_userAdminLevel = 0;

        // These are temporary variables, returned in the wcfClientService to be populate here.
        static private string m_server = "localhost";
        static private int m_port = 31450;
        static private DbCapCommon.wcfClientService m_wcfconnection = null;
        /// <summary>
        /// A single Profiles instance shared by every caller. GetProfileNameByDisplayName searches
        /// it by index.
        /// </summary>
        public static DbCapCommon.Profiles m_profiles = new DbCapCommon.Profiles();
        public static object m_remoteClient = null;
        public static object m_filetransfer = null;
        static private DbCapRemote.DbCapClassFactoryDef m_dbcapClassFactory = null;

        static private int m_serverVersion = 0;
        static private int m_clientVersion = 100;
        static private int m_dbliversion = 1;
        static private string m_licenseNumber = "";
        static private string m_companyName = "";
        static private bool m_lineLevelEnabled = false;
        static private int m_permissions = 0;


        public static bool isConnectDbCapture = true;

        public static string ValidateAction = "";
        #endregion

        public static bool m_CanAccessDbCapture = true;

        //Variable to hold the user data xml when the user logs in
        public static string userXML = "";

        // Shortcut Keys
        public static List<OneClickToolbar> oneClickToolbars = new List<OneClickToolbar>();

        #region "Silent Mode Handling"

        /// <summary>
        /// When true, GetBatchDir uses silentModeBatchDir, ExportToServer scans exportFrom and
        /// skips the dialog, and ProcessExport never touches its grid.
        /// </summary>
        public static bool isSilentMode = false;
        public static string silentModeBatchDir = "";
        #endregion

        /// <summary>
        /// The in-memory batch list that UpdateLogBatch searches by name. A batch named in a
        /// profile log but missing here is treated as gone and is dropped from that log.
        /// </summary>
        private static List<Batch> _batches = new List<Batch>();

        static private List<ScanProfile> _scanProfiles = new List<ScanProfile>();



        #region "Export Batch to Db Archive Functions"
        /// <summary>
        /// Returns every export item found, even when none were processed. In silent mode, items
        /// are processed at once with a null grid. Otherwise they go to frmExportForm, which is
        /// shown modally. Each call writes a timestamp to DbArchiveExport.log inside exportFrom.
        /// </summary>
        public static List<DocExportInfo> ExportToServer(List<Batch> batches, string exportFrom)
        {
            DocExportManager docExportManager = new DocExportManager();
            Log log = new Log(Path.Combine(exportFrom, "DbArchiveExport.log"));
            log.LogTime();

            List<DocExportInfo> list = new List<DocExportInfo>();

            // In silent mode the archive scan reads exportFrom instead of the configured archive
            // folder. Each ScanExportDirectory call receives the list built so far and returns it
            // with more items appended.
            if (!String.IsNullOrEmpty(BatchExportToDbArchiveFolder))
            {
                list = docExportManager.ScanExportDirectory(list, batches, isSilentMode ? exportFrom : BatchExportToDbArchiveFolder, log, false);
            }
            if (!String.IsNullOrEmpty(BatchExportToDbCaptureFolder))
            {
                // The capture folder is skipped when it equals the archive folder, ignoring case,
                // so the same directory is not scanned twice and its items are not listed twice.
                if (string.IsNullOrEmpty(BatchExportToDbArchiveFolder) || !BatchExportToDbArchiveFolder.Equals(BatchExportToDbCaptureFolder, StringComparison.CurrentCultureIgnoreCase))
                {
                    list = docExportManager.ScanExportDirectory(list, batches, BatchExportToDbCaptureFolder, log, false);
                }
            }
            if (list != null && list.Count > 0)
            {
                // ProcessExport runs only when at least one item was found, which it relies on
                // because it reads list[0].
                if (!isSilentMode)
                {
                    // Display the exports in a modal window.
                    frmExportForm frm = new frmExportForm();
                    frm.list = list;
                    // ShowDialog blocks until the form closes, so the list is returned only after
                    // the user has finished with it.
                    frm.ShowDialog();
                }
                else
                {
                    // Process in silent mode.
                    ProcessExport(list, docExportManager, null, log);
                }
            }
            return list;
        }




        #endregion

        #region "Copy File Information"
        /// <summary>
        /// Copy all files from one folder to another
        /// </summary>
        /// <param name="source"></param>
        /// <param name="target"></param>
        public static void CopyAll(DirectoryInfo source, DirectoryInfo target)
        {
            // Paths are compared ignoring case, and copying a folder onto itself returns at once.
            // Only an exact full-path match is caught, so a target nested inside the source is not
            // detected here.
            if (source.FullName.ToLower() == target.FullName.ToLower())
            {
                return;
            }

            // Check if the target directory exists, if not, create it.
            if (Directory.Exists(target.FullName) == false)
            {
                // The target is created first so that CopyTo has a folder to write into.
                Directory.CreateDirectory(target.FullName);
            }

            // Copy each file into it's new directory.
            foreach (FileInfo fi in source.GetFiles())
            {
                // The overwrite flag is true, so files that already exist in the target are
                // replaced without warning.
                fi.CopyTo(Path.Combine(target.ToString(), fi.Name), true);
            }

            // Copy each subdirectory using recursion.
            foreach (DirectoryInfo diSourceSubDir in source.GetDirectories())
            {
                // CreateSubdirectory succeeds even when the subfolder already exists. The
                // recursion then goes as deep as the source tree.
                DirectoryInfo nextTargetSubDir =
                    target.CreateSubdirectory(diSourceSubDir.Name);
                CopyAll(diSourceSubDir, nextTargetSubDir);
            }
        }

        #endregion
     

        #region "Log Functions"

        /// <summary>
        /// Builds or updates one ProfileLog from a set of batches. If a batch already has a log,
        /// its stored totals replace the running ones. Otherwise document and page counts are added
        /// up from the batches themselves. Under page count checking, a mismatch with expectedBatch
        /// marks every batch in listBatch Invalid. For example, expected 1/3/10 against actual
        /// 1/3/9 batches, documents and pages makes them Invalid. An empty table writes nothing.
        /// </summary>
        public static void WriteLogBatch(Hashtable listBatch, ExpectedBatch actualBatch, ExpectedBatch expectedBatch, int actPageSides, int actDiscardPageSides)
        {
            if (listBatch.Count == 0)
            {
                return;
            }
            DbScanner.Helpers.DbScannerHelper.GetAllProfilesLog();

            // NumOfBatch starts as the batch count, but it is overwritten if any batch already has
            // a profile log.
            actualBatch.NumOfBatch = listBatch.Count;
            actualBatch.NumOfDocument = 0;
            actualBatch.NumOfPage = 0;

            InvalidBatch bat = new InvalidBatch();
            List<InvalidBatch> invalBatArray = new List<InvalidBatch>();

            ProfileLog profLog = null;
            ScanProfile profile = new ScanProfile();
            String warning = "";

            foreach (object key in listBatch.Keys)
            {
                Batch batch = (Batch)listBatch[key];
                bat = new InvalidBatch();
                bat.Name = batch.Name;
                invalBatArray.Add(bat);

                // When several batches each have a log, every match overwrites the totals, so the
                // last batch visited decides the counts used below.
                profLog = GetProfileLogByBatch(batch.Name);
                if (profLog != null)
                {
                    actualBatch.NumOfBatch = profLog.ActBatch;
                    actualBatch.NumOfDocument = profLog.ActDoc;
                    actualBatch.NumOfPage = profLog.ActPage;
                    expectedBatch.NumOfBatch = profLog.ExpBatch;
                    expectedBatch.NumOfDocument = profLog.ExpDoc;
                    expectedBatch.NumOfPage = profLog.ExpPage;
                }
                else
                {
                    // This runs only for batches without a log, so the document and page counts
                    // add up across those batches.
                    actualBatch.NumOfDocument += batch.Documents.Count;
                    foreach (Document doc in batch.Documents)
                    {
                        actualBatch.NumOfPage += doc.Pages.Count;
                    }
                }

                // Reassigned on every pass, so the log is tied to the profile of whichever batch
                // the Hashtable enumerates last. That order does not follow the order of
                // insertion.
                profile = FindProfile(batch.ProfileName);
            }

            ProfileLog newLog = new ProfileLog(profile.ProfileId);

            newLog.ActBatch = actualBatch.NumOfBatch;
            newLog.ActDoc = actualBatch.NumOfDocument;
            newLog.ActPage = actualBatch.NumOfPage;
            if (profile.PageCountChecking)
            {
                if (actualBatch.NumOfBatch != expectedBatch.NumOfBatch ||
                    actualBatch.NumOfDocument != expectedBatch.NumOfDocument || actualBatch.NumOfPage != expectedBatch.NumOfPage)
                {
                    foreach (object key in listBatch.Keys)
                    {
                        ((Batch)listBatch[key]).State = BatchState.Invalid;
                    }
                }
                newLog.ExpBatch = expectedBatch.NumOfBatch;
                newLog.ExpDoc = expectedBatch.NumOfDocument;
                newLog.ExpPage = expectedBatch.NumOfPage;
            }
            else
            {
                // Without page count checking, the expected totals are set to the actual ones, so
                // later comparisons never find a mismatch.
                newLog.ExpBatch = actualBatch.NumOfBatch;
                newLog.ExpDoc = actualBatch.NumOfDocument;
                newLog.ExpPage = actualBatch.NumOfPage;
            }

            if (profLog != null)
            {
                // Reusing the existing log's Id and invalid-batch list means SaveProfilesLog
                // receives the same log identity. Discarded pages build up across calls instead of
                // being replaced.
                newLog.Id = profLog.Id;
                newLog.PageSide = profLog.PageSide;
                newLog.InvalidBatches = profLog.InvalidBatches;
                newLog.DiscardedPage = profLog.DiscardedPage + actDiscardPageSides;

                List<string> batchNames = new List<string>();
                foreach (var item in profLog.InvalidBatches)
                {
                    batchNames.Add(item.Name);
                }

                // The batches named in the existing log become Invalid on any mismatch. On a match
                // they become Checked only when the profile checks page counts; otherwise their
                // state is left alone.
                if (newLog.ActBatch != newLog.ExpBatch || newLog.ActDoc != newLog.ExpDoc ||
                    newLog.ActPage != newLog.ExpPage)
                {
                    UpdateBatchesStatus(batchNames, BatchState.Invalid, ref warning);
                }
                else if (profile.PageCountChecking)
                {
                    UpdateBatchesStatus(batchNames, BatchState.Checked, ref warning);
                }
            }
            else
            {

                // For a new log, InvalidBatches lists every batch in listBatch, and the log is
                // registered in m_profilesLog before it is saved.
                newLog.InvalidBatches = invalBatArray;
                newLog.PageSide = actPageSides;
                newLog.DiscardedPage = actDiscardPageSides;    // Save the Discarded Pages to the DbCapture Log
                m_profilesLog.Add(newLog);
            }
            SaveProfilesLog(newLog, ref warning);
        }

        /// <summary>
        /// Turns each byte into the char with the same numeric code, with no text decoding. A UTF-8
        /// 'é' stored as bytes 0xC3 0xA9 comes back as two chars, 'Ã' and '©'.
        /// </summary>
        static private string ByteArrayToString(byte[] characters)
        {
            StringBuilder builder = new StringBuilder();
            for (int i = 0; i < characters.Length; i++)
            {
                builder.Append((char)characters[i]);
            }
            return builder.ToString();
        }

        /// <summary>
        /// Returns null both when the file does not exist and when reading it throws, so callers
        /// cannot tell the two cases apart.
        /// </summary>
        static public string GetLookupResultsFromFile(string filename)
        {
            if (!File.Exists(filename))
            {
                return null;
            }

            try
            {
                return ByteArrayToString(File.ReadAllBytes(filename));
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Windows line endings are reduced to '\n' before splitting, so a trailing newline leaves
        /// an empty last element: "a\r\nb\r\n" gives ["a", "b", ""]. A lone '\r' stays in the text.
        /// </summary>
        static public string[] GetLookupResultsFromFileAsArray(string filename)
        {
            string line = GetLookupResultsFromFile(filename);
            if (line == null)
            {
                return null;
            }
            line = line.Replace("\r\n", "\n");
            return line.Split('\n');
        }

        #endregion

        #region "Log Results to PROFILELOG table"

        /// <summary>
        /// Recomputes the actual totals for the log that covers batchName and resets the states of
        /// its batches. If no log covers the batch yet, a new one is created, but only when the
        /// batch is in _batches. Any exception is written to the error log through AppendErrorText
        /// and is not rethrown.
        /// </summary>
        public static void UpdateLogBatch(string batchName)
        {
            DbScanner.Helpers.DbScannerHelper.GetAllProfilesLog();
            try
            {
                ProfileLog profLog = null;
                ScanProfile profile = new ScanProfile();
                int actBatch = 0;
                int actDoc = 0;
                int actPage = 0;
                int actPageSides = 0;

                string warning = "";
                List<string> batch = new List<string>();

                profLog = GetProfileLogByBatch(batchName);
                List<InvalidBatch> invalArray = new List<InvalidBatch>();
                if (profLog != null)
                {
                    #region From ProfileLog
                    foreach (InvalidBatch invBatch in profLog.InvalidBatches)
                    {
                        // The log names its batches in InvalidBatches. Each name is looked up in
                        // _batches, and the first batch with that name is used.
                        Batch findBatch = _batches.Find(item => item.Name == invBatch.Name);
                        if (findBatch != null)
                        {
                            actBatch++;
                            actDoc += findBatch.Documents.Count;
                            foreach (Document doc in findBatch.Documents)
                            {
                                actPage += doc.Pages.Count;
                                foreach (Page page in doc.Pages)
                                {
                                    // A page side counts when its image file name is non-empty. A
                                    // page with both a front and a back file counts as 2, so two
                                    // pages, one two-sided and one front-only, give PageSide 3.
                                    if (page.ScanImage.FrontFileName != null && page.ScanImage.FrontFileName != "")
                                    {
                                        actPageSides++;
                                    }
                                    if (page.ScanImage.BackFileName != null && page.ScanImage.BackFileName != "")
                                    {
                                        actPageSides++;
                                    }
                                }

                            }
                            // After the loop, profile belongs to the last batch that was found. If
                            // none was found, it stays the new ScanProfile created above.
                            profile = findBatch.Profile;
                            batch.Add(findBatch.Name);
                        }
                        else
                        {
                            // Missing batches are collected and removed after the loop. Removing
                            // them inside the foreach over profLog.InvalidBatches would throw
                            // InvalidOperationException.
                            invalArray.Add(invBatch);
                        }
                    }

                    // The counts replace the stored ones instead of adding to them, because they
                    // were just recounted from every batch the log still covers.
                    profLog.ActBatch = actBatch;
                    profLog.ActDoc = actDoc;
                    profLog.ActPage = actPage;
                    profLog.PageSide = actPageSides;

                    foreach (InvalidBatch item in invalArray)
                    {
                        profLog.InvalidBatches.Remove(item);
                    }

                    //Then compare them with expectedBath, if expBatch is different, update the state for each batch 
                    //as Invalid
                    if (profile.PageCountChecking)
                    {
                        if (profLog.ActBatch != profLog.ExpBatch || profLog.ActDoc != profLog.ExpDoc ||
                            profLog.ActPage != profLog.ExpPage)
                        {
                            UpdateBatchesStatus(batch, BatchState.Invalid, ref warning);
                        }
                        else
                        {
                            UpdateBatchesStatus(batch, BatchState.Checked, ref warning);
                        }
                    }
                    else
                    {
                        // Without page count checking, expected is set equal to actual and every
                        // batch goes back to Unchecked.
                        profLog.ExpBatch = profLog.ActBatch;
                        profLog.ExpDoc = profLog.ActDoc;
                        profLog.ExpPage = profLog.ActPage;
                        UpdateBatchesStatus(batch, BatchState.Unchecked, ref warning);
                    }
                    SaveProfilesLog(profLog, ref warning);
                    #endregion
                }
                else
                {
                    //First just check whether we need to add the batch into ProfileLog
                    Batch foundBatch = _batches.Find(item => item.Name == batchName);
                    // A batch that is not in _batches produces no log and no state change.
                    if (foundBatch != null)
                    {
                        profLog = new ProfileLog(foundBatch.Profile.ProfileId);
                        actBatch++;
                        actDoc += foundBatch.Documents.Count;
                        foreach (Document doc in foundBatch.Documents)
                        {
                            actPage += doc.Pages.Count;
                            foreach (Page page in doc.Pages)
                            {
                                if (page.ScanImage.FrontFileName != null && page.ScanImage.FrontFileName != "")
                                {
                                    actPageSides++;
                                }
                                if (page.ScanImage.BackFileName != null && page.ScanImage.BackFileName != "")
                                {
                                    actPageSides++;
                                }
                            }

                        }
                        profile = foundBatch.Profile;
                        batch.Add(foundBatch.Name);

                        profLog.ActBatch = actBatch;
                        profLog.ActDoc = actDoc;
                        profLog.ActPage = actPage;
                        profLog.PageSide = actPageSides;
                        // A new log expects exactly what was counted, so it starts without a
                        // mismatch.
                        profLog.ExpBatch = profLog.ActBatch;
                        profLog.ExpDoc = profLog.ActDoc;
                        profLog.ExpPage = profLog.ActPage;

                        InvalidBatch inv = new InvalidBatch();
                        inv.Name = foundBatch.Name;
                        // The batch's own name goes into InvalidBatches, which is the list that
                        // the branch above and WriteLogBatch use to find the batches a log covers.
                        profLog.InvalidBatches.Add(inv);

                        BatchState newState = BatchState.Unchecked;
                        m_profilesLog.Add(profLog);
                        UpdateBatchesStatus(batch, newState, ref warning);
                        SaveProfilesLog(profLog, ref warning);
                    }
                }
            }
            catch (Exception ex)
            {
                // Record any error to the error log.
                AppendErrorText("UpdateLogBatch(): " + ex.Message);
            }
        }


        /// <summary>
        /// Finds the toolbar that belongs to the current state and returns Validated only when the
        /// toolbar right after it in oneClickToolbars is "tbiExport". Any other case returns the
        /// state unchanged. With toolbars [tbiScanImage, tbiExport], Unchecked gives Validated.
        /// Invalid never maps to a toolbar. A matched toolbar must not be the last one, since the
        /// code indexes i + 1.
        /// </summary>
        public static BatchState GetNextStatus(BatchState currentState)
        {
            int i = -1;
            if (currentState == BatchState.Unchecked)
            {
                i = oneClickToolbars.FindIndex(item => item.Name == "tbiScanImage");
            }
            else if (currentState == BatchState.Reviewed)
            {
                i = oneClickToolbars.FindIndex(item => item.Name == "tbiImageReview");
            }
            else if (currentState == BatchState.Checked)
            {
                i = oneClickToolbars.FindIndex(item => item.Name == "tbiAdjustDocumentPageCount");
            }
            else if (currentState == BatchState.Validated)
            {
                i = oneClickToolbars.FindIndex(item => item.Name == "tbiTagValidation");
            }

            //Start from the next
            if (i > -1)
            {
                OneClickToolbar toolbar = oneClickToolbars[i + 1];
                if (toolbar.Name == "tbiExport")
                {
                    return BatchState.Validated;
                }
            }
            return currentState;
        }

        /// <summary>
        /// Steps a batch back one stage according to its profile. Validated goes back to Reviewed
        /// if image review is required, else to Checked if page counts are checked, else to
        /// Unchecked. Reviewed goes back to Checked or Unchecked. Every other state, including
        /// Checked and Invalid, goes to Unchecked.
        /// </summary>
        public static BatchState GetPreStatus(Batch b)
        {
            BatchState currentState = b.State;
            if (currentState == BatchState.Validated)
            {
                if (b.Profile.ImageReviewRequired)
                {
                    return BatchState.Reviewed;
                }
                else if (b.Profile.PageCountChecking)
                {
                    return BatchState.Checked;
                }
                else
                {
                    return BatchState.Unchecked;
                }
            }
            else if (currentState == BatchState.Reviewed)
            {
                if (b.Profile.PageCountChecking)
                {
                    return BatchState.Checked;
                }
                else
                {
                    return BatchState.Unchecked;
                }
            }
            else
            {
                return BatchState.Unchecked;
            }
        }
        #endregion

        #region "Get Batch Name Functions"

        /// <summary>
        /// batchDir is assigned even when the method returns false, so callers get the path they
        /// would have used. True means the directory exists right now.
        /// </summary>
        public static bool GetBatchDir(ref string batchDir)
        {
            if (isSilentMode)
            {
                batchDir = silentModeBatchDir;
            }
            else
            {
                batchDir = BatchScanningFolder;
            }

            if (string.IsNullOrEmpty(batchDir) || !Directory.Exists(batchDir))
            {
                return false;
            }
            return true;
        }


        /// <summary>
        /// A linear search over the profiles. The first profile whose display name matches wins,
        /// and an empty string means no match.
        /// </summary>
        public static string GetProfileNameByDisplayName(string displayName)
        {
            for (int i = 0; i < m_profiles.Count; i++)
            {


                if (m_profiles.GetProfileDisplayName(i) == displayName)
                {
                    return m_profiles.GetProfileName(i);
                }
            }
            return "";
        }

        #endregion

        public static void ProcessExport(List<DocExportInfo> list, DocExportManager listDoc, UltraGrid gvExportList, Log log)
        {
            // list must hold at least one item, because list[0] is read before the loop.
            // verfyBatch starts as the first item's batch and is passed by reference to
            // BuildToDbcsblobItem, which can change it.
            string verfyBatch = list[0].Batch;
            bool alertLater = false;
            string warning = "";
            // Reloading the profile logs first means the decrements below apply to the stored
            // counts.
            ReadProfilesLog();
            ProfileLog profLog = null;
            List<string> readySendToExportBatches = new List<string>();

            for (int i = 0; i < list.Count; i++)
            {
                // Each item writes to its own log file in the parent of its folder, chosen by
                // server type, so the log passed in is replaced and not used for processing. The
                // item's Folder must have a parent directory.
                DirectoryInfo directory = new DirectoryInfo(list[i].Folder);
                if (list[i].ServerType == "DbCapture")
                {
                    log = new Log(Path.Combine(directory.Parent.FullName, "DbCaptureExport.log"));
                    listDoc.ProcessDocument(list[i], list[i].Batch, directory, log);
                }
                else
                {
                    log = new Log(Path.Combine(directory.Parent.FullName, "DbArchiveExport.log"));
                    listDoc.BuildToDbcsblobItem(list[i], ref verfyBatch, ref alertLater, log);
                }

                // Status is read after processing, so only items that reached "OK" change the
                // counts.
                if (list[i].Status == "OK")
                {
                    if (!readySendToExportBatches.Contains(list[i].Batch))
                    {
                        readySendToExportBatches.Add(list[i].Batch);
                    }
                    List<string> batchName = new List<string>();
                    batchName.Add(list[i].Batch);

                    profLog = m_profilesLog.GetByBatchName(batchName);
                    if (profLog != null)
                    {
                        // Each exported item removes one document and its pages and sides from the
                        // log. Expected is set equal to actual, so no mismatch is reported. For
                        // example, ActDoc 5 and ActPage 20 with a 4-page item become 4 and 16, and
                        // ExpDoc and ExpPage become 4 and 16.
                        profLog.ActDoc = profLog.ActDoc - 1;
                        //Exported batch can change TotalPage, so ActPage should be adjusted too.
                        profLog.ActPage = profLog.ActPage - list[i].Pages;
                        //Exported doc can change TotalSides, so PageSide should be adjusted too.
                        profLog.PageSide = profLog.PageSide - list[i].Sides;
                        //Should setting ExpDoc equal to ActDoc to prevent generating Warning for red texts
                        profLog.ExpDoc = profLog.ActDoc;
                        //Should setting ExpPage equal to ActPage to prevent generating Warning for red texts
                        profLog.ExpPage = profLog.ActPage;
                    }
                }
                // Outside silent mode the grid must be non-null and must have a row at index i for
                // every item.
                if (!isSilentMode)
                {
                    gvExportList.DataBind();
                    gvExportList.ActiveRowScrollRegion.ScrollRowIntoView(gvExportList.Rows[i]);
                    gvExportList.Refresh();
                }
            }
            // Each batch with at least one exported item is handled once here: it is dropped from
            // its log's batch list and the batch counts fall by one. The log is saved even when
            // the name was not found in that list.
            foreach (string batchName in readySendToExportBatches)
            {
                List<string> batchNames = new List<string>();
                batchNames.Add(batchName);
                profLog = m_profilesLog.GetByBatchName(batchNames);
                if (profLog != null)
                {
                    List<InvalidBatch> invalBatchArray = profLog.InvalidBatches;
                    InvalidBatch batch = invalBatchArray.Find(item => item.Name == batchName);
                    if (batch != null)
                    {
                        profLog.InvalidBatches.Remove(batch);
                        profLog.ActBatch = profLog.ActBatch - 1;
                        profLog.ExpBatch = profLog.ActBatch;
                    }

                    SaveProfilesLog(profLog, ref warning);
                }
            }
            listDoc.ClienUpLast(list);
        }

        /// <summary>
        /// Remove "Property Accepts:" string from the error message before display on UI.
        /// </summary>
        /// <param name="s"></param>
        /// <param name="fieldName"></param>
        /// <returns></returns>
        public static string FormatError(string s, string fieldName)
        {
            // Keeps the text from the first CRLF onward, drops everything up to and including the
            // first colon after it, then replaces each remaining colon with the field name and ":
            // ". "Bad value\r\nProperty Accepts: digits" with "Amount" gives " digits". Text
            // without a CRLF only has its colons replaced: "Invalid: x" gives "InvalidAmount:  x".
            int idx = s.IndexOf("\r\n");
            if (!idx.Equals(-1))
            {
                s = s.Substring(idx);
                int idx1 = s.IndexOf(":");
                if (!idx1.Equals(-1))
                {
                    s = s.Substring(idx1 + 1);
                }
            }
            s = s.Replace(":", fieldName + ": ");
            return s;
        }


        #region error writing and parsing code
        //19729 - debug export process
        public static void WriteSystemEvent(string filePath, string strmsg, int id, int type)
        {
            // Reads the "debug" registry value, which defaults to 0. A Windows event is written
            // only when it is 1, while the log file entry is always written.
            int iDbArchiveExportDebug = SyriRia.RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbCaptureExport\Settings", "debug", 0);
            if (iDbArchiveExportDebug == 1)
            {
                DbCapCommon.EventViewer.WriteWindowsEvent(strmsg, "DbCapture", id, type);
            }

            WriteLogFile(filePath, strmsg, type);
        }

        /// <summary>
        /// An empty path writes nothing. A missing file is created before the try block, so a
        /// failure to create it reaches the caller, while failures during the write are swallowed.
        /// The type codes 1, 2 and 4 match the numeric values of EventLogEntryType Error, Warning
        /// and Information. Any other code leaves the type text empty.
        /// </summary>
        public static void WriteLogFile(string filePath, string msg, int type)
        {

            if (!string.IsNullOrEmpty(filePath))
            {
                if (!File.Exists(filePath))
                {
                    // create the file, then foce close
                    FileStream fs = new FileStream(filePath, FileMode.OpenOrCreate, FileAccess.ReadWrite);
                    // The handle is closed at once so that the StreamWriter below can open the
                    // file.
                    fs.Close();
                }
                try
                {

                    string strType = string.Empty;

                    switch (type)
                    {
                        case 1:
                            strType = "Error";
                            break;
                        case 4:
                            strType = "Information";
                            break;
                        case 2:
                            strType = "Warning";
                            break;
                        default:
                            break;
                    }

                    // The append flag is true, so each call adds a blank line, a timestamp, the
                    // type and the message, followed by a separator line.
                    StreamWriter sw = new StreamWriter(filePath, true);
                    sw.WriteLine();
                    sw.WriteLine("Date/Time     : " + DateTime.Now.ToString());
                    sw.WriteLine("Log Entry Type: " + strType);
                    sw.WriteLine("Message       : " + msg);
                    sw.WriteLine("**********************************************************************");
                    sw.Flush();
                    sw.Close();
                }
                catch
                { }
            }

        }

        #endregion



    }
}

namespace DbCapAdmin
{
    /// <summary>
    /// Holds one field definition read from a flat string array.
    /// </summary>
    public class FieldData
    {
        public int Hidden
        {
            get { return m_hidden; }
            set { m_hidden = value; }
        }

        public int DataType
        {
            get
            {

                return m_datatype;
            }
            set
            {
                m_datatype = value;
            }
        }

        public int DataLocation
        {
            get
            {

                return m_datalocation;
            }
            set
            {
                m_datalocation = value;
            }
        }

        public string Name
        {
            get
            {
                return m_name;
            }
            set
            {
                m_name = value;
            }
        }

        public string DisplayName
        {
            get
            {
                return m_displayname;
            }
            set
            {
                m_displayname = value;
            }
        }

        /// <summary>
        /// Reads five consecutive entries from dataidx, in the order name, display name, location,
        /// data type, hidden, and moves dataidx past them. A record starting at 0 leaves dataidx at
        /// 5, ready for the next one. At least five entries must remain.
        /// </summary>
        public void SetData(string[] strdata, ref int dataidx)
        {
            int x = 0;

            m_name = strdata[dataidx++];
            m_displayname = strdata[dataidx++];
            // A value that fails to parse keeps the field's previous value, but the index still
            // advances, so the following records stay aligned.
            if (int.TryParse(strdata[dataidx++], out x))
            {
                m_datalocation = x;
            }
            if (int.TryParse(strdata[dataidx++], out x))
            {
                m_datatype = x;
            }
            if (int.TryParse(strdata[dataidx++], out x))
            {
                m_hidden = x;
            }
        }


        #region private
        private string m_name = "";
        private string m_displayname = "";
        private int m_datatype;
        private int m_datalocation;
        private int m_hidden;
        #endregion
    }

    /// <summary>
    /// SetData fills only the state and the two display messages. TcbCount, OnHoldCount and Visible
    /// change only through their setters.
    /// </summary>
    public class dbcStateData
    {
        #region public
        public bool Visible
        {
            get
            {
                return visible;
            }
            set
            {
                visible = value;
            }
        }

        public int TcbCount
        {
            get
            {
                return tcbcount;
            }
            set
            {
                tcbcount = value;
            }
        }

        public int OnHoldCount
        {
            get
            {
                return onholdcount;
            }
            set
            {
                onholdcount = value;
            }
        }

        public int State
        {
            get
            {
                return m_state;
            }
            set
            {
                m_state = value;
            }
        }

        public string TbcDisplayMessage
        {
            get
            {

                return m_tbcdisplaymessage;
            }
            set
            {
                m_tbcdisplaymessage = value;
            }
        }

        public string OnHoldDisplayMessage
        {
            get
            {

                return m_onholddisplaymessage;
            }
            set
            {
                m_onholddisplaymessage = value;
            }
        }

        /// <summary>
        /// Reads three entries, state, tbc message and on-hold message, and advances dataidx by 3.
        /// An unparsable state keeps its old value.
        /// </summary>
        public void SetData(string[] strdata, ref int dataidx)
        {
            int x = 0;

            if (int.TryParse(strdata[dataidx++], out x))
            {
                m_state = x;
            }
            m_tbcdisplaymessage = strdata[dataidx++];
            m_onholddisplaymessage = strdata[dataidx++];
        }


        #endregion

        #region private
        private int m_state;
        private string m_tbcdisplaymessage = "";
        private string m_onholddisplaymessage = "";

        private int tcbcount;
        private int onholdcount;
        private bool visible;

        #endregion
    }




}

namespace DbScanner.Properties 
{
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        /// <summary>
        /// ApplicationSettingsBase.Synchronized wraps the single instance for thread-safe access,
        /// and Default always returns this same wrapper.
        /// </summary>
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default
        {
            get
            {
                return defaultInstance;
            }
        }
    }
}


namespace DbScanner
{
    /// <summary>
    /// Numbering starts at 1, so Document is 2, Profile is 3, Destination is 4 and Page is 5. No
    /// member has the value 0.
    /// </summary>
    public enum GroupBy
    {
        Batch = 1,
        Document,
        Profile,
        Destination,
        Page
    }


    #region Delegate Declaration
    /// <summary>
    /// Delegates that hand a freshly loaded collection to whoever subscribes.
    /// </summary>
    public delegate void ReloadScanProfiles(ScanProfiles profiles);
    public delegate void ReloadDocumentSets(DocumentSets docSets);
    public delegate void ReloadDocuments(List<DocumentSetDetail> documentList);
    #endregion

}
namespace DbScanner.Helpers
{
    /// <summary>
    /// ViewImageMode - specifies whether to view document-by-document or page-by-page 
    /// </summary>
    public enum ViewImageMode { Batch, Document, Page }

    /// <summary>
    /// TransformCommands - mark what type of transform command this is. 
    /// </summary>
    enum TransformCommands
    {
        /// <summary>
        /// The implicit values run from 0 to 7, so TCMD_UNKNOWN is also the default value of an
        /// unset variable.
        /// </summary>
        TCMD_UNKNOWN,
        TCMD_ADD_DOC,
        TCMD_FAX,
        TCMD_EMAIL,
        TCMD_PRINT,
        TCMD_LOOKUP,
        TCMD_VALIDATE,
        TCMD_MILTIPRINT

    }


    /// <summary>
    /// XmlEnum makes XmlSerializer write and read "0" to "3" instead of the member names. Stored
    /// XML therefore depends on these Name strings: members can be renamed, but changing a Name
    /// breaks reading existing data.
    /// </summary>
    [Serializable]
    public enum DestinationType
    {
        [XmlEnum(Name = "0")]
        DbArchive,
        [XmlEnum(Name = "1")]
        DbCapture,
        [XmlEnum(Name = "2")]
        Indeterminate,
        [XmlEnum(Name = "3")]
        DocumentSet
    }

    /// <summary>
    /// Serialized as "0" to "3" through XmlEnum, so the Name strings, not the member order, must
    /// stay stable.
    /// </summary>
    [Serializable]
    public enum TagValidationType
    {
        [XmlEnum(Name = "0")]
        Manual,
        [XmlEnum(Name = "1")]
        Auto,
        [XmlEnum(Name = "2")]
        Both,
        [XmlEnum(Name = "3")]
        None
    }

    /// <summary>
    /// Serialized as "0" and "1". Any new member needs its own distinct Name.
    /// </summary>
    [Serializable]
    public enum SeparationType
    {
        [XmlEnum(Name = "0")]
        Barcode,
        [XmlEnum(Name = "1")]
        PageNum
    }

    /// <summary>
    /// The XML form uses the Name strings "0" to "3", independent of the members' numeric values.
    /// </summary>
    [Serializable]
    public enum FieldInputType
    {
        [XmlEnum(Name = "0")]
        Text,
        [XmlEnum(Name = "1")]
        Date,
        [XmlEnum(Name = "2")]
        DropdownCombo,
        [XmlEnum(Name = "3")]
        DropdownList
    }





    /// <summary>
    /// The values are explicit, so reordering members does not change the stored numbers.
    /// </summary>
    public enum StatusCode
    {
        NOT_VERIFIED = 0,
        VERIFIED_SUCCESS = 1,
        INVALID = 2,
        VERIFIED_AUTO = 3
    }

    /// <summary>
    /// Each member stands for a multiple of 90 degrees, serialized as "0" to "3".
    /// </summary>
    [Serializable]
    public enum ScanRotation
    {
        [XmlEnum(Name = "0")]
        Rotation_0,
        [XmlEnum(Name = "1")]
        Rotation_90,
        [XmlEnum(Name = "2")]
        Rotation_180,
        [XmlEnum(Name = "3")]
        Rotation_270
    }

    public enum ScanMode
    {
        AppendToBatch,
        AppendToDocument,
        AppendToPage,
        CreateNewBatch,
        OneClick
    }

    /// <summary>
    /// GetNextStatus and GetPreStatus move batches between these states. Invalid is set when page
    /// count checking finds a mismatch, and GetPreStatus sends it back to Unchecked.
    /// </summary>
    public enum BatchState
    {
        Unchecked,
        Reviewed,
        Checked,
        Validated,
        Invalid
    }

}
namespace DbArchiveExport
{
    /// <summary>
    /// DL has the value 0 and JL has the value 1.
    /// </summary>
    public enum DOCTYPE { DL, JL }
}

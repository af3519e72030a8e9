/*
 * Handles the fax queue on the client: filtering and access checks on Fax entries, parsing request
 * files into a FaxQueue, resubmitting requests left in the work directory, and thin wrappers over
 * DbCSFaxLib for queue, audit, cover, image and start/stop calls. Server calls use either the
 * shared SolviFenConstants.hServer handle or a connection passed in by the caller. Settings such
 * as the display filter and per-fax report messages go through SystemSettingHelper under the
 * FAX_QUEUE, Reporting, ReportOK and ReportFail sections, keyed by a fax's ControlId. Image
 * retrieval downloads a page into a temporary file and converts it with DbCSImageLib.Fax2Tif
 * before returning the converted path.
 */
namespace SolviFen.DataAccess
{
    using System;
    using System.IO;
    using System.Collections.Generic;

    using SolviFen.BusinessEntities;

    /// <summary>
    /// Data Access Component for Fax Queue
    /// </summary>
    public class FaxDAC
    {
        #region String match

        /// <summary>
        /// String matching
        /// </summary>
        /// <param name="filter">filter string</param>
        /// <param name="colCompare">column comparer</param>
        /// <param name="fax">Fax</param>
        /// <returns>string match</returns>
        private bool StringMatch(string filter, string colCompare, Fax fax)
        {
            // The column name picks which Fax field is compared; a column name that matches none
            // of the constants falls back to ToName, the same as TO_NAME.
            string matchFrom = string.Empty;

            if (colCompare.Equals(SolviFenConstants.TO_NAME))
            {
                matchFrom = fax.ToName;
            }
            else if (colCompare.Equals(SolviFenConstants.FROM_NAME))
            {
                matchFrom = fax.FromName;
            }
            else if (colCompare.Equals(SolviFenConstants.TO_FAX_NO))
            {
                matchFrom = fax.Phone;
            }
            else if (colCompare.Equals(SolviFenConstants.DATE_SENT))
            {
                // Date and time parts are joined without zero padding, so a minute value of 7
                // appears as 7 rather than 07 and a filter must be written the same way.
                matchFrom = string.Format(
                                "{0} {1}",
                                fax.Day + "/" + fax.Month + "/" + fax.Year, 
                                fax.Hour + ":" + fax.Minute);
            }
            else if (colCompare.Equals(SolviFenConstants.COMPANY_NAME))
            {
                matchFrom = fax.Company;
            }
            else if (colCompare.Equals(SolviFenConstants.FAX_SUBJECT))
            {
                matchFrom = fax.FaxSubject;
            }
            else if (colCompare.Equals(SolviFenConstants.FAX_GROUP))
            {
                matchFrom = fax.FaxGroup;
            }
            else if (colCompare.Equals(SolviFenConstants.REQUEST_ID))
            {
                // The request id is zero-padded to at least five digits, so FaxId 42 becomes 00042
                // and the filter 0004 matches it.
                matchFrom = string.Format(@"{0:00000}", fax.FaxId);
            }
            else if (colCompare.Equals(SolviFenConstants.FAX_PRINTER))
            {
                matchFrom = fax.Printer;
            }
            else if (colCompare.Equals(SolviFenConstants.FAX_COVER_SHEET))
            {
                matchFrom = fax.CoverFile;
            }
            else if (colCompare.Equals(SolviFenConstants.NUM_PAGES))
            {
                // Numeric fields are compared as their plain ToString text.
                matchFrom = fax.Pages.ToString();
            }
            else if (colCompare.Equals(SolviFenConstants.FAX_PRIORITY))
            {
                matchFrom = fax.Priority.ToString();
            }
            else if (colCompare.Equals(SolviFenConstants.USER_NAME))
            {
                matchFrom = fax.UserName;
            }
            else if (colCompare.Equals(SolviFenConstants.FAX_STATUS))
            {
                matchFrom = fax.FaxStatus;
            }
            else
            {
                matchFrom = fax.ToName;
            }

            // compare
            if (string.IsNullOrEmpty(filter))
            {
                return true;
            }
            else
            {
                // Substring test with IndexOf, which is case-sensitive: the filter "smith" does
                // not match "Smith".
                if (matchFrom.IndexOf(filter) >= 0)
                {
                    return true;
                }
            }

            return false;
        }
        #endregion

        /// <summary>
        /// Scans every file in the work directory and resubmits leftovers: .R_F and .REQ files go
        /// through ReProcessFaxSend, .RSF files through ReProcessFaxRequeue, and other extensions
        /// are ignored. The extension test is case-insensitive through ToUpper. The returned value
        /// is the status of the last file resubmitted, or 0 if none matched.
        /// </summary>
        public int CleanUpFailedFaxes()
        {
            int faxOK = 0;

            // Get list of files in the work directory
            DirectoryInfo d = new DirectoryInfo(SolviFenConstants.WorkDir);
            FileInfo[] faxDir = d.GetFiles();
            string extension = string.Empty;
            foreach (FileInfo found in faxDir)
            {
                extension = found.Extension.ToUpper();
                if (extension.Equals(".R_F") || extension.Equals(".REQ"))
                {
                    faxOK = ReProcessFaxSend(found);
                }
                else if (extension.Equals(".RSF"))
                {
                    faxOK = ReProcessFaxRequeue(found);
                }
            }
            return faxOK;
        }

        private int ReProcessFaxRequeue(FileInfo foundFileName)
        {
            // The first eight characters of the file name are taken as the request id that is
            // renamed and submitted.
            string baseName = foundFileName.Name.Substring(0, 8);
            // A file that already has the .RSB extension is not renamed; otherwise the file
            // becomes id.RSB before the id is submitted again.
            if (!foundFileName.Extension.ToUpper().Equals(".RSB"))
            {
                File.Move(Path.Combine(SolviFenConstants.WorkDir, foundFileName.Name), Path.Combine(SolviFenConstants.WorkDir, baseName + ".RSB"));
            }

            return FaxSendRequest(SolviFenConstants.hServer, SolviFenConstants.WorkDir, baseName);
        }

        private int ReProcessFaxSend(FileInfo foundFileName)
        {
            // Works from the eight-character id: the extensionless data file becomes id.FAX, any
            // id.sig is deleted, and the request file becomes id.REQ before resubmission.
            string baseName = foundFileName.Name.Substring(0, 8);
            string requestSigFile = Path.Combine(SolviFenConstants.WorkDir, string.Format("{0}.sig", baseName));
            string requestFaxFile = Path.Combine(SolviFenConstants.WorkDir, baseName);

            if (File.Exists(requestFaxFile))
            {
                // Each rename or delete is guarded by an existence check, so an entry with some of
                // its files already gone still gets resubmitted.
                File.Move(requestFaxFile, Path.Combine(SolviFenConstants.WorkDir, string.Format("{0}.FAX", baseName)));
            }

            if (File.Exists(requestSigFile))
            {
                File.Delete(requestSigFile);
            }

            // Files that already end in .REQ keep their name; .R_F files are renamed to .REQ.
            if (!foundFileName.Extension.ToUpper().Equals(".REQ"))
            {
                File.Move(Path.Combine(SolviFenConstants.WorkDir, foundFileName.Name), Path.Combine(SolviFenConstants.WorkDir, baseName + ".REQ"));
            }

            return FaxSendRequest(SolviFenConstants.hServer, SolviFenConstants.WorkDir, baseName);
        }

        public int FaxSendRequest(int server, string workDir, string fileId)
        {
            // Pass-through; the library status is returned unchanged.
            return DbCSFaxLib.DbCSFaxSendRequest(server, workDir, fileId);
        }

        #region Fax Accessible

        /// <summary>
        /// Access fax
        /// </summary>
        /// <param name="controlId">control id</param>
        /// <param name="unprotected">unprotected</param>
        /// <returns>true/false</returns>
        public bool FaxAccessible(string controlId, string unprotected)
        {
            // The result starts false and only a matching case sets it true; when nothing is
            // stored the display filter defaults to "1".
            bool accessible = false;

            // filter from registry
            string displayFilter = SystemSettingHelper.GetDbClientSettingString(
                                    SolviFenConstants.FAX_QUEUE,
                                    "Display Filter",
                                    AccessMode.PublicProfile,
                                    "1");

            // controlId could be null
            if (!string.IsNullOrEmpty(controlId))
            {
                // Filter "1" admits only faxes whose ControlId starts with this node's
                // three-character identifier; "2" only other nodes' faxes marked unprotected "1";
                // "3" own-node faxes plus any unprotected one; "4" everything. Any other stored
                // value denies access.
                switch (displayFilter)
                {
                    case "1": // only own node
                        // Example: with NodeIdentify ABC, ControlId ABC0001 passes and XYZ0001
                        // fails.
                        if (SolviFenConstants.NodeIdentify == controlId.Substring(0, 3))
                        {
                            accessible = true;
                        }

                        break;

                    case "2": // group fax - not own node
                        if (SolviFenConstants.NodeIdentify != controlId.Substring(0, 3) && unprotected == "1")
                        {
                            accessible = true;
                        }

                        break;

                    case "3": // current server only
                        if (SolviFenConstants.NodeIdentify == controlId.Substring(0, 3))
                        {
                            accessible = true;
                            // An own-node fax is already accessible, so the unprotected check is
                            // skipped.
                            break;
                        }

                        if (unprotected == "1")
                        {
                            accessible = true;
                        }

                        break;

                    case "4": // all faxes
                        accessible = true;
                        break;
                }
            }
            else
            {
                // Without a ControlId there is no node to compare, so only filter "3" with an
                // unprotected fax, or filter "4", grants access; filters "1" and "2" deny.
                switch (displayFilter)
                {
                    case "3": // current server only
                        if (unprotected == "1")
                        {
                            accessible = true;
                        }

                        break;

                    case "4": // all faxes
                        accessible = true;
                        break;
                }
            }

            return accessible;
        }
        #endregion
        #region Load Request File

        /// <summary>
        /// Load Request File
        /// </summary>
        /// <param name="fileName">file name</param>
        /// <returns>Fax Queue</returns>
        public FaxQueue LoadRequestFile(string fileName)
        {
            // Entries in the file are separated by lines that start with '-', and each other line
            // sets one field of the Fax being built.
            FaxQueue faxQueue = new FaxQueue();

            Fax fax = new Fax();

            // Read whole data (single line at a time)
            string line = string.Empty;
            int rCount = 0; // count number of lines
            using (StreamReader sr = new StreamReader(fileName))
            { 
                while ((line = sr.ReadLine()) != null)
                {
                    // skip blank lines
                    if (line.Length == 0)
                    {
                        continue;
                    }

                    // skip the first line
                    if (line == @"REQ:1.1")
                    {
                        // The REQ:1.1 header is skipped only on an exact match; any other text is
                        // treated as a field line.
                        continue;
                    }

                    // if the first character is ':'
                    if (line.Substring(0, 1) == ":")
                    {
                        // To get file name
                        SolviFenConstants.FaxSendTitle = line.Substring(1);
                        // The title goes into a shared static, so each later ':' line overwrites
                        // it and the last one wins.
                        continue;
                    }

                    // if the first character is '-'
                    if (line.Substring(0, 1) == "-")
                    {
                        // The finished Fax is added and a new one is started right away, so
                        // consecutive entries never share field values.
                        faxQueue.Add(fax);                    
                        fax = new Fax();
                        
                        rCount++;

                        continue;
                    }

                    // line processing
                    ProcessRequestFileFaxFields(fax, line);
                }

                // If there isn't trailing '-' at files end
                faxQueue.Add(fax);
                rCount++;

                sr.Close();
            }
            
            // If file don't have any lines (Throw exception)
            if (rCount == 0)
            {
                throw new ApplicationException("Unable to open file list " + fileName);
            }
           
            return faxQueue;
        }

        /// <summary>
        /// Parse reqeust fax fields
        /// </summary>
        /// <param name="fax">Fax</param>
        /// <param name="lineContents">line contents</param>
        private void ProcessRequestFileFaxFields(Fax fax, string lineContents)
        {
            // Line processing
            if (!string.IsNullOrEmpty(lineContents) && lineContents.ToCharArray().Length == 0)
            {
                return;
            }

            // The first character picks the field and the rest of the line is its value: "bWidget
            // Co" sets Company to "Widget Co".
            char c = lineContents.ToCharArray()[0];
            string data = lineContents.Substring(1);
            // Keys are case-sensitive ('c' sets ToName, 'C' sets HardCopy) and unknown keys are
            // ignored.
            switch (c)  
            {  
                case 'c':
                    fax.ToName = data;
                    break;
                case 'n':
                    fax.Phone = data;
                    break;
                case 'b':
                    fax.Company = data;
                    break;
                case 'p':
                    fax.Priority = data;
                    break;
                case 'q':
                    fax.Resolution = data;
                    break;
                case 'r':
                    fax.Mail = data;
                    break;
                case 'f':
                    fax.FromName = data;
                    break;
                case 'k':
                    fax.ContactNo = data;
                    break;
                case 'd':
                    // A 'd' or 't' line also sets SendNow; the date and time parts are parsed from
                    // the same value by SystemSettingHelper.
                    fax.SendNow = true;
                    fax.Day = SystemSettingHelper.ParseFaxDay(data.ToString());
                    fax.Month = SystemSettingHelper.ParseFaxMonth(data.ToString());
                    fax.Year = SystemSettingHelper.ParseFaxYear(data.ToString());
                    break; 
                case 't':
                    fax.SendNow = true;
                    fax.Hour = SystemSettingHelper.ParseFaxHour(data.ToString());
                    fax.Minute = SystemSettingHelper.ParseFaxMinute(data.ToString());
                    break;
                case 'a':
                    fax.FaxSubject = data;
                    break;
                case 'g':
                    fax.FaxGroup = data;
                    break;
                case 'h':
                    fax.CoverFile = data;
                    // 'h' turns the cover on with a file and 'x' turns it off, so whichever line
                    // comes later in an entry decides.
                    fax.Cover = true;
                    break;
                case 'x':
                    fax.Cover = false;
                    break;
                case 'e':
                    fax.Message = data;
                    break;
                case 'C':
                    fax.HardCopy = data;
                    break;
                case '+':
                    // Each '+' line appends one attachment, keeping the order they appear in the
                    // file.
                    fax.Attachments.Add(data);
                    break;
            }
        }
        #endregion

        /// <summary>
        /// Filtering of the fax queue
        /// </summary>
        /// <param name="searchParameter">search parameter</param>
        /// <param name="colCompare">column comparer</param>
        /// <param name="faxQueue">faxqueue</param>
        public void FilterQueue(string searchParameter, string colCompare, ref FaxQueue faxQueue)
        {
            // Every fax is visited and Filtered is set to the match result, so flags from an
            // earlier filter are always overwritten.
            foreach (Fax fax in faxQueue)
            {
                if (StringMatch(searchParameter, colCompare, fax))
                {
                    fax.Filtered = true;
                }
                else
                {
                    fax.Filtered = false;
                }
            }
        }

        public void SetDisplayFilter(int value)
        {
            // Writes the same "Display Filter" key that FaxAccessible and GetDisplayFilter read,
            // stored as text.
            SystemSettingHelper.WriteDbClientSetting(SolviFenConstants.FAX_QUEUE, "Display Filter", AccessMode.PublicProfile, value.ToString());
        }

        public int GetDisplayFilter()
        {
            // Reads the display filter as an int, 1 when unset, matching the "1" default
            // FaxAccessible uses.
            return SystemSettingHelper.GetDbClientSettingInt(
                                                    SolviFenConstants.FAX_QUEUE, 
                                                    "Display Filter", 
                                                    AccessMode.PublicProfile, 
                                                    1);
        }

        #region DbCSFax Operations

        /// <summary>
        /// This wrapper and the ones that follow pass their arguments straight to DbCSFaxLib and
        /// return its status unchanged.
        /// </summary>
        public int DbCSFaxQueue(int server, string queueFilterFixed, string queueFile)
        {
            return DbCSFaxLib.DbCSFaxQueue(server, queueFilterFixed, queueFile);
        }

        public int DbCSFaxGetLogFile(int server, int faxId, string faxLogFile)
        {
            return DbCSFaxLib.DbCSFaxGetLogFile(server, faxId, faxLogFile);
        }

        public int DbCSFaxStatus(int connection, string fileName)
        {
            return DbCSFaxLib.DbCSFaxStatus(connection, fileName);
        }

        public int DbCSFaxStart(int connection)
        {
            return DbCSFaxLib.DbCSFaxStart(connection);
        }

        public int DbCSFaxStop(int connection, int removeLocks)
        {
            return DbCSFaxLib.DbCSFaxStop(connection, removeLocks);
        }

        public int DbCSFaxCancel(int connection, int requestId)
        {
            return DbCSFaxLib.DbCSFaxCancel(connection, requestId);
        }

        public int DbCSFaxAgain(int connection, int requestId)
        {
            return DbCSFaxLib.DbCSFaxAgain(connection, requestId);
        }

        public int DbCSFaxRunDbAudit(int server, string auditStatusFile)
        {
            return DbCSFaxLib.DbCSFaxRunDbAudit(server, auditStatusFile);
        }

        public int DbCSFaxPrintDbAuditReport(int server, string fileName)
        {
            return DbCSFaxLib.DbCSFaxPrintDbAuditReport(server, fileName);
        }

        public int GetDbAuditReport(int server, string auditReportFile)
        {
            return DbCSFaxLib.DbCSFaxGetDbAuditReport(server, auditReportFile);
        }

        public int ProcessCover(string fileName, int index, ref string localFile)
        {
            // The temporary path comes from the index and the COV prefix and is handed back
            // through localFile before the download, so the caller receives it even when the
            // download fails.
            string tempFile = SystemSettingHelper.GetTemporaryFile(index, "COV");
            localFile = tempFile;
            return DbCSFaxLib.DbCSFaxGetCoverFile(SolviFenConstants.hServer, fileName, tempFile);
        }

        public int DbCSPutCoverFile(string serverFile, string localFile)
        {
            return DbCSFaxLib.DbCSFaxPutCoverFile(SolviFenConstants.hServer, serverFile, localFile);
        }

        public void UpdateFaxReportOk(Fax currentFax)
        {
            // Stores the success text (PopupMessage level 2) under ReportOK, keyed by the fax's
            // ControlId.
            SystemSettingHelper.WriteDbClientSetting(
                "ReportOK",
                currentFax.ControlId,
                AccessMode.PublicProfile,
                PopupMessage(2, currentFax));
        }

        public void UpdateFaxReportFail(Fax currentFax)
        {
            // Stores the failure text (PopupMessage level 1) under ReportFail, keyed by the fax's
            // ControlId.
            SystemSettingHelper.WriteDbClientSetting(
                "ReportFail",
                currentFax.ControlId,
                AccessMode.PublicProfile,
                PopupMessage(1, currentFax));
        }

        public int GetFaxReporting(string section, string iniFile)
        {
            int retVal;
            // Reads the Reporting value for a section from the given ini file; a missing or
            // non-numeric value gives -1.
            if (!int.TryParse(
                                    SystemSettingHelper.GetDbClientSettingString("Reporting", section, AccessMode.PublicProfile, "-1", iniFile),
                                    out retVal))
            {
                return -1;
            }

            return retVal;
        }

        public int GetFaxReporting(Fax currentFax)
        {
            int retVal;
            // Same as the overload above, but keyed by the fax's ControlId in the default settings
            // store.
            if (!int.TryParse(
                                    SystemSettingHelper.GetDbClientSettingString("Reporting", currentFax.ControlId, AccessMode.PublicProfile, "-1"),
                                    out retVal))
            {
                return -1;
            }

            return retVal;
        }

        public void UpdateFaxReporting(string fileId, int fileIndex, string popup)
        {
            // The key is the file id followed by a four-digit zero-padded index: id ABC with index
            // 7 gives ABC0007.
            SystemSettingHelper.WriteDbClientSetting(
                                    "Reporting", 
                                    string.Format("{0}{1:0000}", fileId, fileIndex), 
                                    AccessMode.PublicProfile, 
                                    popup);
        }

        public void DeleteFaxReporting(Fax currentFax)
        {
            // from registry
            SystemSettingHelper.DeleteDbClientSetting("Reporting", currentFax.ControlId, AccessMode.PublicProfile);
        }

        /// <summary>
        /// Builds the message as text segments that each end in ^m^; level 1 adds the failure
        /// reason, and any other level adds the success text with the send duration.
        /// </summary>
        private string PopupMessage(int level, Fax currentFax)
        {
            System.Text.StringBuilder strValue = new System.Text.StringBuilder();
            strValue.Append(string.Format(@"Your {0} page fax", currentFax.Pages));
            if (!string.IsNullOrEmpty(currentFax.FaxSubject))
            {
                strValue.Append(@" : ^m^");
                strValue.Append(@"    " + currentFax.FaxSubject + @"^m^");
                strValue.Append(@"to: ^m^");
            }
            else
            {
                strValue.Append(@"to: ^m^");
            }

            strValue.Append(@"   " + currentFax.ToName + @"^m^");
            strValue.Append(@"   (" + currentFax.Phone + @")^m^");

            if (!string.IsNullOrEmpty(currentFax.Company))
            {
                strValue.Append(@"   " + currentFax.Company + @"^m^");
            }

            strValue.Append(@"^m^");
            if (level == 1)
            {
                // The DateTime constructor throws ArgumentOutOfRangeException if the fax's date or
                // time fields are out of range, such as a month of 0.
                DateTime dt = new DateTime(currentFax.Year, currentFax.Month, currentFax.Day, currentFax.Hour, currentFax.Minute, 0);
                strValue.Append(string.Format(@"Failed ({0}) ^m^", currentFax.Fail));
                strValue.Append(string.Format(@"on {0} at {1}^m^", dt.Date.ToString(), dt.TimeOfDay));
            }
            else
            {
                DateTime dt = new DateTime(currentFax.Year, currentFax.Month, currentFax.Day, currentFax.Hour, currentFax.Minute, 0);
                strValue.Append(@"Was sent successfully^m^");
                strValue.Append(string.Format(@"on {0} at {1}^m^", dt.Date.ToString(), dt.TimeOfDay.ToString()));
                // FaxTime is inserted as-is as the number of seconds.
                strValue.Append(string.Format(@"It took {0} seconds^m^", currentFax.FaxTime));
            }

            strValue.Append(@"^m^");

            return strValue.ToString();            
        }
        #endregion

        #region Image Functions

        public int DbCSFaxGetImageList(int connection, int faxId, ref int minFileNo, ref int maxFileNo)
        {
            // minFileNo and maxFileNo receive the range of image file numbers for the fax, for use
            // with DbCSFaxGetImageFile.
            return DbCSFaxLib.DbCSFaxGetImageList(connection, faxId, ref minFileNo, ref maxFileNo);
        }

        public string DbCSFaxGetImageFile(int connection, int faxId, int fileNo, ref bool haveFaxImages)
        {
            System.Text.StringBuilder faxFile = new System.Text.StringBuilder(256);
            System.Text.StringBuilder tmpFile = new System.Text.StringBuilder(256);

            string tempPath = SystemSettingHelper.AllocateTemporaryDirectory();
            // The raw page goes into an F-prefixed temporary file and the converted page into a
            // T-prefixed one, both named from the page number and fax id.
            SystemSettingHelper.GetTempFileName(tempPath, "F" + fileNo.ToString(), faxId, faxFile);
            SystemSettingHelper.GetTempFileName(tempPath, "T" + fileNo.ToString(), faxId, tmpFile);

            int retVal = DbCSFaxLib.DbCSFaxGetImageFile(connection, faxId, fileNo, faxFile.ToString());
            // A nonzero library result counts as having images; haveFaxImages is then set true
            // even if conversion fails, and is left unchanged otherwise.
            if (retVal != 0)
            {
                // Image conversion - fax2tif
                haveFaxImages = true;
                int iRetVal = DbCSImageLib.Fax2Tif(faxFile.ToString(), tmpFile.ToString());
                // The converted path is returned only when Fax2Tif returns 0; every other outcome
                // gives null.
                if (iRetVal == 0)
                {
                    return tmpFile.ToString();
                }
            }

            return null;
        }
        #endregion
    }
}

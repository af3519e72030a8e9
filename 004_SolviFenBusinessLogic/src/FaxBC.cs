using System;
using System.IO;
using System.Collections.Generic;
using System.Text;
using System.Diagnostics;
using SolviFen.DataAccess;
using SolviFen.BusinessEntities;
using ZALBEREN.Globalization;
using System.Collections;

namespace SolviFen.BusinessLogic
{
    /// <summary>
    /// Facade over FaxDAC. Its own logic parses the server's queue file into Fax records and maps
    /// status codes to localised text.
    /// </summary>
    public class FaxBC
    {
        FaxDAC _dac = new FaxDAC();
        /// <summary>
        /// The public field and the property expose the same flag. It is false while ReadFaxQueue
        /// runs and after any failed read, and true only after a successful read.
        /// </summary>
        public bool _IsQueueAccessed = false;
        public bool IsQueueAccessed
        {
            get { return _IsQueueAccessed; }
            set { _IsQueueAccessed = value; }
        }

        /// <summary>
        /// Set Display Filter in registry 
        /// </summary>
        /// <param name="value">Display Filter value</param>
        public void SetDisplayFilter(int value)
        {
            _dac.SetDisplayFilter(value);
        }

        /// <summary>
        /// Get Display Filter Value 
        /// </summary>
        /// <returns> Display Filter Value</returns>
        public int GetDisplayFilter()
        {
            return _dac.GetDisplayFilter();
        }

        /// <summary>
        /// Filter Queue
        /// </summary>
        /// <param name="searchParameters">searchParameters</param>
        /// <param name="colCompare">column to compare</param>
        /// <param name="faxes">Faxes </param>
        public void FilterQueue(string searchParameters, string colCompare, ref FaxQueue faxes)
        {
            _dac.FilterQueue( searchParameters, colCompare, ref faxes);
        }
        /// <summary>
        /// Clean Up Failed Faxes
        /// </summary>
        /// <returns>failed fax count</returns>
        public int CleanUpFailedFaxes()
        {
            return _dac.CleanUpFailedFaxes();
        }

        /// <summary>
        /// Read Fax Queue status
        /// </summary>
        /// <param name="server">int server</param>
        /// <param name="faxQuery">faxQuery</param>
        /// <param name="errorLevel">errorLevel</param>
        /// <param name="errorMessage">errorMessage</param>
        /// <param name="faxQueue">faxQueue</param>
        /// <param name="filterChar">filterChar</param>
        /// <param name="filterFaxQueue">filterFaxQueue</param>
        /// <returns>Whether read success</returns>
        public bool ReadFaxQueue(int server,
            string faxQuery,
            ref int errorLevel,
            ref string errorMessage,
            ref FaxQueue faxQueue,
            string filterChar,
            ref FaxQueue filterFaxQueue)
        {
            // The flag is reset first so that every early return below leaves it false.
            _IsQueueAccessed = false;
            StringBuilder path = new StringBuilder(256);
            string pathBuf = SystemSettingHelper.AllocateTemporaryDirectory();
            // A zero result means no temp name was produced. The error levels tell causes apart:
            // -2 no temp file, -10 server call failed, -3 exception while reading, 1 invalid
            // record.
            int isSuccessed = SystemSettingHelper.GetTempFileName(pathBuf, "QUE", 1, path);
            if (isSuccessed == 0)
            {
                errorLevel = -2;
                return false;
            }
            StringBuilder queueFile = new StringBuilder(path.ToString().Trim());
            StringBuilder filterName = null;
            if (string.IsNullOrEmpty(faxQuery))
            {
                filterName = new StringBuilder(Convert.ToChar(34) + faxQuery + Convert.ToChar(34));
            }
            else
            {
                filterName = new StringBuilder(faxQuery);
            }
            // The server writes the queue into queueFile. A negative result is a failure. Zero
            // means there is nothing to read, which still counts as success with both lists
            // untouched.
            int faxQueueResult = _dac.DbCSFaxQueue(server, filterName.ToString(), queueFile.ToString());
            if (faxQueueResult < 0)
            {
                errorLevel = -10;
                return false;
            }

            if (faxQueueResult != 0)
            {

                try
                {
                    string strLine = string.Empty;
                    // Encoding.Default is the system ANSI code page on .NET Framework, so the file
                    // is read with that code page rather than UTF-8.
                    using (StreamReader f = new StreamReader(queueFile.ToString(), Encoding.Default))
                    {
                        bool bBackSlashProc = false;
                        while ((strLine = f.ReadLine()) != null)
                        {
                            // A line holding only "=" is a marker, not a record. Every record
                            // after it has its text fields unescaped, because the flag never
                            // resets within the file.
                            if (strLine.Equals("="))
                            {
                                bBackSlashProc = true;
                            }
                            else
                            {
                                // Status and fax id sit unquoted before the first quote, and every
                                // later field is quoted. Splitting on '"' therefore puts values at
                                // odd indexes 1, 3 … 45. Example: C,123,"555","Acme" gives
                                // strArr[0]="C,123," and strArr[1]="555". A line with fewer than
                                // 46 parts throws and ends in errorLevel -3.
                                string[] strArr = strLine.Split('"');
                                string[] valueArr = new string[]
                                {
                            strArr[0].Split(',')[0],                               // 0 status
                            strArr[0].Split(',')[1],                               // 1 fax id
                            strArr[1],                                             // 2 phone
                            strArr[3],                                             // 3 company
                            strArr[5],                                             // 4 to
                            strArr[7],                                             // 5 from
                            strArr[9],                                             // 6 contact
                            strArr[11],                                            // 7 subject
                            strArr[13],                                            // 8 date
                            strArr[15],                                            // 9 time
                            strArr[17],                                            // 10 priority
                            strArr[19],                                            // 11 faxgroup
                            strArr[21],                                            // 12 resolution
                            strArr[23],                                            // 13 merge
                            strArr[25],                                            // 14 mergefile
                            strArr[27],                                            // 15 cover
                            strArr[29],                                            // 16 coverfile
                            strArr[31],                                            // 17 mail
                            strArr[33],                                            // 18 username
                            strArr[35],                                            // 19 hardcopy
                            strArr[37],                                            // 20 printer
                            strArr[39],                                            // 21 pages
                            strArr[41],                                            // 22 fax time
                            strArr[43],                                            // 23 unprotected
                            strArr[45]                                             // 24 control id
                                };

                                if (valueArr != null && valueArr.Length >= 24)
                                {
                                    // valueArr[23] and valueArr[24] are the unprotected and
                                    // control-id columns, and they decide whether this node may
                                    // see the record.
                                    string cheStatus = valueArr[0];
                                    string strFaxStatus = valueArr[24];
                                    string strMajorStatus = valueArr[23];
                                    string strFaxId = valueArr[1];

                                    //If this fax record is not created by current node, could not accessed and append to faxQueue List
                                    bool blfaxAccessible = _dac.FaxAccessible(strFaxStatus, strMajorStatus);
                                    // Records that are not accessible are skipped silently and are
                                    // not counted as errors.
                                    if (blfaxAccessible)
                                    {
                                        // The first record that fails to parse aborts the whole
                                        // read. Records already added stay in both lists.
                                        Fax record = ParseToValidFax(valueArr, bBackSlashProc);
                                        if (record != null)
                                        {
                                            faxQueue.Add(record);
                                            //append to FilterQueue
                                            if (filterChar.Contains(cheStatus))
                                            {
                                                filterFaxQueue.Add(record);
                                            }
                                        }
                                        else
                                        {
                                            if (!string.IsNullOrEmpty(errorMessage))
                                                errorMessage = "Invalid fax record for faxid " + strFaxId;
                                            errorLevel = 1;
                                            return false;
                                        }
                                    }
                                }
                            }
                        }
                        f.Close();
                    }
                }
                catch (Exception ex)
                {
                    // Any exception ends the read with errorLevel -3, and records added so far
                    // remain in the lists.
                    Console.Write("ReadFaxQueue error: " + ex.ToString());
                    errorLevel = -3;
                    return false;
                }

            }                      
            _IsQueueAccessed  = true;
            return true;
        }

        /// <summary>
        /// Returns null for an unrecognised status or a non-numeric integer field. Exceptions other
        /// than FormatException, such as overflow, propagate to ReadFaxQueue's catch.
        /// </summary>
        private Fax ParseToValidFax(string[] lineValues, bool bBackSlashProc)
        {
            Fax fax = new Fax();
            try
            {
                fax.FaxStatus = InterpretStatus(lineValues[0]);
                // An empty status text means the code was not recognised, so the record is
                // rejected before any other field is parsed.
                if (string.IsNullOrEmpty(fax.FaxStatus)) return null;
                fax.Fail = InterpretFailReason(lineValues[0]);
                fax.FaxId = Convert.ToInt32(lineValues[1]);               
                fax.Phone = lineValues[2];
                // Only the free-text fields (company, to, from, subject, user name) are unescaped.
                // Phone, contact and file fields are kept verbatim.
                fax.Company = bBackSlashProc ? DecodeDataFromFile(lineValues[3]) : lineValues[3];
                fax.ToName = bBackSlashProc ? DecodeDataFromFile(lineValues[4]) : lineValues[4];
                fax.FromName = bBackSlashProc ? DecodeDataFromFile(lineValues[5]) : lineValues[5];
                fax.ContactNo = lineValues[6];
                fax.FaxSubject = bBackSlashProc ? DecodeDataFromFile(lineValues[7]) : lineValues[7];
                fax.Day = SystemSettingHelper.ParseFaxDay(lineValues[8]);
                fax.Month = SystemSettingHelper.ParseFaxMonth(lineValues[8]);
                fax.Year = SystemSettingHelper.ParseFaxYear(lineValues[8]);
                fax.Hour = SystemSettingHelper.ParseFaxHour(lineValues[9]);
                fax.Minute = SystemSettingHelper.ParseFaxMinute(lineValues[9]);
                fax.Priority = lineValues[10];
                fax.FaxGroup = lineValues[11];
                fax.Resolution = lineValues[12];
                // Merge and Cover are true only for the value 1. Any other number gives false, and
                // non-numeric text rejects the record.
                fax.Merge = (Convert.ToInt32(lineValues[13]) == 1) ? true : false;
                fax.MergeFile = lineValues[14];
                fax.Cover = (Convert.ToInt32(lineValues[15]) == 1) ? true : false;
                fax.CoverFile = lineValues[16];
                fax.Mail = lineValues[17];
                fax.UserName = bBackSlashProc ? DecodeDataFromFile(lineValues[18]) : lineValues[18];
                fax.HardCopy = lineValues[19];
                fax.Printer = lineValues[20];
                int pages = 0;
                // Pages is lenient: unparsable text leaves 0 instead of rejecting the record.
                Int32.TryParse(lineValues[21], out pages);
                fax.Pages = pages;
                fax.FaxTime = lineValues[22];
                fax.Unprotected = lineValues[23];
                fax.ControlId = lineValues[24];

                // The results are discarded. These conversions exist only so that non-numeric text
                // throws and the catch turns the record into null. The fields keep their string
                // form.
                Convert.ToInt32(fax.Priority); // assert fax.Priority is a valid integer
                Convert.ToInt32(fax.Mail); // assert fax.Mail is a valid interger, and so on...
                Convert.ToInt32(fax.Resolution);
                Convert.ToInt32(lineValues[23]); // lineValues[23]
            }
            catch (FormatException)
            {
                return null;
            }

            return fax;
        }

        /// <summary>
        /// Interpret Fail reason with a failed fax's status
        /// </summary>
        /// <param name="faxStatus">fax's status</param>
        /// <returns>Fail reason string</returns>
        private string InterpretFailReason(string faxStatus)
        {
            string result = string.Empty;
            // Codes with no failure meaning, including queued, sending and numeric retry counts,
            // give an empty reason. 'f' and 'x' both mean conversion failure; 'F' and 'X' mean
            // send failure.
            switch (faxStatus)
            {
                case "f":
                    result = MessageFactory.GetString("Failed_Durring_Conversion");
                    break;
                case "F":
                case "X":
                    result = MessageFactory.GetString("Failed_Durring_Send");
                    break;
                case "x":
                    result = MessageFactory.GetString("Failed_Durring_Conversion");
                    break;
                case "+":
                    result = MessageFactory.GetString("Failed_After_Max_Retries");
                    break;
                case "E":
                    result = MessageFactory.GetString("Faxed_Incomplete");
                    break;
                default:
                    result = string.Empty;
                    break;
            }
            return result;
        }

        /// <summary>
        /// Get this fax's status
        /// </summary>
        /// <param name="faxStatus">fax's status</param>
        /// <returns>fax's status string</returns>
        public string InterpretStatus(string faxStatus)
        {
            string result = string.Empty;
            int retryTimes = 0;
            // The codes are case-sensitive, and the same letter can mean different stages, e.g.
            // 'p' is converting and 'P' is sending.
            switch (faxStatus)
            {
                case "-":
                    result = MessageFactory.GetString("Faxed_OK");
                    break;
                case "C":
                    result = MessageFactory.GetString("Faxed_Queued");
                    break;
                case "+":
                case "F":
                case "f":
                    result = MessageFactory.GetString("Faxed_Failed");
                    break;
                case "X":
                case "x":
                    result = MessageFactory.GetString("Faxed_Cancelled");
                    break;
                case "p":
                    result = MessageFactory.GetString("Faxed_Converting");
                    break;
                case "P":
                    result = MessageFactory.GetString("Faxed_Sending");
                    break;
                case "E":
                    result = MessageFactory.GetString("Faxed_Incomplete");
                    break;
                case "L":
                    result = MessageFactory.GetString("Faxed_OnHold");
                    break;
                default:
                    // A numeric status of 1 or 2 means retrying. 0, 3 and above, and negative
                    // numbers fall through to processing. Non-numeric unknown codes give empty
                    // text, which makes ParseToValidFax reject the record. Example: "2" is
                    // retrying and "5" is processing.
                    if (Int32.TryParse(faxStatus, out retryTimes))
                    {
                        if (retryTimes > 0 && retryTimes < 3)
                        {
                            result = MessageFactory.GetString("Faxed_Retrying");
                            break;
                        }
                    }
                    else
                    {
                        result = string.Empty;
                        break;
                    }
                    result = MessageFactory.GetString("Faxed_Processing");
                    break;
            }
            return result;
        }

        /// <summary>
        /// Unescapes queue text: "\\" becomes "\", "\Q" becomes a double quote, any other "\x" pair
        /// is kept as is, and a lone trailing "\" is kept. Example: A\Qb\\c\n becomes A"b\c\n.
        /// Empty input is returned unchanged.
        /// </summary>
        private string DecodeDataFromFile(string value)
        {
            int i = 0;
            int len = value.Length;
            string strSubstring = string.Empty;
            string nextChar = string.Empty;
            string rStr = string.Empty;

            if (len == 0) return value;

            do
            {
                strSubstring = value.Substring(i, 1);
                if (strSubstring == @"\")
                {
                    if (i + 1 < len)
                    {
                        nextChar = value.Substring(i + 1, 1);
                        if (nextChar == @"\")
                        {
                            rStr += @"\";
                        }
                        else if (nextChar == "Q")
                        {
                            rStr += Convert.ToChar(34);
                        }
                        else
                        {
                            rStr += strSubstring + nextChar;
                        }
                        // Both characters are consumed so an escaped backslash is not read again
                        // as the start of a new escape, e.g. \\Q becomes \Q, not \".
                        i += 2;
                    }
                    else
                    {
                        rStr += strSubstring;
                        i += 1;
                    }
                }
                else
                {
                    rStr += strSubstring;
                    i += 1;
                }
            } while (i < len);

            return rStr;
        }

        /// <summary>
        ///  Gets fax queue status from an import file.
        ///  Load a fax queue status import file to client without communicating with the server.
        /// </summary>
        /// <param name="fileInput">import file</param>
        /// <returns>Fax queue</returns>
        public FaxQueue LoadRequestFile(string fileInput)
        {
            return _dac.LoadRequestFile(fileInput);
        }

        /// <summary>
        /// Request that a send file be sent.
        /// </summary>
        /// <param name="server">Server</param>
        /// <param name="workDir">Work Dir path</param>
        /// <param name="fileId">File id</param>
        /// <returns> send file status</returns>
        public int FaxSendRequest(int server, string workDir, string fileId)
        {
            return _dac.FaxSendRequest(server, workDir, fileId);
        }

        /// <summary>
        /// The server produces a microsoft sqlserver AUDITRPT.TXT file in directory work_dir
        /// </summary>
        /// <param name="hServer">server handle</param>
        /// <param name="auditReportFile">Audit Report File</param>
        /// <returns>Status</returns>
        public int DbCSGetDbAuditReport(int hServer, string auditReportFile)
        {
            return _dac.GetDbAuditReport(hServer, auditReportFile);
        }

        /// <summary>
        /// Provide a connected client with a way to request the audit run.
        /// </summary>
        /// <param name="server">Connection</param>
        /// <param name="auditReportStatusFile">Audit Report  Status File</param>
        /// <returns>Status</returns>
        public int DbCSFaxRunDbAudit(int server, string auditReportStatusFile)
        {
            return _dac.DbCSFaxRunDbAudit(server, auditReportStatusFile);
        }

        /// <summary>
        /// Causes the Server machine to print the audit report file.
        /// </summary>
        /// <param name="server">server</param>
        /// <param name="fileName">Audit Report File Name</param>
        /// <returns>Whether success</returns>
        public int DbCSFaxPrintDbAuditReport(int server, string fileName)
        {
            return _dac.DbCSFaxPrintDbAuditReport(server, fileName);
        }

        #region Fax Cover

        /// <summary>
        /// Process cover file
        /// </summary>
        /// <param name="serverFile">serverFile path</param>
        /// <param name="index">cover file's index</param>
        /// <param name="localFile">localFile</param>
        /// <returns>Status</returns>
        public int ProcessCover(string serverFile, int index, ref string localFile)
        {
            // localFile is passed by reference so the data-access layer can return the local path
            // it used for the cover.
            return _dac.ProcessCover(serverFile, index, ref localFile);
        }

        /// <summary>
        /// Put cover over Net to the server machine
        /// </summary>
        /// <param name="serverFile">serverFile path</param>
        /// <param name="localFile">localFile path</param>
        /// <returns>Status</returns>
        public int DbCSPutCoverFile(string serverFile, string localFile)
        {
            return _dac.DbCSPutCoverFile(serverFile, localFile);
            
        }

        #endregion

        #region Overlay

        /// <summary>
        /// Access a given list of faxed images from the images list.
        /// Return the overlay image's minFileNo and maxFileNo
        /// </summary>
        /// <param name="connection">Connection</param>
        /// <param name="faxId">fax id</param>
        /// <param name="minFileNo">minFileNo</param>
        /// <param name="maxFileNo">maxFileNo</param>
        /// <returns>Status</returns>
        public int DbCSFaxGetImageList(int connection, int faxId, ref int minFileNo, ref int maxFileNo)
        {
            // minFileNo and maxFileNo are outputs, and the range is what GetOverlayImages and
            // DbCSFaxGetImageFile take for this faxId.
            return _dac.DbCSFaxGetImageList(connection, faxId, ref minFileNo, ref maxFileNo);
        }
        #endregion

        #region Fax View

        /// <summary>
        /// Access a given faxed image file
        /// </summary>
        /// <param name="connection">Connection</param>
        /// <param name="faxId">fax id</param>
        /// <param name="fileNo">fax fileNo</param>
        /// <param name="haveFaxImages">whether fax images are available</param>
        /// <returns>fax image file's file path</returns>
        public string DbCSFaxGetImageFile(int connection, int faxId, int fileNo, ref bool haveFaxImages)
        {
            return _dac.DbCSFaxGetImageFile(connection, faxId, fileNo, ref haveFaxImages);
        }

        /// <summary>
        ///  Access a given fax log file
        /// </summary>
        /// <param name="server">Connection</param>
        /// <param name="faxId">fax id</param>
        /// <param name="faxLogFile">fax log file</param>
        /// <returns>0 indicates failure. Anything else success</returns>
        public int DbCSFaxGetLogFile(int server, int faxId, string faxLogFile)
        {
            return _dac.DbCSFaxGetLogFile(server, faxId, faxLogFile);
        }
        #endregion

        #region Administration

        /// <summary>
        ///  Producing a status report file from the solvifen Server
        /// </summary>
        /// <param name="connection">Connection</param>
        /// <param name="fileName">status report file name</param>
        /// <returns>Whether produce success</returns>
        public int DbCSFaxStatus(int connection, string fileName)
        {
            return _dac.DbCSFaxStatus(connection, fileName);
        }

        /// <summary>
        /// start the solvifen server
        /// </summary>
        /// <param name="connection">Connection</param>
        /// <returns>Whether start success</returns>
        public int DbCSFaxStart(int connection)
        {
            return _dac.DbCSFaxStart(connection);
        }

        /// <summary>
        /// stop the solvifen server
        /// </summary>
        /// <param name="connection">Connection</param>
        /// <param name="removeLocks">removeLocks</param>
        /// <returns>Whether stop success</returns>
        public int DbCSFaxStop(int connection, int removeLocks)
        {
            // removeLocks is passed through to the server unchanged as an int flag.
            return _dac.DbCSFaxStop(connection, removeLocks);
        }

        /// <summary>
        /// Tell server to cancel the specified fax_id.
        /// </summary>
        /// <param name="connection">Connection</param>
        /// <param name="requestId">requestId</param>
        /// <returns>Whether cancel success</returns>
        public int DbCSFaxCancel(int connection, int requestId)
        {
            return _dac.DbCSFaxCancel(connection, requestId);
        }

        /// <summary>
        /// Tell server to schedule this fax again.
        /// </summary>
        /// <param name="connection">Connection</param>
        /// <param name="requestId">requestId</param>
        /// <returns>Whether tell server success</returns>
        public int DbCSFaxAgain(int connection, int requestId)
        {
            return _dac.DbCSFaxAgain(connection, requestId);
        }

        #endregion

        #region Fax Reporting

        /// <summary>
        /// Update the Failed Fax Reporting
        /// </summary>
        /// <param name="currentFax">current Fax</param>
        public void UpdateFaxReportFail(Fax currentFax)
        {
            _dac.UpdateFaxReportFail(currentFax);            
        }
        
        /// <summary>
        /// Update the Sucssed Fax Reporting
        /// </summary>
        /// <param name="currentFax">current Fax</param>
        public void UpdateFaxReportOk(Fax currentFax)
        {
            _dac.UpdateFaxReportOk(currentFax);            
        }
        /// <summary>
        /// Gets the fax reporting value
        /// </summary>
        /// <param name="currentFax">current Fax</param>
        /// <returns>Fax reporting value</returns>
        public int GetFaxReporting(Fax currentFax)
        {
            return _dac.GetFaxReporting(currentFax);            
        }

        /// <summary>
        /// Update FaxReporting
        /// </summary>
        /// <param name="fileId">fileId</param>
        /// <param name="fileIndex">fileIndex</param>
        /// <param name="popup">popup</param>
        public void UpdateFaxReporting(string fileId, int fileIndex, string popup)
        {
            _dac.UpdateFaxReporting( fileId, fileIndex, popup);           
        }

        /// <summary>
        /// Delete FaxReporting
        /// </summary>
        /// <param name="currentFax">current Fax</param>
        public void DeleteFaxReporting(Fax currentFax)
        {
            _dac.DeleteFaxReporting(currentFax);                      
        }

        #endregion
    }    
}

/*
 * Finds documents waiting in export folders, fills a DocExportInfo for each from its sidecar
 * files, hands them to an archive or capture server, and then moves or deletes the processed
 * files. ScanExportDirectory reads each batch subfolder's .BL list and each document's .DL, .SL,
 * .PL and .TAG files into a list. From there a document takes one of two routes.
 * BuildToDbcsblobItem writes a .BLB list, runs dbcsblob.exe and then files away the .DL through
 * CleanUp. ProcessDocument checks the server, allocates a queue id, uploads or copies the pages,
 * adds a queue entry and purges the source files. The "OK" and "FAILED" statuses set on the way
 * are what MoveBatch, MoveBatchF and ClienUpLast check before they move or delete whole folders.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;

using DbScanner.Helpers;

using ZALBEREN.ProfileUtilities;
using SyriRiaExport = V1DocumentList;

namespace DbArchiveExport
{
    /// <summary>
    /// Keeps no per-document state apart from m_logFile. Each call gets the documents and the log
    /// it works on as arguments, and folder paths come from static DbScannerHelper settings.
    /// </summary>
    public class DocExportManager
    {
        #region Private Variables

        private Profile profile;
        /// <summary>
        /// Path of the per-document .LOG file that the WriteSystemEvent calls write to.
        /// ProcessDocument sets it from the .DL folder and the document name, so SelectProfile,
        /// UploadPageList, CopyPageList, AddDocumentToQueue and PurgeDocumentFiles log to the
        /// document that ProcessDocument last started.
        /// </summary>
        private string m_logFile;

        #endregion

        #region Public Methods and Properties

        public DocExportManager()
        {
            profile = new Registry();
        }

        /// <summary>
        /// Returns false as soon as any document of the named batch has status "Skipped" or
        /// "FAILED", and true otherwise, including when the list holds no document of that batch.
        /// The batch and status comparisons are exact and case-sensitive. Example: for batch B1,
        /// statuses OK and FAILED give false, while a query for B2 gives true.
        /// </summary>
        public bool MoveBatch(List<DocExportInfo> list, string batchName)
        {
            foreach (DocExportInfo doc in list)
            {
                if (doc.Batch.Equals(batchName))
                {
                    if (doc.Status.Equals("Skipped") ||
                        doc.Status.Equals("FAILED"))
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Runs the same check as MoveBatch but groups documents by their Folder path. ClienUpLast
        /// uses this to decide whether a whole folder may be moved or deleted.
        /// </summary>
        public bool MoveBatchF(List<DocExportInfo> list, string folderName)
        {
            foreach (DocExportInfo doc in list)
            {
                if (doc.Folder.Equals(folderName))
                {
                    if (doc.Status.Equals("Skipped") ||
                        doc.Status.Equals("FAILED"))
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Moves or deletes each document folder once all its documents have succeeded. A folder in
        /// which MoveBatchF finds a failed or skipped document is passed over entirely, so its
        /// files stay in place.
        /// </summary>
        public void ClienUpLast(List<DocExportInfo> list)
        {
            List<String> sFolder = new List<string>();
            DirectoryInfo srcDir = null;
            DirectoryInfo destDbArchiveDir = null;
            DirectoryInfo destDbCaptureDir = null;

            // A null or empty list leaves the disk untouched.
            if (list == null || list.Count < 1)
                return;

            // Collects each distinct folder once, in first-seen order, so a folder holding many
            // documents is handled only once.
            foreach (DocExportInfo doc in list)
            {
                if (!sFolder.Contains(doc.Folder))
                {
                    sFolder.Add(doc.Folder);
                }
            }

            // A destination root is only built when it is configured. A null root below means no
            // folder can be matched to it.
            if (!string.IsNullOrEmpty(DbScannerHelper.BatchExportToDbArchiveFolder)) 
                destDbArchiveDir = new DirectoryInfo(DbScannerHelper.BatchExportToDbArchiveFolder);

            if (!string.IsNullOrEmpty(DbScannerHelper.BatchExportToDbCaptureFolder)) 
                destDbCaptureDir = new DirectoryInfo(DbScannerHelper.BatchExportToDbCaptureFolder);

            foreach (string folder in sFolder)
            {
                if (MoveBatchF(list, folder))
                {
                    srcDir = new DirectoryInfo(folder);

                    if (srcDir != null)
                    {
                        string sPathDest = string.Empty;
                        // A folder sitting directly under the capture export root goes to the
                        // capture exported folder. Every other folder goes to the archive exported
                        // folder, including every folder when the capture root is unset. Example:
                        // folder C:\Cap\B1 with capture root C:\Cap selects the capture exported
                        // folder.
                        if (destDbCaptureDir != null && srcDir.Parent.FullName == destDbCaptureDir.FullName)
                        {
                            sPathDest = DbScannerHelper.BatchExportedToDbCaptureFolder;
                        }
                        else
                        {
                            sPathDest = DbScannerHelper.BatchExportedToDbArchiveFolder;
                        }

                        // When the chosen exported folder is unset, contains "..", or does not
                        // exist, the folder and everything under it are deleted instead of moved.
                        if (string.IsNullOrEmpty(sPathDest) || sPathDest.Contains("..") || !Directory.Exists(sPathDest))
                        {
                            Directory.Delete(folder, true);
                        }
                        else
                        {
                            DirectoryInfo iSrcDir = new DirectoryInfo(folder);
                            FileInfo[] Files = iSrcDir.GetFiles();

                            // Only top-level files are moved. The target subfolder takes the
                            // source folder's name and is created on the first file, so an empty
                            // source folder creates nothing at the destination.
                            foreach (FileInfo filei in Files)
                            {
                                string sPath = System.IO.Path.Combine(sPathDest, iSrcDir.Name);
                                string fileTarget = System.IO.Path.Combine(sPathDest, iSrcDir.Name + "\\" + filei.Name);

                                if (!System.IO.Directory.Exists(sPath))
                                {
                                    System.IO.Directory.CreateDirectory(sPath);
                                }

                                // A file whose name already exists in the target is not moved, so
                                // the target copy is kept. Its source copy is removed with the
                                // recursive delete below.
                                if (!System.IO.File.Exists(fileTarget))
                                {
                                    System.IO.File.Move(filei.FullName, fileTarget);
                                }
                            }

                            // When the folder's parent is the exported folder itself, source and
                            // target are the same path. The folder is then kept, because deleting
                            // it would remove the files just checked.
                            if (!iSrcDir.Parent.FullName.Equals(sPathDest))
                            {
                                System.IO.Directory.Delete(iSrcDir.FullName, true);
                            }
                        }
                    }
                }
            }
        }

        // Clean up
        // - Move .dl file from export folder to ExportedToDbArchive, create batch folder if it does not already exist
        // - Return false if destination or source .dl file does not exist, otherwise return true
        public bool CleanUp(DocExportInfo doc)
        {
            string sExportDir = "";
            // Silent mode checks its own export folder. In either mode this folder only gates the
            // work: when it is unset, nothing is moved or deleted and the method returns true.
            if (!DbScannerHelper.isSilentMode)
            {
                sExportDir = DbScannerHelper.BatchExportToDbArchiveFolder;
            }
            else 
            {
                sExportDir = DbScannerHelper.SilentModeExportDir;
            }
            string sExportedDir = DbScannerHelper.BatchExportedToDbArchiveFolder;

            if (!string.IsNullOrEmpty(sExportDir))
            {
                // An exported folder that is unset, contains "..", or is missing turns the move
                // into a delete of the .DL file.
                if (string.IsNullOrEmpty(sExportedDir) || sExportedDir.Contains("..") || !Directory.Exists(sExportedDir))
                {
                    if (File.Exists(doc.PathDocName_DL))
                    {
                        File.Delete(doc.PathDocName_DL);
                    } 
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    if (File.Exists(doc.PathDocName_DL))
                    {
                        // The target is <exported folder>\<batch>\<GetSafeFileName of the document
                        // name>.DL. Example: exported folder E:\Done and batch B1 put the file
                        // under E:\Done\B1.
                        string sPath = System.IO.Path.Combine(sExportedDir, doc.Batch);
                        string fileTarget = System.IO.Path.Combine(sPath, DbScannerHelper.GetSafeFileName(doc.DocumentName) + ".DL");

                        if (Directory.Exists(sPath))
                        {
                            // An older file at the target is removed first because File.Move does
                            // not overwrite. The path comparison keeps the source from being
                            // deleted when it already is the target.
                            if (File.Exists(fileTarget) && !fileTarget.Equals(doc.PathDocName_DL))
                            {
                                File.Delete(fileTarget);
                            }
                            File.Move(doc.PathDocName_DL, fileTarget);
                        }
                        else
                        {
                            // The batch folder is created when the first document is moved into
                            // it.
                            Directory.CreateDirectory(sPath);
                            File.Move(doc.PathDocName_DL, fileTarget);
                        }
                    } 
                    else
                    {
                        return false;
                    }
                }
            }

            return true;
        }

        // Export document to DbArchive
        public void BuildToDbcsblobItem(DocExportInfo objdoc, ref string batchName, ref bool flagFailed, Log log)
        {
            // Any exception, including one from GenerateDoc_BLB or CleanUp, is caught below, so
            // the caller learns the outcome only through objdoc.Status and flagFailed. flagFailed
            // is only ever set to true here and never reset, so the caller must clear it before
            // each batch.
            try
            {
                // The .BLB list must exist before the tool starts, because its path is passed with
                // -b.
                GenerateDoc_BLB(objdoc, log);

                // Only the part of Server before the first colon is passed as the host, and the
                // port comes separately from objdoc.Port. Example: Server "arch01:7000" gives -s
                // arch01.
                string[] server = objdoc.Server.Split(':');

                string pathExport = Path.GetDirectoryName(objdoc.PathDocName_DL); // path to Export folder

                // dbcsblob.exe is looked up in the same folder as the running executable.
                string pathDbcsblob = Path.Combine(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "dbcsblob.exe");
                // The .LOG, .TAG and .BLB paths sit next to the .DL file and use the same safe
                // document name, so the .BLB matches the one GenerateDoc_BLB just wrote.
                string logFile = Path.Combine(pathExport, DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".LOG");
                string tagFile = Path.Combine(pathExport, DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".TAG");
                string blbFile = Path.Combine(pathExport, DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".BLB");

                string token = DbScannerHelper._session.Token.ToString();
                // The session token goes after -k. The log file, tag file and .BLB list are quoted
                // so that paths with spaces stay single arguments.
                string arguments = String.Format("-z2 -k {0} -x -l \"{1}\" -s {2} -o {3} -t \"{4}\" -b @\"{5}\" -y {6}", 
                    token, logFile, server[0], objdoc.Port, tagFile, blbFile, objdoc.DocType);

                // Every occurrence of the token is replaced by **** in the copy that gets logged.
                // An empty token leaves the arguments as they are, since String.Replace throws on
                // an empty search string.
                string loggedArguments = arguments;
                if (!string.IsNullOrEmpty(token))
                    loggedArguments = arguments.Replace(token, "****");

                // LogError is used throughout this class for progress messages as well as for
                // errors.
                log.LogError("Before process.Start()");

                System.Diagnostics.Process p = new System.Diagnostics.Process();

                // UseShellExecute must be false for standard output and standard error to be
                // redirected.
                p.StartInfo.UseShellExecute = false;
                p.StartInfo.RedirectStandardOutput = true;
                p.StartInfo.RedirectStandardError = true;
                p.StartInfo.CreateNoWindow = true;
                p.StartInfo.FileName = pathDbcsblob;
                p.StartInfo.Arguments = arguments;
                p.Start();

                // Standard output is drained asynchronously while standard error is read to the
                // end, so neither pipe can fill and block the tool. The tool's output is
                // discarded; only the exit code decides the outcome.
                p.BeginOutputReadLine();
                p.StandardError.ReadToEnd();

                // Waiting after both streams are handled makes sure the exit code is final before
                // it is read.
                p.WaitForExit();

                int value = p.ExitCode;

                log.LogError("After process.Start(). pathDbcsblob: " + pathDbcsblob + " arguments: " + loggedArguments);

                // Exit code 0 is the only success. Only then is the .DL filed away by CleanUp, and
                // a CleanUp failure is logged but leaves the status OK.
                if (value == 0)
                {
                    objdoc.Status = "OK";  // success

                    log.LogError("After process.Start(). value=" + value);

                    if (!CleanUp(objdoc))
                    {  
                        // Log error!
                        log.LogError(String.Format(ZALBEREN.Globalization.MessageFactory.GetString("ErrorOpenDLFile"), objdoc.PathDocName_DL));
                        log.LogError(ZALBEREN.Globalization.MessageFactory.GetString("Error2"));
                        log.LogError(string.Empty);
                    }
                }
                else
                {
                    log.LogError("After process.Start(). value=" + value);

                    // -1 gets its own deposit message. Any other non-zero code is only logged as a
                    // number above. Mono reads an exit code of -1 back as 255, hence the low byte.
                    if((sbyte)value ==-1)
                    {
                        log.LogError(String.Format(ZALBEREN.Globalization.MessageFactory.GetString("ErrorExportDeposit"),
                        objdoc.Batch, DbScannerHelper.GetSafeFileName(objdoc.DocumentName), value));
                    }
                    objdoc.Status = "FAILED";  // failure

                    // The document fails the batch only when its batch/document name contains the
                    // batch being processed. Example: batchName B1 matches B1/Inv 1.
                    if (objdoc.Batch_DocumentName.Contains(batchName))
                    {
                        flagFailed = true;
                    }
                }

                p.Close();
            }
            catch (Exception e)
            {
                log.LogError("BuildToDbcsblobItem: "+e.Message);
                // A document already marked OK stays OK, so an exception thrown by CleanUp after a
                // successful run does not turn it into a failure.
                if (objdoc.Status != "OK")
                {
                    objdoc.Status = "FAILED";  // failure
                    if (objdoc.Batch_DocumentName.Contains(batchName))
                    {
                        flagFailed = true;
                    }
                }
            }
        }

        /// <summary>
        /// Writes the .BLB list that dbcsblob.exe reads: the .DL path on the first line, then one
        /// full path per image name, joined to the .DL's folder. Example: C:\Exp\B1\Inv.DL with
        /// images p1.TIF and p2.TIF gives three lines, that path followed by C:\Exp\B1\p1.TIF and
        /// C:\Exp\B1\p2.TIF. Any existing .BLB is deleted first, so the file holds only the current
        /// image list.
        /// </summary>
        public void GenerateDoc_BLB(DocExportInfo doc, Log log)
        {
            string pathExport = Path.GetDirectoryName(doc.PathDocName_DL);

            string pathBlb = Path.Combine(pathExport, DbScannerHelper.GetSafeFileName(doc.DocumentName) + ".BLB");

            StringBuilder sb = new StringBuilder();

            sb.AppendLine(doc.PathDocName_DL);

            foreach (string imgName in doc.ImageName)
            {
                 sb.AppendLine(Path.Combine(pathExport, imgName));
            }
            if (File.Exists(pathBlb))
            {
                File.Delete(pathBlb);
            }

            File.WriteAllText(pathBlb, sb.ToString());
            log.LogError("GenerateDoc_BLB");
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Finds the first batch whose name equals the subfolder name exactly and returns its
        /// folder under the capture or archive export root, chosen by the destination of the
        /// batch's profile. Example: batch B1 with a DbCapture profile gives &lt;capture export
        /// root&gt;\B1. An unknown name returns an empty string, which ScanExportDirectory treats
        /// as "use the scanned subfolder itself".
        /// </summary>
        public string GetBatchFolder(List<DbScanner.BusinessEntities.Batch> batches, string batchName)
        {
            DbScanner.BusinessEntities.Batch currBatch = batches.Find(delegate(DbScanner.BusinessEntities.Batch item)
            {
                return item.Name == batchName;
            });
            if (currBatch != null)
            {
                if (currBatch.Profile.Destination == DestinationType.DbCapture)
                    return DbScannerHelper.BatchExportToDbCaptureFolder + "\\" + currBatch.Name;
                else
                    return DbScannerHelper.BatchExportToDbArchiveFolder + "\\" + currBatch.Name;
            }
            return "";
        }
        /// <summary>
        /// Appends to list one DocExportInfo for each document named in a batch subfolder's .BL
        /// file and fills it from that document's .DL, .SL, .PL and .TAG files. Nothing checks for
        /// documents already in the list, so scanning the same folder twice adds them again.
        /// </summary>
        public List<DocExportInfo> ScanExportDirectory(
                List<DocExportInfo> list, 
                List<DbScanner.BusinessEntities.Batch> batches,
                string path, 
                Log log,
                bool unattendedMode)
        {
            // An unset path shows a message box and returns list unchanged, which may still be
            // null. A path that does not exist also returns list as it was given.
            if (string.IsNullOrEmpty(path))
            {
                System.Windows.Forms.MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("SetupExportFolder", "Please setup export folder"));
                return list;
            }

            DirectoryInfo d = new DirectoryInfo(path);

            if (d.Exists)
            {
                if(list == null)
                    list = new List<DocExportInfo>();

                DirectoryInfo[] subDirs = d.GetDirectories();

                for (int ii = 0; ii < subDirs.Length; ii++)
                {
                    DirectoryInfo subdir = subDirs[ii]; 

                    int dcount = 0;
                    string destinationDir = "";
                    // Outside silent mode the batch's configured folder is used, falling back to
                    // the subfolder itself when no batch has its name. In silent mode the folder
                    // is always the subfolder name under the silent-mode export folder.
                    if (!DbScannerHelper.isSilentMode)
                    {
                        destinationDir = GetBatchFolder(batches, subdir.Name);
                    } 
                    else 
                    {
                        destinationDir = DbScannerHelper.SilentModeExportDir + "\\" + subdir.Name;
                    }
                    string dirName = "";
                    string blFile = "";
                    if (destinationDir == "")
                    {
                        dirName = subdir.FullName;
                    }
                    else
                    {
                        dirName = destinationDir;
                    }

                    // The list file is <folder>\<subfolder name>.BL. It is looked up in the chosen
                    // folder, which need not be the scanned subfolder.
                    blFile = System.IO.Path.Combine(dirName, subdir.Name + ".BL");
                    if (File.Exists(blFile))
                    {
                        StreamReader sr = new StreamReader(blFile);
                        string line = string.Empty;

                        // dcount marks where this subfolder's documents start, so the pass below
                        // fills in only the entries just added.
                        dcount = list.Count;

                        // Reading stops at the end of the file or at the first empty line, and
                        // lines without a double quote are skipped.
                        while (!string.IsNullOrEmpty(line = sr.ReadLine()))
                        {
                            DocExportInfo doc = new DocExportInfo();

                            int pos1 = line.IndexOf('"');
                            int pos2 = line.LastIndexOf('"');
                            if (pos1 != -1 && pos2 != -1)
                            {
                                // For a line that starts with a quote, such as "Inv 1" in quotes,
                                // pos1 is 0 and pos2 is 6, so Substring(1, 5) yields Inv 1.
                                line = line.Substring(pos1 + 1, pos2 - 1);
                                doc.Batch_DocumentName = subdir.Name + "/" + line;
                                doc.Batch              = subdir.Name;
                                doc.DocumentName       = line;
                                doc.Folder             = dirName;
                                list.Add(doc);
                            }
                        }

                        sr.Close();

                        for(int i = dcount; i<list.Count; i++)
                        {
                            DocExportInfo doc = list[i]; 
                            int countPage = 0;
                            int countSide = 0;
                            const string tifExtension = ".TIF";
                            const string jpgExtension = ".JPG";

                            doc.PathDocName_DL = System.IO.Path.Combine(dirName, DbScannerHelper.GetSafeFileName(doc.DocumentName) + ".DL");
                            if (File.Exists(doc.PathDocName_DL))
                            {
                                StreamReader srDl = new StreamReader(doc.PathDocName_DL);
                                string dlLine = string.Empty;
                                // Each .DL line naming a .TIF or .JPG file, in all upper or all
                                // lower case, counts as one page with at least one side. Reading
                                // stops at the first empty line.
                                while (!string.IsNullOrEmpty(dlLine = srDl.ReadLine()))
                                {
                                    if (dlLine.Contains(tifExtension) || dlLine.Contains(tifExtension.ToLower()) ||
                                            dlLine.Contains(jpgExtension) || dlLine.Contains(jpgExtension.ToLower()))
                                    {
                                        countPage++;
                                        countSide++;

                                        int pos1 = dlLine.IndexOf(',');
                                        if (pos1 != -1)
                                        {
                                            // The first name is taken between the leading quote
                                            // and the first comma. Example: for "A.TIF",... the
                                            // comma is at 7, so Substring(1, 5) gives A.TIF. The
                                            // rest of the line after that comma is then searched
                                            // for a back side.
                                            doc.ImageName.Add(dlLine.Substring(1, pos1-2));
                                            dlLine = dlLine.Substring(pos1+1);
                                        }

                                        if (dlLine.Contains(tifExtension) || dlLine.Contains(tifExtension.ToLower()) ||
                                            dlLine.Contains(jpgExtension) || dlLine.Contains(jpgExtension.ToLower()))
                                        {
                                            // A second image on the same line is a back side and
                                            // adds a second side to the page. Its name lies
                                            // between the first and last commas of the remainder,
                                            // less the quotes. Example: in 1,"B.TIF",2 the commas
                                            // are at 1 and 9, so Substring(3, 5) gives B.TIF.
                                            countSide++;

                                            int pos2 = dlLine.IndexOf(',');
                                            int pos3 = dlLine.LastIndexOf(',');

                                            if (pos2 != -1 && pos3 != -1)
                                            {
                                                doc.ImageName.Add(dlLine.Substring(pos2+2, pos3-(pos2+2)-1));
                                            }
                                        }
                                    }
                                }
                                srDl.Close();
                                doc.PathDocName_DL = doc.PathDocName_DL;
                                // Only documents whose .DL file exists are marked for export.
                                doc.Export = true;

                                // The first image decides the type: .TIF gives DL and .JPG gives
                                // JL. A document with no images defaults to DL.
                                if (doc.ImageName.Count > 0)
                                {
                                    if (doc.ImageName[0].Contains(tifExtension) || doc.ImageName[0].Contains(tifExtension.ToLower()))
                                    {
                                        doc.DocType = DOCTYPE.DL;
                                    }
                                    else
                                        if (doc.ImageName[0].Contains(jpgExtension) || doc.ImageName[0].Contains(jpgExtension.ToLower()))
                                        {
                                            doc.DocType = DOCTYPE.JL;
                                        }
                                }
                                else
                                {
                                    doc.DocType = DOCTYPE.DL;
                                }
                            }
                            // Pages and Sides are set even when the .DL is missing, in which case
                            // both stay 0.
                            doc.Pages = countPage;
                            doc.Sides = countSide;

                            doc.PathDocName_SL = System.IO.Path.Combine(dirName, DbScannerHelper.GetSafeFileName(doc.DocumentName) + ".SL");
                            if (File.Exists(doc.PathDocName_SL))
                            {
                                StreamReader srSl = new StreamReader(doc.PathDocName_SL);
                                string slLine = string.Empty;
                                int ctr = 0;
                                // The .SL file holds server, port and server type on its first
                                // three lines. Later lines are ignored, and a blank line ends
                                // reading early.
                                while (!string.IsNullOrEmpty(slLine = srSl.ReadLine()))
                                {
                                    if (ctr == 0)
                                    {
                                        doc.Server = slLine;
                                    }
                                    if (ctr == 1)
                                    {
                                        doc.Port = slLine;
                                    }
                                    if (ctr == 2)
                                    {
                                        doc.ServerType = slLine;
                                    }
                                    ctr++;
                                }
                                srSl.Close();
                            }
                            else
                            {
                                doc.Server = string.Empty;
                                doc.Port = string.Empty;
                                doc.ServerType = string.Empty;
                            }

                            doc.PathDocName_PL = System.IO.Path.Combine(dirName, DbScannerHelper.GetSafeFileName(doc.DocumentName) + ".PL");
                            if (File.Exists(doc.PathDocName_PL))
                            {
                                StreamReader srPl = new StreamReader(doc.PathDocName_PL);
                                string plLine = string.Empty;
                                int ctr = 0;
                                // The .PL file gives the scan profile on its first line and the
                                // capture profile on its second.
                                while (!string.IsNullOrEmpty(plLine = srPl.ReadLine()))
                                {
                                    if (ctr == 0)
                                    {
                                        doc.ScanProfile = plLine;
                                    }
                                    if (ctr == 1)
                                    {
                                        doc.DbcProfile = plLine;
                                    }
                                    ctr++;
                                }
                                srPl.Close();

                            }
                            else
                            {
                                doc.ScanProfile = string.Empty;
                                doc.DbcProfile = string.Empty;
                            }

                            doc.PathDocName_TAG = System.IO.Path.Combine(dirName, DbScannerHelper.GetSafeFileName(doc.DocumentName) + ".TAG");
                            if (File.Exists(doc.PathDocName_TAG))
                            {
                                string rError = string.Empty;

                                // A .TAG file that fails to parse is only logged with the document
                                // and file name, and the document stays in the list.
                                if(!doc.Tags.Read(doc.PathDocName_TAG, ref rError))
                                {
                                    rError = doc.Batch_DocumentName + " - Error reading " + doc.PathDocName_TAG + "\r\n" + rError;
                                    log.LogError(rError);
                                }
                            }
                        }
                    }
                    else
                    {
                        // A subfolder without its .BL file is logged as a warning and skipped.
                        log.LogError(String.Format(
                            ZALBEREN.Globalization.MessageFactory.GetString("WarningWrongDirectoryExportFrom"), blFile));
                        log.LogError(ZALBEREN.Globalization.MessageFactory.GetString("Error2"));
                        log.LogError(string.Empty);
                    }
                }
            }
            return list;
        }

        /// <summary>
        /// Deposits one document directly into the capture queue. It checks the server, selects the
        /// profile, allocates a queue id, transfers the .DL and page images, and adds the queue
        /// entry. It then copies the files to the exported folder and deletes the originals. Every
        /// failed step before the purge logs and returns with Status FAILED. DbcFilesTransferred
        /// and DbcDeposited record how far the document got.
        /// </summary>
        public void ProcessDocument(DocExportInfo objdoc, string batchname, DirectoryInfo dirExportLog, Log log)
        {
            string pathExport = Path.GetDirectoryName(objdoc.PathDocName_DL);
            // This must be set first, because every WriteSystemEvent in the helpers called below
            // writes to this file.
            m_logFile = Path.Combine(pathExport, DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".LOG");

            int docid = 0;
            bool result = false;
            string error = "";
            string dbcServer = DbScannerHelper.DbCaptureServer;
            string dbcPort = DbScannerHelper.DbCapturePort.ToString();
            // The .SL file gives the server and the port on lines of their own.
            string[] dbserver = (objdoc.Server + ":" + objdoc.Port).Split(':');

            // Server and port must match the configured capture server and port exactly. A
            // missing .SL file leaves both empty, so the document fails here.
            if (dbserver == null || dbserver.Length < 2 || dbcServer != dbserver[0] || dbcPort != dbserver[1])
            {
                // Example: Server host1 and Port 8000 join to host1:8000 and split into host1 and
                // 8000. A configured capture port of 8001 then fails the document here.
                objdoc.Status = "FAILED";
                DbScannerHelper.WriteSystemEvent(m_logFile, "Unable to connect to server " + objdoc.Server, 7, 1);
                return;
            }

            // The capture profile named in the .PL file is selected on the shared remote client
            // before a queue id is allocated.
            if (!SelectProfile(DbScannerHelper.m_remoteClient, objdoc.DbcProfile))
            {
                log.LogError(objdoc.Batch_DocumentName + " - SelectProfile: FAILED");
                objdoc.Status = "FAILED";
                return;
            }

            result = DbCapCommon.ClientIf.TryAllocateQueueID(DbScannerHelper.m_remoteClient, ref docid, ref error);
            if (!result)
            {
                log.LogError(objdoc.Batch_DocumentName + " - AllocateQueueID: " + error);
                objdoc.Status = "FAILED";
                DbScannerHelper.WriteSystemEvent(m_logFile, "GetRemotePath: " + error, 7, 2);
                return;
            }
            
            string dbcqueuefolder = DbCapCommon.ClientIf.TryGetRemotePath(DbScannerHelper.m_remoteClient, ref error);
            if (dbcqueuefolder == null)
            {
                log.LogError(objdoc.Batch_DocumentName + " - GetRemotePath: " + error);
                objdoc.Status = "FAILED";
                DbScannerHelper.WriteSystemEvent(m_logFile, "GetRemotePath: " + error, 7, 2);
                return;
            }
            DbCapCommon.Globals.AppendTrailingDirSeparators(ref dbcqueuefolder);
            
            // The document's queue folder is the remote queue path with the id appended. Example:
            // id 42 after a path ending in a separator gives ...\42.
            string dbcmoveto = dbcqueuefolder + docid.ToString();
            SyriRiaExport.DListBase objpages = new SyriRiaExport.DListBase();

            // The page list is loaded from <Folder>\<safe name>.dl. Its front and back names drive
            // both the transfer and the purge.
            result = objpages.LoadPages(objdoc.Folder + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".dl", ref error);
            if (!result)
            {
                log.LogError(objdoc.Batch_DocumentName + " - objpages.LoadPages: " + error);
                objdoc.Status = "FAILED";
                DbScannerHelper.WriteSystemEvent(m_logFile, "objpage.LoadPage: " + error, 8, 2);
                return;
            }
            
            // UseUpload chooses between sending files through the file-transfer object and copying
            // them straight into the queue folder. The upload route needs that object to have been
            // created.
            if (UseUpload(dbcqueuefolder))
            {
                if (DbScannerHelper.m_filetransfer == null)
                {
                    log.LogError(objdoc.Batch_DocumentName + " - FileTransfer failed");
                    objdoc.Status = "FAILED";
                    return;
                }

                result = UploadPageList(DbScannerHelper.m_filetransfer, docid, objdoc, objpages, dbcmoveto, log);
            }
            else
            {
                result = CopyPageList(docid, objdoc, objpages, dbcmoveto, log);
            }

            if (!result)
            {
                objdoc.Status = "FAILED";
                return;  // skip this document
            }
            // From here on the files are on the server, even if queueing or purging fails below.
            objdoc.DbcFilesTransferred = true;
            result = AddDocumentToQueue(DbScannerHelper.m_filetransfer, docid, objdoc, objpages, log);
            if (!result)
            {
                log.LogError(objdoc.Batch_DocumentName + " - AddDocumentToQueue failed");
                objdoc.Status = "FAILED";
                return;  // skip this document
            }
            objdoc.DbcDeposited = true;

            string exporteddir;
            // ServerType from the .SL file picks the exported folder, under the batch name. Any
            // value other than DbCapture goes to the archive exported folder.
            if (objdoc.ServerType == "DbCapture")
                exporteddir = DbScannerHelper.BatchExportedToDbCaptureFolder + "\\" + objdoc.Batch;
            else
                exporteddir = DbScannerHelper.BatchExportedToDbArchiveFolder + "\\" + objdoc.Batch;

            result = PurgeDocumentFiles(objdoc, objpages, exporteddir, log);

            // A purge failure returns without touching Status, so the document keeps the status it
            // had on entry while DbcDeposited is already true.
            if (!result)
            {
                return;
            }

            objdoc.Deleted = true;
            objdoc.Status = "OK";
        }

        /// <summary>
        /// this method will upload a file to the queue folder
        /// </summary>
        public bool UploadPageList(object filetransfer, int docid, DocExportInfo objdoc, SyriRiaExport.DListBase objpages, string folderto, Log log)
        {
            // The .dl is uploaded under the name <docid>.dl, while each page image keeps its own
            // name. The first failed upload stops the rest and returns false.
            string error = "";

            log.LogError(objdoc.Batch_DocumentName + " - UploadPageList: About to copy files from " + objdoc.Folder);
            DbScannerHelper.WriteSystemEvent(m_logFile, "UploadPageList: About to copy files from " + objdoc.Folder, 11, 4);

            if (!DbCapCommon.FileTransfer.UploadFile(filetransfer, docid, objdoc.Folder + "\\" + objdoc.DocumentName + ".dl", docid.ToString() + ".dl", ref error))
            {
                log.LogError(objdoc.Batch_DocumentName + " - UploadPageList: " + error);
                DbScannerHelper.WriteSystemEvent(m_logFile, "UploadPageList:" + error, 12, 2);
                return (false);
            }

            // A null front or back name is skipped, so a single-sided page sends only the name it
            // has.
            foreach (SyriRiaExport.Page page in objpages.Pages)
            {
                if ((page.FrontName != null) && (!DbCapCommon.FileTransfer.UploadFile(filetransfer, docid, objdoc.Folder + "\\" + page.FrontName, page.FrontName, ref error)))
                {
                    log.LogError(objdoc.Batch_DocumentName + " - UploadPageList: " + error);
                    DbScannerHelper.WriteSystemEvent(m_logFile, "UploadPageList:" + error, 12, 2);
                    return (false);
                }
                if ((page.BackName != null) && (!DbCapCommon.FileTransfer.UploadFile(filetransfer, docid, objdoc.Folder + "\\" + page.BackName, page.BackName, ref error)))
                {
                    log.LogError(objdoc.Batch_DocumentName + " - UploadPageList: " + error);
                    DbScannerHelper.WriteSystemEvent(m_logFile, "UploadPageList:" + error, 12, 2);
                    return (false);
                }
            }

            return (true);
        }

        /// <summary>
        /// this method will copy a file to the queue folder
        /// </summary>
        public bool CopyPageList(int docid, DocExportInfo objdoc, SyriRiaExport.DListBase objpages, string folderto, Log log)
        {
            // Creates the document's queue folder and copies the .dl into it as <docid>.dl, plus
            // each front and back image under its own name. File.Copy does not overwrite, so a
            // name already in the target folder makes the copy throw and the method return false.
            // Files copied before that stay where they are.
            string error = "";

            try
            {
                log.LogError(objdoc.Batch_DocumentName + " - CopyPageList: About to create dir " + folderto);
                DbScannerHelper.WriteSystemEvent(m_logFile, "CopyPageList: About to create dir " + folderto, 9, 4);
                Directory.CreateDirectory(folderto);
            }
            catch (System.Exception ex)
            {
                error = DbCapCommon.Globals.FormattedErrorMessage(ex);

                log.LogError(objdoc.Batch_DocumentName + " - CopyPageList: " + error);
                DbScannerHelper.WriteSystemEvent(m_logFile, "CopyPageList:" + error, 10, 2);
                return (false);
            }

            try
            {
                DbScannerHelper.WriteSystemEvent(m_logFile, "CopyPageList: About to copy files from " + objdoc.Folder + " to " + folderto,
                  11, 4);
                log.LogError(objdoc.Batch_DocumentName + " - CopyPageList: About to copy files from : " + objdoc.Folder + " to " + folderto);

                File.Copy(objdoc.Folder + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".dl", folderto + "\\" + docid.ToString() + ".dl");

                foreach (SyriRiaExport.Page page in objpages.Pages)
                {
                    if (page.FrontName != null)
                    {
                        File.Copy(objdoc.Folder + "\\" + page.FrontName, folderto + "\\" + page.FrontName);
                    }
                    if (page.BackName != null)
                    {
                        File.Copy(objdoc.Folder + "\\" + page.BackName, folderto + "\\" + page.BackName);
                    }
                }
            }
            catch (System.Exception ex)
            {
                error = ex.Message.ToString();
                log.LogError(objdoc.Batch_DocumentName + " - CopyPageList: " + error);
                DbScannerHelper.WriteSystemEvent(m_logFile, "CopyPageList:" + error, 12, 2);
                return (false);
            }

            return (true);
        }

        /// <summary>
        /// Special method defined here because upload will not work properly 
        /// if the location of DbCaptureV1\Queue and DbArchiveV1\DbArchiveImport exist on the same
        /// drive.  Setting this key to 1 will cause the transfer to switch to a upload method regardless.
        /// </summary>
        public bool UseUpload(string dbcqueuefolder)
        {
            // Both registry values are read on every call, with defaults of ForceUpload 0 and
            // UseWCF 1.
            string key = SyriRia.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture\\Settings", "ForceUpload", "0");
            string key1 = SyriRia.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture\\Settings", "UseWCF", "1");
            // UseWCF set to 0 overrides everything, ForceUpload included. Otherwise ForceUpload 1
            // chooses upload, and without it upload is used only when the queue folder cannot be
            // seen as a directory from here. Example: UseWCF 1, ForceUpload 0 and a visible queue
            // folder give a plain copy.
            if (key1 == "0")
                return false;

            if (key == "1")  // Force Upload
                return true;

            if (Directory.Exists(dbcqueuefolder))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Selects the capture profile by name through TryDbLISelectProfileByName when UseDbLogin
        /// returns true, and otherwise through TryfileSelectProfileByName. Only a failure is
        /// written to the document's event log.
        /// </summary>
        private bool SelectProfile(object remoteclient, string name)
        {
            bool result = false;
            string error = "";

            if (DbScannerHelper.UseDbLogin())
            {
                result = DbCapCommon.ClientIf.TryDbLISelectProfileByName(remoteclient, name, ref error);
            }
            else
            {
                result = DbCapCommon.ClientIf.TryfileSelectProfileByName(remoteclient, name, ref error);
            }
            if (!result)
                DbScannerHelper.WriteSystemEvent(m_logFile, "SelectProfile: " + error, 5, 2);
            return (result);
        }

        /// <summary>
        /// Builds the tag text as one Name:Value pair per line, joined by newlines with no trailing
        /// one, and adds the queue entry with both profiles and the side count. Example: tags
        /// Account=12 and Kind=Inv give Account:12\nKind:Inv, and no tags give an empty string.
        /// </summary>
        public bool AddDocumentToQueue(object objsession, int docid, DocExportInfo objdoc, SyriRiaExport.DListBase objpages, Log log)
        {
            string tagData = "";

            if ((objdoc.Tags != null))
            {
                foreach (DbCapExport.Tag tag in objdoc.Tags.Tags)
                {
                    if (tagData != "")
                    {
                        tagData += "\n";
                    }
                    tagData=tagData+tag.Name+":"+tag.Value;
                }
            }
            
            string error = "";
            // The side count comes from the loaded page list, not from the Sides value counted
            // during the scan.
            int sides = objpages.GetSidesCount();

            bool result=DbCapCommon.ClientIf.TryAddQueueEntry(objsession, docid, objdoc.ScanProfile, objdoc.DbcProfile, sides, tagData, ref error);
            if (!result)
            {
                log.LogError(objdoc.Batch_DocumentName + " - AddDocumentToQueue: " + error);
                DbScannerHelper.WriteSystemEvent(m_logFile, "AddDocumentToQueue:" + error, 13, 2);
            }
            return (result);
        }

        /// <summary>
        /// Uses the same Name:Value format as AddDocumentToQueue, but for a different tag container
        /// type. A null container gives null, while an empty one gives an empty string.
        /// </summary>
        private string TagsToString(DbCapCommon.TagContainer objtags)
        {
            string tagdata = "";
            if (objtags == null)
                return null;

            foreach (DbCapCommon.Tag tag in objtags.Tags)
            {
                if (tagdata != "")
                    tagdata += "\n";
                tagdata = tagdata + tag.Name + ":" + tag.Value;
            }
            return tagdata;
        }

        /// <summary>
        /// this method moves a particular document to the Exported folder specified,
        /// if the supplied Exported folder is an empty string, the document will be deleted
        /// </summary>
        private bool PurgeDocumentFiles(
            DocExportInfo objdoc, 
            SyriRiaExport.DListBase objpages, 
            string exporteddir, 
            Log log)
        {
            // Copies first and deletes only after every copy has succeeded, so a failed copy
            // leaves the source files in place. An empty exporteddir skips the copying and only
            // deletes.
            string error = "";
            string filename="";
            if (exporteddir != "")
            {
                try
                {
                    log.LogError(objdoc.Batch_DocumentName + " - PurgeDocumentFile:About to create dir " + exporteddir);
                    DbScannerHelper.WriteSystemEvent(m_logFile, "PurgeDocumentFile:About to create dir " + exporteddir, 14, 4);
                    // A failure to create the folder is logged but does not return. The copies
                    // below then fail and end the method.
                    Directory.CreateDirectory(exporteddir);
                }
                catch (System.Exception ex)
                {
                    error = DbCapCommon.Globals.FormattedErrorMessage(ex);

                    log.LogError(objdoc.Batch_DocumentName + " - PurgeDocumentFile: " + error);
                    DbScannerHelper.WriteSystemEvent(m_logFile, "PurgeDocumentFile:" + error, 15, 2);
                }

                try
                {
                    log.LogError(objdoc.Batch_DocumentName + " - PurgeDocumentFile:About to copy files from " + objdoc.Folder + " to " + exporteddir);
                    DbScannerHelper.WriteSystemEvent(m_logFile, "PurgeDocumentFile:About to copy files from " + objdoc.Folder + " to " + exporteddir,
                     16, 4);

                    // Files already present in the exported folder are left as they are and not
                    // copied over.
                    filename = exporteddir + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".dl";

                    if (!File.Exists(filename))
                    {
                        File.Copy(objdoc.Folder + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".dl", filename);
                    }

                    foreach (SyriRiaExport.Page page in objpages.Pages)
                    {
                        if (page.FrontName != null)
                        {
                            filename = exporteddir + "\\" + page.FrontName;

                            if (!File.Exists(filename))
                            {
                                File.Copy(objdoc.Folder + "\\" + page.FrontName, filename);
                            }
                        }
                        if (page.BackName != null)
                        {
                            filename = exporteddir + "\\" + page.BackName;
                            if (!File.Exists(filename))
                            {
                                File.Copy(objdoc.Folder + "\\" + page.BackName, filename);
                            }
                        }
                    }

                    // The .pl, .sl and .tag files must exist in the source folder unless they are
                    // already in the target. Otherwise File.Copy throws and nothing is deleted.
                    filename = exporteddir + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".pl";
                    if (!File.Exists(filename))
                    {
                        File.Copy(objdoc.Folder + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".pl", filename);
                    }

                    filename = exporteddir + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".sl";
                    if (!File.Exists(filename))
                    {
                        File.Copy(objdoc.Folder + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".sl", filename);
                    }

                    filename = exporteddir + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".tag";
                    if (!File.Exists(filename))
                    {
                        File.Copy(objdoc.Folder + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".tag", filename);
                    }
                }
                catch (System.Exception ex)
                {
                    error = ex.Message.ToString();
                    log.LogError(objdoc.Batch_DocumentName + " - PurgeDocumentFile:" + error);
                    DbScannerHelper.WriteSystemEvent(m_logFile, "PurgeDocumentFile:" + error, 17, 2);
                    return (false);
                }
            }

            try
            {
                DbScannerHelper.WriteSystemEvent(m_logFile, "PurgeDocumentFile:About to delete files",
                    18, 4);

                log.LogError(objdoc.Batch_DocumentName + " - PurgeDocumentFile:About to delete files");

                // Deletes the same set of files that was copied. A failure partway through leaves
                // the remaining files in place and returns false.
                File.Delete(objdoc.Folder + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".dl");
                foreach (SyriRiaExport.Page page in objpages.Pages)
                {
                    if (page.FrontName != null)
                        File.Delete(objdoc.Folder + "\\" + page.FrontName);
                    if (page.BackName != null)
                        File.Delete(objdoc.Folder + "\\" + page.BackName);
                }

                File.Delete(objdoc.Folder + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".pl");
                File.Delete(objdoc.Folder + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".sl");
                File.Delete(objdoc.Folder + "\\" + DbScannerHelper.GetSafeFileName(objdoc.DocumentName) + ".tag");
            }
            catch (System.Exception ex)
            {
                error = ex.Message.ToString();
                log.LogError(objdoc.Batch_DocumentName + " - PurgeDocumentFile:" + error);
                DbScannerHelper.WriteSystemEvent(m_logFile, "PurgeDocumentFile:" + error, 19, 2);
                return (false);
            }
            return (true);
        }

        #endregion
    }
}

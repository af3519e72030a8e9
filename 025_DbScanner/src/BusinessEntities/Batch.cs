/*
 * Keeps a scanned batch in memory and on disk as an XML batch file inside the batch's own folder,
 * with its documents and pages. Write saves the file and Get loads it back into an existing
 * instance. Get also rebuilds the parent links that the XML leaves out. Delete, Rename and Export
 * then work on the folder at Path and on the lock file "Path.lck" beside it. Export and Delete
 * both remove that lock once the folder has been moved or removed. Errors come back as false,
 * through errMsg or through the helper's error text, and are not thrown.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using DbScanner.Helpers;

namespace DbScanner.BusinessEntities
{
    /// <summary>
    /// A scanned batch. Its folder under the scanning folder holds the images and the batch
    /// file, named after the folder: the batch, its documents and pages as XML (Write/Get).
    /// </summary>
    [Serializable]
    public class Batch
    {
        /// <summary>
        /// Written to the batch file, but Get does not copy it back, so the name stays the one the
        /// caller gave the instance.
        /// </summary>
        public string Name { get; set; }
        public string ProfileName { get; set; }
        public BatchState State { get; set; }
        public string ScanDate { get; set; }
        public string ScanTime { get; set; }
        public string ScanUser { get; set; }
        public string ServerName { get; set; }
        public int ServerPort { get; set; }
        public string Version { get; set; }
        public string ExportDate { get; set; }
        public string ExportTime { get; set; }
        public string ExportUser { get; set; }
        public int ExpectedBatchNumber { get; set; }
        public int ExpectedDocNumbers { get; set; }
        public bool Expanded { get; set; }
        public ScanImage ScanImage { get; set; }
        public List<Document> Documents { get; set; }

        /// <summary>
        /// These stay out of the batch file: Get leaves them as the caller set them, and Rename
        /// sets Id, Path and FolderName from the new folder.
        /// </summary>
        [XmlIgnore] public string Id { get; set; }
        [XmlIgnore] public string Path { get; set; }
        [XmlIgnore] public string FolderName { get; set; }
        [XmlIgnore] public bool Locked { get; set; }
        [XmlIgnore] public string LockData { get; set; }
        [XmlIgnore] public ScanProfile Profile { get; set; }

        /// <summary>
        /// Every string starts empty rather than null, so the joins in Export and LogExport and the
        /// serializer all see text.
        /// </summary>
        public Batch()
        {
            Name = Id = Path = ProfileName = ScanDate = ScanTime = ScanUser = ServerName = "";
            Version = ExportDate = ExportTime = ExportUser = LockData = "";
            ScanImage = new ScanImage();
            Documents = new List<Document>();
        }

        [XmlIgnore]
        public DateTime ScanDateTime
        {
            // ScanDate and ScanTime are kept in the UK form (dd/MM/yyyy HH:mm:ss).
            get { DateTime d; DateTime.TryParseExact((ScanDate + " " + ScanTime).Trim(), new[] { "dd/MM/yyyy HH:mm:ss", "dd/MM/yyyy" }, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out d); return d; }
        }

        [XmlIgnore]
        public int TotalPages
        {
            // Adds up the pages of every document, for example two documents of 3 and 4 pages give
            // 7.
            get
            {
                int n = 0;
                foreach (Document doc in Documents)
                    n += doc.Pages.Count;
                return n;
            }
        }

        /// <summary>The destinations of the batch's documents, comma separated.</summary>
        [XmlIgnore]
        public string DestinationsName
        {
            // Distinct, non-empty names in the order first seen, for example documents going to
            // "A", "B", "A" and "" give "A,B".
            get
            {
                List<string> names = new List<string>();
                foreach (Document doc in Documents)
                    if (!string.IsNullOrEmpty(doc.DestinationName) && !names.Contains(doc.DestinationName))
                        names.Add(doc.DestinationName);
                return string.Join(",", names.ToArray());
            }
        }

        public bool Write(string fileName, ref string errMsg)
        {
            // Serializes to "fileName.tmp" first and swaps it in only once the whole file is
            // written, so a failed serialization leaves the previous batch file in place. The
            // computed and XmlIgnore properties are not written.
            try
            {
                XmlSerializer xs = new XmlSerializer(typeof(Batch));
                string temp = fileName + ".tmp";
                using (StreamWriter sw = new StreamWriter(temp, false, Encoding.UTF8))
                    xs.Serialize(sw, this);
                if (File.Exists(fileName))
                    File.Delete(fileName);
                File.Move(temp, fileName);
                return true;
            }
            catch (Exception ex)
            {
                errMsg = fileName + ": " + ex.Message;
                return false;
            }
        }

        /// <summary>Reads the batch file into this batch; Name, Id and Path stay as the folder gives them.</summary>
        public bool Get(string fileName, bool bPreDbaseConnected, ref string errMsg)
        {
            Batch read;
            try
            {
                // DTDs in the file are ignored and no external resources are resolved while
                // reading.
                XmlReaderSettings settings = new XmlReaderSettings();
                settings.DtdProcessing = DtdProcessing.Ignore;
                settings.XmlResolver = null;
                using (XmlReader reader = XmlReader.Create(fileName, settings))
                    read = (Batch)new XmlSerializer(typeof(Batch)).Deserialize(reader);
            }
            catch (Exception ex)
            {
                // XmlSerializer wraps parse errors in an InvalidOperationException, and the inner
                // exception's message names the actual problem.
                errMsg = fileName + ": " + (ex.InnerException ?? ex).Message;
                return false;
            }
            // Copies field by field into this instance so that Name, Id, Path, Locked, LockData
            // and Profile survive the load.
            ProfileName = read.ProfileName;
            State = read.State;
            ScanDate = read.ScanDate;
            ScanTime = read.ScanTime;
            ScanUser = read.ScanUser;
            ServerName = read.ServerName;
            ServerPort = read.ServerPort;
            Version = read.Version;
            ExportDate = read.ExportDate;
            ExportTime = read.ExportTime;
            ExportUser = read.ExportUser;
            ExpectedBatchNumber = read.ExpectedBatchNumber;
            ExpectedDocNumbers = read.ExpectedDocNumbers;
            Expanded = read.Expanded;
            ScanImage = read.ScanImage ?? new ScanImage();
            Documents = read.Documents;
            if (string.IsNullOrEmpty(FolderName))
                FolderName = Path;
            // ParentBatch and ParentDocument are XmlIgnore, so the links that Document.Delete and
            // Page.Delete rely on are restored here after every read.
            foreach (Document doc in Documents)
            {
                doc.ParentBatch = this;
                foreach (Page page in doc.Pages)
                    page.ParentDocument = doc;
            }
            return true;
        }

        /// <summary>
        /// Removes the batch folder and its lock, or moves the folder to the deleted batches folder when that exists,
        /// with the reason written beside it.
        /// </summary>
        public bool Delete(string reason)
        {
            try
            {
                // A missing folder returns false and leaves any lock file untouched.
                if (!Directory.Exists(Path))
                    return false;
                string deleted = DbScannerHelper.BatchDeletedFolder;
                if (!string.IsNullOrEmpty(deleted) && Directory.Exists(deleted))
                {
                    string target = System.IO.Path.Combine(deleted, Name);
                    // A batch of the same name already deleted earlier keeps its folder, and this
                    // one gets a 14-digit time suffix (yyyyMMddHHmmss) instead.
                    if (Directory.Exists(target))
                        target += "_" + DateTime.Now.ToString("yyyyMMddHHmmss");
                    Directory.Move(Path, target);
                    File.WriteAllText(System.IO.Path.Combine(target, "DeleteReason.txt"), reason ?? "");
                }
                else
                {
                    Directory.Delete(Path, true);
                }
                // The lock sits beside the folder, not inside it, so it has to be removed on its
                // own in both branches.
                File.Delete(Path + ".lck");
                return true;
            }
            catch (Exception ex)
            {
                DbScannerHelper.AppendErrorText("Batch.Delete(" + Name + "): " + ex.Message);
                return false;
            }
        }

        /// <summary>Renames the folder and the batch file and rewrites the file.</summary>
        public bool Rename(string newName)
        {
            try
            {
                // The new folder is a sibling of the old one in the same parent.
                string newPath = System.IO.Path.Combine(Directory.GetParent(Path).FullName, newName);
                Directory.Move(Path, newPath);
                // After the move, the old batch file (named after the old batch) sits in the new
                // folder and is removed before the file under the new name is written.
                string oldFile = System.IO.Path.Combine(newPath, Name);
                if (File.Exists(oldFile))
                    File.Delete(oldFile);
                Name = Id = newName;
                Path = FolderName = newPath;
                string err = "";
                // Write's error message is discarded, so the only sign of failure here is the
                // false result.
                return Write(System.IO.Path.Combine(newPath, newName), ref err);
            }
            catch (Exception ex)
            {
                DbScannerHelper.AppendErrorText("Batch.Rename(" + Name + "): " + ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Writes the batch for export to targetPath\Name: the list of documents (.BL) and per
        /// document its images (.DL, with copies of the images), server (.SL), profiles (.PL) and
        /// tags (.TAG), as the export reads them; the batch's own folder is then removed.
        /// </summary>
        public bool Export(string targetPath)
        {
            try
            {
                // Everything goes into targetPath\Name, created if needed; existing files of the
                // same names are overwritten.
                string dir = System.IO.Path.Combine(targetPath, Name);
                Directory.CreateDirectory(dir);
                StringBuilder bl = new StringBuilder();
                foreach (Document doc in Documents)
                {
                    // Document files use a safe version of the document name, while the .BL line
                    // keeps the raw name in quotes.
                    string docFile = System.IO.Path.Combine(dir, DbScannerHelper.GetSafeFileName(doc.Name));
                    bl.AppendLine("\"" + doc.Name + "\"");
                    StringBuilder dl = new StringBuilder();
                    foreach (Page page in doc.Pages)
                    {
                        string front = CopyImage(page.ScanImage.FrontFileName, dir);
                        string back = CopyImage(page.ScanImage.BackFileName, dir);
                        // One line per page, for example a one-sided page gives "p1.tif",0,"",0
                        // with an empty back name and its rotation.
                        dl.AppendLine("\"" + front + "\"," + page.ScanImage.FrontRotation + ",\"" + back + "\"," + page.ScanImage.BackRotation);
                    }
                    File.WriteAllText(docFile + ".DL", dl.ToString());
                    bool capture = doc.DestinationType == DestinationType.DbCapture;
                    // DbCapture documents carry the batch's own server and port, and all others
                    // the configured DbArchive server and port. The destination type follows as a
                    // third line.
                    File.WriteAllText(docFile + ".SL", (capture ? ServerName + "\r\n" + ServerPort : DbScannerHelper.DbArchiveServer + "\r\n" + DbScannerHelper.DbArchivePort) + "\r\n" + doc.DestinationType + "\r\n");
                    File.WriteAllText(docFile + ".PL", ProfileName + "\r\n" + doc.DestinationName + "\r\n");
                    StringBuilder tag = new StringBuilder(doc.DestinationName + "\r\n");
                    foreach (DestinationField field in doc.DestinationFields)
                        tag.AppendLine(field.FieldName + ":" + field.DefaultValue);
                    File.WriteAllText(docFile + ".TAG", tag.ToString());
                }
                // The .BL list is written only after every document's files have succeeded, since
                // any exception jumps to the catch first.
                File.WriteAllText(System.IO.Path.Combine(dir, Name + ".BL"), bl.ToString());
                // The batch moves to the export folder: its scanning folder goes, and the lock the export took.
                Directory.Delete(Path, true);
                File.Delete(Path + ".lck");
                return true;
            }
            catch (Exception ex)
            {
                DbScannerHelper.AppendErrorText("Batch.Export(" + Name + "): " + ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Copies a page image from the batch folder into the export folder under the same name and
        /// returns that name for the .DL line. An empty name copies nothing and returns "".
        /// </summary>
        private string CopyImage(string fileName, string dir)
        {
            if (string.IsNullOrEmpty(fileName))
                return "";
            File.Copy(System.IO.Path.Combine(Path, fileName), System.IO.Path.Combine(dir, fileName), true);
            return fileName;
        }

        /// <summary>Adds the export to the scanning log, as the deletes are logged.</summary>
        public void LogExport()
        {
            try
            {
                // One CSV line: name, scan date, time and user, document count, export date, time
                // and user, then the marker EXPORTED.
                string line = Name + "," + ScanDate + "," + ScanTime + "," + ScanUser + "," + Documents.Count + "," + ExportDate + "," + ExportTime + "," + ExportUser + ",EXPORTED";
                // The log file lives in the parent of the batch folder, which is the scanning
                // folder.
                File.AppendAllText(System.IO.Path.Combine(Directory.GetParent(Path).FullName, DbScannerHelper.DbScannerLog), line + "\r\n");
            }
            catch (Exception ex)
            {
                DbScannerHelper.AppendErrorText("Batch.LogExport(" + Name + "): " + ex.Message);
            }
        }
    }
}

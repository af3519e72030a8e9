/*
 * Reads and saves document sets as XML, and manages scan batches stored as folders on disk.
 * Document sets are loaded through LoadDocumentSets for a user or global scope and serialized with
 * XmlSerializer. The result is saved either to the current user's "DocumentSets" branch or into
 * the environment's application XML through DbLoginIf, and the matching cached list is then
 * replaced. Batches are read from subfolders of the batch folder into the shared _batches list,
 * and pages can be split into a new document or a new batch. Edits first check the events log
 * against the event id that SetEventID stored, then take a lock file, and WriteBatch removes that
 * lock after a successful save. Old deleted and exported batch folders are purged by age.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;

using ZALBEREN.Infrastructure.Common.MessageBoxEx;

using SyriRia;
using ZALBEREN.Globalization;
using DbLoginLib;

using DbScanner.BusinessEntities;

namespace DbScanner.Helpers
{
    public static partial class DbScannerHelper
    {
        /// <summary>
        /// Returns an empty DocumentSets when the XML has no DocumentSets node, or when DbLoginIf
        /// or LoadXml throws, because the catch swallows everything. It returns null when
        /// DeserializeObject itself fails, since that method catches internally and returns null.
        /// </summary>
        private static DocumentSets LoadGlobalDocumentSets()
        {
            DocumentSets documentSetList = new DocumentSets();
            int ret = -1;
            // The size variable carries the buffer capacity in, and DbLoginIf writes a length back
            // through the same ref, which is then used if the call has to be repeated.
            StringBuilder sb = new StringBuilder(32000);
            int size = sb.Capacity;

            try
            {
                ret = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, DbScannerHelper.ApplicationName, sb, ref size);

                // On return code 13 the builder is reallocated to the size written back by the
                // first call, and the read is repeated once. Other codes go straight on to
                // parsing.
                if (ret == 13)
                {
                    sb = new StringBuilder(size);
                    ret = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, DbScannerHelper.ApplicationName, sb, ref size);
                }

                XmlDocument xmlDoc = new XmlDocument();
                // With no resolver, LoadXml does not fetch external DTDs or entities named in the
                // stored XML.
                xmlDoc.XmlResolver = null;
                xmlDoc.LoadXml(sb.ToString());
                // The path is relative to the document node, so DbScanner must be the root
                // element. The double slashes accept CONFIGURATION and DocumentSets at any depth
                // below it, and only the first match is used.
                XmlNode xmlNode = xmlDoc.SelectSingleNode("DbScanner//CONFIGURATION//DocumentSets");

                if (xmlNode != null)
                {
                    //strip line feeds out
                    xmlNode.InnerXml = xmlNode.InnerXml.Replace("\n", "");

                    // The node's content is rewrapped in a bare DocumentSets element so the root
                    // name matches what XmlSerializer expects for the DocumentSets type, without
                    // any attributes the stored node carried.
                    string temp = string.Format("<DocumentSets>{0}</DocumentSets>", xmlNode.InnerXml);
                    documentSetList = (DocumentSets)DeserializeObject(temp, typeof(DocumentSets));
                }
            }
            catch
            {
            }

            // Callers such as LoadDocumentSets may receive null from this return, as well as an
            // empty or filled list.
            return documentSetList;
        }

        /// <summary>
        /// Adds a set to the list for its own scope, chosen by docset.IsGlobal, and saves the whole
        /// list back. On success it replaces the cached list for that scope and returns it. It
        /// returns null after showing the DbLoginIf error message if loading or saving fails.
        /// </summary>
        public static DocumentSets AddDocumentSet(DocumentSet docset)
        {
            DocumentSets localDocumentSetList = DbScannerHelper.LoadDocumentSets(docset.IsGlobal);

            if (localDocumentSetList == null)
            {
                return null;
            }

            localDocumentSetList.Add(docset);

            // The list is serialized and reparsed so that InnerXml of the root can be taken. This
            // drops the XML declaration and the namespace attributes XmlSerializer puts on the
            // root, and leaves only the DocumentSet child elements.
            string xmlString = SerializeObject(localDocumentSetList, typeof(DocumentSets));
            xmlString = xmlString.Trim();

            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(xmlString);

            // The leading "//" finds the first DocumentSets element anywhere; here it is the
            // serializer's root element.
            XmlNode currXmlNode = xmlDocument.SelectSingleNode("//DocumentSets");
            string strXML	= string.Format("<DocumentSets>{0}</DocumentSets>", currXmlNode.InnerXml);

            if (currXmlNode != null)
            {
                int retVal = -1;

                // User-scope sets are written as one complete wrapped element to the current
                // user's "DocumentSets" branch, replacing whatever was stored there.
                if (!docset.IsGlobal)
                {
                    //save to the user store
                    retVal = SyriRia.DbLoginIf.DbCSSetCurUserAppBranchXML(m_currEnvironment, DbScannerHelper.ApplicationName, "DocumentSets", 1, strXML);
                    // userXML is reset to empty after every user-branch write in this file: here,
                    // in ImportDocumentSets, UpdateDocumentSet and DeleteDocumentSet.
                    userXML = "";
                }
                else
                {
                    // Global sets share the environment XML with other configuration, so the whole
                    // document is reread fresh, with the same code 13 retry, and only the
                    // DocumentSets part is changed.
                    StringBuilder sb = new StringBuilder(32000);
                    int size = sb.Capacity;

                    retVal = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, DbScannerHelper.ApplicationName, sb, ref size);

                    if (retVal == 13)
                    {
                        sb = new StringBuilder(size);
                        retVal = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, DbScannerHelper.ApplicationName, sb, ref size);
                    }

                    // A failed read stops here with the message shown and null returned, before
                    // any write, so the caches keep their previous lists.
                    if (retVal != SyriRia.DbLoginIf.DBLIB_NO_ERR)
                    {
                        MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(retVal), Application.ProductName);
                        return null;
                    }

                    XmlDocument xmlDoc = new XmlDocument();
                    xmlDoc.XmlResolver = null;
                    xmlDoc.LoadXml(sb.ToString());
                    XmlNode xmlNode = xmlDoc.SelectSingleNode("DbScanner//CONFIGURATION//DocumentSets");

                    if (xmlNode != null)
                    {
                        // strXML is narrowed to the inner elements only, so the existing
                        // DocumentSets node keeps its identity and attributes, and only its
                        // children are replaced.
                        strXML = currXmlNode.InnerXml;
                        xmlNode.InnerXml = strXML;
                    }
                    else
                    {
                        // With no DocumentSets node, one is appended under CONFIGURATION, which
                        // is made first when the environment XML has none.
                        XmlNode parentNode = xmlDoc.SelectSingleNode("DbScanner//CONFIGURATION") ?? xmlDoc.DocumentElement.AppendChild(xmlDoc.CreateElement("CONFIGURATION"));

                        // Appending through InnerXml reparses the parent's whole content, with the
                        // wrapped DocumentSets element added as its last child.
                        parentNode.InnerXml += strXML;
                    }

                    // The full environment document, with every other section kept, is what
                    // DbCSSetEnvAppXML stores.
                    xmlString	= xmlDoc.InnerXml;
                    retVal		= SyriRia.DbLoginIf.DbCSSetEnvAppXML(m_currEnvironment, DbScannerHelper.ApplicationName, xmlString);
                }

                if (retVal != SyriRia.DbLoginIf.DBLIB_NO_ERR)
                {
                    MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(retVal), Application.ProductName);
                    return null;
                }

                // The same in-memory list that was just saved becomes the cache for its scope, so
                // the returned object and the cached one are one instance.
                if (docset.IsGlobal)
                {
                    _globalDocumentSetList = localDocumentSetList;
                    return _globalDocumentSetList;
                }
                _localDocumentSetList = localDocumentSetList;
                return _localDocumentSetList;
            }

            return null;
        }

        /// <summary>
        /// Forces every imported set into user scope and appends it to the user list. Only the user
        /// branch is written. The DocumentSet objects from importList are changed in place and
        /// added by reference, not copied.
        /// </summary>
        public static DocumentSets ImportDocumentSets(DocumentSets importList)
        {
            DocumentSets localDocumentSetList = DbScannerHelper.LoadDocumentSets(false);

            foreach (DocumentSet docset in importList)
            {
                docset.IsGlobal = false;
                localDocumentSetList.Add(docset);
            }

            string xmlString = SerializeObject(localDocumentSetList, typeof(DocumentSets));
            xmlString = xmlString.Trim();

            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(xmlString);

            XmlNode currXmlNode = xmlDocument.SelectSingleNode("//DocumentSets");
            string strXML	= string.Format("<DocumentSets>{0}</DocumentSets>", currXmlNode.InnerXml);

            int retVal = -1;
            // The import is stored in one write of the combined list. A failure shows the error
            // and returns null, leaving _localDocumentSetList unchanged even though the loaded
            // list was already appended to.
            retVal = SyriRia.DbLoginIf.DbCSSetCurUserAppBranchXML(m_currEnvironment, DbScannerHelper.ApplicationName, "DocumentSets", 1, strXML);
            userXML = "";

            if (retVal != SyriRia.DbLoginIf.DBLIB_NO_ERR)
            {
                MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(retVal), Application.ProductName);
                return null;
            }

            // Only the user cache is replaced, which matches the IsGlobal = false forced on every
            // imported set.
            _localDocumentSetList = localDocumentSetList;
            return _localDocumentSetList;
        }

        /// <summary>
        /// Replaces the stored set that has the same DocumentSetId and saves the list for that
        /// scope. The edited list is returned without being assigned to _globalDocumentSetList or
        /// _localDocumentSetList.
        /// </summary>
        public static DocumentSets UpdateDocumentSet(DocumentSet docset)
        {
            DocumentSets localDocumentSetList = DbScannerHelper.LoadDocumentSets(docset.IsGlobal);

            if (localDocumentSetList == null)
            {
                return null;
            }

            // The index lookup goes by DocumentSetId only. Replacing by position keeps the order
            // of the other sets unchanged.
            int index = localDocumentSetList.GetDocumentSetIndex(docset.DocumentSetId);

            if (index != -1)
            {
                localDocumentSetList[index] = docset;
            }
            else
            {
                // An id not present in the loaded list returns null without any write or message.
                return null;
            }

            string xmlString = SerializeObject(localDocumentSetList, typeof(DocumentSets));
            xmlString = xmlString.Trim();

            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(xmlString);

            XmlNode currXmlNode = xmlDocument.SelectSingleNode("//DocumentSets");
            string strXML	= string.Format("<DocumentSets>{0}</DocumentSets>", currXmlNode.InnerXml);

            if (currXmlNode != null)
            {
                int retVal = -1;

                if (!docset.IsGlobal)
                {
                    //save to the user store
                    retVal = SyriRia.DbLoginIf.DbCSSetCurUserAppBranchXML(m_currEnvironment, DbScannerHelper.ApplicationName, "DocumentSets", 1, strXML);
                    userXML = "";
                }
                else
                {
                    StringBuilder sb = new StringBuilder(32000);
                    int size = sb.Capacity;
                    retVal = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, DbScannerHelper.ApplicationName, sb, ref size);

                    if (retVal == 13)
                    {
                        sb = new StringBuilder(size);
                        retVal = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, DbScannerHelper.ApplicationName, sb, ref size);
                    }

                    if (retVal != SyriRia.DbLoginIf.DBLIB_NO_ERR)
                    {
                        MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(retVal), Application.ProductName);
                        return null;
                    }

                    XmlDocument xmlDoc = new XmlDocument();
                    xmlDoc.XmlResolver = null;
                    xmlDoc.LoadXml(sb.ToString());
                    XmlNode xmlNode = xmlDoc.SelectSingleNode("DbScanner//CONFIGURATION//DocumentSets");

                    // Unlike AddDocumentSet, no node is created here. When the environment XML
                    // lacks DocumentSets, the document is written back without one.
                    if (xmlNode != null)
                    {
                        strXML	= currXmlNode.InnerXml;
                        xmlNode.InnerXml = strXML;
                    }

                    xmlString	= xmlDoc.InnerXml;
                    retVal		= SyriRia.DbLoginIf.DbCSSetEnvAppXML(m_currEnvironment, DbScannerHelper.ApplicationName, xmlString);
                }

                if (retVal != SyriRia.DbLoginIf.DBLIB_NO_ERR)
                {
                    MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(retVal), Application.ProductName);
                    return null;
                }
            }

            // Reached only after a successful write. Every failure path returns null earlier.
            return localDocumentSetList;
        }

        /// <summary>
        /// Removes the first set whose DocumentSetId matches and saves the remaining list for that
        /// scope. When no id matches, the unchanged list is still serialized and written.
        /// </summary>
        public static DocumentSets DeleteDocumentSet(DocumentSet docset)
        {
            DocumentSets localDocumentSetList = DbScannerHelper.LoadDocumentSets(docset.IsGlobal);

            if (localDocumentSetList != null)
            {
                foreach (DocumentSet dset in localDocumentSetList)
                {
                    if (dset.DocumentSetId == docset.DocumentSetId)
                    {
                        localDocumentSetList.Remove(dset);
                        // Leaving the loop right after Remove keeps the enumeration from
                        // continuing over the collection it just changed. Any later duplicates of
                        // the id stay in the list.
                        break;
                    }
                }

                string xmlString = SerializeObject(localDocumentSetList, typeof(DocumentSets));
                xmlString = xmlString.Trim();

                XmlDocument xmlDocument = new XmlDocument();
                xmlDocument.LoadXml(xmlString);

                XmlNode currXmlNode = xmlDocument.SelectSingleNode("//DocumentSets");
                string strXML	= string.Format("<DocumentSets>{0}</DocumentSets>", currXmlNode.InnerXml);

                if (currXmlNode != null)
                {
                    int retVal = -1;

                    if (!docset.IsGlobal)
                    {
                        //save to the user store
                        retVal = SyriRia.DbLoginIf.DbCSSetCurUserAppBranchXML(m_currEnvironment, DbScannerHelper.ApplicationName, "DocumentSets", 1, strXML);
                        userXML = "";
                    }
                    else
                    {
                        StringBuilder sb = new StringBuilder(32000);
                        int size = sb.Capacity;
                        retVal = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, DbScannerHelper.ApplicationName, sb, ref size);

                        if (retVal == 13)
                        {
                            sb = new StringBuilder(size);
                            retVal = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, DbScannerHelper.ApplicationName, sb, ref size);
                        }

                        if (retVal != SyriRia.DbLoginIf.DBLIB_NO_ERR)
                        {
                            MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(retVal), Application.ProductName);
                            return null;
                        }

                        XmlDocument xmlDoc = new XmlDocument();
                        xmlDoc.XmlResolver = null;
                        xmlDoc.LoadXml(sb.ToString());
                        XmlNode xmlNode = xmlDoc.SelectSingleNode("DbScanner//CONFIGURATION//DocumentSets");

                        if (xmlNode != null)
                        {
                            strXML	= currXmlNode.InnerXml;
                            xmlNode.InnerXml = strXML;
                        }

                        xmlString	= xmlDoc.InnerXml;
                        retVal		= SyriRia.DbLoginIf.DbCSSetEnvAppXML(m_currEnvironment, DbScannerHelper.ApplicationName, xmlString);
                    }

                    if (retVal != SyriRia.DbLoginIf.DBLIB_NO_ERR)
                    {
                        MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(retVal), Application.ProductName);
                        return null;
                    }

                    // As in AddDocumentSet, the cache for the deleted set's scope is replaced by
                    // the saved list.
                    if (docset.IsGlobal)
                    {
                        _globalDocumentSetList = localDocumentSetList;
                        return _globalDocumentSetList;
                    }
                    _localDocumentSetList = localDocumentSetList;
                    return _localDocumentSetList;
                }
            }
            else
            {
                return null;
            }

            return null;
        }

        /// <summary>
        /// Serializes pObject into memory as UTF-8 and returns it as a string that begins with the
        /// XML declaration. Any exception yields null.
        /// </summary>
        public static string SerializeObject(object pObject, System.Type pType)
        {
			try
			{
				System.IO.MemoryStream memoryStream = new MemoryStream();
				System.Xml.Serialization.XmlSerializer xs = new XmlSerializer(pType);
				// UTF8Encoding(false) writes no byte-order mark. Without this, the decoded string
				// would start with a U+FEFF character ahead of the declaration.
				System.Xml.XmlTextWriter xmlTextWriter = new XmlTextWriter(memoryStream, new UTF8Encoding(false));

				xs.Serialize(xmlTextWriter, pObject);
				// BaseStream is the writer's own stream, so this reassignment leaves the same
				// MemoryStream in place.
				memoryStream = (MemoryStream)xmlTextWriter.BaseStream;


				// ToArray copies everything written to the stream, whatever its current position.
				return UTF8ByteArrayToString(memoryStream.ToArray());
			}
			catch
			{
				return null;
			}
        }

        /// <summary>
        /// GetString decodes the bytes as given and does not strip a byte-order mark. That is why
        /// the writer in SerializeObject is built without one.
        /// </summary>
        private static string UTF8ByteArrayToString(Byte[] characters)
        {
            System.Text.UTF8Encoding encoding = new System.Text.UTF8Encoding();
            return encoding.GetString(characters);
        }

        private static Byte[] StringToUTF8ByteArray(string pXmlString)
        {
            // GetBytes never emits a preamble, so the reader sees only the document's own bytes.
            System.Text.UTF8Encoding encoding = new System.Text.UTF8Encoding();
            return encoding.GetBytes(pXmlString);
        }

        /// <summary>
        /// Turns an XML string back into an object of pType. Any parse or serializer error returns
        /// null, which callers cast and may pass on as a null list.
        /// </summary>
        public static object DeserializeObject(string pXmlizedString, System.Type pType)
        {
			try
			{
				XmlSerializer xs = new XmlSerializer(pType);
				MemoryStream memoryStream = new MemoryStream(StringToUTF8ByteArray(pXmlizedString));
				XmlTextWriter xmlTextWriter = new XmlTextWriter(memoryStream, Encoding.UTF8);
				XmlReaderSettings readerSettings = new XmlReaderSettings();
				// DTDs in the input are skipped, and with a null resolver no external resource is
				// loaded while reading.
				readerSettings.DtdProcessing = DtdProcessing.Ignore;
				readerSettings.XmlResolver = null;
				// XmlReader.Create reads straight from the UTF-8 bytes, and the serializer checks
				// that the root element matches pType.
				return xs.Deserialize(XmlReader.Create(memoryStream, readerSettings));
			}
			catch
			{
				return null;
			}
        }

        /// <summary>
        /// Exposes the same _batches list that ReadBatches clears and refills. Assigning a new list
        /// here changes which list ReadBatches fills next.
        /// </summary>
        public static List<Batch> Batches
        {
            get
            {
                return _batches;
            }
            set
            {
                _batches = value;
            }
        }

        /// <summary>
        /// Direct pass-through to the shared _scanProfiles field, with no copy made in either
        /// direction.
        /// </summary>
        public static List<ScanProfile> UserScanProfiles
        {
            get
            {
                return _scanProfiles;
            }
            set
            {
                _scanProfiles = value;
            }
        }

        public static Batch gbCurrentBatchName { get; set; }
        public static string gbPassPhrase { get; set; }
        public static string gbPassNote { get; set; }
        /// <summary>
        /// Set by SetEventID and read by SafeToEditBatch as the baseline event. A negative value
        /// makes SafeToEditBatch refuse every edit.
        /// </summary>
        private static int GbEventID { get; set; }

        // Call this function to write the batch to file.
        // Returns false for failure.
        public static bool WriteBatch(Batch batch, bool bDeleteLock)
        {
            // Locked is cleared before Write is called, whether or not the lock file is deleted
            // afterwards.
            batch.Locked = false;
            // A batch file lives inside its own folder and carries the folder's name. For example,
            // Path C:\Batches\B7 and Name B7 give C:\Batches\B7\B7, the same layout ReadBatches
            // looks for.
            string fileName = Path.Combine(batch.Path, batch.Name);
            string errMsg = string.Empty;

            if (!batch.Write(fileName, ref errMsg))
            {
                MessageBoxEx.ShowErrorMessage(errMsg, Application.ProductName);
                return false;
            }
            // The lock file is removed only after a successful write, and it is located through
            // SetLockBatchId with the batch name.
            if (bDeleteLock)
            {
                LockFile lf = new LockFile();
                lf.SetLockBatchId(DbScannerSetting,batch.Name);
                lf.DeleteLockFile();
            }
            return true;
        }

        /// <summary>
        /// Rebuilds _batches from the subfolders of the batch folder. It returns false when the
        /// folder can't be found or when any batch file failed to read; batches that did load stay
        /// in the list.
        /// </summary>
        public static bool ReadBatches(bool bPreDbaseConnected, bool bShowErrMsg)
        {
            string strBatchDir = "";
            if (!GetBatchDir(ref strBatchDir)) return false;

            // The list is cleared before the folder scan, so after a failed scan it holds only
            // what was read in this call.
            _batches.Clear();
            string errList = string.Empty, errMsg = string.Empty;
            // Each subfolder counts as a batch only if it holds a file of the same name. Folders
            // without one are skipped without any error.
            string[] directories = Directory.GetDirectories(strBatchDir);
            if (directories != null && directories.Length > 0)
            {
                string path = string.Empty;
                Batch batch = null;
                DirectoryInfo batchDir = null;

                foreach (string dir in directories)
                {
                    batchDir = new DirectoryInfo(dir);

                    batch = new Batch();
                    batch.Path = batchDir.FullName;
                    batch.Name = batchDir.Name;
                    batch.Id = batch.Name;

                    path = Path.Combine(batchDir.FullName, batchDir.Name);
                    if (File.Exists(path))
                    {
                        // ReadBatch calls batch.Delete on a failed read. Its message is collected
                        // with a leading newline, so each failure appears on its own line.
                        if (ReadBatch(batch, false, ref errMsg))
                        {
                            _batches.Add(batch);
                        }
                        else
                        {
                            errList += System.Environment.NewLine + errMsg;
                        }
                    }
                }
                // The index advances only when the current batch is kept, because Remove shifts
                // later items down. For example, removing the batch at index 1 moves the batch
                // from index 2 into index 1, which is checked next.
                for (int i = 0; i < _batches.Count; )
                {
                    Batch checkBatch = _batches[i];
                    object docType = null;
                    bool removeCurrBatch = false;

                    foreach (Document doc in checkBatch.Documents)
                    {
                        if (doc == null) continue;
                        // Indeterminate and DbCapture destinations are not checked. Any other
                        // document whose destination name gives a null from BuildDocumentTypeField
                        // drops its whole batch from the list.
                        if (doc.DestinationType == DestinationType.Indeterminate) continue;

                        docType = null;
                        if (doc.DestinationType != DestinationType.DbCapture)
                        {
                            docType = BuildDocumentTypeField(doc.DestinationName);
                            if (docType == null)
                            {
                                removeCurrBatch = true;
                                break; //foreach
                            }
                        }
                    }
                    // Batches dropped here add nothing to errList, so they do not by themselves
                    // make the method return false.
                    if (removeCurrBatch) _batches.Remove(checkBatch);
                    else i++;
                }
            }

            if (!string.IsNullOrEmpty(errList))
            {
                if (bShowErrMsg)
                {
                    errList = MessageFactory.GetString("Batches_Open_Error") + System.Environment.NewLine + errList;
                    MessageBoxEx.ShowErrorMessage(errList, MessageFactory.GetString("Read_Batches"));
                }
                // False is returned for read errors even when bShowErrMsg suppresses the message
                // box.
                return false;
            }

            return true;
        }

        /// <summary>
        /// Loads one batch file from Path/Name, then checks its lock file. When
        /// CurrentSessionOwnsLock returns 0, the batch is marked Locked and LockData holds the
        /// details joined by commas, such as "owner,date,12,session".
        /// </summary>
        private static bool ReadBatch(Batch batch, bool bPreDbaseConnected, ref string batchErr)
        {
            string fileName = Path.Combine(batch.Path, batch.Name);

            // A failed Get leaves the error text in batchErr for ReadBatches to collect.
            if (!batch.Get(fileName, bPreDbaseConnected, ref batchErr))
            {
                batch.Delete(MessageFactory.GetString("Batch_Read_Error"));
                return false;
            }
            LockFile lf = new LockFile();
            lf.SetLockBatchId(DbScannerSetting,batch.Name);
            string owner="";
            string date="";
            string session="";
            Int32 eventID=0;
            int rc = lf.CurrentSessionOwnsLock(ref owner, ref date, ref eventID, ref session);
            if (rc == 0)
            {
                batch.Locked=true;
                // Other return codes leave Locked as Get set it.
                batch.LockData = owner+","+date+","+eventID+","+session;
            }
            return true;
        }

        /// <summary>
        /// Splits a document at the given page. That page and every page after it move into a new
        /// batch folder as that batch's one document, and their image files are moved with them.
        /// The new batch is returned unsaved, and null is returned on cancel or when the batch
        /// folder can't be found.
        /// </summary>
        public static Batch PromoteToBatch(Page page, string strBatchName)
        {
            Batch newBatch = null;
            string batchName = strBatchName;
            // if we are not given the batchname to create, display the promote to batch dialog
            if (string.IsNullOrEmpty(strBatchName))
            {
                bool done = false;
                frmInputBox objInputBox = new frmInputBox(MessageFactory.GetString("Convert_To_Batch"), MessageFactory.GetString("Batch_Enter_New_Name"));
                // The dialog is prefilled with a generated name. It stays open, showing an error,
                // while the entry names an existing batch or the NEW_BATCH name after
                // upper-casing.
                objInputBox.UpdatedValue = GenerateBatchName();
                do
                {
                    DialogResult diagRet = objInputBox.ShowDialog();
                    if (diagRet == DialogResult.OK)
                    {
                        batchName = objInputBox.UpdatedValue;
                        // A rejected entry clears batchName. If the user then cancels, the empty
                        // name makes the method return null instead of using the rejected text.
                        if (BatchExists(batchName))
                        {
                            objInputBox.SetError(MessageFactory.GetString("Batch_Rename_ReservedName_Error"));
                            batchName = string.Empty;
                        }
                        else if (batchName.ToUpper() == NEW_BATCH )
                        {
                            objInputBox.SetError(string.Format(MessageFactory.GetString("Batch_Rename_ReservedName_Error"), batchName));
                            batchName = string.Empty;
                        }
                        else done = true;
                    }
                    else done = true;
                } while (!done);
            }
            // if still no batch name cancel
            if (string.IsNullOrEmpty(batchName)) return null;
            
            // get the base directory for the selected batchname
            string strBatchDir = "";
            // Nothing has been created yet at this point, so returning null leaves the source
            // batch untouched.
            if (!GetBatchDir(ref strBatchDir)) return null;
            
            // create new batch directory
            DirectoryInfo batchDir = new DirectoryInfo(Path.Combine(strBatchDir, batchName));
            // DirectoryInfo.Create does nothing if the folder already exists. A name typed by the
            // user has already passed BatchExists.
            batchDir.Create();


            //
            // Create new batch and copy current page & its images
            //
            newBatch = new Batch();
            // Server, port, version and profile are taken from the page's current batch. The
            // expected batch and document counts are both set to 1 for the single new document.
            newBatch.ServerName = page.ParentDocument.ParentBatch.ServerName;
            newBatch.ServerPort = page.ParentDocument.ParentBatch.ServerPort;
            newBatch.Version = page.ParentDocument.ParentBatch.Version;
            newBatch.Name = batchName;
            newBatch.Id = batchName;
            newBatch.Path = batchDir.FullName;
            newBatch.State = BatchState.Unchecked;
            newBatch.ExpectedBatchNumber = 1;
            newBatch.ExpectedDocNumbers = 1;
            newBatch.ProfileName = page.ParentDocument.ParentBatch.ProfileName;
            newBatch.Profile = page.ParentDocument.ParentBatch.Profile;
            newBatch.ScanImage = page.ScanImage;

            Document newDoc = new Document(newBatch);
            // The document is named PREFIX_DOC followed by the digit 1, since it is the new
            // batch's only document.
            newDoc.Name = PREFIX_DOC + 1;

            newDoc.ImportFileName = page.ImportFileName;

            newDoc.DestinationName = page.ParentDocument.DestinationName;
            newDoc.DestinationType = page.ParentDocument.DestinationType;
            newDoc.DestinationFields = CopyList(page.ParentDocument.DestinationFields);
            newDoc.ScanImage = page.ScanImage;

            newBatch.Documents.Add(newDoc);
            //
            // Copy Page and Image files from existing batch to new batch image file names and location are changed in copyimagefile function
            //
            string oldBatchDir = page.ParentDocument.ParentBatch.Path;
            // Pages are gathered in this list and removed in a second loop, not inside the loop
            // over the same Pages collection.
            string newBatchDir = newBatch.Path;
            bool add = false;
            List<Page> pagesMoved = new List<Page>();
            foreach (Page p in page.ParentDocument.Pages)
            {
                // Release any opened images
                p.ScanImage.InvalidateImages();

                // start moving all pages after & including this page to the new batch once reached add = true
                if (p.Equals(page))
                {
                    add = true;
                }
                if (add)
                {
                    p.OCRFrontProcessed = false;
                    p.OCRBackProcessed = false;
                    pagesMoved.Add(p);
                }
            }
            // Each moved page leaves its old document before its images are moved from the old
            // batch folder to the new one.
            foreach (Page p in pagesMoved)
            {
                page.ParentDocument.Pages.Remove(p);
                MoveImages(p.ScanImage, oldBatchDir, newBatchDir);
            }
            // delete current empty document
            if (pagesMoved[0].ParentDocument.Pages.Count < 1)
            {
                // pagesMoved[0] is the promoted page, which still points at its old document
                // because ParentDocument is reassigned only in the next loop. The old document is
                // dropped when it is left empty, which happens when the promoted page was its
                // first page.
                pagesMoved[0].ParentDocument.ParentBatch.Documents.Remove(pagesMoved[0].ParentDocument);
            }
            // Pages keep their original order in the new document.
            foreach (Page p in pagesMoved)
            {
                p.ParentDocument = newDoc;
                newDoc.Pages.Add(p);
            }
            // now return this new batch - write occurs in caller (frmMain)
            return newBatch;
        }

        /// <summary>
        /// Splits a document within its own batch. The page and all later pages go into a new
        /// document inserted right after the current one. No files are moved, because the batch
        /// folder stays the same, and the old document is kept even if it ends up empty.
        /// </summary>
        public static Document PromoteToDocument(Page page, string strDocName)
        {
            Document newDoc = null;
            string docName = strDocName;
            // if we are not given the docname to create, display the promote to doc dialog
            if (string.IsNullOrEmpty(strDocName))
            {
                bool done = false;
                frmInputBox objInputBox = new frmInputBox(MessageFactory.GetString("Convert_To_Document"), MessageFactory.GetString("Document_Enter_New_Name"));
                // The suggested name comes from the batch's current documents, and a name already
                // present in that list is rejected with an error before the dialog is shown again.
                objInputBox.UpdatedValue = GenerateDocumentName(page.ParentDocument.ParentBatch.Documents, PREFIX_DOC);
                do
                {
                    DialogResult diagRet = objInputBox.ShowDialog();
                    if (diagRet == DialogResult.OK)
                    {
                        docName = objInputBox.UpdatedValue;
                        if (DocumentExists(page.ParentDocument.ParentBatch.Documents, docName))
                        {
                            objInputBox.SetError(string.Format(MessageFactory.GetString("Document_Rename_ExistedName_Error"), docName));
                            docName = string.Empty;
                        }
                        else done = true;
                    }
                    else done = true;
                } while (!done);
            }
            // if still no doc name cancel
            if (string.IsNullOrEmpty(docName)) return null;

            // Create a new document and copy current page & its images
            Batch currBatch = page.ParentDocument.ParentBatch;
            Document currDoc = page.ParentDocument;

            // IndexOf is taken before the insert, so index + 1 places the new document directly
            // after its source.
            int index = currBatch.Documents.IndexOf(currDoc);
            newDoc = new Document(currBatch);
            newDoc.Name = docName;

            newDoc.ImportFileName = page.ImportFileName;

            newDoc.DestinationName = currDoc.DestinationName;
            newDoc.DestinationType = currDoc.DestinationType;
            newDoc.DestinationFields = CopyList(currDoc.DestinationFields);
            currBatch.Documents.Insert(index + 1, newDoc);
            newDoc.ScanImage = page.ScanImage;
            newDoc.OCRFrontProcessed = false;
            newDoc.OCRBackProcessed = false;

            newDoc.Expanded = true;

            // Copy Page and Image files from existing batch to new batch
            bool add = false;
            // Here, pages are reassigned to the new document inside the first loop, and only their
            // removal from currDoc is deferred to the loop below.
            List<Page> pagesMoved = new List<Page>();

            foreach (Page p in currDoc.Pages)
            {
                // Release any opened images
                p.ScanImage.InvalidateImages();

                // start moving all pages after & including this page to the new batch once reached add = true
                if (p.Equals(page))
                {
                    add = true;
                }
                if (add)
                {
                    // set new docs
                    p.ParentDocument = newDoc;
                    newDoc.Pages.Add(p);
                    p.OCRFrontProcessed = false;
                    p.OCRBackProcessed = false;

                    // store for deletion from old doc
                    pagesMoved.Add(p);
                }
            }
            // remove pages from old doc
            foreach (Page p in pagesMoved)
            {
                currDoc.Pages.Remove(p);
            }
            // now return this new doc - write occurs in caller (frmMain)
            return newDoc;
        }

        /// <summary>
        /// Runs the checks in order: the encryption state of the previously opened batch (stopping
        /// if cancelled), the current batch's encryption, the events-log check, then the lock. Only
        /// after all of these does it delete the page and save the batch with its lock removed.
        /// </summary>
        public static bool DeletePageGetLock(Page selectedPage)
        {
            Batch aBatch = selectedPage.ParentDocument.ParentBatch;
            // check if it's an encrypted batch that won't require PIN reentry
            bool cancelWasClicked = false;
            // cancelWasClicked is the only result of this call that is checked.
            PreviousBatchEncryptionCheck(false, aBatch, ref cancelWasClicked);
            if (cancelWasClicked) return false;
            // if we get this far then encryption checks passed
            if (!CurrentBatchEncryptionCheck(aBatch)) return false;
            // continue if can get file write access i.e. lock batch
            string strMsg = MessageFactory.GetString("Delete_Operation");
            // Because of short-circuit evaluation, LockBatch runs only after SafeToEditBatch
            // succeeds, so no lock is taken for a batch changed elsewhere.
            if (SafeToEditBatch(aBatch, strMsg) && LockBatch(aBatch, strMsg))
            {
                BatchRecordEditingEvent(aBatch.Name, strMsg);
                // WriteBatch runs only if the user confirmed the delete, and it is passed true so
                // the lock file is removed after a successful save.
                if (DeletePage(selectedPage, true) && WriteBatch(aBatch, true))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Asks for confirmation. Only on Yes does it delete the page, with file handling
        /// controlled by removeFiles and the MoveDeletedImages setting.
        /// </summary>
        private static bool DeletePage(Page page, bool removeFiles)
        {
            // display message confirming Page and image removal
            DialogResult result = MessageBox.Show(MessageFactory.GetString("Page_Delete_Confirm"), 
                                                  MessageFactory.GetString("Delete_Page"), 
                                                  MessageBoxButtons.YesNo, 
                                                  MessageBoxIcon.Asterisk);
            if (result == DialogResult.Yes)
            {
                // MoveDeletedImages is read at the time of each delete, so a change to the setting
                // applies to the next deletion.
                bool moveDeletedPageImages = MoveDeletedImages;
                page.Delete(removeFiles, moveDeletedPageImages);

                return true;
            }
            return false;
        }

        /// <summary>
        /// Permanently deletes subfolders of the deleted-batches folder that are older than
        /// DaysRemoveDeletedBatch days. A value of zero or less turns the purge off.
        /// </summary>
        public static void RemoveDeletedBatches()
        {
            try
            {
                string deletedDir = BatchDeletedFolder;

                // A missing or unset folder makes the purge a no-op.
                if (string.IsNullOrEmpty(deletedDir) || !Directory.Exists(deletedDir))
                {
                    return;
                }
                DirectoryInfo batchDir = null;
                // Age is counted from each folder's creation time, not from when the batch was
                // deleted.
                int removeDays = DaysRemoveDeletedBatch;
                string[] directories = Directory.GetDirectories(deletedDir);

                if (directories != null && directories.Length > 0 && removeDays > 0)
                {
                    foreach (string dir in directories)
                    {
                        batchDir = new DirectoryInfo(dir);

						// Math.Round rounds halves to the nearest even number. With removeDays 7,
						// an age of 7.4 days rounds to 7 and is kept, an age of 7.5 rounds to 8
						// and is deleted, and an age of 8.5 also rounds to 8.
						int withinBy = (int)System.Math.Round(DateTime.Now.Subtract(batchDir.CreationTime).TotalDays, 0);

                        // Delete(true) removes the folder with all its contents. An exception from
                        // any folder ends the loop through the outer catch, so the remaining
                        // folders wait for the next call.
                        if (withinBy > removeDays)
                        {
                            batchDir.Delete(true);
                        }
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Applies the same age-based purge to the folder of batches exported to DbArchive.
        /// </summary>
        public static void RemoveDbArchiveExportedBatches()
        {
            try
            {
                string exportedDir = BatchExportedToDbArchiveFolder;

                if (string.IsNullOrEmpty(exportedDir) || !Directory.Exists(exportedDir))
                {
                    return;
                }

                DirectoryInfo batchDir = null;
                // DaysRemoveExportedBatch is shared with RemoveDbCaptureExportedBatches, so both
                // export folders use one retention period.
                int removeDays = DaysRemoveExportedBatch;

                string[] directories = Directory.GetDirectories(exportedDir);

                if (directories != null && directories.Length > 0 && removeDays > 0)
                {
                    foreach (string dir in directories)
                    {
                        batchDir = new DirectoryInfo(dir);

						// Uses the same rounded creation-age rule as RemoveDeletedBatches.
						int withinBy = (int)System.Math.Round(DateTime.Now.Subtract(batchDir.CreationTime).TotalDays, 0);

                        if (withinBy > removeDays)
                        {
                            batchDir.Delete(true);
                        }
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Applies the same purge to the DbCapture export folder, with the same retention setting
        /// and the same stop-on-first-exception behaviour.
        /// </summary>
        public static void RemoveDbCaptureExportedBatches()
        {
            try
            {
                string exportedDir = BatchExportedToDbCaptureFolder;

                if (string.IsNullOrEmpty(exportedDir) || !Directory.Exists(exportedDir))
                {
                    return;
                }

                DirectoryInfo batchDir = null;
                // Zero or less skips the purge for this folder as well.
                int removeDays = DaysRemoveExportedBatch;

                string[] directories = Directory.GetDirectories(exportedDir);

                if (directories != null && directories.Length > 0 && removeDays > 0)
                {
                    foreach (string dir in directories)
                    {
                        batchDir = new DirectoryInfo(dir);

						// For example, with removeDays 3, a folder 3.6 days old rounds to 4 and is
						// deleted.
						int withinBy = (int)System.Math.Round(DateTime.Now.Subtract(batchDir.CreationTime).TotalDays, 0);

                        if (withinBy > removeDays)
                        {
                            batchDir.Delete(true);
                        }
                    }
                }
            }
            catch
            {
            }
        }
        /// <summary>
        /// Records the events log's current event id as the baseline that SafeToEditBatch compares
        /// against. It has to run before edits, or GbEventID keeps its previous value.
        /// </summary>
        public static void SetEventID()
        {
            EventsFile eventsFile = new EventsFile();
            eventsFile.LoadEventsFile(DbScannerSetting);
            // A negative id stored here makes every later SafeToEditBatch call fail with the log
            // access message.
            GbEventID = eventsFile.GetCurrentEventID();
        }

        // If there is an events log, check if the batch has been edited by another
        // user after the current event, but don't worry about anyone who added to
        // the log before the current event. If so, give a warning and stop.
        // (This assumes that they would have
        // waited until the batch was unlocked before loading it to edit.) If there
        // is no events log, assume that none of the users are setting up events logs
        // and just continue. If any error occurs that doesn't allow us to detect an
        // edit elsewhere after the current event, inform the user and stop.
        public static bool SafeToEditBatch(Batch batch, string strMsg)
        {
            // This checks the stored baseline before opening the log, so a failed SetEventID
            // blocks the edit even if the log is readable now.
            if (GbEventID < 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Log_File_Access_Format_Error"), ApplicationName);
                return false;
            }
            EventsFile eventsFile = new EventsFile();
            eventsFile.LoadEventsFile(DbScannerSetting);
            // An empty FileName means there is no events log, and the edit goes ahead.
            if (!string.IsNullOrEmpty(eventsFile.FileName))
            {
                // A negative result reports a log access error. A result of 1 means the log shows
                // a change after GbEventID for this batch id. Any other value allows the edit.
                int rc = eventsFile.EventsUpdatedElsewhere(GbEventID, batch.Id);
                if (rc < 0)
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Log_File_Access_Format_Error"), ApplicationName);
                    return false;
                }
                if (rc == 1)
                {
                    // The changed-batch message is shown only when BatchLocked returns false. In
                    // both cases the edit is refused.
                    if (!BatchLocked(batch.Id, strMsg))
                    {
                        MessageBoxEx.ShowErrorMessage(string.Format(MessageFactory.GetString("Batch_Has_Changed"), batch.Name), ApplicationName);
                    }
                    return false;
                }
            }
            return true;
        }

        // Attempt to write an event message specifying the batch to lock.
        // If a lock is already present, ask if the user wants to claim it.
        // Then get a lock file on the batch. If a problem occurs obtaining the
        // lock, explain if we can. If the user doesn't wish to claim the lock,
        // or obtaining the lock fails, return false.
        public static bool LockBatch(Batch batch,string strMsg)
        {
            if (batch == null) return false;
            LockFile lf = new LockFile();
            // write event to specify we intend to lock the batch, even if we can't get a lock just now
            if (!lf.IntentToLockBatchId(DbScannerSetting, batch.Name)) return false;

            // Choosing Yes deletes the existing lock file so that this session can create its own
            // lock below.
            if (lf.IsPresent())
            {
                DialogResult dialogResult = MessageBox.Show(MessageFactory.GetString("Batch_Claim_Full_Lock_Confirm"), 
                                                            string.Format(MessageFactory.GetString("Batch_Name"), batch.Name), 
                                                            MessageBoxButtons.YesNo, 
                                                            MessageBoxIcon.Asterisk);
                if (dialogResult == DialogResult.Yes)
                {
                    lf.DeleteLockFile();
                }
                else
                {
                    return false;
                }
            }

            // A separate LockFile instance addressed by batch name is used to create this
            // session's lock.
            LockFile lockFile = new LockFile();
            if (!lockFile.SetLockBatchId(DbScannerSetting, batch.Name)) return false;

            // strMsg, the operation name, is passed to CreateLockFile.
            if (!lockFile.CreateLockFile(strMsg))
            {
                string errMsg = "";
                string lockOwner = "";
                string lockDateTime = "";
                string lockProcess = "";
                int lockEventID = 0;
                int rc = 0;
                // After a failed create, the lock owner, time, event id and process are read back
                // to explain the failure.
                rc = lockFile.CurrentSessionOwnsLock(ref lockOwner, ref lockDateTime, ref lockEventID, ref lockProcess);
                // A result of 0 shows the owner, time and event id. A result of -1 shows a general
                // access error. A positive result skips the message, and the method returns true
                // even though CreateLockFile failed.
                if (rc <= 0)
                {
                    if (rc == 0)
                    {
                        string lockDetails = string.Format(MessageFactory.GetString("Lock_Details"), lockOwner, lockDateTime, lockEventID);
                        errMsg = MessageFactory.GetString("Batch_Open_Error") + Environment.NewLine;
                        errMsg += lockDetails;
                    }
                    else if (rc == -1)
                    {
                        errMsg = MessageFactory.GetString("Batch_Access_Error");
                    }
                    MessageBoxEx.ShowErrorMessage(errMsg, ApplicationName);
                    return false;
                }
            }
            // Reached when the lock was created, or when the ownership check after a failed create
            // returned a positive value.
            return true;
        }
    }
}

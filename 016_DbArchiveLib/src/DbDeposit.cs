using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Security.Cryptography;
using DbLoginLib;
using ZALBEREN.Globalization;

namespace DbArchiveLib
{
    /// <summary>
    /// Class used for document indexing.
    /// </summary>
    public class DbDeposit : DbArchiveClient
    {
        private DocumentType m_documenttype;
        /// <summary>
        /// Every set built by CreateDepositSet stays here until ClearDepositContainer, so repeated
        /// calls make the list grow.
        /// </summary>
        private List<DocumentDeposit> m_cacheddeposits = new List<DocumentDeposit>();

        /// <summary>
        /// The DocumentType currently selected for indexing.
        /// </summary>
        public DocumentType SelectedDocumentType { get { return m_documenttype; } 
                                                   set { m_documenttype = value; } }

        /// <summary>
        /// Select the document type with the specified name
        /// </summary>
        /// <param name="name">Name of the DocumentType to select.</param>
        /// <returns>DocumentType selected.</returns>
        public DocumentType SelectDocumentType(string name)
        {
            m_documenttype = null;
            m_documenttype = FindDocumentType(name);
            // Fields are loaded lazily on first selection. A type with no fields is queried again
            // on every selection.
            if (m_documenttype != null && m_documenttype.Fields.Count == 0)
                m_documenttype.RemoteGetFields();
            return m_documenttype;
        }
        /// <summary>
        /// Select the nth. document type.
        /// </summary>
        /// <param name="index">Document type index, starting from zero.</param>
        /// <returns>DocumentType selected.</returns>
        public DocumentType SelectDocumentType(int index)
        {
            // Loads fields lazily, in the same way as selection by name.
            m_documenttype = DocumentTypes[index];
            if (m_documenttype != null && m_documenttype.Fields.Count == 0)
                m_documenttype.RemoteGetFields();
            return m_documenttype;
        }
      /// <summary>
      /// Deposit a single document directly, supplying a DbArchive tag file and a the wholedocument already combined into a single file
      /// </summary>
      /// <param name="blobname">Input binary data file to add to the system.</param>
      /// <param name="tagname">Input DbArchive tag file or tag container file to add to the system.(A tag container is an 
      /// Xml file containing a Tags element, containing one or more Tag elements. The Tag elements each contain Name and Value elements or a
      /// field name and a field value.)</param>
      /// <param name="blobtype">DbArchive BLOB type of document inserted</param>
      /// <param name="source">Document deposit is automatic, i.e. not created by user interfacr, nor via a data import</param>
      /// <param name="deletemode">File deletion mode. Files are only deleted after the deposit if greater than zero</param>
      /// <param name="blogtoarchive">Log to Archive as well as the calling application</param>
      /// <param name="err">Output string holding errors</param>
      /// <returns>True if deposit successful, otherwise false.</returns>
      public bool DepositDirect(string blobname, string tagname, int blobtype, string source, int deletemode, bool blogtoarchive, ref string err)
      {
         int hresults = 0;
         TagContainer tc;
         Tag tag;

         DocumentDeposit docdeposit = new DocumentDeposit();
         docdeposit.Connection = Connection;
         docdeposit.BLOBType = blobtype;
         docdeposit.Tagfileinput = tagname;
         
         // A missing tag file does not stop the deposit. A substitute container named "TagError"
         // is written, with the reason in tag "error1", and the document is deposited with that
         // substitute instead.
         if (tagname == null || !File.Exists(tagname)) // Check for an error creating the tag template file that should have been created in DepositForm.CreateDepositSet
         {
             tc = new TagContainer();
             tag = new Tag();
             tc.Name = "TagError";
             tag.Name = "error1";
             if (tagname == null)
                 tag.Value = "No tag file name specified";
             else
                tag.Value = "Invalid tag file path specified";
             tc.Tags.Add(tag);
             //Write out the tag file to the staging folder
             tagname = FileHandler.GetTempFileName("deposit", ".tag", "DbDeposit");
             if (tagname == null)
             {
                 err = "DbArchive document deposit has failed, unable to create tag storage folder";
                LogDbDeposit.Write(err,19,2);
                if (blogtoarchive) // Check whether to log error to archive table
                   DbArchiveIF.DbCSFELogMessage(Connection, source, err);
                return false;
            }

            if (!tc.Write(tagname, ref err))
             {
                LogDbDeposit.Write(err,20,2);
                if (blogtoarchive) // Check whether to log error to archive table
                   DbArchiveIF.DbCSFELogMessage(Connection, source, err);
                return false;
            }
             // From here on the deposit uses the substitute tag file.
             docdeposit.Tagfileinput = tagname;
         }

         // For these two BLOB types blobname names a document list, so the single-file existence
         // check does not apply. A negative result from SetDocumentList is a failure.
         if (blobtype == 255 || blobtype == 257)
         { // A document list has been passed instead of a single file
            if (docdeposit.SetDocumentList(blobname, ref err) < 0)
             {  // Pick up error that we were unable to create the document list
                LogDbDeposit.Write("Load document list. " + err, 25, 2);
               if (blogtoarchive) // Check whether to log error to archive table
                  DbArchiveIF.DbCSFELogMessage(Connection, source, "Load document list. " + err);
               return false;
            }
         }
         else
         {
            // Every other BLOB type needs one existing file.
            if (blobname == null || !File.Exists(blobname))
            {
                string s = null;
                if (blobname == null)
                    s = "Blob file not specified";
                else
                    s = "Blob file does not exist";
                LogDbDeposit.Write(s, 25, 2);
                if (blogtoarchive) // Check whether to log error to archive table
                    DbArchiveIF.DbCSFELogMessage(Connection, source, s);
               return false;
            }
            docdeposit.Files.Add(blobname);
         }
         
         // The list path is taken when Documentlist is set. Otherwise the single file is
         // deposited.
         if (docdeposit.Documentlist != null)
         {
            LogDbDeposit.Write("About to deposit document list", 101, 4);
            hresults = docdeposit.AddDocumentList(tagname, blobtype, source);
            // Any nonzero result is a failure. The message comes from the deposit object.
            if (hresults != 0)
            {
                err = docdeposit.LastErrorMessage;
                return false;
            }
         }
         else
         {
            int blob = 0;
            LogDbDeposit.Write("About to deposit single page entry", 101, 4);
            hresults = DbArchiveIF.UniversalAddSingleDocument(Connection, tagname, blobname, "", blobtype, source, ref blob);
            // Any nonzero result is a failure. The code is included in the message.
            if (hresults != 0)
            {
                err = "DbArchive document deposit has failed, error " + hresults;
               LogDbDeposit.Write(err,21,2);
               return false;
            }
         }
         // Only reached after a successful deposit, so files are never deleted when a step has
         // failed.
         if (deletemode > 0)  // file deletion mode - only delete files directly after submitting to DbArchive if specified
            docdeposit.DeleteFiles(deletemode);
         return true;
      }
      /// <summary>
      /// Helper function to assemble a set of documents into a list and submit that list to DbArchive asynchronously
      /// </summary>
      /// <param name="filename">Input tage container containing various tag info for this deposit set - could be more than one tag container
      ///			but seems to work with one for now</param>
      /// <param name="doctype">Document type for this document deposit</param>
      /// <param name="files">Image file list for this document deposit</param>
      /// <returns>DocumentDeposit.</returns>
        public DocumentDeposit CreateDepositSet(string filename, DocumentType doctype, List<string> files)
        {
            DocumentDeposit docdep = new DocumentDeposit();
            docdep.Connection = Connection;
            docdep.DocumentType = doctype;
            foreach (string filepath in files)
            {
                docdep.Files.Add(filepath);
            }
            // Order matters. Tags are first built from the document type, then overlaid from the
            // file, and SetDefaultValues runs last. A tag file that cannot be read is only logged,
            // and the set is still cached and returned.
            docdep.GetTags(doctype);
            if (filename != null && !docdep.SetTagsFromFile(filename))
                LogDbDeposit.Write(docdep.LastErrorMessage, 1002, 2);
            docdep.SetDefaultValues(this.UserName);
            docdep.Tagfileinput = filename;

            // Cached even when the tag file failed to load.
            m_cacheddeposits.Add(docdep);
            return docdep;
        }
        /// <summary>
        /// Helper function to assemble a set of documents into a list and submit that list to DbArchive asynchronously
        /// </summary>
        /// <param name="filename">Input tage container containing various tag info for this deposit set - could be more than one tag container
        ///			but seems to work with one for now</param>
        /// <param name="tags">TagContainer providing field values for the new document.</param>
        /// <param name="doctype">Document type for this document deposit</param>
        /// <param name="files">Image file list for this document deposit</param>
        /// <returns>DocumentDeposit</returns>
        public DocumentDeposit CreateDepositSet(string filename, TagContainer tags, DocumentType doctype, List<string> files)
        {
            DocumentDeposit docdep = new DocumentDeposit();
            docdep.Connection = Connection;
            docdep.DocumentType = doctype;
            foreach (string filepath in files)
            {
                docdep.Files.Add(filepath);
            }
            // Same order as the file overload, with values taken from the container. Here filename
            // is only recorded and is not read.
            docdep.GetTags(doctype);
            if (tags != null)
                docdep.SetTags(tags);
            docdep.SetDefaultValues(this.UserName);
            docdep.Tagfileinput = filename;

            m_cacheddeposits.Add(docdep);
            return docdep;
        }
        /// <summary>
        /// Clear all cached deposits. This should be called in between submissions.
        /// </summary>
        public void ClearDepositContainer()
        {
            if (m_cacheddeposits == null)
                return;
            // Files and tags are cleared on the objects themselves, so any DocumentDeposit a
            // caller still holds is emptied too.
            foreach (DocumentDeposit ddep in m_cacheddeposits)
            {
                ddep.Files.Clear();
                ddep.Tags.Clear();
            }
            m_cacheddeposits.Clear();
        }
        /// <summary>
        /// Search for a deposit by the type of document to be deposited
        /// </summary>
        /// <param name="strdoctypename">DocumentType.Name</param>
        /// <returns>DocumentDeposit.</returns>
        public DocumentDeposit FindDepositSet(string strdoctypename)
        {
            List<DocumentDeposit> lstresults = m_cacheddeposits.FindAll(
               delegate(DocumentDeposit deptest)
               {
                   // Case-insensitive name match. When several sets share a type, the earliest one
                   // created is returned.
                   return deptest.DocumentType.Name.ToUpper() == strdoctypename.ToUpper();
               }
            );
            if (lstresults.Count == 0)
                return null;
            else
                return lstresults[0];
        }
        /// <summary>
        /// Generate the deposit details to be included in the source field
        /// </summary>
        /// <param name="strhdrmsg">An info string to include in the deposit details</param>
        /// <returns>string</returns>
        public string SourceDetails(string strhdrmsg)
        {
            string source = null;
            // A null string concatenates as empty, so "Batch" gives "Batch Machine:<name>" and a
            // null header gives " Machine:<name>".
            source = source + strhdrmsg;
            source = source + " Machine:" + System.Environment.MachineName;
            return source;
        }
   }
   /// <summary>
   /// This utility class will structure links between document types for use in document indexing.
   /// </summary>
   public class Link
   {
      /// <summary>
      /// All values are read from a link search results handle. Fields that could not be read keep
      /// their default values: null strings and zero numbers.
      /// </summary>
      private int m_sourcefieldno;
      /// <summary>The id of the document type field to match on in the source document type.</summary>
      public int Sourcefieldno { get { return m_sourcefieldno; } set { m_sourcefieldno = value; } }

      private int m_destfieldno;
      /// <summary>The id of the document type field to match on in the destination document type.</summary>
      public int Destfieldno { get { return m_destfieldno; } set { m_destfieldno = value; } }

      private string m_destdocumenttype;
      /// <summary>The document type name at the destination end of the link.</summary>
      public string Destdocumenttype { get { return m_destdocumenttype; } set { m_destdocumenttype = value; } }
        private string m_destdescription;
        /// <summary>The description of the link at the destination document type.</summary>
        public string Destdescription { get { return m_destdescription; } set { m_destdescription = value; } }
        /// <summary>
        /// Intitialise a Link instance.
        /// </summary>
        /// <param name="hresults">Search results handle.</param>
        /// <param name="linkno">Zero-based link occurrence within the results.</param>
        /// <returns>True.</returns>
      public bool RemoteGetLink(int hresults, int linkno)
      {
         // Always returns true. A failed lookup leaves that one value unset and does not stop the
         // others.
         RemoteGetLinkDescription(hresults, linkno);
         RemoteGetLinkDestDocumentType(hresults, linkno);
         RemoteGetSourceFieldNumber(hresults, linkno);
         RemoteGetDestFieldNumber(hresults, linkno);
         return true;
      }
      private string RemoteGetLinkDescription(int hresults, int linkno)
      {
         int error;
         // The 256-character capacity is passed as the buffer size. The destination type below
         // uses 1024.
         StringBuilder linkdesc = new StringBuilder(256);
         error = DbArchiveIF.DbCSGetLinkNDescription(hresults, linkno, linkdesc, 256);
         if (error == 0)
            return null;
         m_destdescription = linkdesc.ToString();
         return m_destdescription;
      }
      private string RemoteGetLinkDestDocumentType(int hresults, int linkno)
      {
         int error;
         System.Text.StringBuilder desttable = new System.Text.StringBuilder(1024);
         error = DbArchiveIF.DbCSGetLinkNDestTable(hresults, linkno, desttable, 1024);
         if (error == 0)
            return null;
         m_destdocumenttype = desttable.ToString();
         return m_destdocumenttype;
      }
      private int RemoteGetSourceFieldNumber(int hresults, int linkno)
      {
         m_sourcefieldno = DbArchiveIF.DbCSGetLinkNSrcField(hresults, linkno);
         return m_sourcefieldno;
      }
      private int RemoteGetDestFieldNumber(int hresults, int linkno)
      {
         m_destfieldno = DbArchiveIF.DbCSGetLinkNDestField(hresults, linkno);
         return m_destfieldno;
      }
   }
}

/*
 * Wraps access to one archived BLOB over a DbArchiveIF connection and fetches its pages into a
 * DbQuery folder under the system temp path. GetContainer must run first: it stores the connection
 * and blob, reads the BLOB type, asks Common.EvaluateBLOBViewing how to treat it, converts it on
 * the server to count its sides, sets the extension and MIME type, and fills the page list from
 * either a downloaded document list or a default one. GetBlobPage then downloads a single side on
 * demand and records its local file on the shared Page object, so repeat requests reuse it. Purge
 * or PurgeEx delete those files and empty the page list.
 */
using System;
using System.IO;
using System.Text;
using System.Collections.Generic;

namespace DbArchiveLib
{
    /// <summary>
    /// wrapper arouns BLOB container functions putting the connection in the class
    /// </summary>
    /// 
    public class BlobContainer
    {

        #region data
        /// <summary>
        /// Extension used until GetContainer replaces it with the one SetMimeType chooses. That
        /// value is empty for a type SetMimeType does not match.
        /// </summary>
        private string m_fileextension = ".tif";
        /// <summary>
        /// BLOB type read from the server by GetContainer. It is 0 until then, which Viewer treats
        /// as unrecognised and answers with -1.
        /// </summary>
        int m_type;
        int m_connection;
        string m_documentlistfilename;
        string m_mime = "";
        /// <summary>
        /// Blob id stored by GetContainer. The GetBlobPage overload without a blob argument and
        /// both purge methods read it.
        /// </summary>
        private int m_blob;

        /// <summary>
        /// Page list shared by every retrieval method. The Pages accessor hands out this same list,
        /// so callers that change it also change what GetBlobPage and Purge see.
        /// </summary>
        DListBase m_DList;

        /// <summary>
        /// Assigned only when a call fails and never reset on success, so it is meaningful only
        /// right after a method reports failure.
        /// </summary>
        string m_lasterrormessage= "";
        #endregion

        #region accessors
        public string DocumentListFileName
        {
            set { m_documentlistfilename = value; }
            get { return m_documentlistfilename; }
        }

        public string LastErrorMessage
        {
            get { return m_lasterrormessage; }
        }

        public int Connection
        {
            set { m_connection = value; }
            get { return m_connection; }
        }

        public string FileExtension
        {
            get { return m_fileextension; }
            set { m_fileextension = value; }
        }

        public string Mime
        {
            get { return m_mime; }
            set { m_mime = value; }
        }

        public int Type
        {
            get { return m_type; }
            set { m_type = value; }
        }

        public List<Page> Pages
        {
            get { return m_DList.Pages; }
            set { m_DList.Pages = value; }
        }

        /// <summary>
        /// Number of sides counted by the page list; GetBlobPage uses it as the upper bound for a
        /// side position.
        /// </summary>
        public int SidesCount
        {
            get { return m_DList.GetSidesCount(); }
        }

        #endregion

        #region constructors
        public BlobContainer()
        {
            m_DList = new DListBase();
        }

        ~BlobContainer()
        {
        }
        #endregion

        #region retrieve

        /// <summary>
        /// Downloads the BLOB's document list to DbQuery\&lt;blob&gt;.dl (for example 42.dl),
        /// remembers that path for Purge, and loads its pages into m_DList. A download result of
        /// zero or less counts as failure. Each failure stores a message and returns false.
        /// </summary>
        private bool GetDocumentList( int blob)
        {
            string strtempname = "";
            int result = 0;
            string err = "";

            strtempname = GetFileName(blob, null, ".dl");
            if (strtempname == null)
            {
                m_lasterrormessage = "Get document list, failed to create folder for " + strtempname;
                return false;
            }

            result = GetDLFile(blob, strtempname);
            if (result <= 0)
            {
                m_lasterrormessage = "Get document list, failed to download to " + strtempname;
                return false;
            }

            // Stored before loading, so Purge deletes the downloaded file even when parsing it
            // fails.
            m_documentlistfilename = strtempname;

            if (!m_DList.LoadPages(strtempname, ref err))
            {
                m_lasterrormessage = "Get document list. " + err;
                return false;
            }

            return true;
        }

        private int GetDLFile(int blob, string localname)
        {
            return DbArchiveIF.DbCSGetContainerEntry(m_connection, blob, localname, 1);
        }

        /// <summary>
        /// Builds &lt;temp&gt;\DbQuery\&lt;blob&gt;&lt;postfix&gt;&lt;extn&gt; and creates the
        /// folder when it is missing. Blob 42 with postfix "_3" and extn ".tif" gives
        /// ...\DbQuery\42_3.tif. Returns null when the folder check or creation throws, and callers
        /// test for that null.
        /// </summary>
        private string GetFileName(int blob, string postfix, string extn)
        {
            string path;
            string filename;

            if(postfix != null)filename = blob.ToString() + postfix + extn;
            else filename = blob.ToString() + extn;

            path = Path.GetTempPath() + "DbQuery";

            try
            {
                if (!Directory.Exists(path)) Directory.CreateDirectory(path);
                return path + "\\" + filename;
            }
            catch (Exception)
            {
                return null;
            }

        }

        /// <summary>
        /// Chooses between a raw download (DbCSGetBLOB) and a server-converted page
        /// (DbCSGetConvertedBLOBPage) based on usage, type and, for types 11 and 257|BT_CONTAINER,
        /// the colour flag. Types 3, 8, 9, 10 and anything at 1000 or above are fetched raw in
        /// every usage except 2. Unlisted types below 1000 fall back to conversion code 2.
        /// GetBlobPage always passes usage 0 and colour 0 and reads the result as positive on
        /// success, 0 for an empty file and -1 on error.
        /// </summary>
        private int GetBlobFile(int blob, int  type, string localname, int pos, int colour, int usage)
        {
            int result = 0;
            int nvers = 0;

            if (usage == 0)
            {
                if (type == (int)(255u | DbArchiveIF.BT_CONTAINER) || type == (int)(256u | DbArchiveIF.BT_CONTAINER) || type == (int)(4u | DbArchiveIF.BT_CONTAINER))
                {
                    result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 2);
                }
                else if (type == 11 || type == (int)(257u | DbArchiveIF.BT_CONTAINER))
                {
                    result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 11);
                }
                else if (type == 12)
                {
                    result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 8);
                }
                else if (type == 8 || type == 9 || type == 10 || type == 3)
                {
                    result = DbArchiveIF.DbCSGetBLOB(m_connection, blob, localname);
                }
                else
                {
                    if (type >= 1000)
                    {
                        result = DbArchiveIF.DbCSGetBLOB(m_connection, blob, localname);
                    }
                    else
                    {
                        result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 2);
                    }
                }
            }
            else if (usage == 3)
            {
                // Usage 3 matches usage 0 except for types 11 and 257|BT_CONTAINER, which use code
                // 11 only when colour is 1. Type 11 with colour 0 uses code 2.
                if (type == (int)(255u | DbArchiveIF.BT_CONTAINER) || type == (int)(256u | DbArchiveIF.BT_CONTAINER) || type == (int)(4u | DbArchiveIF.BT_CONTAINER))
                {
                    result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 2);
                }
                else if (type == 11 || type == (int)(257u | DbArchiveIF.BT_CONTAINER))
                {
                    if (colour == 1) result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 11);
                    else result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 2);
                }
                else if (type == 3)
                {
                    result = DbArchiveIF.DbCSGetBLOB(m_connection, blob, localname);
                }
                else if (type == 12)
                {
                    result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 8);
                }
                else if (type == 8 || type == 9 || type == 10)
                {
                    result = DbArchiveIF.DbCSGetBLOB(m_connection, blob, localname);
                }
                else
                {
                    if (type >= 1000)
                    {
                        result = DbArchiveIF.DbCSGetBLOB(m_connection, blob, localname);
                    }
                    else
                    {
                        result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 2);
                    }
                }
            }
            else if (usage == 2)
            {
                // Usage 2 converts every type with code 6, including the types other usages fetch
                // raw.
                result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 6);
            }
            else
            {
                // Any other usage, 1 for instance, lands here. Types 2 and 4 join the container
                // types, and their code depends on the server version.
                if (type == (int)(255u | DbArchiveIF.BT_CONTAINER) ||
                    type == 2 ||
                    type == 4 ||
                    type == (int)(256u | DbArchiveIF.BT_CONTAINER) ||
                    type == (int)(4u | DbArchiveIF.BT_CONTAINER))
                {

                    nvers = DbArchiveIF.DbCSServerVersion(m_connection);
                    // Servers reporting version 259 or above get code 7 and older ones code 6;
                    // version 258, for example, yields 6.
                    if (nvers >= 259)
                    {
                        result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 7);
                    }
                    else
                    {
                        result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 6);
                    }
                }
                else if (type == 11 || type == (int)(257u | DbArchiveIF.BT_CONTAINER))
                {
                    // Colour 1 keeps code 11 and any other colour uses 7, whereas usage 3 falls
                    // back to 2.
                    if (colour == 1) result =   DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 11);
                    else result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 7);
                }
                else if (type == 12)
                {
                    result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 8);
                }
                else if (type == 8 || type == 3 || type == 9 || type == 10)
                {
                    result = DbArchiveIF.DbCSGetBLOB(m_connection, blob, localname);
                }
                else
                {
                    if (type >= 1000)
                    {
                        result = DbArchiveIF.DbCSGetBLOB(m_connection, blob, localname);
                    }
                    else
                    {
                        result = DbArchiveIF.DbCSGetConvertedBLOBPage(m_connection, blob, localname, pos, 2);
                    }
                }
            }

            return result;
        }

        public Page GetBlobPage(int type, string extn, int pos, ref bool isbackpage)
        {
            return GetBlobPage(m_blob, type, extn, pos, ref isbackpage);
        }

        /// <summary>
        /// Returns the Page holding side pos and downloads that side only when the page has no
        /// local file recorded for it yet. isbackpage reports whether pos is the back of the page.
        /// Returns null and sets LastErrorMessage when pos is out of range, the temp folder cannot
        /// be made, no page has that side, or the download fails.
        /// </summary>
        public Page GetBlobPage(int blob, int  type, string extn, int pos, ref bool isbackpage)
        {
            string localname = "";
            Page objpage;
            int result = 0;
            bool bdone = false;
            string strdisplay = null;
            int numsides = 0;

            numsides = SidesCount;

            // Positions from 0 up to and including SidesCount pass this check;
            // GetPageBySidePosition then decides whether a page has that side.
            if (pos < 0 || pos > numsides)
            {
                m_lasterrormessage = "Illgal blob container index.";
                return null;
            }

            int tagno = 0;

            // Avoid overwriting an existing file, which would 
            //  occur if a blob was opened more than once (since cache is not cleared)
            while (true)
            {
                // Tries blob_pos, then blob_pos(1), blob_pos(2) and so on until a name is free.
                // With 42_3.tif and 42_3(1).tif present, side 3 of blob 42 goes to 42_3(2).tif. A
                // null name ends the loop so that the folder error below is reported.
                if (tagno == 0) localname = GetFileName(blob, "_" + pos.ToString(), extn);
                else localname = GetFileName(blob, "_" + pos.ToString() + "(" + tagno + ")", extn);

                if (localname == null || !File.Exists(localname)) break;

                tagno++;
            }

            if (localname == null)
            {
                m_lasterrormessage = "Get blob page, failed to create folder for " + localname;
                return null;
            }

            // This call sets isbackpage, and the page's matching file name then decides whether a
            // download is needed.
            objpage = m_DList.GetPageBySidePosition(pos, ref isbackpage);
            if (objpage == null)
            {
                m_lasterrormessage = "Invalid blob page selection criteria.";
                return null;
            }

            if (isbackpage) strdisplay = objpage.BackFileName;
            else strdisplay = objpage.FrontFileName;

            // A side already downloaded through this page list is returned as it is, without a
            // second download.
            bdone = strdisplay != null;
            if (bdone) return objpage;

            // Usage 0 and colour 0 are fixed here, so only the type and pos steer GetBlobFile.
            result = GetBlobFile(blob, type, localname, pos, 0, 0);
            if (result <= 0)
            {
                // Any result of zero or less returns null. Only -1 and 0 set a specific message,
                // so other negative values leave the previous message in place.
                if (result == -1) m_lasterrormessage = "Error occurred accessing BLOB page.";
                else if (result == 0) m_lasterrormessage = "Empty file retrieved as a result of accessing BLOB page.";
                return null;
            }

            // Recording the file on the shared Page lets later calls for this side reuse it and
            // lets Purge delete it.
            if (isbackpage) objpage.BackFileName = localname;
            else objpage.FrontFileName = localname;

            // Creates an empty marker file named from "~" plus the blob id in DbQuery. Its outcome
            // is not checked, and Purge and PurgeEx build the name with the same arguments to
            // delete it.
            string strtempname = FileHandler.GetTempFileName("~" + blob.ToString(), "", "DbQuery");
            string strfilename = "";
            WriteSigFile(strtempname, ref strfilename);

            return objpage;
        }

        /// <summary>
        /// Creates an empty file at FileName, truncating it if it exists. On failure, err receives
        /// the exception message and false is returned.
        /// </summary>
        private bool WriteSigFile(string FileName, ref string err)
        {
            try
            {
                using (StreamWriter sw = File.CreateText(FileName))
                {
                }
                return true;
            }
            catch (Exception ex)
            {
                err = "DbArchive document deposit tags file create error\n" + ex.Message;
                return false;
            }
        }

        #endregion

        #region containers

        /// <summary>
        /// Prepares the container and must precede GetBlobPage, since it sets the connection, blob,
        /// type, extension, MIME and page list that method reads. The steps run in order: classify
        /// the type, convert it to count sides when required, set MIME and extension, then build
        /// the page list. A failure stops at that step with a message and false, and fields set by
        /// earlier steps stay in place.
        /// </summary>
        public bool GetContainer(int connection, int blob)
        {
            bool bconvert = false;
            bool bdlprocess = false;
            bool mimerequest = false;
            int nviewer = 0;
            int numsides = 0;
            bool r1 = false;
            bool r2 = false;
            string extn = "";
            string mime = "";

            m_blob = blob;
            m_connection = connection;

            m_type = GetBlobType(blob);
            if (!Common.EvaluateBLOBViewing(m_type, ref bconvert, ref bdlprocess, ref mimerequest, ref nviewer))
            {
                m_lasterrormessage = "Unrecognised BLOB type value";
                return false;
            }

            if (bconvert == true)
            {
                // Usage 0 with no rotation or colour. The return value is the number of sides: -1
                // means a conversion error and 0 means none were produced.
                numsides = ConvertBlob(blob, m_type, 0, 0, 0);
                if (numsides <= 0)
                {
                    if (numsides == -1) m_lasterrormessage = "Error occurred during BLOB conversion, check DbArchive configuration.";
                    if (numsides == 0)  m_lasterrormessage = "No pages detected after BLOB conversion, check DbArchive configuration.";
                    return false;
                }
            }
            else numsides = 1;

            // Types that are not converted count as one side. Passing usage 0 and Colour false
            // gives .jpg for types 11 and 257|BT_CONTAINER.
            r1 = SetMimeType(m_type, ref extn, ref mime, false, 0);
            if (!r1) return false;

            m_mime = mime;
            m_fileextension = extn;

            // Container types download their own document list; other types get a default list
            // from BuildDefaultDocumentList, built from the side count and extension.
            if (bdlprocess == true)
            {
                 r2 = GetDocumentList(blob);
                 if (!r2) return false;
            }
            else
            {
                m_DList.BuildDefaultDocumentList(blob, numsides, extn);
            }
            
            return true;
        }

        private int GetBlobType(int blob)
        {
            return DbArchiveIF.DbCSGetBLOBType(m_connection, blob);
        }

        /// <summary>
        /// Reruns the type classification on the stored type. Returns -1 for an unrecognised type,
        /// including the 0 held before GetContainer; otherwise it returns the viewer id that
        /// Common.EvaluateBLOBViewing reports (0, 1 or 2).
        /// </summary>
        public int Viewer()
        {
            bool bconvert = false;
            bool bdlprocess = false;
            bool mimerequest = false;
            int nviewer = 0;
            bool r = false;

            r = Common.EvaluateBLOBViewing(m_type, ref bconvert, ref bdlprocess, ref mimerequest, ref nviewer);

            if (!r) return -1;

            return nviewer;
        }

        /// <summary>
        /// Asks the server to convert the BLOB and returns its side count. The conversion code is
        /// chosen from usage, type and colour. Rotation is forwarded in usage 0, in the version-259
        /// path and in the final fallback; every other path passes 0.
        /// </summary>
        private int ConvertBlob(int blob, int type, int rotation, int colour, int usage)
        {
            int numsides = 0;
            int nvers = 0;

            if (usage == 0)
            {
                if (type == 11 || type == (int)(257u | DbArchiveIF.BT_CONTAINER))
                {
                    numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 11, rotation);
                }
                else if (type == 12)
                {
                    numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 8, rotation);
                }
                else
                {
                    numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 2, rotation);
                }
            }
            else if (usage == 3)
            {
                if (type == 11 || type == (int)(257u | DbArchiveIF.BT_CONTAINER))
                {
                    if (colour == 1) numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 11, 0);
                    else numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 2, 0);
                }
                else if (type == 12)
                {
                    numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 8, 0);
                }
                else
                {
                    numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 2, 0);
                }
            }
            else if (usage == 2)
            {
                numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 6, 0);
            }
            else
            {
                if (type == 11 || type == (int)(257u | DbArchiveIF.BT_CONTAINER))
                {
                    if(colour == 1) numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 11, 0);
                    else numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 7, 0);
                }
                else if (type == (int)(255u | DbArchiveIF.BT_CONTAINER) || type == 2 || type == (int)(256u | DbArchiveIF.BT_CONTAINER) ||
                     type == (int)(4u | DbArchiveIF.BT_CONTAINER) || type == 4)
                {

                    nvers = DbArchiveIF.DbCSServerVersion(m_connection);
                    // Version 259 or above converts with code 7 and keeps the rotation; older
                    // servers use code 6 with no rotation.
                    if (nvers >= 259)
                    {
                        numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 7, rotation);
                    }
                    else
                    {
                        numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 6, 0);
                    }
                }
                else
                {
                    numsides = DbArchiveIF.DbCSConvertBLOB(m_connection, blob, 2, rotation);
                }
            }
            return numsides;
        }

        /// <summary>
        /// Fills extn and mime for a type. Fixed types get literal values. Types 11 and
        /// 257|BT_CONTAINER give .tif for usage 3, or for usage 1 without Colour, and .jpg
        /// otherwise. Types at 1000 or above query the server and fill the err and objMime buffers,
        /// which override extn and mime below. A type matching no branch leaves both as passed in;
        /// GetContainer passes empty strings.
        /// </summary>
        private bool SetMimeType(int type, ref string extn, ref string mime, bool Colour, int usage)
        {
            int ididx = 0, result = 0, lsterr = 0;
            StringBuilder err = new StringBuilder(16);
            StringBuilder objMime = new StringBuilder(1024);
            StringBuilder objExtn = new StringBuilder(1024);

            if (type == (int)(255u | DbArchiveIF.BT_CONTAINER) || type == 2 || type == 1)
            {
                extn = ".tif";
                if (type == (int)(255u | DbArchiveIF.BT_CONTAINER))       mime = "application/tif";
                else if (type == 2)       mime = "application/tif";
                else if (type == 1)   mime = "application/tif";
            }
            else if (type == (int)(257u | DbArchiveIF.BT_CONTAINER) || type == 11)
            {
                if ((usage == 3) || ((usage == 1) && !Colour))
                {
                    extn = ".tif";
                    mime = "application/tif";
                }
                else
                {
                    extn = ".jpg";
                    if (type == (int)(257u | DbArchiveIF.BT_CONTAINER))      mime = "application/jpg";
                    else if (type == 11) mime = "application/jpg";
                }
            }
            else if (type >= 1000)
            {
                // The list is fetched only to check that the server has entries: a negative count
                // is an access error and zero means there are none.
                result = GetBLOBMimeList(null, objExtn);
                if (result < 0)
                {
                    m_lasterrormessage = "Error occurred during MIME list access.";
                    return false;
                }

                if (result == 0)
                {
                    m_lasterrormessage = "No DbArchive MIME entries found.";
                    return false;
                }

                // Fills err with the type's extension and returns the index that GetBMSName uses
                // to fill objMime; -1 means the type has no entry.
                lsterr = DbArchiveIF.GetExtnFromBLOBType(type, err);
                if (lsterr == -1)
                {
                    m_lasterrormessage = "No DbArchive MIME entry for selected BLOB.";
                    return false;
                }

                ididx = DbArchiveIF.GetBMSName(lsterr, objMime);
                if (ididx <= 0)
                {
                    m_lasterrormessage = "Unable to determine DbArchive MIME type for selected BLOB.";
                    return false;
                }
            }
            else if (type == 8)
            {
                extn = ".pdf";
                mime = "application/pdf";
            }
            else if (type == 12)
            {
                extn = ".pdf";
                mime = "application/pdf";
            }
            else if (type == 10)
            {
                extn = ".xml";
                mime = "text/xml";
            }
            else if (type == 9)
            {
                extn = ".html";
                mime = "text/html";
            }
            else if (type == 3)
            {
                extn = ".txt";
                mime = "text/plain";
            }


            // Only the type >= 1000 path writes to err, and its extension wins over any set above.
            // Two spellings are normalised without regard to case: ".jfif" becomes ".jpg" and
            // ".TIFF" becomes ".tif".
            if (err.Length > 0)
            {
                extn = err.ToString();
                if (extn.ToUpper() == ".JFIF") extn = ".jpg";
                if (extn.ToUpper() == ".TIFF") extn = ".tif";
            }

            if (objMime.Length > 0)
            {
                mime = objMime.ToString();
            }

            return true;
        }

        /// <summary>
        /// Returns the number of MIME entries. With no cache name it always asks the server. With a
        /// cache name, an existing file is read and the server is asked only if reading returns a
        /// negative value. When the file is missing, it is written from the server's answer if that
        /// answer had at least one entry.
        /// </summary>
        private int GetBLOBMimeList(string cachename, StringBuilder err)
        {
            int result;

            if (cachename == null)
            {
                result = DbArchiveIF.DbCSGetBLOBMimeArray(m_connection, err);
                return result;
            }

            if (File.Exists(cachename))
            {
                int lsterr = DbArchiveIF.EReadMimeArrayFile(cachename);
                if (lsterr < 0) result = DbArchiveIF.DbCSGetBLOBMimeArray(m_connection, err);
                else result = DbArchiveIF.GetBLOBMimeArrayCount();
            }
            else
            {
                result = DbArchiveIF.DbCSGetBLOBMimeArray(m_connection, err);
                if (result > 0) DbArchiveIF.EWriteMimeArrayFile(cachename, err);
            }

            return result;
        }
        #endregion

        #region states
        /// <summary>
        /// Deletes the downloaded document list and each recorded page file by its exact name.
        /// Deletes the empty marker file only if all of those deletions succeeded. Empties the page
        /// list whatever happened.
        /// </summary>
        public void Purge()
        {
            bool result = false;
            bool bresult = true;

            if (m_documentlistfilename != null)
            {
                result = FileHandler.DeleteFile(m_documentlistfilename);
                if (!result) bresult = false;
                // Cleared even when deletion fails, so a second Purge does not retry that file.
                m_documentlistfilename = null;
            }

            foreach (Page op in m_DList.Pages)
            {
                if (op.FrontFileName != null)
                {
                    result = FileHandler.DeleteFile(op.FrontFileName);
                    if (!result) bresult = false;
                }
                if (op.BackFileName != null)
                {
                    result = FileHandler.DeleteFile(op.BackFileName);
                    if (!result) bresult = false;
                }
            }
            
            if (bresult)
            {
                string strtempname = FileHandler.GetTempFileName("~" + m_blob.ToString(), "", "DbQuery");
                FileHandler.DeleteFile(strtempname);
            }

            m_DList.Pages.Clear();
        }
        /// <summary>
        /// Same steps as Purge, except that page files are removed by DeletePageCache's wildcard
        /// match on the blob id. That also removes the numbered copies left by repeated GetBlobPage
        /// calls, not only the names the pages record.
        /// </summary>
        public void PurgeEx()
        {
            bool result = false;
            bool bresult = true;

            if (m_documentlistfilename != null)
            {
                result = FileHandler.DeleteFile(m_documentlistfilename);
                if (!result) bresult = false;
                m_documentlistfilename = null;
            }

            foreach (Page op in m_DList.Pages)
            {
                if (op.FrontFileName != null)
                {
                    result = DeletePageCache(m_blob, op, false);
                    if (!result) bresult = false;
                }
                if (op.BackFileName != null)
                {
                    result = DeletePageCache(m_blob, op, true);
                    if (!result) bresult = false;
                }
            }

            if (bresult)
            {
                string strtempname = FileHandler.GetTempFileName("~" + m_blob.ToString(), "", "DbQuery");
                FileHandler.DeleteFile(strtempname);
            }

            m_DList.Pages.Clear();
        }

        /// <summary>
        /// Deletes every file in the DbQuery temp folder matching "&lt;blob&gt;_*", such as
        /// "42_0.tif" or "42_3(1).tif", whichever page it belongs to. The first call for a blob
        /// therefore removes the files of all its pages, and later calls find none. An error
        /// listing the folder is written to the console and leaves the result true.
        /// </summary>
        private bool DeletePageCache(int blob, Page objpage, bool back)
        {
            string path;
            string[] filelist;
            bool bresult = false;
            bool bgresult = true;
            int pos;
            string filename;

            path = Path.GetTempPath() + "DbQuery";

            // The pattern carries no extension, so files of every extension for this blob match,
            // while the blob.dl list and the "~" marker do not.
            filename =  blob.ToString() + "_*";

            if (back == false) pos = objpage.FrontPosition;
            else pos = objpage.BackPosition;

            try
            {
                filelist = System.IO.Directory.GetFiles(path, filename);

                foreach (string filenames in filelist)
                {
                    bresult = FileHandler.DeleteFile(filenames);
                    if (!bresult) bgresult = false;
                    System.Console.WriteLine(filenames);
                }
            }
            catch (System.Exception e)
            {
                System.Console.WriteLine("The process failed: {0}", e.ToString());
            }


            return bgresult;
        }

        #endregion
    }
}

/*
 * Drives a document viewer control that talks to a DbWebQ host over HTTP GET, with each command
 * URL built as host plus script path plus a query of command, session id and blob parameters taken
 * from shared fields. Viewer settings, tags and the document list of pages are downloaded first.
 * Navigation then moves m_pagepos over numbered sides, from 1 to m_numsides, and toggles between
 * single sides and whole pages depending on the duplex and front/back toolbar buttons. The zoom
 * and rotate handlers act on whichever display controls exist. Printing either asks the server to
 * print, or queues cache URLs on m_printhandler whose page handlers decode and draw each image.
 * Email is also server side, and TIFF attachments are joined into a temporary file.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Imaging;
using System.IO;
using System.Net;
using System.Xml;

using DbImageViewer;
using DbPrint;
using DbArchiveLib;
using SYSTEM = System;

namespace DbWebQViewer
{
    public partial class uctlViewer : UserControl
    {
        /// <summary>
        /// Load tags from the posted file.
        /// </summary>
        private void LoadTags()
        {
            // Reads the tags file named by m_tagsfilename line by line and parses it into m_tags,
            // warning the user on each kind of failure.
            string strtagspath = "";

            // Without a tags file name nothing is fetched; the user is warned and m_tags is left
            // as it was.
            if(String.IsNullOrEmpty(m_tagsfilename))
            {
                MessageBox.Show("Tag container file has not been specified", "Load Tag Data", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            // Specify the URL used to upload the file
            strtagspath = m_tagsfilename;

            LogMessage(strtagspath);
            // Decodes using HTMLCharSet from m_dbinisettings, so the configured character set only
            // applies if LoadDbIniSettings has already filled the settings; a null result ends the
            // load without any message here.
            string [] tgdata = ReadURLDataLines(strtagspath, "Load Tag Data", m_dbinisettings.HTMLCharSet);
            if(tgdata == null)
                return;
            LogMessage("Tags loaded");

            // Two separate failures are reported: GetData returning false counts as an empty
            // container, while a parse that succeeds but yields no names counts as uninterpretable
            // data; PrintServer later returns early when m_tags.Names is empty.
            if (!m_tags.GetData(tgdata))
            {
                MessageBox.Show("Empty tag data container", "Load Tag Data", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            else if (m_tags.Names.Count == 0)
            {
                MessageBox.Show("Failed to interpet tag data", "Load Tag Data", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Settings for the DbWebQ Client are configured on the host web site.
        /// This method loads these settings.
        /// </summary>
        private void LoadDbIniSettings()
        {
            // Downloads the client settings file and parses it into m_dbinisettings; the method
            // returns nothing, so callers carry on whether or not it worked.
            string URIsend = "";
            string[] slines;

            // An explicit client config URL takes priority; otherwise the file is expected
            // directly under the host URL, so the host value is simply followed by
            // "/dbclient.dbini".
            if (!String.IsNullOrEmpty(m_clientconfigurl))
                URIsend = m_clientconfigurl;
            else
                URIsend = m_dbwebqhosturl + "/dbclient.dbini";
         
            LogMessage(URIsend);
            // Uses the fixed m_const_asc_name character set, because HTMLCharSet is itself a
            // member of the settings that this call is still loading.
            slines = ReadURLDataLines(URIsend, "Load Viewer Settings", m_const_asc_name);  
            if(slines == null)
                return;
            LogMessage("DbClient.dbini loaded");

	        // A parse failure is only shown to the user; nothing is rolled back or returned.
	        if(!m_dbinisettings.GetData(slines))
            {
                MessageBox.Show("Failed to interpet viewer settings", "Load Viewer Settings", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
	        }
        }
        
        /// <summary>
         /// Load the BLOB structure using the results of the DL command.
         /// Loads the pages of the document list used to navigate the document.
        /// </summary>
       private bool LoadBLOBStuctureFromDL()
        {
            // Fetches the document list for the current blob with the GETDL command and loads it
            // into m_pages; returns false so the caller can stop before any navigation relies on
            // m_pages.
            string URIsend = "";
            string[] slines;
            string strerrmsg = "";

            // The query has the form ?<cmd>=GETDL&<sid>=<value>&<blob>=<value>, with the parameter
            // names read from fields, e.g. names "cmd", "sid" and "blob" give
            // ?cmd=GETDL&sid=S&blob=B.
            URIsend = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=GETDL" + "&" +
                                  m_sidname + "=" + m_sidvalue + "&" +
                                  m_blobname + "=" + m_blobvalue; 
           
            LogMessage(URIsend);
            slines = ReadURLDataLines(URIsend, "Read DL", m_const_asc_name);  
            if(slines == null)
                return false;

            LogMessage("Document list (dl) loaded");
            // Pages are loaded under the name "home"; on failure LoadPages fills strerrmsg, which
            // becomes the text of the message box.
            if (!m_pages.LoadPages("home", slines, ref strerrmsg))
            {
                MessageBox.Show(strerrmsg, "Load DL", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }
	        return true;
        }

        /// <summary>
	    /// Display the page specified by the position.
        /// </summary>
        private bool GotoPage(int npagepos)
        {
            // Side positions count fronts and backs separately; GetPageBySidePosition returns the
            // page holding that side and sets bsidetype when the position is that page's back.
            int nrotation = 0;
	        int ndocviewer = 0;
	        bool bsidetype = false;
	        
            // Display page in viewer 1 or viewer 2
            V1DocumentList.Page pg = m_pages.GetPageBySidePosition(npagepos, ref bsidetype);

	        // Determine which viewer the document is to use
	        ndocviewer = Common.BLOBViewer(m_blobtype);
	        // Only viewer 0 is handled here. The viewer check comes before the page check, so an
	        // unsupported blob type is reported even when the position is valid.
	        if(ndocviewer != 0)
	        {
		        MessageBox.Show("Unable to view document specified by blob " + m_blobvalue + " blob type " + m_blobtype , "View Page", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
		        return false;
	        }

            if (pg == null)
            {
                MessageBox.Show("Illegal page index specified", "View Page", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
        	}

            // The rotation stored for the requested side is used, so a page whose front and back
            // were scanned differently is shown upright on either side.
            if (bsidetype) nrotation = pg.BackRotation;
            else nrotation = pg.FrontRotation;

	        // LoadPage receives the side position itself, not an index into m_pages.Pages.
	        if(!LoadPage(npagepos, nrotation, ndocviewer))
		        return false;

            return true;
        }

        /// <summary>
        /// Enables or disables the toolbar from the current m_pagepos and the duplex state, so it
        /// must run after m_pagepos has been updated.
        /// </summary>
        private void SetToolbarStatus()
        {
            int nsidesmax = m_numsides;
            bool enprev = true;
            bool ennext = true;
            bool enfirst = true;
            bool enlast = true;

            // At the first entity Previous and First are disabled, and at the last one Next and
            // Last are disabled; a document with a single side disables all four.
            if (FirstViewableEntity())
            {
                enprev = false;
                enfirst = false;
            }

            if (LastViewableEntity())
            {
                ennext = false;
                enlast = false;
            }

            tbbtnPrevious.Enabled = enprev;
            tbbtnNext.Enabled = ennext;
            tbbtnFirst.Enabled = enfirst;
            tbbtnLast.Enabled = enlast;

            // The front/back and duplex buttons only make sense when the current page has a back;
            // while duplex is checked the front/back toggle stays disabled.
            if (!BackIsPresent(m_pagepos))
            {
                tbbtnFrontBack.Enabled = false;
                tbbtnViewDuplex.Enabled = false;
            }
            else
            {
                tbbtnFrontBack.Enabled = !(tbbtnViewDuplex.Checked);
                tbbtnViewDuplex.Enabled = true;
            }
        }

        /// <summary>
        /// Removes each display control that exists and nulls its field; the zoom and rotate
        /// handlers test these fields, so their clicks do nothing after unloading.
        /// </summary>
        private void UnloadPage()
        {
            if (wbBlobDisplay1 != null)
            {
                Controls.Remove(wbBlobDisplay1);
                wbBlobDisplay1 = null;
            }

            if (dbBlobDisplay1 != null)
            {
                Controls.Remove(dbBlobDisplay1);
                dbBlobDisplay1 = null;
            }

            if (dbBlobDisplay2 != null)
            {
                Controls.Remove(dbBlobDisplay2);
                dbBlobDisplay2 = null;
            }
        }

	    /// <summary>
	    /// Asks the server to convert the current side with GETBLOBCONVERT; DLResponse receives
	    /// only an error message from SendHTTPAction, and that message is not examined here.
	    /// </summary>
	    private void CovertBLOBToDisplayFormat()
	    {
            string DLResponse = "";
            string URIsend = "";

            URIsend = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=GETBLOBCONVERT" + "&" +
                                  m_sidname + "=" + m_sidvalue + "&" +
                                  m_blobname + "=" + m_blobvalue + "&" +
                                  m_blobtypename + "=" + m_blobtypevalue + "&" +
                                  m_pageidxname + "=" + m_pagepos.ToString();

            SendHTTPAction(URIsend, ref DLResponse);
        }

        /// <summary>
        /// Opens and at once closes a GET request without reading the body, so the result only
        /// tells whether the server answered with status 200.
        /// </summary>
        private bool SendHTTPAction(string URIsend, ref string strerrmsg)
        {
            HttpWebResponse HTTPResponse = null;
            Stream HTTPStream = null;
            StreamReader HTTPStreamReader = null;

            if (!DbHTTPOpenHttpRequest(URIsend, ref HTTPResponse, ref HTTPStream, ref HTTPStreamReader, ref strerrmsg))
            {
                return false;
            }
            DbHTTPCloseHttpRequest(ref HTTPResponse, ref HTTPStream, ref HTTPStreamReader, ref strerrmsg);
            return true;
        }

        /// <summary>
        /// On success the response, its stream and a reader over it are handed back through the ref
        /// parameters, and the caller owns all three.
        /// </summary>
        private bool DbHTTPOpenHttpRequest(string URIsend, ref HttpWebResponse HTTPResponse, ref Stream HTTPStream, ref StreamReader HTTPStreamReader, ref string strerrmsg)
        { 
            // Make the HTTP GET request to the web site
            try
            {
                // HttpWebRequest.GetResponse throws a WebException for error statuses, which the
                // catch turns into strerrmsg; the explicit check rejects any other status than
                // 200, such as 204, leaving strerrmsg unchanged.
                HttpWebRequest DbRequest = (HttpWebRequest)WebRequest.Create(string.Format(URIsend));
                DbRequest.Method = "GET";

                HTTPResponse = (HttpWebResponse)DbRequest.GetResponse();
                if (HttpStatusCode.OK != HTTPResponse.StatusCode)
                {
                    // not good
                    return false;
                }

                // Use the Response stream.
                HTTPStream = HTTPResponse.GetResponseStream();
                // The reader wraps the response stream, so DbHTTPCloseHttpRequest should be given
                // all three objects to release.
                HTTPStreamReader = new StreamReader(HTTPStream);

                return true;
            }
            catch (SYSTEM.Exception ex)
            {
                strerrmsg = FormattedErrorMessage(ex);
                return false;
            }
        }

        /// <summary>
        /// Closes in reverse order of opening (reader, stream, response) and nulls the caller's
        /// references through ref, so a second call finds nothing to close; any exception makes it
        /// return false.
        /// </summary>
        private bool DbHTTPCloseHttpRequest(ref HttpWebResponse HTTPResponse, ref Stream HTTPStream, ref StreamReader HTTPStreamReader, ref string strerrmsg)
        {
            try
            {
                if (HTTPStreamReader != null) HTTPStreamReader.Close();
                if (HTTPStream != null) HTTPStream.Close();
                if (HTTPResponse != null) HTTPResponse.Close();

                HTTPStreamReader = null;
                HTTPStream = null;
                HTTPResponse = null;

                return true;
            }
            catch (SYSTEM.Exception ex)
            {
                FormattedErrorMessage(ex);
                return false;
            }
        }

        /// <summary>
        /// Each zoom and rotate handler applies the same action to every display that exists and
        /// sets that viewer's m_v1preservezoom or m_v2preservezoom flag; with no display loaded the
        /// click does nothing.
        /// </summary>
        private void tbbtnFitPage_Click(System.Object sender, System.EventArgs e)
        {
            if (dbBlobDisplay1 != null)
            {
                m_v1preservezoom = true;
                // FitPage is a property here, so RefreshImage is called explicitly to redraw,
                // whereas the other handlers call a single method.
                dbBlobDisplay1.FitPage = true;
                dbBlobDisplay1.RefreshImage();
            }
            if (dbBlobDisplay2 != null)
            {
                m_v2preservezoom = true;
                dbBlobDisplay2.FitPage = true;
                dbBlobDisplay2.RefreshImage();
            }
        }

        /// <summary>
        /// Fits the image width of each loaded display.
        /// </summary>
        private void tbbtnFitWidth_Click(System.Object sender, System.EventArgs e)
        {
            if (dbBlobDisplay1 != null)
            {
                m_v1preservezoom = true;
                dbBlobDisplay1.FitToWidth();
            }

            if (dbBlobDisplay2 != null)
            {
                m_v2preservezoom = true;
                dbBlobDisplay2.FitToWidth();
            }
        }

        /// <summary>
        /// Shows each loaded display at actual size.
        /// </summary>
        private void tbbtnZoom100_Click(System.Object sender, System.EventArgs e)
        {
            if (dbBlobDisplay1 != null)
            {
                m_v1preservezoom = true;
                dbBlobDisplay1.ActualSize();
            }

            if (dbBlobDisplay2 != null)
            {
                m_v2preservezoom = true;
                dbBlobDisplay2.ActualSize();
            }
        }

        private void tbbtnZoomOut_Click(System.Object sender, System.EventArgs e)
        {
            if (dbBlobDisplay1 != null)
            {
                m_v1preservezoom = true;
                // The zoom-out factor 0.8 and the zoom-in factor 1.25 are reciprocals (0.8 × 1.25
                // = 1.0), so one Zoom In after one Zoom Out returns to the earlier scale, leaving
                // aside any rounding inside ZoomBy.
                dbBlobDisplay1.ZoomBy(0.8f);
            }

            if (dbBlobDisplay2 != null)
            {
                m_v2preservezoom = true;
                dbBlobDisplay2.ZoomBy(0.8f);
            }
        }

        private void tbbtnZoomIn_Click(System.Object sender, System.EventArgs e)
        {
            if (dbBlobDisplay1 != null)
            {
                m_v1preservezoom = true;
                dbBlobDisplay1.ZoomBy(1.25f);
            }

            if (dbBlobDisplay2 != null)
            {
                m_v2preservezoom = true;
                dbBlobDisplay2.ZoomBy(1.25f);
            }
        }

        private void tbbtnRotateLeft_Click(System.Object sender, System.EventArgs e)
        {
            if (dbBlobDisplay1 != null)
            {
                m_v1preservezoom = true;
                // Rotate(false) turns left, and the right-rotate handler passes true.
                dbBlobDisplay1.Rotate(false);
            }

            if (dbBlobDisplay2 != null)
            {
                m_v2preservezoom = true;
                dbBlobDisplay2.Rotate(false);
            }
        }

        private void tbbtnRotateRight_Click(System.Object sender, System.EventArgs e)
        {
            if (dbBlobDisplay1 != null)
            {
                m_v1preservezoom = true;
                dbBlobDisplay1.Rotate(true);
            }

            if (dbBlobDisplay2 != null)
            {
                m_v2preservezoom = true;
                dbBlobDisplay2.Rotate(true);
            }
        }

        private void tbbtnNext_Click(System.Object sender, System.EventArgs e)
        {
            NextPage();
        }

        /// <summary>
        /// Side 1 is always a front, so the front/back toggle is cleared before loading and
        /// restored only if GotoPage fails.
        /// </summary>
        private void FirstPage()
        {
            bool oldstate = tbbtnFrontBack.Checked;
            tbbtnFrontBack.Checked = false;
            if (GotoPage(1))
            {
                // m_pagepos changes only after a successful load; SetToolbarStatus and the
                // annotation display read it, so they must follow the assignment.
                m_pagepos = 1;
                SetToolbarStatus();
                DisplayGraphicalAnnotations(m_pagepos);
                FixSizeDbViewer1();
                FixSizeDbViewer2();
            }
            else
                tbbtnFrontBack.Checked = oldstate;

            // These three run whether or not the page loaded, so the front/back image, the
            // annotation mode and the width fitting track the toggle state that remains.
            SetFrontBackImage();
            SetAnnotationMode();
            FitWidthToNavigated();
        }

        private void LastPage()
        {
            bool bsidetype = false;
            bool oldstate = tbbtnFrontBack.Checked;

            // The last side belongs to the last page; if that page has a back, the last side is
            // taken to be that back, so the toggle is checked before loading.
            V1DocumentList.Page pg = m_pages.GetPageBySidePosition(m_numsides, ref bsidetype); 
            if(pg != null && !String.IsNullOrEmpty(pg.BackName))
                tbbtnFrontBack.Checked = true;

            if (GotoPage(m_numsides))
            {
                m_pagepos = m_numsides;
                SetToolbarStatus();
                DisplayGraphicalAnnotations(m_pagepos);
                FixSizeDbViewer1();
                FixSizeDbViewer2();
            }
            else
                tbbtnFrontBack.Checked = oldstate;

            SetFrontBackImage();
            SetAnnotationMode();
            FitWidthToNavigated();
        }

        /// <summary>
        /// In duplex mode the check works on whole pages, comparing the current page object with
        /// the last entry of Pages; otherwise it compares side numbers with m_numsides. With no
        /// pages or an unknown position it returns false, which leaves the buttons enabled.
        /// </summary>
        private bool LastViewableEntity()
        {
            bool bsidetype = false;
            if (m_pages == null)
                return false;

            V1DocumentList.Page pg = m_pages.GetPageBySidePosition(m_pagepos, ref bsidetype);
            if (pg == null)
                return false;

            if (tbbtnViewDuplex.Checked)
            {
                if (pg == m_pages.Pages[m_pages.Pages.Count - 1])
                    return true;
            }
            else
            {
                if (m_pagepos == m_numsides)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Mirror of LastViewableEntity: in duplex mode the current page is compared with Pages[0],
        /// otherwise the side number is compared with 1.
        /// </summary>
        private bool FirstViewableEntity()
        {
            bool bsidetype = false;
            if (m_pages == null)
                return false;

            V1DocumentList.Page pg = m_pages.GetPageBySidePosition(m_pagepos, ref bsidetype);
            if (pg == null)
                return false;

            if (tbbtnViewDuplex.Checked)
            {
                if (pg == m_pages.Pages[0])
                    return true;
            }
            else
            {
                if (m_pagepos == 1)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Duplex mode steps by whole pages, e.g. when the current side lies on the page at index 1
        /// it moves to index 2 and loads that page's FrontPosition. On the last page npos reaches
        /// Count, nentpos keeps m_pagepos and the current side is loaded again.
        /// </summary>
        private void NextPage()
        {
            bool nbackside = false;
            int nentpos = m_pagepos;
            int npos = 0;

            bool oldstate = tbbtnFrontBack.Checked;

            // Determine the position of the new page
            if (tbbtnViewDuplex.Checked)
            {
                npos = 0;
                V1DocumentList.Page pg = m_pages.GetPageBySidePosition(m_pagepos, ref nbackside, ref npos);
                if (pg != null)
                {
                    // Move to the next entity in the Pages collection
                    npos = npos + 1;
                    if (npos < m_pages.Pages.Count)
                    {
                        V1DocumentList.Page newpg = m_pages.Pages[npos];
                        nentpos = newpg.FrontPosition;
                    }
                }
            }
            else
            {
                // Simplex mode steps one side and sets the toggle to whether the new side is a
                // back; past the last side no page is found, the toggle is untouched and GotoPage
                // reports an illegal page index.
                nentpos = (m_pagepos + 1);
                V1DocumentList.Page pg = m_pages.GetPageBySidePosition(nentpos, ref nbackside);
                if (pg != null)
                    tbbtnFrontBack.Checked = nbackside;
            }

            // On failure the toggle is put back to its state before the call, so it never
            // describes a side that was not shown.
            if (GotoPage(nentpos))
            {
                m_pagepos = nentpos;
                SetToolbarStatus();
                DisplayGraphicalAnnotations(m_pagepos);
                FixSizeDbViewer1();
                FixSizeDbViewer2();
            }
            else
                tbbtnFrontBack.Checked = oldstate;

            SetFrontBackImage();
            SetAnnotationMode();
            FitWidthToNavigated();
        }

        /// <summary>
        /// Same scheme as NextPage in reverse: duplex mode moves to the FrontPosition of the
        /// previous page, and on the first page npos becomes -1 so the current side is loaded
        /// again.
        /// </summary>
        private void PreviousPage()
        {
            bool nbackside = false;
            int nentpos = m_pagepos;
            int npos = 0;

            bool oldstate = tbbtnFrontBack.Checked;

            // Determine the position of the new page
            if (tbbtnViewDuplex.Checked)
            {
                npos = 0;
                V1DocumentList.Page pg = m_pages.GetPageBySidePosition(m_pagepos, ref nbackside, ref npos);
                if (pg != null)
                {
                    // Move to the previous entity in the Pages collection
                    npos = npos - 1;
                    if (npos >= 0)
                    {
                        V1DocumentList.Page newpg = m_pages.Pages[npos];
                        nentpos = newpg.FrontPosition;
                    }
                }
            }
            else
            {
                // Stepping back from side 1 asks for side 0; if no page is found for it the toggle
                // is untouched and GotoPage rejects the position.
                nentpos = (m_pagepos - 1);
                V1DocumentList.Page pg = m_pages.GetPageBySidePosition(nentpos, ref nbackside);
                if (pg != null)
                    tbbtnFrontBack.Checked = nbackside;
            }

            if (GotoPage(nentpos))
            {
                m_pagepos = nentpos;
                SetToolbarStatus();
                DisplayGraphicalAnnotations(m_pagepos);
                FixSizeDbViewer1();
                FixSizeDbViewer2();
            }
            else
                tbbtnFrontBack.Checked = oldstate;

            SetFrontBackImage();
            SetAnnotationMode();
            FitWidthToNavigated();
        }

        private void tbbtnPrevious_Click(System.Object sender, System.EventArgs e)
        {
            PreviousPage();
        }

        private void tbbtnFirst_Click(System.Object sender, System.EventArgs e)
        {
            FirstPage();
        }

        private void tbbtnLast_Click(System.Object sender, System.EventArgs e)
        {
            LastPage();
        }

        /// <summary>
        /// The comparison is upper-cased, so "server" in any letter case selects server printing;
        /// every other value prints on the client.
        /// </summary>
        private void PrintDocument()
        {
            if (m_dbinisettings.PrintImageType.ToUpper() == "SERVER")
                PrintServer();
            else
                PrintClient();
        }

        /// <summary>
        /// Accepts the unpack reply only when DOCUMENTS/DOCUMENTS_INFO carries a DOCUMENT_COUNT of
        /// exactly 1. A missing node or attribute raises an exception that is caught, and its text
        /// becomes strerrmsg.
        /// </summary>
        private bool XMLIsDocumentUnpackingSuccessful(XmlDocument xmlDoc, ref string strerrmsg)
        {
            int docno = 0;
            XmlNode DocInfo;
            string strdocno, SpecErr;
            Exception e;

            try
            {
                // Retrieve data from Udocinfo node
                DocInfo = xmlDoc.SelectSingleNode("DOCUMENTS/DOCUMENTS_INFO");
                strdocno = DocInfo.Attributes["DOCUMENT_COUNT"].InnerText;
                // A count that is not an integer, e.g. "two", fails at this point before any range
                // check.
                if (!int.TryParse(strdocno, out docno))
                {
                    strerrmsg  = "Invalid document count in unpacked XML";
                    return false;
                }

                // Trap a document count of greater than one
                if (docno > 1)
                {
                    strerrmsg = "Document count of " + docno.ToString() + " specifies in non uniqueness in unpack return XML.";
                    return false;
                }

                if (docno == 0)
                {
                    strerrmsg = "No documents specified in unpack return XML";
                    return false;
                }

                // After the checks for more than one and for zero, only negative counts reach
                // here; for those the DOCUMENT_ERROR attribute, if present, is quoted, e.g. count
                // -1 with error "X" gives a message ending in "conveys error X".
                if (docno < 1)
                {
                    try
                    {
                        SpecErr = DocInfo.Attributes["DOCUMENT_ERROR"].InnerText;
                        strerrmsg = "Document unpacking failed, unpack return XML conveys error " + SpecErr;
                    }
                    catch (SYSTEM.Exception exit)
                    {
                        e = exit;
                        strerrmsg = "Document unpacking failed, no error message provided in unpack return XML";
                    }
                    return false;
                }

                return true;
            }
            catch (SYSTEM.Exception exit)
            {
                e = exit;
                strerrmsg = e.ToString();
                return false;
            }
        }

        /// <summary>
        /// Scans the PARAM children of DOCUMENTS/OBJECT, matching NAME without regard to case and
        /// keeping the last VALUE for a repeated name. BLOBVALUE and BLOBTYPEVALUE must be present
        /// and integer; MAXNUMSIDES and EXTN are optional.
        /// </summary>
        private bool XMLGetDocumentData(XmlDocument xmlDoc, ref int blobvalue, ref int blobtype, ref int numsides, ref string extension, ref string strerrmsg)
        {
            string DocCnt = "";
            string BlobType = "";
            string BlobValue = "";
            // extension is cleared first so a value from an earlier call cannot survive when EXTN
            // is absent.
            extension = "";

            try
            {
                // Retrieve data from Document Node
                XmlNode Document = xmlDoc.SelectSingleNode("DOCUMENTS/OBJECT");

                string name, value;
                foreach (XmlNode childnode in Document.ChildNodes)
                {
                    if(childnode.Name == "PARAM")
                    {
	                    // A PARAM lacking a NAME or VALUE attribute raises an exception, which the
	                    // outer catch logs before returning false.
	                    name = childnode.Attributes["NAME"].InnerText;
                        value = childnode.Attributes["VALUE"].InnerText;

	                    if(name.ToUpper() == "BLOBVALUE")
		                    BlobValue = childnode.Attributes["VALUE"].InnerText;
	                    if(name.ToUpper() == "BLOBTYPEVALUE")
		                    BlobType = childnode.Attributes["VALUE"].InnerText;
                        if(name.ToUpper() == "MAXNUMSIDES")
                            DocCnt = childnode.Attributes["VALUE"].InnerText;
                        if(name.ToUpper() == "EXTN")
                            extension = childnode.Attributes["VALUE"].InnerText;
                    }
                }

                if (String.IsNullOrEmpty(BlobValue))
                {
                    strerrmsg = "Missing blob value in unpacked XML";
                    return false;
                }

                if (String.IsNullOrEmpty(BlobType))
                {
                    strerrmsg = "Missing blob type in unpacked XML";
                    return false;
                }

                // Convert to integer
                if (!int.TryParse(BlobValue, out blobvalue))
                {
                    strerrmsg = "Invalid value for blob in unpacked XML";
                    return false;
                }

                if (!int.TryParse(BlobType, out blobtype))
                {
                    strerrmsg = "Invalid value for blob type in unpacked XML";
                    return false;
                }

                // numsides defaults to 1 and is replaced only by a parsable MAXNUMSIDES, e.g. "4"
                // gives 4 while "abc" or a missing entry keeps 1.
                numsides = 1;
                int docsides;
                if (!String.IsNullOrEmpty(DocCnt))
                {
                    if (int.TryParse(DocCnt, out docsides))
                        numsides = docsides;
                }

                return true;
            }
            catch (SYSTEM.Exception e)
            {
                LogMessage(e.ToString());
                return false;
            }
        }

        /// <summary>
        /// Returns without a message when no tags were loaded. Otherwise it lets the user pick a
        /// printer, starting from the configured PrintImagePrinter, and sends SVRPRINT with the
        /// tags and the chosen printer.
        /// </summary>
        private void PrintServer()
        {
            string PrinterNo = "";
            string URIsend = "";
            
            if (m_tags.Names.Count == 0)
                return;

            // Find the printer to print to
            frmPrint frm = new frmPrint();
	        frm.PrinterName = m_dbinisettings.PrintImagePrinter;

            // The dialog is modal; a cancel closes it and sends nothing.
            frm.ShowDialog(); 
            if(!frm.OKClicked)
            {
                frm.Close();
	            return;
            }

	        PrinterNo = frm.PrinterName;

            // The tag string is inserted as is between "&" separators, so it has to be in
            // name=value form already.
            string sdata = m_tags.TagsToURLPart();

            URIsend = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=SVRPRINT" + "&" +
                                  m_sidname + "=" + m_sidvalue + "&" +
                                  m_blobname + "=" + m_blobvalue + "&" +
                                  sdata + "&" +
                                  "PRNSVR" + "=" + PrinterNo;

            LogMessage(URIsend);
            string DLResponse = ReadURLData(URIsend, "Print", m_const_asc_name);
            // The response is checked only through IsServerProcessError; the completion line is
            // logged only when no error was found.
            if(IsServerProcessError(DLResponse, "Print"))
                return;

            LogMessage("Print server side complete");
        }

        /// <summary>
        /// Blob type 3 goes through the text path; every other type prints the current selection as
        /// images.
        /// </summary>
        private void PrintClient()
        {
            if (m_blobtype == 3)
                PrintClientText();
            else
                PrintClientImage(true);
        }

        /// <summary>
        /// The print dialog comes first, and the queue of print references is cleared only after
        /// OK, so a cancel leaves m_printhandler untouched. Each reference is a GETBLOBCACHE URL
        /// for one side, added with mode 1 where PrintClientText uses 2.
        /// </summary>
        private void PrintClientImage(bool selectedonly)
        {
            bool bsidetype = false;
            // Set the printer properties
            PrintDialog dlg = new PrintDialog();
            dlg.Document = m_printhandler;

            if (dlg.ShowDialog() != DialogResult.OK)
                return;
            
            string URIsend = "";
            
            m_printhandler.PrintRefs.Clear();
            if (selectedonly)
            {
                // The current side must map to a page; otherwise nothing is queued or printed.
                V1DocumentList.Page pg = m_pages.GetPageBySidePosition(m_pagepos, ref bsidetype);
                if (pg == null)
                {
                    MessageBox.Show("Printing unable to download documents", "DbWebQ Client", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }
     
                // In duplex mode the whole page is queued, front first and then the back when the
                // page has one.
                if(tbbtnViewDuplex.Checked)
                {
                    URIsend = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=GETBLOBCACHE" + "&" +
                                  m_sidname + "=" + m_sidvalue + "&" +
                                  m_blobname + "=" + m_blobvalue + "&" +
                                  m_blobtypename + "=" + m_blobtypevalue + "&" +
                                  "PAGEIDX" + "=" + pg.FrontPosition;
                    m_printhandler.AddPrintRef(URIsend, 1);

                    if (!String.IsNullOrEmpty(pg.BackName))
                    {
                        URIsend = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=GETBLOBCACHE" + "&" +
                                  m_sidname + "=" + m_sidvalue + "&" +
                                  m_blobname + "=" + m_blobvalue + "&" +
                                  m_blobtypename + "=" + m_blobtypevalue + "&" +
                                  "PAGEIDX" + "=" + pg.BackPosition;
                        m_printhandler.AddPrintRef(URIsend, 1);
                    }
                }
                else
                {
                    if (tbbtnFrontBack.Checked)
                    {
                        // With the toggle on but no back on the page the method aborts, having
                        // already cleared the queue.
                        if (String.IsNullOrEmpty(pg.BackName))
                        {
                            MessageBox.Show("Printing unable to download back page", "DbWebQ Client", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            return;
                        }
                        URIsend = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=GETBLOBCACHE" + "&" +
                                  m_sidname + "=" + m_sidvalue + "&" +
                                  m_blobname + "=" + m_blobvalue + "&" +
                                  m_blobtypename + "=" + m_blobtypevalue + "&" +
                                  "PAGEIDX" + "=" + pg.BackPosition;
                        m_printhandler.AddPrintRef(URIsend, 1);
                    }
                    else
                    {
                        URIsend = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=GETBLOBCACHE" + "&" +
                                  m_sidname + "=" + m_sidvalue + "&" +
                                  m_blobname + "=" + m_blobvalue + "&" +
                                  m_blobtypename + "=" + m_blobtypevalue + "&" +
                                  "PAGEIDX" + "=" + pg.FrontPosition;
                        m_printhandler.AddPrintRef(URIsend, 1);
                    }
                }
            }
            else
            {
                // The loop counter is zero-based while PAGEIDX is one-based, e.g. m_numsides 3
                // queues PAGEIDX 1, 2 and 3.
                for (int ipag = 0; ipag < m_numsides; ipag++)
                {
                    URIsend = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=GETBLOBCACHE" + "&" +
                          m_sidname + "=" + m_sidvalue + "&" +
                          m_blobname + "=" + m_blobvalue + "&" +
                          m_blobtypename + "=" + m_blobtypevalue + "&" +
                          "PAGEIDX" + "=" + (ipag + 1);
                    m_printhandler.AddPrintRef(URIsend, 1);
                }
            }

            m_printhandler.Print();
        }

        /// <summary>
        /// Text blobs are fetched as a single reference with PAGEIDX=1 and mode 2, so the whole
        /// text is one print source.
        /// </summary>
        private void PrintClientText()
        {
            // Set the printer properties
            PrintDialog dlg = new PrintDialog();
            dlg.Document = m_printhandler;

            if (dlg.ShowDialog() != DialogResult.OK)
                return;

            string URIsend = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=GETBLOBCACHE" + "&" +
                             m_sidname + "=" + m_sidvalue + "&" +
                             m_blobname + "=" + m_blobvalue + "&" +
                             m_blobtypename + "=" + m_blobtypevalue + "&PAGEIDX=1";

            m_printhandler.PrintRefs.Clear();
            m_printhandler.AddPrintRef(URIsend, 2);
            
            m_printhandler.Print();
        }

        /// <summary>
        /// Decodes one image from the stream and stretches it over the printable area, rotating by
        /// 90 degrees when the page and the image differ in orientation. Both flags are set when
        /// width exceeds height, so only their equality matters. A decoding or drawing error ends
        /// the job.
        /// </summary>
        private void PrintAllPagesHandler(System.Object sender, System.Drawing.Printing.PrintPageEventArgs e, System.IO.Stream HTTPStream)
        {
            Image printimage = null;
            bool portrait = false;
            bool imagportrait = false;
            Exception err;

            try
            {
                printimage = (Image)Image.FromStream(HTTPStream);
            }
            catch (SYSTEM.Exception ex)
            {
                err = ex;
                MessageBox.Show(err.ToString(), "Print Image", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                e.HasMorePages = false;
                return;
            }

            if (e.Graphics.VisibleClipBounds.Size.Width > e.Graphics.VisibleClipBounds.Size.Height)
                portrait = true;

            if (printimage.Size.Width > printimage.Size.Height)
                imagportrait = true;

            try
            {
                System.Drawing.Drawing2D.GraphicsState gs = null;

                if (portrait != imagportrait)
                {
                    // The graphics state is saved before rotating and restored after drawing, so
                    // the rotation does not carry over to later drawing.
                    gs =  e.Graphics.Save();
                    e.Graphics.RotateTransform(90);
                }

                e.Graphics.DrawImage(printimage, e.Graphics.VisibleClipBounds);

                if(gs != null)
                    e.Graphics.Restore(gs);
            }
            catch (SYSTEM.Exception ex)
            {
                err = ex;
                MessageBox.Show(err.ToString(), "Print Image", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                e.HasMorePages = false;
                TryDisposeImage(printimage);
                return;
            }

            // Another page is requested while m_printpos is below m_numsides, and m_printpos is
            // then advanced, e.g. with m_numsides 3 the calls at m_printpos 1 and 2 continue and
            // the call at 3 ends the job.
            if (m_printpos < m_numsides)
                e.HasMorePages = true;
            else
                e.HasMorePages = false;

            TryDisposeImage(printimage);
            ++m_printpos;
        }

        /// <summary>
        /// Disposes an image if there is one and swallows any exception, so cleanup on the print
        /// paths never raises.
        /// </summary>
        private void TryDisposeImage(Image objin)
        {
            if (objin == null)
                return;
            try
            {
                objin.Dispose();
            }
            catch 
            {
            }
        }

        /// <summary>
        /// Same decode, orientation and drawing steps as PrintAllPagesHandler, but HasMorePages is
        /// never set and stays at its default of false, so the job ends after this one page.
        /// </summary>
        private void PrintCurrentPageHandler(System.Object sender, System.Drawing.Printing.PrintPageEventArgs e, System.IO.Stream HTTPStream)
        {
            Image printimage = null;
            bool portrait = false;
            bool imagportrait = false;
            int xleft = e.MarginBounds.Left;
            int ytop = e.MarginBounds.Top;
            xleft = 0;
            ytop = 0;

            try
            {
                printimage = (Image)Image.FromStream(HTTPStream);
            }
            catch (SYSTEM.Exception ex)
            {
                MessageBox.Show(ex.ToString(), "Print Image", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            if (e.Graphics.VisibleClipBounds.Size.Width > e.Graphics.VisibleClipBounds.Size.Height)
                portrait = true;

            if (printimage.Size.Width > printimage.Size.Height)
                imagportrait = true;

            try
            {
                System.Drawing.Drawing2D.GraphicsState gs = null;

                if (portrait != imagportrait)
                {
                    gs = e.Graphics.Save();
                    e.Graphics.RotateTransform(90);
                }

                e.Graphics.DrawImage(printimage, e.Graphics.VisibleClipBounds);

                if (gs != null)
                    e.Graphics.Restore(gs);
            }
            catch(SYSTEM.Exception ex)
            {
                MessageBox.Show(ex.ToString(), "Print Image", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                TryDisposeImage(printimage);
            }

            TryDisposeImage(printimage);
            printimage.Dispose();
        }

        /// <summary>
        /// Builds a server email request for the current blob. When lookup is enabled the address
        /// and subject come from MAILLOOKUP, and the user can then edit them in the dialog. The
        /// request is sent only when a recipient remains.
        /// </summary>
        private void EmailServer()
        {
            string URIsend = "";
            string emmaillookupresult = null;
            string lktomail = "";
            string LkTomailsub = "";
            string mailmessage = "";
            string extramailsub = "";

            // The default subject is the fixed text followed straight by the blob value, and it is
            // reused later if the user clears the subject.
            string subject = "DbArchive Request :- Document ID" + m_blobvalue;

            extramailsub = subject;

            if (m_dbinisettings.EmailLookupEnabled)
            {
                emmaillookupresult = LookupExecute("MAILLOOKUP");

                GetLookedUpMail(emmaillookupresult, ref lktomail, ref LkTomailsub, ref extramailsub);
            }

            // When the lookup gives no primary address, the second address it returned is used
            // instead.
            if (String.IsNullOrEmpty(lktomail))
            {
                if (!String.IsNullOrEmpty(LkTomailsub))
                    lktomail = LkTomailsub;
            }

            frmEmail frm = new frmEmail();
            frm.To = lktomail;
            frm.Subject = extramailsub;

            frm.ShowDialog();
            if(!frm.OKClicked)
            {
                frm.Close();
                return;
            }

            lktomail = frm.To; 
            extramailsub = frm.Subject;
            // An empty subject or message falls back to a default, so the server always gets
            // non-empty MAILSUB and MAILMSG values.
            if (String.IsNullOrEmpty(extramailsub)) 
                extramailsub = subject;

            mailmessage = frm.Message;
            if (String.IsNullOrEmpty(mailmessage))
                mailmessage = "Attached are the documents that have been retrieved from the DbArchive system.";
            frm.Close(); 

            URIsend = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=SVRMAIL" + "&" +
                                  m_sidname + "=" + m_sidvalue + "&" +
                                  m_blobname + "=" + m_blobvalue;

            // Free-text values go through URLEncodeData before being added to the query; with no
            // recipient the method ends silently and nothing is sent.
            if (!String.IsNullOrEmpty(lktomail))
            {
                URIsend = URIsend + "&" + "MAILADDR" + "=" + URLEncodeData(lktomail);
                URIsend = URIsend + "&" + "MAILSUB" + "=" + URLEncodeData(extramailsub);
                URIsend = URIsend + "&" + "MAILMSG" + "=" + URLEncodeData(mailmessage);
                
                LogMessage(URIsend);
                string DLResponse = ReadURLData(URIsend, "Email", m_const_asc_name);
                // A null response ends the method before the server error check.
                if(DLResponse == null)
                    return;
                if(IsServerProcessError(DLResponse, "Email"))
                    return;

                LogMessage("Email server side complete");
            }
        }

        // Join the attachments to the source message.
        // Note: The imageprocessor does not save change to original tiff.  Use as destination.
        private bool JoinFaxAttachments()
        {
            // The destination is a temporary .tif named after the blob in a DbWebQ\<blob>
            // subfolder; a null path means no writable location was obtained.
            string dstpath = FileHandler.GetTempFileName(m_blobvalue, ".tif", "DbWebQ\\" + m_blobvalue);
	        if(dstpath == null)
	        {
		        MessageBox.Show("Unable to write to file storage", "Join Fax Attachments", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
		        return false;
	        }
   
            try
            {
                m_faxattachments.JoinTIFFImagesUsingTifMulti(dstpath);
                return true;
            }
            catch (SYSTEM.Exception e)
            {
                MessageBox.Show(e.ToString(), "Join Fax Attachments", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }
        }

        /// <summary>
        /// General form of JoinFaxAttachments that reports errors through strerrmsg instead of a
        /// message box; busetifmulti chooses the TifMulti join, otherwise the images are joined
        /// with CCITT Group 4 compression.
        /// </summary>
        private bool JoinAttachments(string blobvalue, ImageProcessor attachments, bool busetifmulti, ref string strerrmsg)
        {
            string dstpath = FileHandler.GetTempFileName(blobvalue, ".tif", "DbWebQ\\" + blobvalue);
            if (dstpath == null)
            {
                strerrmsg = "Unable to write to file storage";
                return false;
            }

            try
            {
                if(busetifmulti)
                    attachments.JoinTIFFImagesUsingTifMulti(dstpath);
                else
                    attachments.JoinTIFFImages(dstpath, EncoderValue.CompressionCCITT4);

                return true;
            }
            catch (SYSTEM.Exception e)
            {
                strerrmsg = e.ToString();
                return false;
            }
        }

        /// <summary>
        /// True for blob types 257, 257 combined bitwise with the DbArchiveIF.BT_CONTAINER flag,
        /// and 11; every other type returns false.
        /// </summary>
        private bool IsJPEG()
        {
            if ((m_blobtype == 257) ||
                (m_blobtype == (int)(257u | DbArchiveIF.BT_CONTAINER)) ||
                (m_blobtype == 11))
                return true;
            return false;
        }
    }
}

/*
 * Loads and lays out the pages of a stored document inside the control, using one of three
 * viewers: a web browser, a plain-text box, or one or two image viewers (front and back). Each
 * load builds a query-string URL from the name/value fields that GetViewingParameters has filled
 * in, opens it through DbHTTPOpenHttpRequest, hands the response stream to the right viewer, and
 * closes the request. Text data, such as the links list and the permissions value, is read the
 * same way through ReadURLData and ReadURLStream. In duplex mode the two image viewers share the
 * split panel half and half. Annotation bounds are adjusted per viewer before they are filtered
 * and redrawn.
 */
using System;
using System.Text;
using System.Windows.Forms;

namespace DbWebQViewer
{
    using Microsoft.Win32;
    using System.Runtime.InteropServices;
    using System.Drawing;
    using System.IO;
    using System.Net;
    using System.Web;
    using DbArchiveLib;
    using DbImageViewer;

	public partial class uctlViewer : UserControl
	{
        /// <summary>
        /// Redraws annotations for the page at this side position, in each image viewer that
        /// exists. Which viewer gets which side depends on the duplex and front/back toolbar
        /// toggles. For each viewer the steps are the same: set DisplayAnnotations from the
        /// toolbar, clamp annotations that fall outside the image, filter to that side's page
        /// index, then refresh. Nothing happens unless annotations are enabled and in graphical
        /// mode.
        /// </summary>
        private void DisplayGraphicalAnnotations(int npageindex)
        {
            bool bfound = false;
            V1DocumentList.Page pg = null;

            if (!AnnotationsEnabled()) return;
            if (!GraphicalAnnotationsMode()) return;

            pg = m_pages.GetPageBySidePosition(npageindex, ref bfound);

            // Duplex with a back side: viewer 2 gets the back position and viewer 1 gets the front
            // position, matching how LoaddbViewPage loads them.
            if (pg != null && !String.IsNullOrEmpty(pg.BackName) && tbbtnViewDuplex.Checked)
            {
                if (dbBlobDisplay2 != null)
                {
                    dbBlobDisplay2.DisplayAnnotations = tbbtnDisplayAnnotations.Checked;
                    CorrectionOutofBounds(dbBlobDisplay2, pg.BackPosition);
                    m_annotations.FilterAnnotations(dbBlobDisplay2.Annotations, pg.BackPosition);
                    dbBlobDisplay2.RefreshImage();
                }
                if (dbBlobDisplay1 != null)
                {
                    dbBlobDisplay1.DisplayAnnotations = tbbtnDisplayAnnotations.Checked;
                    CorrectionOutofBounds(dbBlobDisplay1, pg.FrontPosition);
                    m_annotations.FilterAnnotations(dbBlobDisplay1.Annotations, pg.FrontPosition);
                    dbBlobDisplay1.RefreshImage();
                }
            }
            else if (pg != null && !String.IsNullOrEmpty(pg.BackName) && !tbbtnViewDuplex.Checked && tbbtnFrontBack.Checked)
            {
                if (dbBlobDisplay1 != null)
                {
                    dbBlobDisplay1.DisplayAnnotations = tbbtnDisplayAnnotations.Checked;
                    CorrectionOutofBounds(dbBlobDisplay1, pg.BackPosition);
                    m_annotations.FilterAnnotations(dbBlobDisplay1.Annotations, pg.BackPosition);
                    dbBlobDisplay1.RefreshImage();
                }
            }
            else if (pg != null && !String.IsNullOrEmpty(pg.BackName) && !tbbtnViewDuplex.Checked && !tbbtnFrontBack.Checked)
            {
                if (dbBlobDisplay1 != null)
                {
                    dbBlobDisplay1.DisplayAnnotations = tbbtnDisplayAnnotations.Checked;
                    CorrectionOutofBounds(dbBlobDisplay1, pg.FrontPosition);
                    m_annotations.FilterAnnotations(dbBlobDisplay1.Annotations, pg.FrontPosition);
                    dbBlobDisplay1.RefreshImage();
                }
            }
            else
            {
                // Fallback when the page was not found or has no back: the raw side position is
                // used as the annotation page index.
                if (dbBlobDisplay1 != null)
                {
                    dbBlobDisplay1.DisplayAnnotations = tbbtnDisplayAnnotations.Checked;
                    CorrectionOutofBounds(dbBlobDisplay1, npageindex);
                    m_annotations.FilterAnnotations(dbBlobDisplay1.Annotations, npageindex);
                    dbBlobDisplay1.RefreshImage();
                }
            }
        }

        private void CorrectionIllegal()
        {
            // This function corrects some wrong format annotations saved in the annotations
            // Illegal annotations have zero area, so we detect the condition and remove the annotation
            foreach (DocumentAnnotation ann in m_annotations.Annotations)
            {
                // Both dimensions must be zero, so a 0×5 line shape is kept, and only a 0×0 shape
                // is flagged deleted.
                if (ann.GraphicalData.Width == 0 && ann.GraphicalData.Height == 0)
                {
                    ann.IsDeleted = true;
                }
            }
        }

        /// <summary>
        /// Moves annotations for one page back inside the viewer's image size and marks each moved
        /// one dirty. An overflowing coordinate is reset to 0, not shifted back, and the size is
        /// cut to the image size only when it is larger than the image itself. Example: image width
        /// 1000, Left 900, Width 300 gives 900+300 = 1200 &gt; 1000, so Left becomes 0 and Width
        /// stays 300.
        /// </summary>
        private void CorrectionOutofBounds(uctlImageViewer objviewer, int pageidx)
        {
            // This function corrects some annotation out of bound conditions
            // in the display, there is no effect in the saved annotations

            foreach (DocumentAnnotation ann in m_annotations.Annotations)
            {
                if (ann.PageIdx == pageidx)
                {
                    if (ann.GraphicalData.Left > objviewer.ImageWidth || ann.GraphicalData.Left + ann.GraphicalData.Width > objviewer.ImageWidth)
                    {
                        ann.GraphicalData.Left = 0;
                        if (ann.GraphicalData.Width > objviewer.ImageWidth)
                            ann.GraphicalData.Width = objviewer.ImageWidth;
                        ann.IsDirty = true;
                    }

                    // Negative start: with Left -50 and Width 20 the left edge is below 0, so Left
                    // is reset to 0 and the width is kept unless it exceeds the image width.
                    if (ann.GraphicalData.Left < 0 || ann.GraphicalData.Left + ann.GraphicalData.Width < 0)
                    {
                        ann.GraphicalData.Left = 0;
                        if (ann.GraphicalData.Width > objviewer.ImageWidth)
                            ann.GraphicalData.Width = objviewer.ImageWidth;
                        ann.IsDirty = true;
                    }

                    // The same rules for the vertical axis, applied after the horizontal checks,
                    // using ImageHeight, Top and Height.
                    if (ann.GraphicalData.Top > objviewer.ImageHeight || ann.GraphicalData.Top + ann.GraphicalData.Height > objviewer.ImageHeight)
                    {
                        ann.GraphicalData.Top = 0;
                        if (ann.GraphicalData.Height > objviewer.ImageHeight)
                            ann.GraphicalData.Height = objviewer.ImageHeight;
                        ann.IsDirty = true;
                    }

                    if (ann.GraphicalData.Top < 0 || ann.GraphicalData.Top + ann.GraphicalData.Height < 0)
                    {
                        ann.GraphicalData.Top = 0;
                        if (ann.GraphicalData.Height > objviewer.ImageHeight)
                            ann.GraphicalData.Height = objviewer.ImageHeight;
                        ann.IsDirty = true;
                    }
                }
            }
        }


        /// <summary>
        /// Sets up the links toolbar controls. When links are turned off in the settings, the
        /// button, combo and separator are hidden. With no links loaded, the controls are disabled.
        /// Otherwise the combo is refilled with the descriptions and the first one is selected.
        /// </summary>
        private void LinkControlsConfigure()
        {
            if (!m_dbinisettings.LinksEnabled)
            {
                tbbtnLinkNavigate.Visible = false;
                tbcbLinks.Visible = false;
                toolStripSeparator5.Visible = false;
            }
            else
            {
                if (m_links.DocumentLinks.Count == 0)
                {
                    tbbtnLinkNavigate.Enabled = false;
                    tbcbLinks.Enabled = false;
                }
                else
                {
                    // The items are cleared first so a repeated call does not add duplicate
                    // descriptions; setting index 0 is valid here because Count is known to be
                    // nonzero.
                    tbcbLinks.Items.Clear();
                    foreach (Link lnk in m_links.DocumentLinks)
                    {
                        tbcbLinks.Items.Add(lnk.Description);
                    }
                    tbcbLinks.SelectedIndex = 0;
                }
            }
        }

        /// <summary>
        /// Builds the page list in one of two ways, chosen by whether the blob type is a container:
        /// directly from the side count, or from the container's document list.
        /// </summary>
        private bool LoadBLOBStructure()
        {
            bool bRet = false;

            if (!Common.BLOBIsContainer(m_blobtype))
                bRet = LoadBLOBStuctureDirect();
            else
                bRet = LoadBLOBStuctureFromDL();
            return bRet;
        }

        /// <summary>
        /// Creates the browser on first use, then starts navigation. True means only that Navigate
        /// did not throw, because WebBrowser loads asynchronously.
        /// </summary>
        private bool LoadWebBrowserPage(string url)
        {
            if (wbBlobDisplay1 == null)
            {
                LoadWebBrowser();
            }

            try
            {
                wbBlobDisplay1.Navigate(url);
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(FormattedErrorMessage(ex), "View Image", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
        }

        /// <summary>
        /// Fetches a URL and returns the whole body as a string. It returns null if the request
        /// cannot be opened (after logging and showing the error) or if ReadURLStream fails. The
        /// request is closed only when it was opened.
        /// </summary>
        private string ReadURLData(string url, string title, string charset)
        {
            string strretstream = "";
            HttpWebResponse objRsp = null;
            Stream ioStream = null;
            StreamReader srODBCInfo = null;
            string strerrmsg = "";

            if (!DbHTTPOpenHttpRequest(url, ref objRsp, ref ioStream, ref srODBCInfo, ref strerrmsg))
            {
                LogMessage(strerrmsg);
                MessageBox.Show(strerrmsg, title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return null;
            }

            strretstream = ReadURLStream(ioStream, title, charset);

            DbHTTPCloseHttpRequest(ref objRsp, ref ioStream, ref srODBCInfo, ref strerrmsg);

            return strretstream;
        }

        /// <summary>
        /// Reads the stream in 2048-byte blocks and decodes them as UTF-8 when enc is "UTF-8" in
        /// any case, and with the system default encoding for any other value, such as "binary". A
        /// single Decoder is kept across blocks, so a multi-byte character split between two reads
        /// is joined and not garbled. Any read error is shown and gives null.
        /// </summary>
        private string ReadURLStream(Stream HTTPStream, string title, string enc)
        {
            int iBytesRead = 0;
            Int32 BuffSize = 2048;
            Byte[] stbuff = new Byte[BuffSize];
            string strHTTPStream = "";
            string strChunk = "";
            Decoder decoder = null;

            try
            {
                while ((iBytesRead = HTTPStream.Read(stbuff, 0, BuffSize)) > 0)
                {
                    if (decoder == null)
                        decoder = (enc.ToUpper() == "UTF-8" ? System.Text.Encoding.UTF8 : System.Text.Encoding.Default).GetDecoder();
                    char[] chars = new char[decoder.GetCharCount(stbuff, 0, iBytesRead)];
                    decoder.GetChars(stbuff, 0, iBytesRead, chars, 0);
                    strChunk = new string(chars);
                    strHTTPStream += strChunk;
                }
                return strHTTPStream;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return null;
            }
        }

        /// <summary>
        /// Returns the response body as lines, or null on a fetch failure or when
        /// IsServerProcessError reports a server-side error.
        /// </summary>
        private string[] ReadURLDataLines(string url, string title, string charset)
        {
            string strHTTPStream = "";
            string[] strLines = null;

            strHTTPStream = ReadURLData(url, title, charset);
            if (strHTTPStream == null) return null;

            // Check for server processing error code. If not zero, we don't need the lines
            if (IsServerProcessError(strHTTPStream, title)) return null;

            // Splitting on '\n' and trimming '\r' handles both CRLF and LF endings: "a\r\nb\r\n"
            // becomes "a", "b" and a trailing empty string.
            strLines = strHTTPStream.Split('\n');
            for (int i = 0; i < strLines.Length; i++)
            {
                strLines[i] = strLines[i].TrimEnd('\r');
            }
            return strLines;
        }

        /// <summary>
        /// Requests one image page and loads it into viewer 2 when bback is set, otherwise viewer
        /// 1. A text/plain reply is treated as an error and nothing is loaded. The request is
        /// closed after the attempt whatever its result, once it has been opened.
        /// </summary>
        private bool LoaddbViewPage(string url, int rotation, bool bback)
        {
            HttpWebResponse objRsp = null;
            Stream ioStream = null;
            StreamReader srODBCInfo = null;
            string strerrmsg = "";
            bool bret = false;

            if (!DbHTTPOpenHttpRequest(url, ref objRsp, ref ioStream, ref srODBCInfo, ref strerrmsg))
            {
                LogMessage(strerrmsg);
                MessageBox.Show(strerrmsg, "View Image", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            if (!ImageRequestError(ioStream, objRsp, "View Image"))
            {
                if (bback)
                    bret = LoaddbViewPage2(ioStream, url, rotation);
                else
                    bret = LoaddbViewPage1(ioStream, url, rotation);
            }

            DbHTTPCloseHttpRequest(ref objRsp, ref ioStream, ref srODBCInfo, ref strerrmsg);
            return bret;
        }

        /// <summary>
        /// Returns true when the reply is text rather than an image, so the caller skips loading.
        /// Only an exact "text/plain" (any case) matches. The body is then read with the default
        /// encoding; if it is not a recognised server error, an unsupported-format warning is
        /// shown, and true is still returned.
        /// </summary>
        private bool ImageRequestError(Stream HTTPStream, HttpWebResponse WebResp, string title)
        {
            if (WebResp.ContentType.ToUpper() == "TEXT/PLAIN")
            {
                string strtext = ReadURLStream(HTTPStream, title, "binary");

                if (!IsServerProcessError(strtext, title))
                {
                    MessageBox.Show("Unsupported response format from web server", title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// Opens the URL and loads the response into the text box as plain text; the request is
        /// closed after the load whether or not the load succeeded.
        /// </summary>
        private bool LoadrtxtViewPage(string url)
        {
            HttpWebResponse objRsp = null;
            Stream ioStream = null;
            StreamReader srODBCInfo = null;
            string strerrmsg = "";
            bool bret = false;

            if (!DbHTTPOpenHttpRequest(url, ref objRsp, ref ioStream, ref srODBCInfo, ref strerrmsg))
            {
                LogMessage(strerrmsg);
                MessageBox.Show(strerrmsg, "View Document", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            bret = LoadrtxtViewPage(ioStream);

            DbHTTPCloseHttpRequest(ref objRsp, ref ioStream, ref srODBCInfo, ref strerrmsg);
            return bret;
        }

        private bool LoadrtxtViewPage(Stream HTTPStream)
        {
            bool bRet = false;

            // The text box is created lazily on first use, so this must run before any access to
            // rtxtBlobDisplay.
            if (rtxtBlobDisplay == null)
                LoadRichTextViewer();

            try
            {
                // Mono's RichTextBox reads only a seekable stream, so the HTTP stream is copied first.
                MemoryStream text = new MemoryStream();
                HTTPStream.CopyTo(text);
                text.Position = 0;
                rtxtBlobDisplay.LoadFile(text, RichTextBoxStreamType.PlainText);
                bRet = true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(FormattedErrorMessage(ex), "View Document", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }

            return bRet;
        }

        /// <summary>
        /// Loads one image into the front viewer, creating it first if needed. The rotation int is
        /// cast straight to RotationEnums, so the stored page rotation values must use that enum's
        /// numbers. Any exception is shown and gives false.
        /// </summary>
        private bool LoaddbViewPage1(Stream HTTPStream, string url, int rotation)
        {
            bool bRet = false;

            if (dbBlobDisplay1 == null)
            {
                LoadDbViewer1();
            }

            try
            {
                dbBlobDisplay1.Rotation = (uctlImageViewer.RotationEnums)rotation;
                bRet = dbBlobDisplay1.LoadBitmapFromStream(HTTPStream);
                return bRet;
            }
            catch (Exception ex)
            {
                MessageBox.Show(FormattedErrorMessage(ex), "View Image", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
        }

        /// <summary>
        /// Same as LoaddbViewPage1, but for the back viewer, which is created on first use.
        /// </summary>
        private bool LoaddbViewPage2(Stream HTTPStream, string url, int rotation)
        {
            bool bRet = false;

            if (dbBlobDisplay2 == null)
            {
                LoadDbViewer2();
            }

            try
            {
                dbBlobDisplay2.Rotation = (uctlImageViewer.RotationEnums)rotation;
                bRet = dbBlobDisplay2.LoadBitmapFromStream(HTTPStream);
                return bRet;
            }
            catch (Exception ex)
            {
                MessageBox.Show(FormattedErrorMessage(ex), "View Image", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
        }

        /// <summary>
        /// Builds the error text for message boxes. When the ShowExceptionStack registry value
        /// reads "1", the full exception with its stack trace is shown; any other value gives only
        /// the message. "1" is also passed as the fallback argument.
        /// </summary>
        public static string FormattedErrorMessage(Exception ex)
        {
            string strRet = "";
            string strdbg = QuaneRo.RegEdit.GetSetting("HKEY_CURRENT_USER\\SOFTWARE\\Version One\\DbWebQ\\Settings", "ShowExceptionStack", "1");
            if (strdbg == "1")
                strRet = ".NET exception, " + ex.ToString();
            else
                strRet = ".NET exception, " + ex.Message;
            return strRet;
        }

        /// <summary>
        /// Creates the browser and sizes it to the client area below the toolbar when the toolbar
        /// is visible. The height is set only when positive, so a client area shorter than the
        /// toolbar leaves the default height. Anchoring on all four sides makes it follow later
        /// resizes.
        /// </summary>
        private void LoadWebBrowser()
        {
            int h;

            wbBlobDisplay1 = new WebBrowser();
            this.Controls.Add(wbBlobDisplay1);
            wbBlobDisplay1.Left = this.ClientRectangle.Left;
            wbBlobDisplay1.Width = this.ClientRectangle.Width;
            if (tbDisplay.Visible)
                wbBlobDisplay1.Top = this.ClientRectangle.Top + tbDisplay.Height;
            else
                wbBlobDisplay1.Top = this.ClientRectangle.Top;
            h = this.ClientRectangle.Height - wbBlobDisplay1.Top;
            if (h > 0)
                wbBlobDisplay1.Height = h;
            wbBlobDisplay1.Anchor = ((AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right));
        }

        private void LoadRichTextViewer()
        {
            rtxtBlobDisplay = new RichTextBox();
            // Fixed-pitch font with wrapping off keeps column-aligned text lines aligned;
            // HideSelection false keeps found text highlighted after focus moves.
            rtxtBlobDisplay.Font = new System.Drawing.Font("Courier New", 10F);
            rtxtBlobDisplay.WordWrap = false;
            rtxtBlobDisplay.HideSelection = false;
            rtxtBlobDisplay.BorderStyle = BorderStyle.None;
            splitContainer1.Panel1.Controls.Add(rtxtBlobDisplay);
            rtxtBlobDisplay.Disposed += new EventHandler(rtxtBlobDisplay_Disposed);
        }

        /// <summary>
        /// Creates the front image viewer in the split panel's first half, with best-fit banding
        /// and fit-page. It wires annotation edit/create/delete, zoom-region and dispose events to
        /// the front-side handlers.
        /// </summary>
        private void LoadDbViewer1()
        {
            dbBlobDisplay1 = new uctlImageViewer();
            dbBlobDisplay1.MultiPage = m_multipageimage;
            splitContainer1.Panel1.Controls.Add(dbBlobDisplay1);
            dbBlobDisplay1.InterpolationMode = m_interpolationmode;
            dbBlobDisplay1.BandingMode = uctlImageViewer.BandingEnums.ebmFixedBestFit;
            dbBlobDisplay1.FitPage = true;
            dbBlobDisplay1.MultiPage = false;
            dbBlobDisplay1.AnnotationEdited += new AnnotationEdited(dbBlobDisplay1_AnnotationEdited);
            dbBlobDisplay1.AnnotationDeleted += new AnnotationCreated(dbBlobDisplay1_AnnotationDeleted);
            dbBlobDisplay1.AnnotationCreated += new AnnotationCreated(dbBlobDisplay1_AnnotationCreated);
            dbBlobDisplay1.ZoomRegionDrawn += new ZoomRegionDrawn(dbBlobDisplay1_ZoomRegionDrawn);
            dbBlobDisplay1.Disposed += new EventHandler(dbBlobDisplay1_Disposed);
        }

        /// <summary>
        /// Releases the loaded image when the front viewer is disposed, so its bitmap memory is
        /// freed with the control.
        /// </summary>
        private void dbBlobDisplay1_Disposed(object sender, EventArgs e)
        {
            if (dbBlobDisplay1 != null)
            {
                dbBlobDisplay1.CloseImage();
                LogMessage("Front viewer memory freed");
            }
        }

        private void rtxtBlobDisplay_Disposed(object sender, EventArgs e)
        {
        }

        private void dbBlobDisplay2_Disposed(object sender, EventArgs e)
        {
            if (dbBlobDisplay2 != null)
            {
                dbBlobDisplay2.CloseImage();
                LogMessage("Back viewer memory freed");
            }
        }

        /// <summary>
        /// Creates the back image viewer with the same settings as the front one, but wires its
        /// events to the back-side handlers.
        /// </summary>
        private void LoadDbViewer2()
        {
            dbBlobDisplay2 = new uctlImageViewer();
            dbBlobDisplay2.MultiPage = m_multipageimage;
            splitContainer1.Panel1.Controls.Add(dbBlobDisplay2);
            dbBlobDisplay2.InterpolationMode = m_interpolationmode;
            dbBlobDisplay2.BandingMode = uctlImageViewer.BandingEnums.ebmFixedBestFit;
            dbBlobDisplay2.FitPage = true;
            dbBlobDisplay2.MultiPage = false;
            dbBlobDisplay2.AnnotationEdited += new AnnotationEdited(dbBlobDisplay2_AnnotationEdited);
            dbBlobDisplay2.AnnotationDeleted += new AnnotationCreated(dbBlobDisplay2_AnnotationDeleted);
            dbBlobDisplay2.AnnotationCreated += new AnnotationCreated(dbBlobDisplay2_AnnotationCreated);
            dbBlobDisplay2.ZoomRegionDrawn += new ZoomRegionDrawn(dbBlobDisplay2_ZoomRegionDrawn);
            dbBlobDisplay2.Disposed += new EventHandler(dbBlobDisplay2_Disposed);
        }

        /// <summary>
        /// True when the page at this side position exists and has a back side name; a missing page
        /// counts as no back.
        /// </summary>
        private Boolean BackIsPresent(int npagepos)
        {
            bool bfound = false;
            bool bret = false;
            V1DocumentList.Page pg = m_pages.GetPageBySidePosition(npagepos, ref bfound);

            if (pg != null && !String.IsNullOrEmpty(pg.BackName))
                bret = true;
            return bret;
        }

        private void FixSizeRichTextViewer()
        {
            rtxtBlobDisplay.Dock = DockStyle.Fill;
        }

        /// <summary>
        /// Duplex with a back present: viewer 1 is undocked and takes the left half; otherwise it
        /// fills the panel. Does nothing before the viewer exists.
        /// </summary>
        private void FixSizeDbViewer1()
        {
            if (dbBlobDisplay1 == null) return;

            if (tbbtnViewDuplex.Checked && BackIsPresent(m_pagepos))
            {
                dbBlobDisplay1.Dock = DockStyle.None;
                SizeDbViewer1();
            }
            else
            {
                dbBlobDisplay1.Dock = DockStyle.Fill;
            }
        }

        /// <summary>
        /// Shows viewer 2 on the right half only in duplex with a back present, and hides it
        /// otherwise, so a single-sided page leaves viewer 1 as the only visible viewer.
        /// </summary>
        private void FixSizeDbViewer2()
        {
            if (dbBlobDisplay2 == null) return;
            if (tbbtnViewDuplex.Checked && BackIsPresent(m_pagepos))
            {
                dbBlobDisplay2.Visible = true;
                dbBlobDisplay2.Dock = DockStyle.None;
                SizeDbViewer2();
            }
            else
            {
                dbBlobDisplay2.Visible = false;
            }
        }

        private void SizeDbViewer1()
        {
            if (dbBlobDisplay1 == null) return;

            dbBlobDisplay1.Left = 0;
            dbBlobDisplay1.Top = 0;
            dbBlobDisplay1.Height = splitContainer1.Panel1.Height;
            // Integer halving: with a panel width of 801, each viewer is 400 wide and viewer 2
            // starts at 400, leaving one pixel column unused.
            dbBlobDisplay1.Width = splitContainer1.Panel1.Width / 2;
        }

        private void SizeDbViewer2()
        {
            if (dbBlobDisplay2 == null) return;

            dbBlobDisplay2.Left = splitContainer1.Panel1.Width / 2;
            dbBlobDisplay2.Top = 0;
            dbBlobDisplay2.Height = splitContainer1.Panel1.Height;
            dbBlobDisplay2.Width = splitContainer1.Panel1.Width / 2;
        }

        private void dbBlobDisplay1_HandleDestroyed(object sender, EventArgs e)
        {
            if (dbBlobDisplay1 != null)
            {
                dbBlobDisplay1.CloseImage();
                LogMessage("Front viewer memory freed");
            }
        }

        private void dbBlobDisplay2_HandleDestroyed(object sender, EventArgs e)
        {
            if (dbBlobDisplay2 != null)
            {
                dbBlobDisplay2.CloseImage();
                LogMessage("Back viewer memory freed");
            }
        }

        /// <summary>
        /// Loads one page into the chosen viewer and adjusts the toolbar. Browser and text pages
        /// are fetched by side position alone, and the page navigation, zoom, rotation and duplex
        /// buttons are hidden. Image pages go through LoaddbViewPage with the page list, and Find
        /// Text is hidden. On failure it returns false before the toolbar is shown.
        /// </summary>
        private bool LoadPage(int npagepos, int rotation, int viewer)
        {

            bool bret = false;

            // viewer is 1 for web browser
            // viewer is 3 for rich text viewer
            if (viewer == (int)ViewerEnums.WEBBROWSER || viewer == (int)ViewerEnums.RTXTVIEWER)
            {
                string strUrl = "";

                // Example shape of the URL: host + alias +
                // "?DbQCMD=GETBLOBCACHE&SID=…&BLOB=…&BLOBTYPE=…&PAGEIDX=3", using the parameter
                // names set by GetViewingParameters.
                strUrl = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=GETBLOBCACHE&" +
                    m_sidname + "=" + m_sidvalue + "&" + m_blobname + "=" + m_blobvalue + "&" + m_blobtypename + "=" + m_blobtypevalue +
                    "&" + m_pageidxname + "=" + npagepos.ToString();

                if (viewer == (int)ViewerEnums.WEBBROWSER)
                    bret = LoadWebBrowserPage(strUrl);
                else
                    bret = LoadrtxtViewPage(strUrl);

                if (!bret) return false;

                tbbtnFirst.Visible = false;
                tbbtnFitPage.Visible = false;
                tbbtnFitWidth.Visible = false;
                tbbtnFrontBack.Visible = false;
                tbbtnLast.Visible = false;
                tbbtnNext.Visible = false;
                tbbtnPrevious.Visible = false;
                tbbtnRotateLeft.Visible = false;
                tbbtnRotateRight.Visible = false;
                tbbtnViewDuplex.Visible = false;
                tbbtnZoom100.Visible = false;
                tbbtnZoomIn.Visible = false;
                tbbtnZoomOut.Visible = false;
                toolStripSeparator2.Visible = false;
                toolStripSeparator3.Visible = false;
                toolStripSeparator4.Visible = false;
            }
            else
            {
                bret = LoaddbViewPage(npagepos, rotation, viewer);

                if (!bret) return false;
                tbbtnFindText.Visible = false;
            }
            tbDisplay.Visible = true;
            return true;
        }

        /// <summary>
        /// Hides the session value before a URL is logged. With name "SID" and value "abc",
        /// "…&amp;SID=abc&amp;…" becomes "…&amp;SID=***&amp;…". URLs are returned unchanged when
        /// either the URL or the session value is empty.
        /// </summary>
        private string MaskSid(string url)
        {
            if (String.IsNullOrEmpty(url) || String.IsNullOrEmpty(m_sidvalue)) return url;
            return url.Replace(m_sidname + "=" + m_sidvalue, m_sidname + "=***");
        }

        /// <summary>
        /// Chooses which side URLs and rotations to load for the page at this side position. Duplex
        /// loads the front into viewer 1 and, if a back exists, the back into viewer 2. A single
        /// view shows the back only when the front/back toggle is on and a back exists. The front
        /// load runs first, and a failure there stops the back load.
        /// </summary>
        private bool LoaddbViewPage(int npagepos, int rotation, int viewer)
        {
            string strReqstr = "";
            bool bfound = false;
            string strnewUrltype = "";
            string strnewPagetype = null;
            int rot = 0;
            int backrot = 0;

            strReqstr = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=GETBLOBCACHE&" +
                        m_sidname + "=" + m_sidvalue + "&" + m_blobname + "=" + m_blobvalue + "&" + m_blobtypename + "=" + m_blobtypevalue;

            V1DocumentList.Page pg = m_pages.GetPageBySidePosition(npagepos, ref bfound);
            if (pg == null)
            {
                MessageBox.Show("Failed to obtain page data from specified page index", "View Page", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            // strnewPagetype stays null unless duplex finds a back side, which is how the second
            // load below is skipped.
            if (tbbtnViewDuplex.Checked)
            {
                if (!String.IsNullOrEmpty(pg.BackName))
                {
                    strnewPagetype = strReqstr + "&" + m_pageidxname + "=" + pg.BackPosition;;
                    backrot = pg.BackRotation;
                }
                strnewUrltype = strReqstr + "&" + m_pageidxname + "=" + pg.FrontPosition;
                rot = pg.FrontRotation;
            }
            else 
            {
                if (tbbtnFrontBack.Checked)
                {
                    if (!String.IsNullOrEmpty(pg.BackName))
                    {
                        strnewUrltype = strReqstr + "&" + m_pageidxname + "=" + pg.BackPosition;
                        rot = pg.BackRotation;
                    }
                    else
                    {
                        strnewUrltype = strReqstr + "&" + m_pageidxname + "=" + pg.FrontPosition;
                        rot = pg.FrontRotation;
                    }
                }
                else
                {
                    strnewUrltype = strReqstr + "&" + m_pageidxname + "=" + pg.FrontPosition;
                    rot = pg.FrontRotation;
                }
            }

            LogMessage(MaskSid(strnewUrltype));
            if (!LoaddbViewPage(strnewUrltype, rot, false)) return false;
            else LogMessage("Front viewer page loaded.");
            // Back load runs only after the front succeeded; if it fails, false is returned while
            // the front image stays loaded.
            if (!String.IsNullOrEmpty(strnewPagetype))
            {
                LogMessage(MaskSid(strnewPagetype));
                if (!LoaddbViewPage(strnewPagetype, backrot, true)) return false;
                LogMessage("Back viewer page loaded.");
            }
            return true;
        }

        /// <summary>
        /// Checks the parameters needed for a multi-document export and fills in default query
        /// names. Host and alias are checked first, so if either is missing the function returns
        /// before the defaults are applied. Document id, session, tag names and tag values are
        /// required. The first missing one sets strerrmsg and gives false.
        /// </summary>
        private bool GetMultiExportingParameters(ref string strerrmsg)
        {
            if (String.IsNullOrEmpty(m_dbwebqhosturl))
            {
                strerrmsg = "DbWebQ host parameter is missing";
                return false;
            }

            if (String.IsNullOrEmpty(m_dbwebqurl))
            {
                strerrmsg = "DbWebQ URL alias parameter is missing";
                return false;
            }

            if (String.IsNullOrEmpty(m_dbqcmdname)) m_dbqcmdname = "DbQCMD";
            if (String.IsNullOrEmpty(m_dbqcmdviewvalue)) m_dbqcmdviewvalue = "VIEW";
            if (String.IsNullOrEmpty(m_dbqcmdsearchvalue)) m_dbqcmdsearchvalue = "SEARCH";
            if (String.IsNullOrEmpty(m_sidname)) m_sidname = "SID";
            if (String.IsNullOrEmpty(m_docidname)) m_docidname = "DOCID";
            if (String.IsNullOrEmpty(m_blobtypename)) m_blobtypename = "BLOBTYPE";
            if (String.IsNullOrEmpty(m_blobname)) m_blobname = "BLOB";
            if (String.IsNullOrEmpty(m_pageidxname)) m_pageidxname = "PAGEIDX";

            if (String.IsNullOrEmpty(m_docidvalue))
            {
                strerrmsg = "Document type id parameter is missing";
                return false;
            }

            if (String.IsNullOrEmpty(m_sidvalue))
            {
                strerrmsg = "SID parameter is missing";
                return false;
            }

            if (String.IsNullOrEmpty(m_tagnames))
            {
                strerrmsg = "Tag names parameter is missing";
                return false;
            }

            if (String.IsNullOrEmpty(m_tagvalues))
            {
                strerrmsg = "Tag values parameter is missing";
                return false;
            }

            return true;
        }

        /// <summary>
        /// Same checks as GetMultiExportingParameters, but for viewing: the blob id and blob type
        /// are required in place of the tag names and values. The defaults filled in here name the
        /// query-string parameters that every URL in this file uses.
        /// </summary>
        private bool GetViewingParameters(ref string strerrmsg)
        {
            if (String.IsNullOrEmpty(m_dbwebqhosturl))
            {
                strerrmsg = "DbWebQ host parameter is missing";
                return false;
            }

            if (String.IsNullOrEmpty(m_dbwebqurl))
            {
                strerrmsg = "DbWebQ URL alias parameter is missing";
                return false;
            }

            if (String.IsNullOrEmpty(m_dbqcmdname)) m_dbqcmdname = "DbQCMD";
            if (String.IsNullOrEmpty(m_dbqcmdviewvalue)) m_dbqcmdviewvalue = "VIEW";
            if (String.IsNullOrEmpty(m_dbqcmdsearchvalue)) m_dbqcmdsearchvalue = "SEARCH";
            if (String.IsNullOrEmpty(m_sidname)) m_sidname = "SID";
            if (String.IsNullOrEmpty(m_docidname)) m_docidname = "DOCID";
            if (String.IsNullOrEmpty(m_blobtypename)) m_blobtypename = "BLOBTYPE";
            if (String.IsNullOrEmpty(m_blobname)) m_blobname = "BLOB";
            if (String.IsNullOrEmpty(m_pageidxname)) m_pageidxname = "PAGEIDX";

            if (String.IsNullOrEmpty(m_docidvalue))
            {
                strerrmsg = "Document type id parameter is missing";
                return false;
            }

            if (String.IsNullOrEmpty(m_sidvalue))
            {
                strerrmsg = "SID parameter is missing";
                return false;
            }

            if (String.IsNullOrEmpty(m_blobvalue))
            {
                strerrmsg = "BLOB id parameter is missing";
                return false;
            }

            if (String.IsNullOrEmpty(m_blobtypevalue))
            {
                strerrmsg = "BLOB type parameter is missing";
                return false;
            }

            return true;
        }

        /// <summary>
        /// Resets the control and opens the document at side position 1. The toolbar is hidden here
        /// and only shown again when LoadPage succeeds.
        /// </summary>
        private void ViewBlobDocument()
        {
            UnloadPage();

            tbDisplay.Visible = false;
            m_pagepos = 1;

            // Read the user level viewduplex setting
            bool bViewDuplex = m_dbinisettings.ViewDuplex;
            // Allow the program to override this setting
            bool bValue = false;
            string strValue = "";
            // The registry value, when it parses as a boolean, overrides the user's ini setting;
            // the ini value is also passed as the fallback, and any unparsable value falls back to
            // it as well.
            strValue = QuaneRo.RegEdit.GetSetting("HKEY_CURRENT_USER\\SOFTWARE\\Version One\\DbWebQ\\Settings", "ViewDuplex", bViewDuplex.ToString());
            if (Boolean.TryParse(strValue, out bValue))
                tbbtnViewDuplex.Checked = bValue;
            else
                tbbtnViewDuplex.Checked = bViewDuplex;

            // m_pagepos is set before GotoPage because FixSizeDbViewer1/2 test
            // BackIsPresent(m_pagepos).
            GotoPage(m_pagepos);
        }

        /// <summary>
        /// Builds a front-only page list from the side count. For "3" it appends pages named "1",
        /// "2", "3" at positions 1 to 3 with no rotation. Non-numeric or non-positive counts are
        /// reported and give false. Pages are appended to m_pages.Pages, which is not cleared here.
        /// </summary>
        private bool LoadBLOBStuctureDirect()
        {
            int nc = 0;
            if (!int.TryParse(m_maxnumsides, out nc))
            {
                MessageBox.Show("Illegal value for number of pages", "Generate Pages Structure", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            if (nc<=0)
            {
                MessageBox.Show("Zero number of pages specified", "Generate Pages Structure", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            for (int i = 1; i <= nc; i++)
            {
                V1DocumentList.Page pg = new V1DocumentList.Page();

                pg.FrontName = i.ToString();
                pg.FrontRotation = 0;
                pg.FrontPosition = i;

                m_pages.Pages.Add(pg);
            }
            return true;
        }

        private void LoadLinks()
        {
            // M_links is already initialized at InitControl()
            string strUrl = "";

            // Links are optional: with no links URL set, nothing is loaded and m_links stays as
            // initialised.
            if (String.IsNullOrEmpty(m_linksfilename)) return;

            strUrl = m_linksfilename;

            LogMessage(MaskSid(strUrl));

            string[] locallines = ReadURLDataLines(strUrl, "Load links", m_dbinisettings.HTMLCharSet);

            if (locallines == null)
                return;
            else
                LogMessage("Links loaded");

            // GetData parses the lines into m_links; a parse failure is reported but does not stop
            // the caller.
            if (!m_links.GetData(locallines))
            {
                MessageBox.Show("Failed to interpret links data", "Load links", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Fetches the permissions value as text and stores it as an integer in m_perms. A missing
        /// URL, a failed fetch (null) or a non-numeric body each leave m_perms unchanged; the last
        /// two show "Invalid permissions data", because TryParse returns false for null.
        /// </summary>
        private void LoadPermissions()
        {
            string strUrl = "";
            int i = 0;

            if (String.IsNullOrEmpty(m_permsfilename))
            {
                MessageBox.Show("Permissions container file has not been specified", "Load Permissions", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            else
                strUrl = m_permsfilename;

            LogMessage(MaskSid(strUrl));
            // Expected false from method below if the page has no permissions container
            string strperms = ReadURLData(strUrl, "Load Permissions", m_const_asc_name);
            if (strperms != null) LogMessage("Permissions loaded");

            if (!int.TryParse(strperms, out i))
            {
                MessageBox.Show("Invalid permissions data", "Load Permissions", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            else
                m_perms = i;
        }
	}
}

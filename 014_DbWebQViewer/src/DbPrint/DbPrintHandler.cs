/*
 * Prints a queue of references, each an absolute URL or a local file path, as a PrintDocument that
 * raises one PrintPage event per page. AddPrintRef appends a reference and records its job type in
 * a parallel ExtraData list keyed by queue position; print_PrintPage sends each page to the text
 * printer for type 2 and to the image printer otherwise. The fields m_refidx, m_pageidx,
 * m_textlineidx, m_readlines and m_image carry progress from one PrintPage call to the next. The
 * first page of a reference loads its content: all of its text lines word-wrapped, or the image
 * and its frame count. Later pages carry on from the saved index, and when the queue ends or a
 * load fails every counter goes back to zero so the instance can print again. Load and drawing
 * errors go to a message box when ShowError is set and to LogFileName when it is not empty.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Printing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.IO;
using System.Net;

namespace DbPrint
{
    public class DbPrintHandler : PrintDocument
    {
        #region Variables

        /// <summary>
        /// Metadata parallel to m_printrefs; each entry's QueueIndex is the position of its
        /// reference, which is how FindExtraData pairs them.
        /// </summary>
        private List<ExtraData> m_extrainfo = new List<ExtraData>();
        /// <summary>
        /// Queued references; a well-formed absolute URI is fetched by HTTP GET, anything else is
        /// opened as a local file path.
        /// </summary>
        private List<string> m_printrefs = new List<string>();

        /// <summary>
        /// Index of the reference being printed; advanced when one is finished and reset to 0 when
        /// the queue ends or a load fails.
        /// </summary>
        private int m_refidx = 0;
        /// <summary>
        /// Zero-based frame of m_image for the next image page; 0 also means the current reference
        /// still has to be loaded.
        /// </summary>
        private int m_pageidx = 0;
        /// <summary>
        /// Frame count of m_image, set when a reference is loaded; m_pageidx reaching it moves
        /// printing on to the next reference.
        /// </summary>
        private int m_pagescount = 0;
        /// <summary>
        /// Loaded image kept across all pages of one reference and disposed before the next load or
        /// at the end of the queue.
        /// </summary>
        private Image m_image = null;
        private FrameDimension m_framedimensions = null;
        private bool m_showerror = true;
        private string m_logfilename = "";

        // reading text files
        HttpWebResponse m_webresp = null;
        /// <summary>
        /// Reader, stream and response of the text source are only open between TryOpenStreamReader
        /// and TryCloseStreamReader within a single page.
        /// </summary>
        StreamReader m_streamreader = null;
        Stream m_stream = null;
        // Read lines into list.
        protected const string _newline = "\n";
        /// <summary>
        /// Whole current text source, already wrapped to the page width; filled on a reference's
        /// first page and consumed page by page through m_textlineidx.
        /// </summary>
        ArrayList m_readlines = new ArrayList();
        /// <summary>
        /// Next line of m_readlines to print; 0 also signals that the current text reference must
        /// be read first.
        /// </summary>
        int m_textlineidx = 0;
        #endregion

        /// <summary>
        /// When false, MessageAlert writes only to the log and shows no dialog.
        /// </summary>
        public bool ShowError
        {
            get { return m_showerror; }
            set { m_showerror = value; }
        }

        /// <summary>
        /// Path that LogMessage appends to; an empty value turns logging off.
        /// </summary>
        public string LogFileName
        {
            get { return m_logfilename; }
            set { m_logfilename = value; }
        }

        /// <summary>
        /// Replacing this list leaves the job types recorded by AddPrintRef untouched, so whatever
        /// ExtraData has the same index decides the job type, and an index with none prints as an
        /// image.
        /// </summary>
        public List<string> PrintRefs
        {
            get { return m_printrefs; }
            set { m_printrefs = value; }
        }
        

        #region Constructors/Destructors

        public DbPrintHandler()
        {
            // Every page the print system requests is routed through print_PrintPage, so one Print
            // call walks the whole queue.
            this.PrintPage +=
                new PrintPageEventHandler(print_PrintPage);
        }
        #endregion

        #region Helpers
        /// <summary>
        /// Shows a warning box only when ShowError is true, but always passes the text on to
        /// LogMessage, which writes only if a log file is set.
        /// </summary>
        private void MessageAlert(string strmsg, string title)
        {
            if (m_showerror) MessageBox.Show(strmsg, title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            LogMessage(strmsg);
        }

        public void AddPrintRef(string filename, int printjobtype)
        {
            // An empty queue starts a new batch, so metadata left from an earlier one is dropped;
            // otherwise a stale entry with a reused index could be found first by FindExtraData.
            if (m_printrefs.Count == 0) m_extrainfo.Clear();
            ExtraData queueinfo = new ExtraData();
            // The count before Add becomes the reference's QueueIndex, e.g. the third reference
            // added gets 2.
            int queueindex = m_printrefs.Count;
            queueinfo.QueueIndex = queueindex;
            queueinfo.JobType = printjobtype;
            
            m_printrefs.Add(filename);
            m_extrainfo.Add(queueinfo);
        }

        private ExtraData FindExtraData(int index)
        {
            // If several entries share an index the first one added is returned; when none
            // matches, null makes the caller fall back to an image job.
            List<ExtraData> result = m_extrainfo.FindAll(test => test.QueueIndex == index);
            if (result.Count == 0) return null;
            return result[0];
        }

        private void LogMessage(string message)
        {
            if (!string.IsNullOrEmpty(m_logfilename)) LogMessage(m_logfilename, message);
        }

        private void LogMessage(string filename, string message)
        {
            // The timestamp uses day/month/year order from en-GB; if that culture can't be
            // created, the culture with the empty name is used instead.
            DateTime now = DateTime.Now;
            System.Globalization.CultureInfo ci = null;
            try
            {
                ci = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
            }
            catch
            {
                ci = System.Globalization.CultureInfo.CreateSpecificCulture("");
            }
            string dtnow = now.ToString("dd/MM/yyyy hh:mm:ss", ci);

            // Write failures are swallowed so logging can never stop a print job.
            try
            {
                File.AppendAllText(filename, dtnow + " " + message + "\r\n");
            }
            catch (System.Exception)
            {
            }
        }

        private bool DbHTTPOpenHttpRequest(string URIsend, ref HttpWebResponse HTTPResponse, ref Stream HTTPStream, ref StreamReader HTTPStreamReader, ref string strerrmsg)
        {
            try
            {
                HttpWebRequest webrequest = (HttpWebRequest)WebRequest.Create(string.Format(URIsend));
                webrequest.Method = "GET";
                // GetResponse throws for error statuses, which the catch turns into a false return
                // carrying the exception text.
                HTTPResponse = (HttpWebResponse)webrequest.GetResponse();
                // Any other status than 200 that still yields a response is treated as failure
                // too.
                if (HttpStatusCode.OK != HTTPResponse.StatusCode)
                {
                    strerrmsg = string.Concat("HTTP Response error ", HTTPResponse.StatusCode);
                    return false;
                }
                // On success the caller holds response, stream and reader and releases them
                // through DbHTTPCloseHttpRequest.
                HTTPStream = HTTPResponse.GetResponseStream();
                HTTPStreamReader = new StreamReader(HTTPStream);
                return true;
            }
            catch (System.Exception objexc)
            {
                strerrmsg = objexc.ToString();
                return false;
            }

        }

        private bool DbHTTPCloseHttpRequest(ref HttpWebResponse HTTPResponse, ref Stream HTTPStream, ref StreamReader HTTPStreamReader, ref string strerrmsg)
        {
            try
            {
                // Closed reader first, then stream, then response; nulling the by-ref arguments
                // clears the caller's fields, which lets TryCloseStreamReader tell later whether
                // an HTTP source is open.
                if (HTTPStreamReader != null) HTTPStreamReader.Close();
                if (HTTPStream != null) HTTPStream.Close();
                if (HTTPResponse != null) HTTPResponse.Close();

                HTTPStreamReader = null;
                HTTPStream = null;
                HTTPResponse = null;
                return true;
            }
            catch (System.Exception objexc)
            {
                strerrmsg = objexc.ToString();
                return false;
            }
        }
        
        /// <summary>
        /// Reads the stream to its end in 2048-byte blocks, decodes each block as ASCII and
        /// concatenates the pieces; bytes outside the ASCII range decode as '?'.
        /// </summary>
        private string ReadURLAscii(Stream HTTPStream, string title, string strerrmsg)
        {
            int bytesRead = 0;
            int BUFFER_SIZ = 2048;
            // A buffer for storing and writing the content.
            Byte[] readBuffer = new Byte[BUFFER_SIZ];
            string strresult = "";
            string strread = "";
            try
            {
                while ((bytesRead = HTTPStream.Read(readBuffer, 0, BUFFER_SIZ)) > 0)
                {
                    strread = Encoding.ASCII.GetString(readBuffer, 0, bytesRead);
                    strresult += strread;
                }
                return strresult;
            }
            catch (System.Exception objexc)
            {
                strerrmsg = objexc.ToString();
                return null;
            }

        }

        private bool TryOpenStreamReader(string strref, ref HttpWebResponse webresp, ref StreamReader streamreader, ref Stream stream)
        {
            string strerrmsg = "";
            // Fetch the html via HTTP request or open the file depending on var m_ref.
            bool bisuri = Uri.IsWellFormedUriString(strref, UriKind.Absolute);
            // Only a well-formed absolute URI takes the HTTP path; anything else, including a
            // relative path, is opened as a file through StreamReader.
            if (bisuri)
            {
                // webresp, streamreader, stream
                LogMessage("Print to: " + strref);
                if (!DbHTTPOpenHttpRequest(strref, ref webresp, ref stream, ref streamreader, ref strerrmsg))
                {
                    MessageAlert(strerrmsg, "Print");
                    return false;
                }
            }
            else
            {
                // A missing or unreadable file is reported through MessageAlert and the open
                // returns false.
                try
                {
                    streamreader = new StreamReader(strref);
                }
                catch (System.Exception objexc)
                {
                    MessageAlert(objexc.ToString(), "Print");
                    return false;
                }
            }
            return true;
        }

        private bool TryCloseStreamReader(ref HttpWebResponse webresp, ref StreamReader streamreader, ref Stream stream)
        {
            string strerrmsg = "";
            bool bresult = false;
            // A non-null response marks an HTTP source, since DbHTTPCloseHttpRequest nulls it
            // after each close; otherwise only the file reader needs closing.
            if (webresp != null)
                bresult = DbHTTPCloseHttpRequest(ref webresp, ref stream, ref streamreader, ref strerrmsg);
            else
                bresult = CloseFileStreamReader(ref streamreader, ref stream);
            return bresult;
        }

        private bool CloseFileStreamReader(ref StreamReader streamreader, ref Stream stream)
        {
            // Close errors are ignored and true is returned in every case.
            if (streamreader != null)
            {
                try
                {
                    streamreader.Close();
                    streamreader.Dispose();
                    streamreader = null;
                }
                catch
                {
                }
            }
            return true;
        }

        /// <summary>
        /// Loads the image of one reference with its frame dimension and frame count: a URI is
        /// downloaded into memory, anything else goes to TryCreateImage. Errors are shown here, so
        /// a false return needs no further message from the caller.
        /// </summary>
        private bool CreateImageFromRef(string strref, ref Image image, ref FrameDimension framedimensions, ref int pagescount)
        {
            string strerrmsg = "";

            // Fetch the html via HTTP request or open the file depending on var m_ref.
            bool bisuri = Uri.IsWellFormedUriString(strref, UriKind.Absolute);
            if (bisuri)
            {
                HttpWebResponse webresp = null;
                Stream stream = null;
                StreamReader streamreader = null;
                LogMessage("Print to: " + strref); 
                if (!DbHTTPOpenHttpRequest(strref, ref webresp, ref stream, ref streamreader, ref strerrmsg))
                {
                    MessageAlert(strerrmsg, "Print");
                    return false;
                }
                try
                {
                    // The image keeps reading from its source stream, so it is given its own copy.
                    MemoryStream memstream = new MemoryStream();
                    stream.CopyTo(memstream);
                    memstream.Position = 0;
                    image = Image.FromStream(memstream);
                }
                catch (System.Exception objexc)
                {
                    MessageAlert(objexc.ToString(), "Print");
                    // Cleanup
                    DbHTTPCloseHttpRequest(ref webresp, ref stream, ref streamreader, ref strerrmsg);
                    
                    return false;
                }
                // The HTTP resources can be closed once the bytes are in the memory stream.
                DbHTTPCloseHttpRequest(ref webresp, ref stream, ref streamreader, ref strerrmsg);
                
                // Create a FrameDimension object.
                framedimensions = null;
                try
                {
                    // Frames are counted, and later selected, along the first dimension the image
                    // reports.
                    framedimensions = new FrameDimension(image.FrameDimensionsList[0]);
                }
                catch (System.Exception objexc)
                {
                    strerrmsg = string.Format("Unable to interpret file compression!\n\r{0}", objexc.ToString());
                    // This failure is only reported; the frame count that follows decides whether
                    // loading goes on.
                    MessageAlert(strerrmsg, "Print");
                }

                // Find total number of image pages
                int nframecount = 0;
                try
                {
                    nframecount = image.GetFrameCount(framedimensions);
                }
                catch (System.Exception objexc)
                {
                    strerrmsg = string.Format("Unable to interpret file compression!\n\r{0}", objexc.ToString());
                    MessageAlert(strerrmsg, "Print");
                    return false;
                }
                // Zero frames is rejected: print_PageFromImageMedia needs at least one frame for
                // m_pageidx to reach m_pagescount and move on.
                if (nframecount <= 0)
                {
                    strerrmsg = "Unable to deduce number of image pages";
                    MessageAlert(strerrmsg, "Print");
                    return false;
                }
                pagescount = nframecount;
            }
            else
            {
                if (!TryCreateImage(strref, ref image, ref framedimensions, ref pagescount, ref strerrmsg))
                {
                    MessageAlert(strerrmsg, "Print");
                    return false;
                }
            }
            return true;
        }

        /// <summary>Wraps text by inserting line breaks at appropriate places.</summary>
        private ArrayList WordWrap(string text, int width)
        {
            // Removes carriage returns, splits on newline and cuts each line into pieces of at
            // most width characters, breaking at whitespace where BreakLine finds some; with width
            // 8, "hello world" gives "hello" and "world". An empty string returns an empty list
            // because the loop body never runs.
            int pos, next;
            ArrayList lines = new ArrayList();
            text = text.Replace("\r", "");
            // Parse each line of text
            for (pos = 0; pos < text.Length; pos = next)
            {
                // Find end of line
                int eol = text.IndexOf(_newline, pos);
                // The last line has no terminator, so it ends at the end of the text and next then
                // stops the outer loop.
                if (eol == -1)
                    next = eol = text.Length;
                else
                    next = eol + _newline.Length;
                // Copy this line of text, breaking into smaller lines as needed
                if (eol > pos)
                {
                    do
                    {
                        int len = eol - pos;
                        if (len > width)
                            len = BreakLine(text, pos, width);
                        lines.Add(text.Substring(pos, len));
                        // Trim whitespace following break
                        pos += len;
                        // Whitespace at the break is skipped so the next piece doesn't start with
                        // a space.
                        while (pos < eol && Char.IsWhiteSpace(text[pos]))
                            pos++;
                    } while (eol > pos);
                }
                else lines.Add(""); // Empty line
            }
            return lines;
        }

        /// <summary>Locates position to break the given line so as to avoid
        /// breaking words.</summary>
        private int BreakLine(string text, int pos, int max)
        {
            // Find last whitespace in line
            int i = max - 1;
            // Scans back from the last character that fits: for "hello world" with max 8 it goes
            // from index 7 down to the space at 5, then past the run of spaces to 4, and returns
            // length 5.
            while (i >= 0 && !Char.IsWhiteSpace(text[pos + i]))
                i--;
            if (i < 0)
                return max; // no whitespace found; break at maximum length
            // Find start of whitespace
            while (i >= 0 && Char.IsWhiteSpace(text[pos + i]))
                i--;
            // Return length of text before whitespace
            return i + 1;
        }

        /// <summary>
        /// Reads every line of the source, wraps each to the character width that fits between the
        /// margins and replaces m_readlines with the result.
        /// </summary>
        private void BuildReadLines(StreamReader streamreader, Font objfont, System.Drawing.Printing.PrintPageEventArgs e)
        {
            string line = null;
            if (streamreader == null)
                return;

            // Copy of MarginBounds, used here only for its width in MaxChars.
            Rectangle rectPageMargins;
            rectPageMargins = new Rectangle();
            rectPageMargins.X = e.MarginBounds.Left;
            rectPageMargins.Y = e.MarginBounds.Top;
            rectPageMargins.Height = e.MarginBounds.Height;
            rectPageMargins.Width = e.MarginBounds.Width;

            m_readlines.Clear();
            // Measured once per reference; the print font is monospaced, so one character width
            // holds for all characters.
            int maxchars = MaxChars(objfont, e, rectPageMargins);

            ArrayList lines2;
            while ((line = streamreader.ReadLine()) != null)
            {
                lines2 = WordWrap(line, maxchars);
                if (lines2 != null)
                    m_readlines.AddRange(lines2);
            }
        }

        /// <summary>
        /// Returns the largest count of X characters whose measured width is still below the margin
        /// width; if each X measured 10 and the width were 35, 1, 2 and 3 X fit and 4 do not, so 3
        /// is returned. A margin narrower than one X gives 0.
        /// </summary>
        private int MaxChars(Font objfont, System.Drawing.Printing.PrintPageEventArgs e, Rectangle rectmargins)
        {
            int nresult = 0;
            string strlength = "X";
            SizeF objsize = e.Graphics.MeasureString(strlength, objfont);
            if (rectmargins.Width < objsize.Width) return 0;

            while (objsize.Width < rectmargins.Width)
            {
                nresult++;
                strlength += "X";
                objsize = e.Graphics.MeasureString(strlength, objfont);
            }
            return nresult;
        }
        #endregion

        
        #region Events
        /// <summary>
        /// Print each page of the document.
        /// </summary>
        private void print_PrintPage(object sender,
            System.Drawing.Printing.PrintPageEventArgs e)
        {
            int jobtype = 1; // 1 = default which means image print job
            // Past the end of the queue the default image path runs, and there it only resets
            // state and ends the job.
            if (m_refidx < m_printrefs.Count)
            {
                ExtraData metadata = FindExtraData(m_refidx);
                if (metadata != null) jobtype = metadata.JobType;
            }
            if (jobtype == 2) // text print
            {
                print_PageFromTextMedia(sender, e);
            }
            else // image print (if (jobtype == 1))
            {
                print_PageFromImageMedia(sender, e);
            }
        }

        /// <summary>
        /// Print each page of the specified text document.
        /// </summary>
        private void print_PageFromTextMedia(object sender,
            System.Drawing.Printing.PrintPageEventArgs e)
        {
            float fLinesPerPage = 0;
            float fYPos = 0;
                        
            // Print Font. (This can be changed to any font you'd like).
            Font objfont = new Font("Courier New", 10);

            // Check if we have no more files to print!
            if (!(m_refidx < m_printrefs.Count))
            {
                // Reached only when a page is requested after the queue has ended; counters are
                // reset and printing stops.
                m_refidx = 0;
                m_textlineidx = 0;
                e.HasMorePages = false;
            }
            else
            {
                // The first page of a reference reads the whole source into m_readlines before any
                // line is printed.
                if (m_textlineidx == 0)
                {
                    // TryOpenStreamReader has already shown the error; the whole job stops, not
                    // just this reference.
                    if (!TryOpenStreamReader(m_printrefs[m_refidx], ref m_webresp, ref m_streamreader, ref m_stream))
                    {
                        m_textlineidx = 0;
                        m_refidx = 0;
                        e.HasMorePages = false;
                        return;
                    }

                    BuildReadLines(m_streamreader, objfont, e);

                    // The source is closed at once; later pages of the same reference print from
                    // m_readlines alone.
                    TryCloseStreamReader(ref m_webresp, ref m_streamreader, ref m_stream);
                }

                // Calculate the number of lines per page.
                float fLeftMargin = e.MarginBounds.Left;
                float fTopMargin = e.MarginBounds.Top;
                float pageheight = e.MarginBounds.Height;
                float pagewidth = e.MarginBounds.Width;
                // Lines per page is the margin height over the font's line height; Convert.ToInt32
                // below rounds to the nearest whole line, e.g. 58.6 gives 59.
                fLinesPerPage = pageheight / objfont.GetHeight(e.Graphics);

                // Print out each line in the file. We must stop when we have printed
                // the number of lines that fit on a page, which is nLinesPerPage.
                int j = System.Convert.ToInt32(fLinesPerPage);
                int iStopposition = m_textlineidx + j;
                int l;
                if (iStopposition > m_readlines.Count) l = m_readlines.Count;
                else l = iStopposition;
                int linectr = 0;
                string strtoprint;
                StringFormat objformat;
                while (m_textlineidx < l)
                {
                    strtoprint = ((string)m_readlines[m_textlineidx]);
                    // Y grows by one line height per printed line from the top margin; linectr
                    // counts lines on this page only.
                    fYPos = fTopMargin + linectr * objfont.GetHeight(e.Graphics);
                    // set tab stops
                    objformat = new StringFormat();
                    // One tab stop of 70 units is set, so tabs in the text advance in steps of
                    // that width.
                    float[] arrtabstops = new float[] { 70 };
                    objformat.SetTabStops(0, arrtabstops);

                    e.Graphics.DrawString(strtoprint, objfont, Brushes.Black,
                        fLeftMargin, fYPos, objformat);
                    m_textlineidx++;
                    linectr++;
                }

                // This detects the end of the page. If you have more lines to print
                // than will fit on a page, this will be true.
                if (!(m_textlineidx < m_readlines.Count))
                {
                    // Reset for next print document
                    m_textlineidx = 0;
                    m_refidx++; /* go to next file to print */
                }
                // This tells the print engine whether it needs to print another page.
                // If you have more lines to print, this should be true.
                if (m_refidx < m_printrefs.Count)
                {
                    // HasMorePages stays true until the last reference is done, so each new
                    // reference starts on a new page.
                    e.HasMorePages = true;
                }
                else
                {
                    // Reset for next print document
                    m_textlineidx = 0;
                    // Resetting both indices lets the same instance print the queue again.
                    m_refidx = 0;
                    e.HasMorePages = false;
                }
            }
        }

        /// <summary>
        /// Print each page of the specified image doc (tiff/bmp/jpg).
        /// </summary>
        private void print_PageFromImageMedia(object sender,
            System.Drawing.Printing.PrintPageEventArgs e)
        {
            string strerrmsg = "";
            Bitmap bitmap = null;
            bool bPortraitPageUnit = false;
            bool bPortraitBitMap = false;

            // Check if we have no more files to print!
            if (!(m_refidx < m_printrefs.Count))
            {
                // Reset for next print document
                TryDisposeImage(m_image);
                
                // The queue has already finished: the kept image is released and the job ends.
                m_pageidx = 0;
                m_refidx = 0;
                e.HasMorePages = false;
            }
            else
            {
                // Frame 0 marks a new reference, so the previous image is disposed before the next
                // one is loaded.
                if (m_pageidx == 0)
                {
                    TryDisposeImage(m_image);
                    // CreateImageFromRef has shown its own error; the job stops.
                    if (!CreateImageFromRef(m_printrefs[m_refidx], ref m_image, ref m_framedimensions, ref m_pagescount))
                    {
                        m_pageidx = 0;
                        m_refidx = 0;
                        e.HasMorePages = false;
                        return;
                    }
                }
                // Each page copies its frame into a fresh bitmap, which is disposed at the end of
                // this call.
                if (!TryCreateBitmap(m_image, ref bitmap, m_framedimensions, m_pageidx, ref strerrmsg))
                {
                    MessageAlert(strerrmsg, "Print");
                    m_pageidx = 0;
                    m_refidx = 0;
                    TryDisposeImage(m_image);
                    e.HasMorePages = false;
                    return;
                }

                // Both flags are true when width exceeds height. Only whether they differ is used,
                // to decide on rotation.
                // Mono's printer graphics report empty visible clip bounds: the page, as the clip, stands in.
                bool bnovisible = e.Graphics.VisibleClipBounds.IsEmpty;
                if (bnovisible) e.Graphics.SetClip(e.PageBounds);
                // The same rectangle serves for the orientation test and as the DrawImage target,
                // so the frame is scaled to fill it.
                if ((bnovisible ? e.Graphics.ClipBounds : e.Graphics.VisibleClipBounds).Width > (bnovisible ? e.Graphics.ClipBounds : e.Graphics.VisibleClipBounds).Height)
                    bPortraitPageUnit = true;

                if (bitmap.Size.Width > bitmap.Size.Height)
                    bPortraitBitMap = true;

                System.Drawing.Drawing2D.GraphicsState gstate;

                try
                {
                    gstate = null;
                    // portrait/lanscape mismatches
                    if (!(bPortraitPageUnit == bPortraitBitMap))
                    {
                        // The state is saved before the 90-degree rotation so Restore returns the
                        // Graphics to its unrotated transform after drawing.
                        gstate = e.Graphics.Save();
                        e.Graphics.RotateTransform(90);
                        
                    }

                    e.Graphics.DrawImage((Image)bitmap, bnovisible ? e.Graphics.ClipBounds : e.Graphics.VisibleClipBounds);

                    if (gstate != null) e.Graphics.Restore(gstate);
                }
                catch (System.Exception objexc)
                {
                    // A drawing error ends the whole job and frees both the image and this page's
                    // bitmap.
                    MessageAlert(objexc.ToString(), "Print");
                    m_pageidx = 0;
                    m_refidx = 0;
                    e.HasMorePages = false;
                    TryDisposeImage(m_image);
                    TryDisposeBitmap(bitmap);
                    return;
                }
                // A three-frame image prints frames 0, 1 and 2; after the third page m_pageidx
                // equals 3, so it goes back to 0 and the next reference is taken.
                m_pageidx++;
                if (m_pageidx == m_pagescount)
                {
                    m_pageidx = 0;
                    m_refidx++;
                }
                TryDisposeBitmap(bitmap);
                // The next frame, or the first page of the next reference, comes on a following
                // page.
                if (m_refidx < m_printrefs.Count) e.HasMorePages = true;
                else
                {
                    TryDisposeImage(m_image);
                    m_pageidx = 0;
                    m_refidx = 0;
                    e.HasMorePages = false;
                }
            }
        }

        private void TryDisposeBitmap(System.Drawing.Bitmap objin)
        {
            // Null is a no-op and disposal errors are ignored.
            if (objin == null) return;
            try
            {
                objin.Dispose();
            }
            catch
            {
            }
        }

        private void TryDisposeImage(System.Drawing.Image objin)
        {
            // Null is a no-op and disposal errors are ignored.
            if (objin == null) return;

            try
            {
                objin.Dispose();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Makes pageidx the active frame of image and copies that frame into a new Bitmap that the
        /// caller must dispose; error text comes back through strerrmsg.
        /// </summary>
        private bool TryCreateBitmap(System.Drawing.Image image, ref System.Drawing.Bitmap bitmap, System.Drawing.Imaging.FrameDimension framedimensions, int pageidx, ref string strerrmsg)
        {
            try
            {
                // Prepare to read each page
                image.SelectActiveFrame(framedimensions, pageidx);
            }
            catch (System.Exception objexc)
            {
                strerrmsg = string.Format("Unable to interpret file compression!\n\r{0}", objexc.ToString());
                return false;
            }

            try
            {
                // Create a bitmap from current frame we are working on
                bitmap = new Bitmap(image);
            }
            catch (System.Exception objexc)
            {
                strerrmsg = string.Format("Unable to interpret file compression!\n\r{0}", objexc.ToString());
                return false;
            }
            
            return true;
        }

        /// <summary>
        /// Local-file counterpart of the URI branch of CreateImageFromRef: loads the file, takes
        /// the first frame dimension and counts frames, returning false with a message rather than
        /// showing it.
        /// </summary>
        private bool TryCreateImage(string filename, ref System.Drawing.Image image, ref System.Drawing.Imaging.FrameDimension framedimensions, ref int pagescount, ref string strerrmsg)
        {
            try
            {
                image = Image.FromFile(filename);
            }
            catch (System.Exception objexc)
            {
                strerrmsg = string.Format("Unable to interpret file compression!\n\r{0}", objexc.ToString());
                return false;
            }

            // Create a FrameDimension object.
            framedimensions = null;
            try
            {
                framedimensions = new FrameDimension(image.FrameDimensionsList[0]);
            }
            catch (System.Exception objexc)
            {
                // This failure only records a message; the frame count below decides the result,
                // and a later success leaves the message unused.
                strerrmsg = string.Format("Unable to interpret file compression!\n\r{0}", objexc.ToString());
            }

            // Find total number of image pages
            int nframecount = 0;
            try
            {
                nframecount = image.GetFrameCount(framedimensions);
            }
            catch (System.Exception objexc)
            {
                strerrmsg = string.Format("Unable to interpret file compression!\n\r{0}", objexc.ToString());
                return false;
            }
            if (nframecount <= 0)
            {
                strerrmsg = "Unable to deduce number of image pages";
                return false;
            }
            pagescount = nframecount;
            return true;
        }

        #endregion

    }

    /// <summary>
    /// Per-reference settings, matched to PrintRefs through QueueIndex.
    /// </summary>
    public class ExtraData
    {
        public int QueueIndex
        {
            get { return m_queueindex; }
            set { m_queueindex = value; }
        }

        public int JobType
        {
            get { return m_jobtype; }
            set { m_jobtype = value; }
        }

        private int m_jobtype = 1; // Default: image or document job to be handled by graphics print handler.
        /// <summary>
        /// -1 until AddPrintRef assigns the reference's queue position.
        /// </summary>
        private int m_queueindex = -1;
    }
}

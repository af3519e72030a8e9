/*
 * Implements the annotation features of the viewer control: toolbar state, creation, editing,
 * deletion, export, and sending changes to the web query server over HTTP. New and edited
 * annotations are added to or changed in m_annotations.Annotations and marked with IsDirty, IsNew
 * or IsDeleted. SaveAnnotations then turns those flags into server requests: one CREATEANNOTATION
 * request per new item, and a single batched EDITANNOTATIONS request for edits and deletions.
 * Toolbar handlers keep the create, select, display and table buttons consistent with the
 * permission bits in m_perms, and push the result to both image viewers through SetAnnotationMode.
 * The front/back, duplex, column-width and logging helpers share the same page position
 * (m_pagepos) and registry settings.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Mime;
using System.Text;
using System.Web;
using System.Windows.Forms;
using System.Xml.Serialization;

using DbArchiveLib;

using QuaneRo;

using DbWebQViewer;

using DbImageViewer;

namespace DbWebQViewer
{
	public partial class uctlViewer : UserControl
	{
		#region private members

        /// <summary>
        /// Works out which page an annotation drawn in the first viewer belongs to. If the current
        /// page has a back side, the front/back toggle decides between BackPosition and
        /// FrontPosition; otherwise FrontPosition is used. For example, if the page has front at 3
        /// and back at 4 and the toggle is checked, the annotation is stored against 4.
        /// </summary>
        void dbBlobDisplay1_AnnotationCreated(Annotation annot, int annotidx)
        {
            int npageidx = m_pagepos;
            bool bisbackpage = false;

            V1DocumentList.Page page = m_pages.GetPageBySidePosition(m_pagepos,
                ref bisbackpage);
            if (!string.IsNullOrEmpty(page.BackName))
            {
                if (tbbtnFrontBack.Checked)
                {
                    npageidx = page.BackPosition;
                }
                else
                {
                    npageidx = page.FrontPosition;
                }
            }
            else
            {
                npageidx = page.FrontPosition;
            }

            Viewer_AnnotationCreated(annot, annotidx, npageidx);
        }

        /// <summary>
        /// The second viewer shows the back side in duplex view, so an annotation drawn there is
        /// stored against BackPosition only when the page has a back side and duplex is on. In
        /// every other case it keeps the raw m_pagepos.
        /// </summary>
        void dbBlobDisplay2_AnnotationCreated(Annotation annot, int annotidx)
        {
            int npageidx = m_pagepos;
            bool bisbackpage = false;

            V1DocumentList.Page page = m_pages.GetPageBySidePosition(m_pagepos,
                ref bisbackpage);

            if (!string.IsNullOrEmpty(page.BackName) && tbbtnViewDuplex.Checked)
            {
                npageidx = page.BackPosition;
            }

            Viewer_AnnotationCreated(annot, annotidx, npageidx);
        }

        /// <summary>
        /// Wraps a drawn annotation in a DocumentAnnotation, stamps it with font, date, time and
        /// user, then appends it and saves at once. The IsNew flag makes SaveAnnotations route it
        /// through the single-item CREATEANNOTATION request.
        /// </summary>
        void Viewer_AnnotationCreated(Annotation annot, int annotidx, int npageidx)
        {
            Console.WriteLine("????????????????   uctlImageViewer1_AnnotationCreated on " +
                    annot.Name);
            //
            DocumentAnnotation docannot = new DocumentAnnotation();
            docannot.GraphicalData = annot;

            // The page index comes from the caller, which has already resolved front or back side.
            docannot.PageIdx = npageidx;

            docannot.GraphicalData.FontName = "Arial";
            docannot.GraphicalData.FontSize = m_dbinisettings.AnnotationsFontSize;

            DateTime dtnow;
            dtnow = DateTime.Now;

            // The date is kept in two forms: the local short date for display, and the
            // Common.DateLocaleToGB result in docannot.Date, which is the value sent to the server
            // as ARCH_DATE.
            docannot.GraphicalData.Date = dtnow.ToShortDateString();

            docannot.Date = Common.DateLocaleToGB(docannot.GraphicalData.Date);
            docannot.GraphicalData.UserData = GetUserName();

            //seconds from midnight...
            docannot.Time = ((dtnow.Hour * 3600) + (dtnow.Minute * 60) +
                    dtnow.Second).ToString();

            // Time is also stored twice: the seconds count above in docannot.Time (for example
            // 14:05:30 gives 14*3600 + 5*60 + 30 = 50730), and the long time string for display.
            docannot.GraphicalData.Time = dtnow.ToLongTimeString();

            // The annotation is appended, so its position in this list is the index later sent as
            // POS or DEL and parsed back from list view tags.
            m_annotations.Annotations.Add(docannot);

            //the following will put in database...
            docannot.IsDirty = true;
            docannot.IsNew = true;
            // SaveAnnotations returns without sending anything until annotations have been
            // downloaded, so in that case the item stays flagged in memory only.
            SaveAnnotations();

            RefreshVisibleAnnotListView();
        }

        /// <summary>
        /// Toggles annotation display and then rebuilds everything that depends on it. Buttons are
        /// updated before the banding mode because SetAnnotationMode reads their Checked states.
        /// Annotations are downloaded and corrected before the current page's graphics and the text
        /// list are redrawn from them.
        /// </summary>
        private void tbbtnDisplayAnnotations_Click(object sender, EventArgs e)
        {
            tbbtnDisplayAnnotations.Checked = !tbbtnDisplayAnnotations.Checked;

            SetAnnotationToolbarButtons();
            SetAnnotationMode();

            DownloadAnnotations();
            CorrectionIllegal();

            DisplayGraphicalAnnotations(m_pagepos);
            SetAnnotationTextListControls(true);

            RefreshVisibleAnnotListView();
        }

        /// <summary>
        /// Annotations count as enabled only when all four permission bits 32, 64, 128 and 256 are
        /// set in m_perms; if any one is missing, every annotation button is hidden.
        /// </summary>
        bool AnnotationsEnabled()
        {
            return ((m_perms & 32) > 0 && (m_perms & 64) > 0 &&
                    (m_perms & 128) > 0 && (m_perms & 256) > 0);
        }

        /// <summary>
        /// A blob type of 3 uses the reduced text-viewer button set; every other type uses the
        /// image-viewer set with select and table buttons.
        /// </summary>
        void SetAnnotationToolbarButtons()
        {
            if (m_blobtype == 3)
            {
                SetAnnotationToolbarButtonsTextViewer();
            }
            else
            {
                SetAnnotationToolbarButtonsImageViewer();
            }
        }

        /// <summary>
        /// The text viewer has no select or table buttons at all. Create is enabled only while
        /// display is on, and it is unchecked when display goes off so no stale create state
        /// survives.
        /// </summary>
        void SetAnnotationToolbarButtonsTextViewer()
        {
            tbbtnSelectAnnotation.Visible = false;
            tbbtnAnnotationTable.Visible = false;

            if (!AnnotationsEnabled())
            {
                //annotations not permitted
                toolStripSeparator7.Visible = false;
                tbbtnCreateAnnotation.Visible = false;
                tbbtnDisplayAnnotations.Visible = false;
            }
            else
            {
                //annotations permitted
                toolStripSeparator7.Visible = true;
                tbbtnCreateAnnotation.Visible = true;
                tbbtnDisplayAnnotations.Visible = true;

                if (!tbbtnDisplayAnnotations.Checked)
                {
                    //annotations not displayed
                    tbbtnCreateAnnotation.Enabled = false;
                    tbbtnCreateAnnotation.Checked = false;
                }
                else
                {
                    //annotations displayed
                    tbbtnCreateAnnotation.Enabled = true;
                }
            }
        }

        /// <summary>
        /// Three states: no permission hides everything; permitted but not graphical shows all
        /// buttons but enables only create (tied to display) and display; graphical enables create,
        /// select and table only while display is checked.
        /// </summary>
        void SetAnnotationToolbarButtonsImageViewer()
        {
            if (!AnnotationsEnabled())
            {
                //annotations not permitted
                toolStripSeparator7.Visible = false;
                tbbtnCreateAnnotation.Visible = false;
                tbbtnDisplayAnnotations.Visible = false;
                tbbtnSelectAnnotation.Visible = false;
                tbbtnAnnotationTable.Visible = false;
            }
            else if (!GraphicalAnnotationsMode())
            {
                //annotations permitted but not graphical....
                toolStripSeparator7.Visible = true;
                tbbtnCreateAnnotation.Visible = true;
                tbbtnDisplayAnnotations.Visible = true;
                tbbtnSelectAnnotation.Visible = true;
                tbbtnAnnotationTable.Visible = true;

                tbbtnCreateAnnotation.Enabled = tbbtnDisplayAnnotations.Checked;
                tbbtnDisplayAnnotations.Enabled = true;
                tbbtnSelectAnnotation.Enabled = false;
                tbbtnAnnotationTable.Enabled = false;
            }
            else
            {
                //annotations permitted and graphical...
                toolStripSeparator7.Visible = true;
                tbbtnCreateAnnotation.Visible = true;
                tbbtnDisplayAnnotations.Visible = true;
                tbbtnSelectAnnotation.Visible = true;
                tbbtnAnnotationTable.Visible = true;

                // Turning display off also unchecks create, select and table, so SetAnnotationMode
                // afterwards falls back to no banding.
                if (!tbbtnDisplayAnnotations.Checked)
                {
                    tbbtnCreateAnnotation.Enabled = false;
                    tbbtnSelectAnnotation.Enabled = false;
                    tbbtnAnnotationTable.Enabled = false;
                    tbbtnCreateAnnotation.Checked = false;
                    tbbtnSelectAnnotation.Checked = false;
                    tbbtnAnnotationTable.Checked = false;
                }
                else
                {
                    tbbtnCreateAnnotation.Enabled = true;
                    tbbtnSelectAnnotation.Enabled = true;
                    tbbtnAnnotationTable.Enabled = true;
                }
            }
        }

        /// <summary>
        /// Maps the select and create toggles to a banding mode on each viewer that exists. Create
        /// mode needs select as well; create alone gives None. Both viewers always receive the same
        /// mode.
        /// </summary>
        void SetAnnotationMode()
        {
            if (dbBlobDisplay1 != null)
            {
                if (tbbtnSelectAnnotation.Checked && tbbtnCreateAnnotation.Checked)
                {
                    dbBlobDisplay1.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.CreateAnnotation;
                }
                else if (tbbtnSelectAnnotation.Checked && !tbbtnCreateAnnotation.Checked)
                {
                    dbBlobDisplay1.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.SelectAnnotation;
                }
                else
                {
                    dbBlobDisplay1.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.None;
                }
            }

            if (dbBlobDisplay2 != null)
            {
                if (tbbtnSelectAnnotation.Checked && tbbtnCreateAnnotation.Checked)
                {
                    dbBlobDisplay2.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.CreateAnnotation;
                }
                else if (tbbtnSelectAnnotation.Checked && !tbbtnCreateAnnotation.Checked)
                {
                    dbBlobDisplay2.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.SelectAnnotation;
                }
                else
                {
                    dbBlobDisplay2.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.None;
                }
            }
        }

        /// <summary>
        /// Unchecking select also unchecks create, because create banding is only reachable with
        /// select on (see SetAnnotationMode).
        /// </summary>
        private void tbbtnSelectAnnotation_Click(object sender, EventArgs e)
        {
            tbbtnSelectAnnotation.Checked = !tbbtnSelectAnnotation.Checked;
            if (!tbbtnSelectAnnotation.Checked)
            {
                tbbtnCreateAnnotation.Checked = false;
            }
            SetAnnotationToolbarButtons();
            SetAnnotationMode();
        }

        /// <summary>
        /// In text mode the button acts as a one-shot command that prompts for a note. In graphical
        /// mode it is a toggle, and checking it forces select on so the viewers enter
        /// CreateAnnotation banding.
        /// </summary>
        private void tbbtnCreateAnnotation_Click(object sender, EventArgs e)
        {
            if (!GraphicalAnnotationsMode())
            {
                //create a text annotation straight away...
                CreateAnnotation();
            }
            else
            {
                //graphcial annotations...
                tbbtnCreateAnnotation.Checked = !tbbtnCreateAnnotation.Checked;
                if (tbbtnCreateAnnotation.Checked)
                {
                    tbbtnSelectAnnotation.Checked = true;
                }
                SetAnnotationToolbarButtons();
                SetAnnotationMode();
            }
        }

        /// <summary>
        /// Creates a text note from the input box and saves it immediately. Cancel or an empty
        /// entry creates nothing. The note is fixed to page index 1 at position 0,0 with an 800 by
        /// 600 box, and type 3 marks it as a text annotation.
        /// </summary>
        void CreateAnnotation()
        {
            string default_msg = "";

            DialogResult dres = InputBox("Note", "Enter Text", ref default_msg);

            if (dres != DialogResult.OK)
                return;

            if (default_msg == "")
                return;

            DocumentAnnotation objdocannot = new DocumentAnnotation();
            objdocannot.GraphicalData = new Annotation();

            objdocannot.PageIdx = 1;

            objdocannot.GraphicalData.Text = default_msg;
            objdocannot.GraphicalData.Left = 0;
            objdocannot.GraphicalData.Top = 0;
            objdocannot.GraphicalData.Width = 800;
            objdocannot.GraphicalData.Height = 600;
            objdocannot.GraphicalData.ForeColor = Color.Black;
            objdocannot.GraphicalData.BackColor = Color.Yellow;

            objdocannot.GraphicalData.Type = 3;

            objdocannot.GraphicalData.FontName = "Arial";
            objdocannot.GraphicalData.FontSize = m_dbinisettings.AnnotationsFontSize;

            DateTime dtnow = DateTime.Now;

            objdocannot.GraphicalData.Date = dtnow.ToShortDateString();

            objdocannot.Date = Common.DateLocaleToGB(objdocannot.GraphicalData.Date);
            objdocannot.GraphicalData.UserData = GetUserName();

            //seconds from midnight...
            objdocannot.Time = ((dtnow.Hour * 3600) + (dtnow.Minute * 60) +
                    dtnow.Second).ToString();

            objdocannot.GraphicalData.Time = dtnow.ToLongTimeString();

            m_annotations.Annotations.Add(objdocannot);

            //the following will put in database...
            objdocannot.IsDirty = true;
            objdocannot.IsNew = true;
            // Because IsNew is set, SaveAnnotations sends this item through
            // CreateAnnotation(DocumentAnnotation) rather than the batched edit request.
            SaveAnnotations();

            RefreshVisibleAnnotListView();

            //try to select it and make it the end of the list...
            int nindex = lvAnnotations.Items.Count - 1;

            //always set lvannotations as the focused control to display scrollbar selection...
            try
            {
                // Focus is moved so the selection highlight and scroll position are shown; any
                // exception from setting ActiveControl is ignored so the note is still selected.
                this.ActiveControl = lvAnnotations;
            }
            catch
            {
            }

            SelectAnnotationInLv(nindex);
        }

        /// <summary>
        /// Builds and shows a modal single-line prompt. The ref value seeds the text box and always
        /// receives the box contents afterwards, even on Cancel, so callers must check the returned
        /// DialogResult.
        /// </summary>
        public static DialogResult InputBox(string title, string promptText, ref string value)
        {
            Form form = new Form();
            Label label = new Label();
            TextBox textBox = new TextBox();
            Button buttonOk = new Button();
            Button buttonCancel = new Button();

            form.Text = title;
            label.Text = promptText;
            textBox.Text = value;
            buttonOk.Text = "OK";
            buttonCancel.Text = "Cancel";
            buttonOk.DialogResult = DialogResult.OK;
            buttonCancel.DialogResult = DialogResult.Cancel;

            label.SetBounds(9, 20, 372, 13);
            textBox.SetBounds(12, 36, 372, 20);
            buttonOk.SetBounds(228, 72, 75, 23);
            buttonCancel.SetBounds(309, 72, 75, 23);

            label.AutoSize = true;
            textBox.Anchor |= AnchorStyles.Right;
            buttonOk.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            buttonCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;

            form.ClientSize = new Size(396, 107);
            form.Controls.AddRange(new Control[] { label, textBox, buttonOk, buttonCancel });

            // The width grows to fit a long prompt but never drops below 300. For example, a label
            // ending at x=80 gives max(300, 90) = 300, and one ending at x=381 gives 391.
            form.ClientSize = new Size(Math.Max(300, label.Right + 10), form.ClientSize.Height);

            form.FormBorderStyle = FormBorderStyle.FixedDialog;
            form.StartPosition = FormStartPosition.CenterParent;
            form.MinimizeBox = false;
            form.MaximizeBox = false;
            // AcceptButton and CancelButton let Enter and Escape close the dialog with OK and
            // Cancel.
            form.AcceptButton = buttonOk;
            form.CancelButton = buttonCancel;

            DialogResult dialogResult = form.ShowDialog();

            value = textBox.Text;
            return dialogResult;
        }


        /// <summary>
        /// Sends all pending changes. Each new item triggers its own create request during the
        /// loop. Edits and deletions are appended as numbered groups to one EDITANNOTATIONS URL,
        /// which is sent once at the end if it has any groups.
        /// </summary>
        void SaveAnnotations()
        {
            string uriString = "";
            string item = "";
            int numupdates = 0;
            int nannotidx = 0;

            HttpWebResponse response = null;
            Stream resStream = null;
            StreamReader reader = null;
            string msg = "";


            // Nothing is sent before annotations have been downloaded, so flags set earlier remain
            // pending in memory.
            if (!m_annotationsdownloaded)
            {
                return;
            }


            uriString = m_dbwebqhosturl + m_dbwebqurl + "?" +
                    m_dbqcmdname + "=EDITANNOTATIONS&" +
                    m_sidname + "=" + m_sidvalue + "&" +
                    m_blobname + "=" + m_blobvalue;



            // nannotidx counts every item, dirty or not, so the POS and DEL values are positions
            // in the full in-memory list. numupdates counts only the groups actually added, which
            // keeps the D prefixes consecutive from D0.
            foreach (DocumentAnnotation docannot in m_annotations.Annotations)
            {
                if (docannot.IsDirty)
                {
                    if (docannot.IsDeleted)
                    {
                        // A deletion is sent only when both the 512 and 2048 bits are set. Without
                        // them the item stays flagged and is not sent.
                        if (((m_perms & 512) > 0) && ((m_perms & 2048) > 0))
                        {
                            // For example, a deleted item at list position 4, as the second queued
                            // change, adds "&D1T0F=DEL&D1T0V=4".
                            item = "&D" + numupdates + "T0F=DEL&D" +
                                    numupdates + "T0V=" + nannotidx.ToString();

                            uriString = uriString + item;
                            ++numupdates;
                        }
                    }
                    else if (docannot.IsNew)
                    {
                        if (((m_perms & 512) > 0) && ((m_perms & 1024) > 0))
                        {
                            // New items go out immediately as their own request and are not
                            // counted in numupdates; their flags are cleared inside that call on
                            // success.
                            CreateAnnotation(docannot);
                        }
                    }
                    else
                    {
                        if (((m_perms & 512) > 0) && ((m_perms & 1024) > 0))
                        {
                            // An edit sends six field/value pairs: the text (URL-encoded), left,
                            // top, width, height, and POS with the list position. For example, the
                            // first queued edit of item 2 starts "&D0T0F=4&D0T0V=..." and ends
                            // "&D0T5F=POS&D0T5V=2".
                            item = "&D" + numupdates + "T0F=4" +
                                    "&D" + numupdates + "T0V=" +
                                    URLEncodeData(docannot.GraphicalData.Text) +

                                    "&D" + numupdates + "T1F=6" +
                                    "&D" + numupdates + "T1V=" +
                                    docannot.GraphicalData.Left.ToString() +

                                    "&D" + numupdates + "T2F=7" +
                                    "&D" + numupdates + "T2V=" +
                                    docannot.GraphicalData.Top.ToString() +

                                    "&D" + numupdates + "T3F=8" +
                                    "&D" + numupdates + "T3V=" +
                                    docannot.GraphicalData.Width.ToString() +

                                    "&D" + numupdates + "T4F=9" +
                                    "&D" + numupdates + "T4V=" +
                                    docannot.GraphicalData.Height.ToString() +

                                    "&D" + numupdates + "T5F=POS" +
                                    "&D" + numupdates + "T5V=" +
                                    nannotidx.ToString();
                            uriString = uriString + item;
                            ++numupdates; //elements to save...
                        }
                    }
                }

                ++nannotidx;
            }

            // When only new items were dirty, numupdates stays 0 and the batch request and
            // ResetAnnotationChanges are both skipped.
            if (numupdates > 0)
            {
                if (!DbHTTPOpenHttpRequest(uriString, ref response, ref resStream,
                            ref reader, ref msg))
                {
                    LogMessage(msg);
                    MessageBox.Show(msg, "Save Annotation Updates",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }

                string strret = ReadURLStream(resStream, "Save Annotation Updates",
                        m_const_asc_name);

                // Local flags are cleared, and deleted items dropped, only when the server reply
                // is not an error. After a failure everything stays dirty and is resent on the
                // next save.
                if (!IsServerProcessError(strret, "Save Annotation Updates"))
                {
                    ResetAnnotationChanges();
                }

                DbHTTPCloseHttpRequest(ref response, ref resStream, ref reader, ref msg);
            }
        }

        /// <summary>
        /// URL-encodes text in the character set configured for the server. A case-insensitive
        /// "UTF-8" setting selects UTF-8; anything else uses Encoding.Default.
        /// HttpUtility.UrlEncode turns "a b" into "a+b".
        /// </summary>
        string URLEncodeData(string strin)
        {
            string strout = "";

            if (m_dbinisettings.HTMLCharSet.ToUpper() == "UTF-8")
            {
                strout = HttpUtility.UrlEncode(strin, Encoding.UTF8);
            }
            else
            {
                strout = HttpUtility.UrlEncode(strin, Encoding.Default);
            }

            return strout;
        }

        /// <summary>
        /// Sends one new annotation as fifteen numbered field/value pairs (T0 to T14) on a
        /// CREATEANNOTATION request. Like the batch save, it does nothing before annotations have
        /// been downloaded.
        /// </summary>
        void CreateAnnotation(DocumentAnnotation objdocannot)
        {
            string uriString = "";

            HttpWebResponse response = null;
            Stream resStream = null;
            StreamReader reader = null;
            string msg = "";


            if (!m_annotationsdownloaded)
            {
                return;
            }


            uriString = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname +
                    "=CREATEANNOTATION&" + m_sidname + "=" + m_sidvalue + "&" +
                    m_blobname + "=" + m_blobvalue;

            //<ARCH_USER>
            //<DATE>
            //<BLOB>
            //<TYPE>    3 = text annotation
            //<VALUE>   annotation text
            //<XPOS>
            //<YPOS>
            //<WIDTH>
            //<HEIGHT>
            //<BACK_COLOUR>
            //<FORE_COLOUR>
            //<TIME>
            //<FONT_NAME>
            //<FONT_SIZE>
            //<PG_NO>

            uriString = uriString + "&T0F=ARCH_USER" +
            "&T0V=" + objdocannot.GraphicalData.UserData +
            "&T1F=ARCH_DATE" +
            "&T1V=" + objdocannot.Date +
            "&T2F=BLOB" +
            "&T2V=" + m_blobvalue +
            "&T3F=TYPE" +
            "&T3V=" + 3 +
            "&T4F=VALUE" +
            "&T4V=" + URLEncodeData(objdocannot.GraphicalData.Text) +
            "&T5F=XPOS" +
            "&T5V=" + objdocannot.GraphicalData.Left +
            "&T6F=YPOS" +
            "&T6V=" + objdocannot.GraphicalData.Top +
            "&T7F=WIDTH" +
            "&T7V=" + objdocannot.GraphicalData.Width +
            "&T8F=HEIGHT" +
            "&T8V=" + objdocannot.GraphicalData.Height +
            "&T9F=BACK_COLOUR" +
            "&T9V=" + DocumentAnnotations.ARGB2BGRValue(objdocannot.GraphicalData.BackColor) +
            "&T10F=FORE_COLOUR" +
            "&T10V=" + DocumentAnnotations.ARGB2BGRValue(objdocannot.GraphicalData.ForeColor) +
            "&T11F=TIME" +
            "&T11V=" + objdocannot.Time +
            "&T12F=FONT_NAME" +
            "&T12V=" + objdocannot.GraphicalData.FontName +
            "&T13F=FONT_SIZE" +
            "&T13V=" + objdocannot.GraphicalData.FontSize +
            "&T14F=PG_NO" +
            "&T14V=" + objdocannot.PageIdx;

            // If the request cannot be opened, the message is logged and shown, and the item keeps
            // its IsNew and IsDirty flags.
            if (!DbHTTPOpenHttpRequest(uriString, ref response, ref resStream,
                        ref reader, ref msg))
            {
                LogMessage(msg);
                MessageBox.Show(msg, "Save New Annotation",
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            string strret = ReadURLStream(resStream, "Save New Annotation",
                    m_const_asc_name);

            if (!IsServerProcessError(strret, "Save New Annotation"))
            {
                // Only this annotation's flags are cleared; other dirty items stay for the batch.
                objdocannot.IsDirty = false;
                objdocannot.IsNew = false;
            }

            DbHTTPCloseHttpRequest(ref response, ref resStream, ref reader, ref msg);
        }

        /// <summary>
        /// Called after a successful batch save. It walks the list backwards so that removing an
        /// item does not shift the items still to be visited. Deleted items are removed only under
        /// the same 512 and 2048 bits that allowed them to be sent; every other dirty item has all
        /// three flags cleared.
        /// </summary>
        void ResetAnnotationChanges()
        {
            //remove any that need removing...
            for (int x = m_annotations.Annotations.Count - 1; x >= 0; --x)
            {
                DocumentAnnotation docannot = m_annotations.Annotations[x];

                if (docannot.IsDirty)
                {
                    if (docannot.IsDeleted)
                    {
                        if (((m_perms & 512) > 0) && ((m_perms & 2048) > 0))
                        {
                            m_annotations.Annotations.Remove(docannot);
                        }
                    }
                    else
                    {
                        docannot.IsDirty = false;
                        docannot.IsNew = false;
                        docannot.IsDeleted = false;
                    }
                }
            }
        }

        /// <summary>
        /// Toggling the table changes the layout, so the viewers are resized after the list
        /// controls are shown or hidden.
        /// </summary>
        private void tbbtnAnnotationTable_Click(object sender, EventArgs e)
        {
            tbbtnAnnotationTable.Checked = !tbbtnAnnotationTable.Checked;
            SetAnnotationTextListControls(true);
            SizeDbViewers();
        }

        private void splitContainer1_SplitterMoved(object sender, SplitterEventArgs e)
        {
            SizeDbViewers();
        }

        /// <summary>
        /// Widths are saved only once m_bloaded is set, so column resizes made while the control is
        /// still loading are not written.
        /// </summary>
        private void lvAnnotations_ColumnWidthChanged(object sender, ColumnWidthChangedEventArgs e)
        {
            if (m_bloaded)
            {
                SaveColumnsToRegistry();
            }
        }

        /// <summary>
        /// Stores each annotation list column width in the current user's registry as a value named
        /// after the column plus "_Width". It does nothing unless there are exactly five columns,
        /// because each name is tied to a fixed column position.
        /// </summary>
        void SaveColumnsToRegistry()
        {
            ColumnHeader ch;

            string item = "";
            string strcolname = "";

            string strregname = "HKEY_CURRENT_USER\\Software\\Version One\\DbWebQ" +
                    "\\MainForm\\AnnotationListColumns\\";

            if (lvAnnotations.Columns.Count != 5)
                return;

            strcolname = "AnnotIndex";
            item = strcolname + "_Width";
            ch = lvAnnotations.Columns[0];
            RegEdit.SaveSetting(strregname, item, ch.Width);

            strcolname = "Date";
            item = strcolname + "_Width";
            ch = lvAnnotations.Columns[1];
            RegEdit.SaveSetting(strregname, item, ch.Width);

            strcolname = "Time";
            item = strcolname + "_Width";
            ch = lvAnnotations.Columns[2];
            RegEdit.SaveSetting(strregname, item, ch.Width);

            strcolname = "UserName";
            item = strcolname + "_Width";
            ch = lvAnnotations.Columns[3];
            RegEdit.SaveSetting(strregname, item, ch.Width);

            strcolname = "Description";
            item = strcolname + "_Width";
            ch = lvAnnotations.Columns[4];
            RegEdit.SaveSetting(strregname, item, ch.Width);
        }

        private void mnuitAnnotEdit_Click(object sender, EventArgs e)
        {
            EditAnnotation();
        }

        /// <summary>
        /// Edits the text of the selected list item. The row's Tag holds the annotation's index in
        /// m_annotations.Annotations. A tag that does not parse, or a cancelled or empty entry,
        /// leaves the annotation unchanged.
        /// </summary>
        void EditAnnotation()
        {
            int nannotidx = 0;

            string default_msg = "";

            if (lvAnnotations.SelectedItems.Count == 0)
                return;

            ListViewItem lvi = lvAnnotations.SelectedItems[0];

            if (!int.TryParse(lvi.Tag.ToString(), out nannotidx))
                return;

            if (nannotidx > m_annotations.Annotations.Count)
                return;

            DocumentAnnotation docannotation = m_annotations.Annotations[nannotidx];

            default_msg = docannotation.GraphicalData.Text;

            DialogResult dres = InputBox("Note", "Enter Text", ref default_msg);

            if (dres != DialogResult.OK)
                return;

            if (default_msg == "")
                return;

            docannotation.GraphicalData.Text = default_msg;
            // Only IsDirty is set, not IsNew, so SaveAnnotations sends this as an edit group with
            // POS equal to its list position.
            docannotation.IsDirty = true;

            SaveAnnotations();

            RefreshVisibleAnnotListView();

            // The same index is reselected after the refresh so the edited row stays highlighted.
            SelectAnnotationInLv(nannotidx);
        }

        private void mnuitAnnotDelete_Click(object sender, EventArgs e)
        {
            DeleteAnnotation();
        }

        /// <summary>
        /// Marks the selected annotation as deleted and saves. The item is only removed from memory
        /// if the batch save succeeds and the permission bits allow it.
        /// </summary>
        void DeleteAnnotation()
        {
            int nannotidx = 0;

            if (lvAnnotations.SelectedItems.Count == 0)
                return;

            ListViewItem lvi = lvAnnotations.SelectedItems[0];

            if (!int.TryParse(lvi.Tag.ToString(), out nannotidx))
                return;

            if (nannotidx > m_annotations.Annotations.Count)
                return;

            DocumentAnnotation docannotation = m_annotations.Annotations[nannotidx];

            docannotation.IsDirty = true;
            docannotation.IsDeleted = true;

            SaveAnnotations();

            RefreshVisibleAnnotListView();

            //select something now...
            if (nannotidx >= lvAnnotations.Items.Count)
            {
                nannotidx = lvAnnotations.Items.Count - 1;
            }

            if (nannotidx < 0)
                return;

            SelectAnnotationInLv(nannotidx);
        }

        /// <summary>
        /// Selects and scrolls to a row by position. Positions at or beyond the row count are
        /// ignored.
        /// </summary>
        void SelectAnnotationInLv(int ntag)
        {
            if (lvAnnotations.Items.Count > 0)
            {
                if (ntag < lvAnnotations.Items.Count)
                {
                    lvAnnotations.Items[ntag].Selected = true;
                    lvAnnotations.Items[ntag].EnsureVisible();
                }
            }
        }

        /// <summary>
        /// Flips between the front and back side of the current page. A page without a back side
        /// stays on the front with the toggle unchecked. If GotoPage fails, the toggle returns to
        /// its previous state and m_pagepos is left alone. Sizing, the button image and banding are
        /// refreshed in both cases.
        /// </summary>
        private void tbbtnFrontBack_Click(object sender, EventArgs e)
        {
            bool bisside = false;
            bool bchecked;
            int dest = 0;
            bool bold = tbbtnFrontBack.Checked;

            V1DocumentList.Page page = m_pages.GetPageBySidePosition(m_pagepos,
                    ref bisside);
            if (page == null)
            {
                return;
            }

            // For example, a page whose front is at position 7 and back at position 8: checking
            // the toggle targets 8, and unchecking it targets 7.
            bchecked = !tbbtnFrontBack.Checked;

            if (bchecked)
            {
                if (string.IsNullOrEmpty(page.BackName))
                {
                    //we keep front side...
                    bchecked = false;
                    dest = page.FrontPosition;
                }
                else
                {
                    //display back side
                    dest = page.BackPosition;
                }
            }
            else
            {
                dest = page.FrontPosition;
            }

            tbbtnFrontBack.Checked = bchecked;

            if (GotoPage(dest))
            {
                m_pagepos = dest;
                SetToolbarStatus();
                DisplayGraphicalAnnotations(m_pagepos);
            }
            else
            {
                tbbtnFrontBack.Checked = bold;
            }

            FixSizeDbViewer1();
            FixSizeDbViewer2();

            SetFrontBackImage();
            SetAnnotationMode();

            FitWidthToNavigated();
        }

        /// <summary>
        /// The button image tracks the toggle: image 0 for the front side, image 1 for the back
        /// side.
        /// </summary>
        void SetFrontBackImage()
        {
            //unchecked image is front, checked image is back...
            if (tbbtnFrontBack.Checked)
            {
                //back
                tbbtnFrontBack.Image = imageList1.Images[1];
            }
            else
            {
                //front
                tbbtnFrontBack.Image = imageList1.Images[0];
            }
        }

        /// <summary>
        /// Toggles duplex view and redisplays the current page so the second viewer appears or
        /// disappears. The new state is persisted in the registry as the Boolean string "True" or
        /// "False" under ViewDuplex.
        /// </summary>
        private void tbbtnViewDuplex_Click(object sender, EventArgs e)
        {
            tbbtnViewDuplex.Checked = !tbbtnViewDuplex.Checked;

            GotoPage(m_pagepos);
            SetToolbarStatus();
            DisplayGraphicalAnnotations(m_pagepos);

            FixSizeDbViewer1();
            FixSizeDbViewer2();

            RegEdit.SaveSetting("HKEY_CURRENT_USER\\SOFTWARE\\" +
                    "Version One\\DbWebQ\\Settings",
                    "ViewDuplex", tbbtnViewDuplex.Checked.ToString());

            SetAnnotationMode();

            FitWidthToNavigated();
        }

        private void uctlViewer_Resize(object sender, EventArgs e)
        {
            SizeDbViewers();
        }

        /// <summary>
        /// The first viewer is sized by hand only when it is not docked; the second viewer only
        /// while it is visible.
        /// </summary>
        void SizeDbViewers()
        {
            if (dbBlobDisplay1 != null)
            {
                if (dbBlobDisplay1.Dock == DockStyle.None)
                {
                    SizeDbViewer1();
                }
            }

            if (dbBlobDisplay2 != null)
            {
                if (dbBlobDisplay2.Visible)
                {
                    SizeDbViewer2();
                }
            }
        }

        /// <summary>
        /// Exports the annotations to a temporary text file, one comma-separated line per
        /// annotation that is not marked deleted. Rows are numbered from 1 in export order, so
        /// numbers skip nothing even when deleted items sit between them.
        /// </summary>
        private void mnuitAnnotExport_Click(object sender, EventArgs e)
        {
            //write out all annotations in table format to a text file...
            //write out to the file temp one, load it into notepad (can then save into a file of choice...

            string outfile = FileHandler.GetTempFileName("annots", ".txt", "DbWebQ\\" + m_blobvalue);
            int nannotidx = 1;
            string str = "";
            string item;
            foreach (DocumentAnnotation docannot in m_annotations.Annotations)
            {
                if (!docannot.IsDeleted)
                {
                    //only non-deleted ones..
                    item = nannotidx + ",\"" + docannot.GraphicalData.Date + "\",\"" +
                            docannot.GraphicalData.Time + "\",\"" +
                            docannot.GraphicalData.UserData + "\",\"" + docannot.GraphicalData.Text + "\"";

                    str = str + item + "\r\n";

                    ++nannotidx;
                }
            }

            //to text file...
            try
            {
                // File.CreateText overwrites any earlier export at the same path. A write failure
                // shows the exception and stops before the launch step.
                using (StreamWriter sw = File.CreateText(outfile))
                {
                    sw.WriteLine(str);
                }
            }
            catch (Exception e1)
            {
                MessageBox.Show(e1.ToString(), "Export Annotations",
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            //launch it...
            try
            {
                // The process is started on the file path itself, so the file opens in whatever
                // program the system associates with it.
                Process proc = new Process();
                proc.StartInfo.FileName = outfile; //notepad for that to make work...
                proc.Start();
            }
            catch (Exception e1)
            {
                MessageBox.Show(e1.ToString(), "Export Annotations",
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
        }

        /// <summary>
        /// Writes a snapshot of the loaded settings to a temporary text file, but only when the
        /// registry debug value is nonzero. The file is recreated on each call and any write error
        /// is ignored.
        /// </summary>
        private void LogDbIniSettings()
        {
            string s = "";

            int npos =
                    RegEdit.GetSetting("HKEY_CURRENT_USER\\" +
                    "SOFTWARE\\Version One\\DbWebQ\\Settings", "debug", 0);

            if (npos == 0)
                return;

            string outfile = FileHandler.GetTempFileName("DbIni", ".txt", "DbWebQ");

            if (outfile == null)
                return;

            s = s + "View duplex:" + m_dbinisettings.ViewDuplex + "\r\n";
            s = s + "Links enabled:" + m_dbinisettings.LinksEnabled + "\r\n";
            s = s + "Email enabled:" + m_dbinisettings.EmailEnabled + "\r\n";
            s = s + "Email type:" + m_dbinisettings.EmailType + "\r\n";
            s = s + "Email multi tiffs:" + m_dbinisettings.EmailMultiPageTiffs + "\r\n";
            s = s + "Email lookup enabled:" + m_dbinisettings.EmailLookupEnabled + "\r\n";
            s = s + "Email to PDF:" + m_dbinisettings.EmailToPDF + "\r\n";

            s = s + "Fax enabled:" + m_dbinisettings.FaxEnabled + "\r\n";
            s = s + "Fax type:" + m_dbinisettings.FaxType + "\r\n";
            s = s + "Fax lookup enabled:" + m_dbinisettings.FaxLookupEnabled + "\r\n";

            s = s + "Printing enabled:" + m_dbinisettings.PrintEnabled + "\r\n";
            s = s + "Printer name:" + m_dbinisettings.PrintImagePrinter + "\r\n";
            s = s + "Printing method:" + m_dbinisettings.PrintImageType + "\r\n";

            s = s + "Display annotation header:" + m_dbinisettings.AnnotationHeader + "\r\n";
            s = s + "Auto display annotations:" + m_dbinisettings.AnnotationsDisplay + "\r\n";
            s = s + "Graphical annotations:" + m_dbinisettings.AnnotationsGraphical + "\r\n";
            s = s + "Annotation font size:" + m_dbinisettings.AnnotationsFontSize + "\r\n";

            s = s + "old fax:" + m_dbinisettings.OldFaxClient + "\r\n";

            try
            {
                using (StreamWriter sw = File.CreateText(outfile))
                {
                    sw.WriteLine(s);
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Appends a time-stamped line to the temporary log file. It writes only when a temp path
        /// is available and the registry debug value is nonzero; write failures are ignored.
        /// </summary>
        void LogMessage(string message)
        {
            string tim;
            string outfile;

            outfile = FileHandler.GetTempFileName("DbWebQ", ".log", "DbWebQ");

            if (outfile == null)
                return;


            int npos = RegEdit.GetSetting("HKEY_CURRENT_USER\\SOFTWARE\\Version One" +
                    "\\DbWebQ\\Settings", "debug", 0);

            if (npos == 0)
                return;

            DateTime dtnow = DateTime.Now;

            CultureInfo ci = null;

            // If creating the en-GB culture throws, an empty name is used instead, which gives the
            // invariant culture, so the timestamp format is still applied.
            try
            {
                ci = CultureInfo.CreateSpecificCulture("en-GB");
            }
            catch
            {
                ci = CultureInfo.CreateSpecificCulture("");
            }

            tim = dtnow.ToString("dd/MM/yyyy hh:mm:ss", ci);

            try
            {
                File.AppendAllText(outfile, tim + " " + message + "\r\n");
            }
            catch (Exception)
            {
            }
        }

        private void splitContainer1_Panel1_Paint(object sender, PaintEventArgs e)
        {
        }

        private void tbbtnFindText_Click(object sender, EventArgs e)
        {
            FindText();
        }

        /// <summary>
        /// Opens a new modal find dialog each time. The search starts from the current caret
        /// position. The dialog is seeded with the trimmed selection or, when nothing is selected,
        /// with the last value in m_findtext. Its find-next event is routed to find__findNext
        /// before the dialog is shown.
        /// </summary>
        void FindText()
        {
            frmFind findForm = new frmFind();

            m_findtextindex = rtxtBlobDisplay.SelectionStart;

            if (rtxtBlobDisplay.SelectedText == string.Empty)
                findForm.FindValue = m_findtext;
            else
                findForm.FindValue = rtxtBlobDisplay.SelectedText.Trim();

            findForm._findNext += new Common.FindNext(find__findNext);
            findForm.ShowDialog();
        }
        #endregion

    }
}

/*
 * Drives this viewer control: it fetches and checks the server's XML description of documents for
 * batch print, fax and email runs, and sets up the single-document view. LoadEvent picks the path.
 * An empty command opens ViewDocument at once, while the multi-document commands start timer1 so
 * ExportDocuments runs after loading ends. ViewDocument loads settings, links, tags and
 * permissions, then takes the text route for blob type 3 or the image route for any other type.
 * Both routes build the email, fax and print toolbar buttons at runtime, as plain or split
 * buttons, and set up the annotation list. The split buttons keep the last "whole document" or
 * "selection" choice in the registry values PrintAll, FaxAll and EmailAll, which are read again
 * when the button is clicked.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Drawing;

using Microsoft.Win32;
using System.IO;
using System.ComponentModel;
using System.Xml;

using DbImageViewer;

using V1DocumentList;
using DbArchiveLib;

namespace DbWebQViewer
{
    public partial class uctlViewer : UserControl
    {
        // runs client side unpack operations on dbq documents for multikey access operations - i.e. fax/mail/print/export

        private bool UnpackDocument(Document objdocument, ref int unpackedcount, ref bool bwarninggiven)
        {
            string errmsg = "";
            string surl;
            // The query asks the server to SEARCH for this one document. It passes the session id,
            // the document's Name as the document id and its tags, and asks for an XML reply
            // through XMLOUT=1.
            surl = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=" + "SEARCH" + "&" + m_sidname + "=" + m_sidvalue + "&" + m_docidname + "=" + objdocument.Name + "&" + TagsToURLPart(objdocument.Tags) + "&" + "XMLOUT=1";
            string soperation;
            // The label is used for log lines, message box captions and the download call.
            // MULTIEMAIL gives "Email" and MULTIFAX gives "Fax"; every other command, MULTIPRINT
            // included, gives "Print". The compare ignores case because of ToUpper.
            if (m_dbqcmdvalue.ToUpper() == "MULTIEMAIL") soperation = "Email"; else if (m_dbqcmdvalue.ToUpper() == "MULTIFAX") soperation = "Fax"; else soperation = "Print";
            LogMessage("Export operation:- " + soperation);
            LogMessage(surl);
            string sxml = ReadURLData(surl, soperation, m_dbinisettings.HTMLCharSet);
            // The reply string is turned into UTF-8 bytes in a MemoryStream, so XmlDocument.Load
            // reads it as a byte stream. Position is set to 0 so Load starts at the first byte.
            byte[] xmlbytes = Encoding.UTF8.GetBytes(sxml);
            System.IO.MemoryStream xmlstream = new System.IO.MemoryStream(xmlbytes);
            xmlstream.Flush();
            xmlstream.Position = 0;
            System.Xml.XmlDocument xmldoc = new System.Xml.XmlDocument();
            // With no XmlResolver, Load does not fetch external DTDs or entities named in the
            // server reply.
            xmldoc.XmlResolver = null;
            try
            {
                // The reply then passes three checks: it must parse, name a unique document and
                // yield its properties. Each failure shows a message, logs the detail and the raw
                // XML, and returns false with objdocument and unpackedcount left unchanged.
                xmldoc.Load(xmlstream);
            }
            catch (Exception oexcp)
            {
                MessageBox.Show("Unpacked document XML failed to load, check logs", soperation, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                LogMessage("xml load err " + oexcp.ToString());
                LogMessage(sxml);
                return false;
            }
            bool bunpacked = XMLIsDocumentUnpackingSuccessful(xmldoc, ref errmsg);
            if (bunpacked == false)
            {
                MessageBox.Show("Unpacked document XML failed to attain a unique document specification, check logs", soperation, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                LogMessage(errmsg);
                LogMessage(sxml);
                return false;
            }
            // These start at 0 and "" and are filled by XMLGetDocumentData through its ref
            // parameters.
            int blobtype = 0;
            int totalsides = 0;
            int blobvalue = 0;
            string extension = "";
            if (XMLGetDocumentData(xmldoc, ref blobvalue, ref blobtype, ref totalsides, ref extension, ref errmsg) == false)
            {
                MessageBox.Show("Failed to attain required properties from unpacked XML, check logs", soperation, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                LogMessage(errmsg);
                LogMessage(sxml);
                return false;
            }
            // The blob-type check runs only for print and fax. Email batches accept any blob type
            // the XML reports.
            if (m_dbqcmdvalue.ToUpper() == "MULTIPRINT" || m_dbqcmdvalue.ToUpper() == "MULTIFAX")
            {
                // bwarninggiven is a ref flag shared across a batch, so the user is asked at most
                // once. After a Yes, later documents skip the check entirely.
                if (!bwarninggiven)
                {
                    bool bsupported;
                    switch (blobtype)
                    {
                        case 1:
                            bsupported = true;
                            break;
                        case 255:
                            bsupported = true;
                            break;
                        default:
                            // Besides 1 and 255 from the cases above, the accepted types are 2, 3,
                            // 4, 11, 256 and 257, plus 255, 256 and 257 each ORed with
                            // DbArchiveIF.BT_CONTAINER. For example, blobtype 5 is not accepted.
                            bsupported = blobtype == (int)(255u | DbArchiveIF.BT_CONTAINER) || blobtype == 4 || blobtype == 2 || blobtype == 256 || blobtype == (int)(256u | DbArchiveIF.BT_CONTAINER) || blobtype == 11 || blobtype == 257 || blobtype == (int)(257u | DbArchiveIF.BT_CONTAINER) || blobtype == 3;
                            break;
                    }
                    if (bsupported == false)
                    {
                        DialogResult vresult = MessageBox.Show("Selection contains blob types that cannot be processed by this operation." + Environment.NewLine + "Do you wish to continue?", soperation, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
                        if (vresult == DialogResult.No)
                        {
                            return false;
                        }
                        // After a Yes, this document returns true, but its four properties are not
                        // copied and unpackedcount is not raised. Trace: unsupported document A
                        // gets Yes and returns true with the count unchanged. Unsupported document
                        // B then skips the check, gets its properties copied and raises the count
                        // by 1.
                        bwarninggiven = true;
                        return true;
                    }
                }
            }
            // Only this path copies the unpacked properties onto the Document and counts it as
            // unpacked.
            objdocument.TotalSides = totalsides;
            objdocument.BlobType = blobtype;
            objdocument.BlobValue = blobvalue;
            objdocument.Extension = extension;
            unpackedcount++;
            return true;
        }

        // Viewer

        private void LoadEvent(object sender, System.EventArgs e)
        {
            // With no command this is a plain single-document view.
            if (string.IsNullOrEmpty(m_dbqcmdvalue))
            {
                ViewDocument();
            }
            else
            {
                // The three batch commands, compared without case, do not run here. They enable
                // timer1, so ExportDocuments starts from a later tick after this load handler has
                // returned. Any other command text still opens the viewer.
                if (m_dbqcmdvalue.ToUpper() == "MULTIPRINT" || m_dbqcmdvalue.ToUpper() == "MULTIEMAIL" || m_dbqcmdvalue.ToUpper() == "MULTIFAX") timer1.Enabled = true; else ViewDocument();
            }
        }

        private void timer1_Tick(object sender, System.EventArgs e)
        {
            // The timer is turned off before exporting, so the tick handler runs ExportDocuments
            // once per enable and does not fire again during or after the export.
            timer1.Enabled = false;
            ExportDocuments();
        }

        private void ViewDocument()
        {
            string ps = "";
            bool bok = false;

            int numblobtype = 0;
            // On failure, GetViewingParameters leaves the error text in ps, which is shown as the
            // message.
            bok = GetViewingParameters(ref ps);
            if (!bok)
            {
                MessageBox.Show(ps, "DbWebQ Client", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            // m_blobtypevalue is held as text. A non-numeric value stops the view before anything
            // is loaded.
            if (!int.TryParse(m_blobtypevalue, out numblobtype))
            {
                MessageBox.Show("Illegal BLOB type format", "Get DL", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            if (!Common.BLOBValid(numblobtype))
            {
                MessageBox.Show("Viewer does not support specified blob type", "DbWebQ Client", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            // m_blobtype is set only after the type passes BLOBValid. The button loaders and
            // annotation helpers called below branch on it, so it must be set before them.
            m_blobtype = numblobtype;
            // read ini settings
            LoadDbIniSettings();
            // log ini settings
            LogDbIniSettings();
            // Links are loaded only when enabled in the ini settings, which LoadDbIniSettings has
            // just read.
            if (m_dbinisettings.LinksEnabled) LoadLinks();
            // load tags information if available and only for an image document
            LoadTags();
            // if we have HTML - this will contain the permissions under a processed request
            LoadPermissions();
            // setup finalization
            if (m_blobtype == 3)
            {
                // load first text block and point to first page
                LoadPage(1, 0, 3);
                // This is the text route for blob type 3: the first text block is loaded into the
                // rich text viewer and sized before links are configured.
                FixSizeRichTextViewer();
                LinkControlsConfigure();							// and any links
                // load control parameters for email
                SetEmailToolbarButton();
                // The buttons go in as mail at index 22, then fax at 23, then print at 0.
                // Inserting print at 0 shifts mail and fax right by one, so the order of these
                // three calls sets where they end up. tbDisplay must already hold at least 22
                // items when the mail button is inserted.
                SetFaxToolbarButton();									// email will over-ride fax - on purpose
                SetPrintToolbarButton();
                // The annotation list gets its right-click menu, and its columns are built before
                // any rows are added.
                lvAnnotations.ContextMenuStrip = mnurcAnnotLv;
                BuildAnnotListColumns();
                OnLoadDisplayAnnotations();
                SetAnnotationToolbarButtons();
                if (m_dbinisettings.AnnotationsDisplay)
                {
                    // download and display now
                    DownloadAnnotations();
                    // show if required for text view are only text annotations 
                    SetAnnotationTextListControls(true);
                    // text viewer then lists all annotations on open
                    RefreshVisibleAnnotListView();
                }
                // When annotation display is off, the list pane is collapsed and the list hidden.
                if (!m_dbinisettings.AnnotationsDisplay)
                {
                    // for the richtextbox the annotation receptor needs removing
                    SetAnnotationTextListControls(false);
                }
                // A text document is always treated as a single side.
                m_numsides = 1;
            }
            else
            {
                // Viewer type 0 needs the document structure loaded, and its side count comes from
                // m_pages. Any other viewer type shows one image, so the count is 1.
                int viewertype = Common.BLOBViewer(numblobtype);
                // load a DL, unless filter type then single image only
                if (viewertype == 0)
                {
                    // If the structure fails to load, setup stops here, so no toolbar buttons or
                    // annotation controls are created.
                    if (!LoadBLOBStructure()) return;
                    m_numsides = m_pages.GetSidesCount();
                }
                else m_numsides = 1;
                // attach hyperlinks if required - DL must be loaded
                LinkControlsConfigure();
                // start with page up when DL is present
                ViewBlobDocument();
                // load control parameters for email
                SetEmailToolbarButton();
                SetFaxToolbarButton();									// email will over-ride fax - on purpose
                SetPrintToolbarButton();
                // In graphical annotation mode, the list's delete and edit menu items are hidden.
                if (GraphicalAnnotationsMode())
                {
                    mnuitAnnotDelete.Visible = false;
                    mnuitAnnotEdit.Visible = false;
                }
                // load annotation mode Settings
                lvAnnotations.ContextMenuStrip = mnurcAnnotLv;
                // The annotation header is pushed to each display before the columns and toolbar
                // state are set.
                SetAnnotationHeader();
                BuildAnnotListColumns();
                // toolbars and display initially in correct state 
                OnLoadDisplayAnnotations();
                SetAnnotationToolbarButtons();

                SetAnnotationMode();

                // Annotations are downloaded first, so CorrectionIllegal and the drawing for the
                // current page (m_pagepos) work on the downloaded set.
                if (m_dbinisettings.AnnotationsDisplay)
                {
                    // download and display now
                    DownloadAnnotations();
                    // set any real legal coordinats that are off the page
                    CorrectionIllegal();
                    // draw any annotations which are on the opening page
                    DisplayGraphicalAnnotations(m_pagepos);
                    // show if required for graphical mode and always for text view
                    SetAnnotationTextListControls(true);
                    // the viewer does not list graphical annotations on open
                    RefreshVisibleAnnotListView();
                }
                // When display is off, the list pane is collapsed and hidden whatever the mode.
                if (!m_dbinisettings.AnnotationsDisplay)
                {
                    // hide list for graphical mode and always for text view
                    SetAnnotationTextListControls(false);
                }
                // update status bar since viewer updates for graphical annotations only.
                SetToolbarStatus();

                // Both displays are sized before fit-to-width runs, so the width fit uses their
                // sized areas.
                FixSizeDbViewer1();
                FixSizeDbViewer2();

                FitWidthToNavigated();
            }
        }

        private void FitWidthToNavigated()
        {
            // This runs only when ViewOpenMode is FITWIDTH, compared without case. A display that
            // is null is skipped, and one whose preserve-zoom flag is set keeps its zoom.
            if (m_dbinisettings.ViewOpenMode.ToUpper() == "FITWIDTH")
            {
                if (dbBlobDisplay1 != null)
                {
                    if (m_v1preservezoom == false) dbBlobDisplay1.FitToWidth();
                }
                if (dbBlobDisplay2 != null)
                {
                    if (m_v2preservezoom == false) dbBlobDisplay2.FitToWidth();
                }
            }
        }

        /// <summary>
        /// Creates a plain print button at the start of the toolbar. Its click calls PrintDocument
        /// rather than the client image print.
        /// </summary>
        private void LoadPrintStandardButton()
        {
            this.tbbtnPrint = new System.Windows.Forms.ToolStripButton();
            this.tbDisplay.Items.Insert(0, this.tbbtnPrint);
            this.tbbtnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tbbtnPrint.Image = this.imageList1.Images[4];
            this.tbbtnPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tbbtnPrint.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tbbtnPrint.Name = "tbbtnPrint";
            this.tbbtnPrint.Size = new System.Drawing.Size(28, 28);
            this.tbbtnPrint.Text = "Print Document";
            this.tbbtnPrint.ToolTipText = "Print Document";
            this.tbbtnPrint.Click += new System.EventHandler(this.tbbtnPrint_Click);
        }

        private void LoadPrintSplitButton()
        {
            // PrintAll decides the split button's label here, and the same value is read again in
            // tbbtnPrintSplit_Click to pick the action. So 1 shows "Print Document" and prints the
            // whole document; any other value shows and prints the selection.
            int vprintall = QuaneRo.RegEdit.GetSetting("HKEY_CURRENT_USER\\SOFTWARE\\ElviRa\\DbWebQ\\Settings", "PrintAll", 1);
            // 
            // tbmnuPrintSelection
            // 
            this.tbmnuPrintSelection = new System.Windows.Forms.ToolStripMenuItem();
            this.tbmnuPrintSelection.Name = "tbmnuPrintSelection";
            this.tbmnuPrintSelection.Size = new System.Drawing.Size(176, 22);
            this.tbmnuPrintSelection.Text = "Print Selection";
            this.tbmnuPrintSelection.Click += new System.EventHandler(this.tbbtnPrintSelection_Click);
            // 
            // tbmnuPrintDocument
            // 
            this.tbmnuPrintDocument = new System.Windows.Forms.ToolStripMenuItem();
            this.tbmnuPrintDocument.Name = "tbmnuPrintDocument";
            this.tbmnuPrintDocument.Size = new System.Drawing.Size(176, 22);
            this.tbmnuPrintDocument.Text = "Print Document";
            this.tbmnuPrintDocument.Click += new System.EventHandler(this.tbbtnPrintDocument_Click);
            // 
            // tbbtnPrintSplit
            // 
            this.tbbtnPrintSplit = new System.Windows.Forms.ToolStripSplitButton();
            this.tbDisplay.Items.Insert(0, this.tbbtnPrintSplit);
            this.tbbtnPrintSplit.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                                                                                                      this.tbmnuPrintSelection,
                                                                                                      this.tbmnuPrintDocument});
            this.tbbtnPrintSplit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tbbtnPrintSplit.Image = this.imageList1.Images[4];
            this.tbbtnPrintSplit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tbbtnPrintSplit.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tbbtnPrintSplit.Name = "tbbtnPrint";
            this.tbbtnPrintSplit.Size = new System.Drawing.Size(40, 28);
            if (vprintall == 1)
            {
                this.tbbtnPrintSplit.Text = "Print Document";
                this.tbbtnPrintSplit.ToolTipText = "Print Document";
            }
            else
            {
                this.tbbtnPrintSplit.Text = "Print Selection";
                this.tbbtnPrintSplit.ToolTipText = "Print Selection";
            }
            this.tbbtnPrintSplit.ButtonClick += new System.EventHandler(tbbtnPrintSplit_Click);
        }

        private void LoadPrintButton()
        {
            // Text documents and server-side image printing get the plain button. Only client-side
            // image printing gets the split button with its document and selection choices.
            if (m_blobtype == 3)
            {
                // raw text file
                LoadPrintStandardButton();
            }
            else if (m_dbinisettings.PrintImageType.ToUpper() == "SERVER")
            {
                LoadPrintStandardButton();
            }
            else LoadPrintSplitButton();
        }

        private void tbbtnPrintSplit_Click(object sender, System.EventArgs e)
        {
            int vprintall = QuaneRo.RegEdit.GetSetting("HKEY_CURRENT_USER\\SOFTWARE\\ElviRa\\DbWebQ\\Settings", "PrintAll", 1);
            // False prints the whole document and true prints the selection, matching the Document
            // and Selection menu items.
            if (vprintall == 1) PrintClientImage(false); else PrintClientImage(true);
        }

        private void tbbtnPrintDocument_Click(object sender, System.EventArgs e)
        {
            PrintClientImage(false);
            // Printing from the menu also saves that choice, so the next click on the main part of
            // the split button repeats it. The label is updated to match.
            QuaneRo.RegEdit.SaveSetting("HKEY_CURRENT_USER\\SOFTWARE\\ElviRa\\DbWebQ\\Settings", "PrintAll", 1);
            if (tbbtnPrintSplit != null)
            {
                tbbtnPrintSplit.Text = "Print Document";
                tbbtnPrintSplit.ToolTipText = "Print Document";
            }
        }

        /// <summary>
        /// Same as the Document item, but it prints the selection and stores 0 in PrintAll.
        /// </summary>
        private void tbbtnPrintSelection_Click(object sender, System.EventArgs e)
        {
            PrintClientImage(true);
            QuaneRo.RegEdit.SaveSetting("HKEY_CURRENT_USER\\SOFTWARE\\ElviRa\\DbWebQ\\Settings", "PrintAll", 0);
            if (tbbtnPrintSplit != null)
            {
                tbbtnPrintSplit.Text = "Print Selection";
                tbbtnPrintSplit.ToolTipText = "Print Selection";
            }
        }

        private void tbbtnPrint_Click(object sender, System.EventArgs e)
        {
            // Used only by the plain button that LoadPrintStandardButton creates.
            PrintDocument();
        }

        private void LoadFaxStandardButton()
        {
            this.tbbtnFax = new System.Windows.Forms.ToolStripButton();
            // The fax button goes in at index 23, after the mail button at 22. The print button's
            // later insert at 0 moves both right by one.
            this.tbDisplay.Items.Insert(23, this.tbbtnFax);
            this.tbbtnFax.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tbbtnFax.Image = this.imageList1.Images[3];
            this.tbbtnFax.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tbbtnFax.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tbbtnFax.Name = "tbbtnFax";
            this.tbbtnFax.Size = new System.Drawing.Size(28, 28);
            this.tbbtnFax.Text = "Fax Document";
            this.tbbtnFax.ToolTipText = "Fax Document";
            this.tbbtnFax.Click += new System.EventHandler(this.tbbtnFax_Click);
        }

        private void LoadFaxSplitButton()
        {
            // FaxAll works like PrintAll: 1 labels and runs a whole-document fax, and any other
            // value the selection.
            int vfaxall = QuaneRo.RegEdit.GetSetting("HKEY_CURRENT_USER\\SOFTWARE\\ElviRa\\DbWebQ\\Settings", "FaxAll", 1);
            // 
            // tbmnuFaxSelection
            // 
            this.tbmnuFaxSelection = new System.Windows.Forms.ToolStripMenuItem();
            this.tbmnuFaxSelection.Name = "tbmnuFaxSelection";
            this.tbmnuFaxSelection.Size = new System.Drawing.Size(176, 22);
            this.tbmnuFaxSelection.Text = "Fax Selection";
            this.tbmnuFaxSelection.Click += new System.EventHandler(this.tbbtnFaxSelection_Click);
            // 
            // tbmnuFaxDocument
            // 
            this.tbmnuFaxDocument = new System.Windows.Forms.ToolStripMenuItem();
            this.tbmnuFaxDocument.Name = "tbmnuFaxDocument";
            this.tbmnuFaxDocument.Size = new System.Drawing.Size(176, 22);
            this.tbmnuFaxDocument.Text = "Fax Document";
            this.tbmnuFaxDocument.Click += new System.EventHandler(this.tbbtnFaxDocument_Click);
            // 
            // tbbtnFaxSplit
            // 
            this.tbbtnFaxSplit = new System.Windows.Forms.ToolStripSplitButton();
            this.tbDisplay.Items.Insert(23, this.tbbtnFaxSplit);
            this.tbbtnFaxSplit.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                                                                                                   this.tbmnuFaxSelection,
                                                                                                   this.tbmnuFaxDocument});
            this.tbbtnFaxSplit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tbbtnFaxSplit.Image = this.imageList1.Images[3];
            this.tbbtnFaxSplit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tbbtnFaxSplit.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tbbtnFaxSplit.Name = "tbbtnFax";
            this.tbbtnFaxSplit.Size = new System.Drawing.Size(40, 28);
            if (vfaxall == 1)
            {
                this.tbbtnFaxSplit.Text = "Fax Document";
                this.tbbtnFaxSplit.ToolTipText = "Fax Document";
            }
            else
            {
                this.tbbtnFaxSplit.Text = "Fax Selection";
                this.tbbtnFaxSplit.ToolTipText = "Fax Selection";
            }
            this.tbbtnFaxSplit.ButtonClick += new System.EventHandler(tbbtnFaxSplit_Click);
        }

        private void tbbtnFaxSplit_Click(object sender, System.EventArgs e)
        {
            int vfaxall = QuaneRo.RegEdit.GetSetting("HKEY_CURRENT_USER\\SOFTWARE\\ElviRa\\DbWebQ\\Settings", "FaxAll", 1);
            // The stored choice is read at click time, so the action follows the last menu item
            // the user picked.
            if (vfaxall == 1) FaxClient(false); else FaxClient(true);
        }

        private void tbbtnFax_Click(object sender, System.EventArgs e)
        {
            // The plain fax button serves both server faxing and client faxing of text documents.
            // The client path always sends the whole document.
            if (m_dbinisettings.FaxType.ToUpper() == "SERVER") FaxServer(); else FaxClient(false);
        }

        private void tbbtnFaxSelection_Click(object sender, System.EventArgs e)
        {
            // Faxes the selection, then stores 0 in FaxAll so the main part of the split button
            // repeats the selection fax.
            FaxClient(true);
            QuaneRo.RegEdit.SaveSetting("HKEY_CURRENT_USER\\SOFTWARE\\ElviRa\\DbWebQ\\Settings", "FaxAll", 0);
            if (tbbtnFaxSplit != null)
            {
                tbbtnFaxSplit.Text = "Fax Selection";
                tbbtnFaxSplit.ToolTipText = "Fax Selection";
            }
        }

        private void tbbtnFaxDocument_Click(object sender, System.EventArgs e)
        {
            // Faxes the whole document, then stores 1 in FaxAll and resets the label.
            FaxClient(false);
            QuaneRo.RegEdit.SaveSetting("HKEY_CURRENT_USER\\SOFTWARE\\ElviRa\\DbWebQ\\Settings", "FaxAll", 1);
            if (tbbtnFaxSplit != null)
            {
                tbbtnFaxSplit.Text = "Fax Document";
                tbbtnFaxSplit.ToolTipText = "Fax Document";
            }
        }

        private void LoadMailStandardButton()
        {
            this.tbbtnMail = new System.Windows.Forms.ToolStripButton();
            // Index 22 puts mail just before fax, whose insert at 23 follows.
            this.tbDisplay.Items.Insert(22, this.tbbtnMail);
            this.tbbtnMail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tbbtnMail.Image = this.imageList1.Images[2];
            this.tbbtnMail.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tbbtnMail.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tbbtnMail.Name = "tbbtnMail";
            this.tbbtnMail.Size = new System.Drawing.Size(28, 28);
            this.tbbtnMail.Text = "EMail Document";
            this.tbbtnMail.ToolTipText = "EMail Document";
            this.tbbtnMail.Click += new System.EventHandler(this.tbbtnMail_Click);
        }

        private void LoadFaxButton()
        {
            // The server fax type is checked before blob type, so server faxing always uses the
            // plain button. Client faxing uses the split button unless the document is text.
            if (m_dbinisettings.FaxType.ToUpper() == "SERVER")
            {
                LoadFaxStandardButton();
            }
            else if (m_blobtype == 3)
            {
                LoadFaxStandardButton();
            }
            else LoadFaxSplitButton();
        }

        private void LoadMailSplitButton()
        {
            // EmailAll works like PrintAll for the label: 1 means "EMail Document", and any other
            // value "EMail Selection".
            int vmailall = QuaneRo.RegEdit.GetSetting("HKEY_CURRENT_USER\\SOFTWARE\\ElviRa\\DbWebQ\\Settings", "EmailAll", 1);
            // 
            // tbmnuMailSelection
            // 
            this.tbmnuMailSelection = new System.Windows.Forms.ToolStripMenuItem();
            this.tbmnuMailSelection.Name = "tbmnuMailSelection";
            this.tbmnuMailSelection.Size = new System.Drawing.Size(176, 22);
            this.tbmnuMailSelection.Text = "EMail Selection";
            this.tbmnuMailSelection.Click += new System.EventHandler(this.tbbtnMailSelection_Click);
            // 
            // tbmnuMailDocument
            // 
            this.tbmnuMailDocument = new System.Windows.Forms.ToolStripMenuItem();
            this.tbmnuMailDocument.Name = "tbmnuMailDocument";
            this.tbmnuMailDocument.Size = new System.Drawing.Size(176, 22);
            this.tbmnuMailDocument.Text = "EMail Document";
            this.tbmnuMailDocument.Click += new System.EventHandler(this.tbbtnMailDocument_Click);
            // 
            // tbbtnMailSplit
            // 
            this.tbbtnMailSplit = new System.Windows.Forms.ToolStripSplitButton();
            this.tbDisplay.Items.Insert(22, this.tbbtnMailSplit);
            this.tbbtnMailSplit.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                                                                                                     this.tbmnuMailSelection,
                                                                                                     this.tbmnuMailDocument});
            this.tbbtnMailSplit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tbbtnMailSplit.Image = this.imageList1.Images[2];
            this.tbbtnMailSplit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tbbtnMailSplit.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tbbtnMailSplit.Name = "tbbtnMail";
            this.tbbtnMailSplit.Size = new System.Drawing.Size(40, 28);
            if (vmailall == 1)
            {
                this.tbbtnMailSplit.Text = "EMail Document";
                this.tbbtnMailSplit.ToolTipText = "EMail Document";
            }
            else
            {
                this.tbbtnMailSplit.Text = "EMail Selection";
                this.tbbtnMailSplit.ToolTipText = "EMail Selection";
            }
            this.tbbtnMailSplit.ButtonClick += new System.EventHandler(tbbtnMailSplit_Click);
        }

        private void LoadMailButton()
        {
            // Three cases get the plain button: server email, text documents, and blob types for
            // which emailtopdfenabled is true. Only the remaining client image case gets the split
            // button.
            if (m_dbinisettings.EmailType.ToUpper() == "SERVER")
            {
                LoadMailStandardButton();
            }
            else if (m_blobtype == 3)
            {
                // safe text output format
                LoadMailStandardButton();
            }
            else if (emailtopdfenabled(m_blobtype))
            {
                LoadMailStandardButton();
            }
            else LoadMailSplitButton();
        }

        private void tbbtnMailDocument_Click(object sender, System.EventArgs e)
        {
            // The Document menu item calls EmailClient(false) and stores 1 in EmailAll.
            EmailClient(false);
            QuaneRo.RegEdit.SaveSetting("HKEY_CURRENT_USER\\SOFTWARE\\ElviRa\\DbWebQ\\Settings", "EmailAll", 1);
            if (tbbtnMailSplit != null)
            {
                tbbtnMailSplit.Text = "EMail Document";
                tbbtnMailSplit.ToolTipText = "EMail Document";
            }
        }

        private void tbbtnMailSelection_Click(object sender, System.EventArgs e)
        {
            // The Selection menu item calls EmailClient(true) and stores 0 in EmailAll.
            EmailClient(true);
            QuaneRo.RegEdit.SaveSetting("HKEY_CURRENT_USER\\SOFTWARE\\ElviRa\\DbWebQ\\Settings", "EmailAll", 0);
            if (tbbtnMailSplit != null)
            {
                tbbtnMailSplit.Text = "EMail Selection";
                tbbtnMailSplit.ToolTipText = "EMail Selection";
            }
        }

        private void tbbtnMailSplit_Click(object sender, System.EventArgs e)
        {
            try
            {
                // A failed repaint request is ignored, so the email action below still runs.
                if (tbbtnMailSplit != null) tbbtnMailSplit.Invalidate();
            }
            catch
            {
            }
            int vmailall = QuaneRo.RegEdit.GetSetting("HKEY_CURRENT_USER\\SOFTWARE\\ElviRa\\DbWebQ\\Settings", "EmailAll", 1);
            // With EmailAll at 1 the main part calls EMailDocument, which is not the
            // EmailClient(false) call made by the Document menu item. Any other value runs
            // EmailClient(true).
            if (vmailall == 1) EMailDocument(); else EmailClient(true);
        }

        private void tbbtnMail_Click(object sender, System.EventArgs e)
        {
            try
            {
                // The same ignored repaint as the split button, before the plain button's action.
                if (tbbtnMail != null) tbbtnMail.Invalidate();
            }
            catch
            {
            }
            // startup / no setting expected will be document
            EMailDocument();
        }

        private void SetAnnotationTextListControls(bool visible)
        {
            // Blob type 3 uses the text viewer rules, and every other type the image viewer rules.
            if (m_blobtype == 3) SetAnnotationTextListControlsTextViewer(visible); else SetAnnotationTextListControlsImageViewer(visible);
        }

        /// <summary>
        /// Three cases collapse the list pane and hide the list: a hide request, annotations
        /// disabled, or the display button unchecked. Otherwise the method does not make the pane
        /// or list visible itself; it enables timer2 and refills the list.
        /// </summary>
        private void SetAnnotationTextListControlsTextViewer(bool visible)
        {
            // text viewer will only remove the annotation list and associate controls it will allow the list to be always associated
            // with any text view 
            if (visible == false)
            {
                splitContainer1.Panel2Collapsed = true;
                lvAnnotations.Visible = false;
                return;
            }
            // decide on item visibility - for text, only text annotations
            if (AnnotationsEnabled() == false)
            {
                splitContainer1.Panel2Collapsed = true;
                lvAnnotations.Visible = false;
                return;
            }
            if (tbbtnDisplayAnnotations.Checked == false)
            {
                splitContainer1.Panel2Collapsed = true;
                lvAnnotations.Visible = false;
                return;
            }
            timer2.Enabled = true;
            // we are changing the element state, now update the right list which will store the values
            UpdateAnnotListView();
        }

        /// <summary>
        /// The image viewer checks the same conditions as the text viewer, but which toggle counts
        /// depends on the mode. Graphical mode needs the annotation table button checked, and other
        /// modes need the display button checked.
        /// </summary>
        private void SetAnnotationTextListControlsImageViewer(bool visible)
        {
            if (visible == false)
            {
                splitContainer1.Panel2Collapsed = true;
                lvAnnotations.Visible = false;
                return;
            }
            // decide on item visibility
            if (AnnotationsEnabled() == false)
            {
                splitContainer1.Panel2Collapsed = true;
                lvAnnotations.Visible = false;
                return;
            }
            if (GraphicalAnnotationsMode())
            {
                if (tbbtnAnnotationTable.Checked == false)
                {
                    splitContainer1.Panel2Collapsed = true;
                    lvAnnotations.Visible = false;
                    return;
                }
            }
            else
            {
                if (tbbtnDisplayAnnotations.Checked == false)
                {
                    splitContainer1.Panel2Collapsed = true;
                    lvAnnotations.Visible = false;
                    return;
                }
            }
            // As in the text variant, passing all checks only enables timer2 and refills the list.
            timer2.Enabled = true;
            // we are changing the element state, now update the right list which will store the values
            UpdateAnnotListView();
        }

        // screen utilities

        private void RefreshVisibleAnnotListView()
        {
            // The list is refilled only while it is visible, so hidden lists are not rebuilt.
            if (lvAnnotations.Visible) UpdateAnnotListView();
        }

        private void UpdateAnnotListView()
        {
            // i indexes every record, deleted ones included, and j numbers only the rows shown,
            // starting at 1. Each row's Tag keeps i as text, so a row maps back to its place in
            // m_annotations.Annotations. For records A, B (deleted), C the rows are "1" with tag
            // "0" and "2" with tag "2".
            int i = 0;
            int j = 1;
            // BeginUpdate and EndUpdate hold repaints while the list is cleared and refilled.
            lvAnnotations.BeginUpdate();
            lvAnnotations.Items.Clear();

            foreach (DocumentAnnotation vrecord in m_annotations.Annotations)
            {
                if (vrecord.IsDeleted == false)
                {
                    ListViewItem item = lvAnnotations.Items.Add(j.ToString());
                    item.Tag = i.ToString();
                    // The subitems follow the column order set in BuildAnnotListColumns: date,
                    // time, user, then description text.
                    item.SubItems.Add(vrecord.GraphicalData.Date);
                    item.SubItems.Add(vrecord.GraphicalData.Time);
                    item.SubItems.Add(vrecord.GraphicalData.UserData);
                    item.SubItems.Add(vrecord.GraphicalData.Text);
                    float fsize = (float)8.25;
                    item.Font = new Font("Arial", fsize, FontStyle.Regular);
                    j++;
                }
                i++;
            }
            lvAnnotations.EndUpdate();
        }

        private void BuildAnnotListColumns()
        {
            // When annotations are disabled, the existing columns are left in place and none are
            // added.
            if (AnnotationsEnabled() == false) return;
            lvAnnotations.Columns.Clear();
            System.Windows.Forms.ColumnHeader col;
            int vwidth = 0;
            string vstr = "";

            // Each column's width is read from the value "<stem>_Width" under this key, with 120
            // passed on every call. The stem is also stored in the column's Tag.
            String rgbkeypath = "HKEY_CURRENT_USER\\Software\\ElviRa\\DbWebQ\\MainForm\\AnnotationListColumns\\";
            String svaluename = "";
            vstr = "AnnotIndex";
            svaluename = vstr + "_Width";
            vwidth = QuaneRo.RegEdit.GetSetting(rgbkeypath, svaluename, 120);
            // The first column holds the 1-based row number from UpdateAnnotListView, not the
            // record index stored in the row Tag.
            col = this.lvAnnotations.Columns.Add("Number", vwidth, HorizontalAlignment.Left);
            col.Tag = vstr;

            vstr = "Date";
            svaluename = vstr + "_Width";
            vwidth = QuaneRo.RegEdit.GetSetting(rgbkeypath, svaluename, 120);
            col = this.lvAnnotations.Columns.Add("Create Date", vwidth, HorizontalAlignment.Left);
            col.Tag = vstr;

            vstr = "Time";
            svaluename = vstr + "_Width";
            vwidth = QuaneRo.RegEdit.GetSetting(rgbkeypath, svaluename, 120);
            col = this.lvAnnotations.Columns.Add("Create Time", vwidth, HorizontalAlignment.Left);
            col.Tag = vstr;

            vstr = "UserName";
            svaluename = vstr + "_Width";
            vwidth = QuaneRo.RegEdit.GetSetting(rgbkeypath, svaluename, 120);
            col = this.lvAnnotations.Columns.Add("User Name", vwidth, HorizontalAlignment.Left);
            col.Tag = vstr;

            vstr = "Description";
            svaluename = vstr + "_Width";
            vwidth = QuaneRo.RegEdit.GetSetting(rgbkeypath, svaluename, 120);
            col = this.lvAnnotations.Columns.Add("Description", vwidth, HorizontalAlignment.Left);
            col.Tag = vstr;
        }

        private void SetAnnotationHeader()
        {
            // we now have the display items - set annotation header
            if (dbBlobDisplay1 != null) dbBlobDisplay1.DisplayHeader = m_dbinisettings.AnnotationHeader;
            // Each display that exists gets the header text from the ini settings; a null display
            // is skipped.
            if (dbBlobDisplay2 != null) dbBlobDisplay2.DisplayHeader = m_dbinisettings.AnnotationHeader;
        }

        private void SetEmailToolbarButton()
        {
            // Only one of tbbtnMail and tbbtnMailSplit is created per load, so both are
            // null-checked.
            LoadMailButton();
            // the email button has been loaded - bind it to the email control function
            if (tbbtnMail != null) tbbtnMail.Enabled = (m_dbinisettings.EmailEnabled && ((m_perms & 4096) > 0));
            // Email needs both the ini switch and bit 4096 set in m_perms.
            if (tbbtnMailSplit != null) tbbtnMailSplit.Enabled = (m_dbinisettings.EmailEnabled && ((m_perms & 4096) > 0));
        }

        private void SetFaxToolbarButton()
        {
            LoadFaxButton();
            // the fax button has been loaded - bind it to the fax control function
            if (tbbtnFax != null) tbbtnFax.Enabled = (m_dbinisettings.FaxEnabled && ((m_perms & 4096) > 0));
            // Fax is gated by the same permission bit 4096 as email, together with its own ini
            // switch.
            if (tbbtnFaxSplit != null) tbbtnFaxSplit.Enabled = (m_dbinisettings.FaxEnabled && ((m_perms & 4096) > 0));
        }

        private void SetPrintToolbarButton()
        {
            LoadPrintButton();
            // the print button has been loaded - bind it to the print control function
            if (tbbtnPrint != null) tbbtnPrint.Enabled = m_dbinisettings.PrintEnabled;
            // Print depends only on the ini switch, with no permission bit.
            if (tbbtnPrintSplit != null) tbbtnPrintSplit.Enabled = m_dbinisettings.PrintEnabled;
        }

        /// <summary>
        /// This only ever turns the display toggle on, when annotations are enabled and display is
        /// set in the ini. It never clears it.
        /// </summary>
        private void OnLoadDisplayAnnotations()
        {
            // set initial display of annotations - if standard fqannot - always show - stay in sync !
            if (AnnotationsEnabled() && m_dbinisettings.AnnotationsDisplay) tbbtnDisplayAnnotations.Checked = true;
        }

        private bool GraphicalAnnotationsMode()
        {
            // Text documents never use graphical mode, whatever the AnnotationsGraphical setting
            // says.
            if (m_blobtype == 3) return false; else return m_dbinisettings.AnnotationsGraphical;
        }
    }
}

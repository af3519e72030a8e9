/*
 * Drives the batch viewer's toolbar, page display and server lookup. tbmMain_ToolClick sends each
 * toolbar or menu key to its action. LoadPage shows the current page's front and back images and
 * then refreshes the grid and button states through BatchStateEnable. ExecuteLookup sends the
 * grid's non-empty field values to the lookup server and reads back a result file.
 * ProcessLookupResults uses GetLookupValidStatus, AddDataRow and AddDropDown to write the returned
 * defaults into the document's destination fields and to build drop-downs for fields that got more
 * than one value. The methods share form state such as document, page, _scanImage, _pageIndex and
 * lookupDropDowns.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Printing;

using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;

using DBQuery.Common;
using DBQuery.BusinessEntity;
using DbCapRemote;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;

using DbImageViewer;
using ZALBEREN.ProfileUtilities;

using DbScanner.BusinessEntities;
using DbScanner.Helpers;

using DbAcquire;

using SyriRia;

using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common;

namespace DbScanner
{
    public partial class frmViewBatch : Form
    {
        private void ShowSinglePage(Boolean isMenuClick)
        {
            ToolsCollectionBase tools = tbmMain.Tools;
            StateButtonTool tbiToggle = tools["tbiToggle"] as StateButtonTool;
            ButtonTool tbiFrontAndBack = tools["tbiFrontAndBack"] as ButtonTool;
            ButtonTool tbiViewPageFront = tools["tbiFront"] as ButtonTool;
            ButtonTool tbiRotateLeft = tools["tbiRotateLeft"] as ButtonTool;
            ButtonTool tbiRotateRight = tools["tbiRotateRight"] as ButtonTool;
            ButtonTool tbiRotateLeftMenu = tools["mniRotateLeft"] as ButtonTool;
            ButtonTool tbiRotateRightMenu = tools["mniRotateRight"] as ButtonTool;
            // ToolClick events are switched off until the end of the method, so that setting
            // Checked and the changes made by ToggleImage and UpdateButtonState do not re-enter
            // tbmMain_ToolClick. They are switched back on only after all the updates are done.
            tbmMain.EventManager.SetEnabled(ToolbarEventIds.ToolClick, false);

            // Only the menu entry checks the toggle button before toggling. The toolbar button
            // passes false.
            if (isMenuClick)
            {
                tbiToggle.Checked = true;
            }

            ToggleImage();
            UpdateButtonState();
            tbmMain.EventManager.SetEnabled(ToolbarEventIds.ToolClick, true);
        }

        #region Methods

        /// <summary>
        /// Shows the page at _pageIndex, which is 1-based, so index 1 reads Pages[0]. Both viewers
        /// are closed before either side is loaded, and a side with no file name is hidden. A
        /// document with no pages ends in ClearImage and then either the next page or closing the
        /// form.
        /// </summary>
        private void LoadPage()
        {
            _frontName = string.Empty;
            _backName = string.Empty;
            if (document != null && document.Pages.Count > 0)
            {
                _pageCount = document.Pages.Count;
                page = document.Pages[_pageIndex - 1];
                _scanImage = page.ScanImage;

                imvFront.CloseImage();
                imvBack.CloseImage();

                if (!String.IsNullOrEmpty(_scanImage.FrontFileName))
                {
                    // Image paths are built as batchDir\batch.Name\file. For example, a batch "B1"
                    // and a front file "p1.tif" give batchDir\B1\p1.tif.
                    _frontName = batchDir + "\\" + batch.Name + "\\" + _scanImage.FrontFileName;
                    imvFront.Visible = true;
                    imvFront.FileName = _frontName;
                    imvFront.Rotation = GetRotationEnumValue(_scanImage.FrontRotation);
                    imvFront.RefreshImage();
                }
                else
                {
                    imvFront.Visible = false;
                }
                if (!String.IsNullOrEmpty(_scanImage.BackFileName) )
                {
                    _backName = batchDir + "\\" + batch.Name + "\\" + _scanImage.BackFileName;
                    // The second split panel is shown only when the page has a back image, so a
                    // one-sided page fills the whole window with the front.
                    splitContainer1.Panel2Collapsed = false;
                    imvBack.Visible = true;
                    imvBack.FileName = _backName;
                    imvBack.Rotation = GetRotationEnumValue(_scanImage.BackRotation);
                    imvBack.RefreshImage();
                }
                else
                {
                    imvBack.Visible = false;
                    splitContainer1.Panel2Collapsed = true;
                }

                EnableActionButton(true);
            }
            else
            {
                ClearImage();
                // In Batch mode with more than one document, and while documentIndex is below the
                // document count, an empty document is skipped by moving on. In every other case
                // the form closes.
                if (viewImageMode == ViewImageMode.Batch &&
                    (batch.Documents.Count > 1) && (documentIndex < batch.Documents.Count))
                {
                    GotoNextPage();
                }
                else
                {
                    this.Close();
                }
                // Returns early, so the status, caption and grid updates below never run against a
                // _scanImage from an empty document.
                return;
            }

            if (!String.IsNullOrEmpty(_scanImage.BackFileName))
            {
                this.tbmMain.Tools["tbiFrontAndBack"].SharedProps.Enabled = true;
            }

            UpdateStatusbar();
            UpdateWindowCaption();
            UpdateNextPrevious();
            // BuildGrid has to run before BatchStateEnable, because that method reads
            // gvwTableDetail.Rows.Count to enable OK, Cancel and Validate.
            BuildGrid(document);

            BatchStateEnable();

            // A duplex page starts in front-and-back view with both state buttons checked and the
            // duplex icon set. A single-sided page turns off both the toggle and the
            // front-and-back buttons.
            if (!String.IsNullOrEmpty(_scanImage.BackFileName))
            {
                SetStateButtonChecked(new string[] { "tbiFrontAndBack", "mniViewPageFrontBack" }, true);
                StateButtonTool tbiFrontAndBack = this.tbmMain.Tools["tbiFrontAndBack"] as StateButtonTool;
                StateButtonTool mniFrontAndBack = this.tbmMain.Tools["mniViewPageFrontBack"] as StateButtonTool;
                tbiFrontAndBack.SharedProps.AppearancesLarge.Appearance.Image = DbScanner.Properties.Resources.duplex_doc_one_or_both_sides24_2;
                mniFrontAndBack.SharedProps.AppearancesSmall.Appearance.Image = DbScanner.Properties.Resources.duplex_doc_one_or_both_sides24_2;
                this.tbmMain.Tools["tbiFrontAndBack"].SharedProps.Enabled = true;
            }
            else
            {
                this.tbmMain.Tools["tbiToggle"].SharedProps.Enabled = false;
                this.tbmMain.Tools["tbiFrontAndBack"].SharedProps.Enabled = false;
            }
        }

        #endregion Methods

        /// <summary>
        /// Sets which actions are enabled from the batch state, the current toolbar mode
        /// (ToolbarName and toolName) and the profile's tag validation type. Later steps override
        /// earlier ones: image review and a Validated batch turn lookup off, and an empty grid
        /// turns Validate off.
        /// </summary>
        public void BatchStateEnable()
        {
            bool tagValidationEnable = false;
            bool lookupEnable = false;
            // Convert, relegate and delete are enabled only when the document has pages and the
            // batch is Unchecked, Invalid or Reviewed.
            if (this.document != null && this.document.Pages.Count > 0)
            {
                if (this.batch.State == BatchState.Unchecked || this.batch.State == BatchState.Invalid || this.batch.State == BatchState.Reviewed)
                    tagValidationEnable = true;
            }

            this.tbmMain.Tools["tbiConvertToDocument"].SharedProps.Enabled = tagValidationEnable;
            this.tbmMain.Tools["tbiRelegateToPreDoc"].SharedProps.Enabled = tagValidationEnable;
            this.tbmMain.Tools["tbiDelete"].SharedProps.Enabled = tagValidationEnable;

            // The flag is reused here to mean whether Validate is offered in tag validation mode.
            tagValidationEnable = false;

            if (this.ToolbarName == "tbiTagValidation")
            {
                if (this.batch.State != BatchState.Validated) tagValidationEnable = true;
                // Lookup is offered for Auto or Both validation. For Manual validation it is
                // offered only when the destination is a DbArchive whose archive definition exists
                // on the server.
                if ((this.batch.Profile.TagValidation == TagValidationType.Auto || this.batch.Profile.TagValidation == TagValidationType.Both))
                    lookupEnable = true;
                else if(this.batch.Profile.TagValidation == TagValidationType.Manual && this.document.DestinationType == DestinationType.DbArchive && DbScannerHelper.ArchiveDefExists(DbScannerHelper.m_handleServer, this.document.DestinationName) == true)
                {
                    lookupEnable = true;
                }
            }
            // The Manual branch in this else-if applies whatever toolName is, so a Manual
            // DbArchive destination with a definition enables lookup in any mode. Only the image
            // review and Validated checks below can then turn it off.
            if (this.toolName == "tbiViewImage" && this.batch.State != BatchState.Validated
                && (this.batch.Profile.TagValidation == TagValidationType.Auto || this.batch.Profile.TagValidation == TagValidationType.Both))
            {
                lookupEnable = true;
            }
            else if (this.batch.Profile.TagValidation == TagValidationType.Manual && this.document.DestinationType == DestinationType.DbArchive && DbScannerHelper.ArchiveDefExists(DbScannerHelper.m_handleServer, this.document.DestinationName) == true)
            {
                lookupEnable = true;
            }

            if (toolName == "tbiImageReview")
                lookupEnable = false;

            if (this.batch.State == BatchState.Validated)
                lookupEnable = false;

            // With an Indeterminate destination, Validate is shown only in image review. Otherwise
            // it is shown when tag validation allows it or in image review. For example,
            // ToolbarName "tbiTagValidation" with an Unchecked batch shows and enables it.
            if (this.document.DestinationType == DestinationType.Indeterminate)
                this.tbmMain.Tools["tbiValidate"].SharedProps.Visible = toolName == "tbiImageReview";
            else
                this.tbmMain.Tools["tbiValidate"].SharedProps.Visible = tagValidationEnable || toolName == "tbiImageReview";
            this.tbmMain.Tools["tbiValidate"].SharedProps.Enabled = tagValidationEnable || toolName == "tbiImageReview";

            this.tbmMain.Tools["tbiExecuteLookup"].SharedProps.Visible = lookupEnable;
            this.tbmMain.Tools["tbiExecuteLookup"].SharedProps.Enabled = lookupEnable;

            // A Checked batch can no longer be rescanned. A Validated batch also loses rotation
            // but keeps next and previous enabled, although UpdateNextPrevious then has the final
            // say.
            if (this.batch.State == BatchState.Checked)
            {
                this.tbmMain.Tools["tbiRescan"].SharedProps.Enabled = false;
            }
            else if (this.batch.State == BatchState.Validated)
            {
                this.tbmMain.Tools["tbiRescan"].SharedProps.Enabled = false;
                this.tbmMain.Tools["tbiRotateLeft"].SharedProps.Enabled = false;
                this.tbmMain.Tools["tbiRotateRight"].SharedProps.Enabled = false;

                this.tbmMain.Tools["tbiNext"].SharedProps.Enabled = true;
                this.tbmMain.Tools["tbiPrevious"].SharedProps.Enabled = true;
            }

            UpdateNextPrevious();
            // An empty grid disables OK, Cancel and Validate, even where the steps above enabled
            // Validate.
            if (this.gvwTableDetail.Rows.Count == 0)
            {
                btnOK.Enabled = btnCancel.Enabled = false;
                this.tbmMain.Tools["tbiValidate"].SharedProps.Enabled = false;
            }
            else
                btnOK.Enabled = btnCancel.Enabled = true;
         }

        /// <summary>
        /// Returns true once a file has been opened or the page list has been built. For the three
        /// listed blob type codes, it shows a message instead when the length is zero. Any other
        /// blob type goes straight to CreatePageList.
        /// </summary>
        public bool ProcessImageContainer()
        {
            string imgFileName = string.Empty;
            int length = 0;
            bool flag = false;

            if ((_blobType == -2147483392) ||
                (_blobType == -2147483393) ||
                (_blobType == -2147483391))
            {
                if (length == 0)
                {
                    MessageBoxEx.ShowInformationMessage("Cannot access BLOB", "DBArchive");
                }
                else
                {
                    OpenFile(imgFileName);
                    flag = true;
                }
            }
            else
            {
                CreatePageList();
                flag = true;
            }

            return flag;
        }

        /// <summary>
        /// Toolbar and menu keys for the same action share one case. Where a method takes a flag,
        /// such as FitInWindow, FitWidth or ShowSinglePage, it is true only for the menu key.
        /// Several keys are accepted but do nothing.
        /// </summary>
        private void tbmMain_ToolClick(object sender, ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "mniAbout":
                    break;
                case "mniClose":
                    this.Close();
                    break;
                case "tbiZoomOut":
                case "mniZoomOut":
                    ZoomOut();
                    _isZoomIn = false;
                    break;
                case "tbiZoomIn":
                case "mniZoomIn":
                    ZoomIn();
                    _isZoomIn = true;
                    break;
                case "tbiZoom100":
                case "mniZoom100":
                    Zoom100();
                    break;
                case "mniFitAll":
                case "tbiFitPage":
                    FitInWindow(e.Tool.Key == "mniFitAll");
                    break;
                case "mniFitWidth":
                case "tbiFitWidth":
                    FitWidth(e.Tool.Key == "mniFitWidth");
                    break;
                case "tbiRotateLeft":
                case "mniRotateLeft":
                    RotatePageLeft();
                    break;
                case "tbiRotateRight":
                case "mniRotateRight":
                    RotatePageRight();
                    break;
                case "tbiToggle":
                case "mniTogglePage":
                    ToggleImage();
                    break;
                case "tbiFrontAndBack":
                case "mniViewPageFrontBack":
                    // Front-and-back view is a toggle: each click flips m_isFrontBack and redraws
                    // with the new value.
                    m_isFrontBack = !m_isFrontBack;
                    ShowDualPage(m_isFrontBack);
                    break;
                case "tbiFront":
                case "mniViewPageFront":
                    ShowSinglePage(e.Tool.Key == "mniViewPageFront");
                    break;
                case "tbiNext":
                case "mniNextPage":
                    GotoNextPage();
                    break;
                case "tbiPrevious":
                case "mniPreviousPage":
                    GotoPreviousPage();
                    break;
                case "tbiFirst":
                    GotoFirstPage();
                    break;
                case "tbiLast":
                    GotoLastPage();
                    break;
                case "tbiAnnotationTable":
                case "mniAnnotationTable":
                    break;
                case "tbiDisplayAnnotation":
                case "mniDisplayAnnotations":
                    break;
                case "tbiInsertAnnotation":
                case "mniInsertAnnotation":
                    InsertAnnotationCommand();
                    break;
                case "mniEdit":
                    break;
                case "mniPageSetup":
                    psdPreview.Document = pd;
                    psdPreview.ShowDialog();
                    break;
                case "tbiPrint":
                case "mniPrint":
                    Print();
                    break;
                case "mniExportAnnotation":
                    break;
                case "tbcAnnotationMode":
                    SelectOnlyMode();
                    break;
                case "tbcSaveAnnotation":
                case "mniSave":
                    break;
                case "tbcZoomMode":
                    SetGraphicZoomMode();
                    break;
                case "tbiRescan":
                    // Only the front side is rescanned. The front viewer is closed first, then the
                    // front file's thumbnail under batch.Path is deleted, and the page is
                    // rescanned into that same path through the front viewer.
                    imvFront.CloseImage();
                    DeleteThumbnail(this.batch.Path + "\\" + _scanImage.FrontFileName);
                    DbScannerHelper.RescanImage(parentIA, false, page, true, batch.Path + "\\" + _scanImage.FrontFileName, imvFront);
                    break;
                case "tbiConvertToDocument":
                    this.ConvertToDocument();
                    break;
                case "tbiRelegateToPreDoc":
                    this.RelegateToPreDoc();
                    break;
                case "tbiDelete":
                case "mniDelete":
                    DeletePageGetLock(page);
                    break;
                case "tbiExecuteLookup":
                    // Runs the lookup only if the button is visible or enabled and the document
                    // has not already passed lookup. Passing true suppresses the message about
                    // multiple returned values.
                    if (((tbmMain.Tools["tbiExecuteLookup"].SharedProps.Visible == true) 
                        || (tbmMain.Tools["tbiExecuteLookup"].SharedProps.Enabled == true))
                        && (!this.document.LookupPassed)) 
                        ExecuteLookup(true);
                    break;
                case "tbiAbort":
                    abort = true;
                    Close();
                    break;
                case "tbiValidate":
                    // In image review mode, Validate just closes the form and validation is not
                    // run.
                    if (toolName == "tbiImageReview")
                    {
                        this.Close();
                        break;
                    }
                    Validate("tbiValidate");
                    break;
            }

        }

        /// <summary>
        /// Adds one row built from tab-separated text, creating columns C{n} (1-based) as needed.
        /// For example, a table with one column and the text "a\tb\tc" gains columns C2 and C3 and
        /// gets the row a, b, c. An empty table gets C1 first.
        /// </summary>
        private void AddDataRow(DataTable dt, string s)
        {
            string[] lists = s.Split(new char[] { '\t' });
            int i;
            if(lists.Length>dt.Columns.Count)
            {
                for (i = dt.Columns.Count; i < lists.Length; i++)
                {
                    dt.Columns.Add("C" + (i+1));
                }
            }
            DataRow row = dt.NewRow();
            for (i = 0; i < lists.Length; i++)
            {
                row[i] = lists[i];
            }
            dt.Rows.Add(row);
        }

        /// <summary>
        /// The first column is both the value and the display member, and headers are hidden.
        /// Dictionary.Add throws if name is already a key, so each field can have only one
        /// drop-down per lookup.
        /// </summary>
        private void AddDropDown(Dictionary<string, UltraDropDown> ddDict, DataTable dt, string name)
        {
            UltraDropDown d = new UltraDropDown();
            d.DataSource = dt;
            d.ValueMember = dt.Columns[0].ColumnName;
            d.DisplayMember = d.ValueMember;
            d.DisplayLayout.PerformAutoResizeColumns(false, PerformAutoSizeType.VisibleRows);
            d.DisplayLayout.Bands[0].ColHeadersVisible = false;

            ddDict.Add(name, d);
        }

        /// <summary>
        /// Looks for the status line and returns 1 only when its first colon-separated part is "1";
        /// otherwise it returns 0. For example, "\fVALID:1:ok" gives 1 with reason "ok", and
        /// "VALID:0:Bad tag" gives 0 with "Bad tag". With no status line it returns 0 and an empty
        /// reason.
        /// </summary>
        private int GetLookupValidStatus(string[] lines, ref string failReason)
        {
            bool first = false;
            int n = 0;
            string info = "";

            n = 0;
            while (n < lines.Length)
            {
                if (!first)
                {
                    first = true;
                    // Only the first line examined may carry the form-feed prefix. "\fVALID:" is
                    // seven characters long, which is why Substring(7) is used. Once the first
                    // line is passed, later lines are matched on "VALID:" without the form feed,
                    // case-insensitively.
                    if ((lines[n] == "\x0c") || !lines[n].ToUpper().StartsWith("\x0cVALID:")) { n++; continue; }
                    info = lines[n].Substring(7);
                    break;
                }
                else
                {
                    if (lines[n].ToUpper().StartsWith("VALID:"))
                    {
                        info = lines[n].Substring(6);
                        break;
                    }
                }
                n++;
            }

            if (info == "")
            {
                failReason = "";
                return 0;
            }

            // Split(':') keeps only the second part as the reason, so "0:a:b" gives the reason
            // "a".
            string[] linel = info.Split(':');
            if (linel.Length > 1)
            {
                failReason = linel[1];
            }
            else
            {
                failReason = "";
            }
            if (linel[0] != "1")
            {
                return (0);
            }
            return (1);
        }

        /// <summary>
        /// Returns false without parsing when the input is null or empty, when the dictionary is
        /// null, or when the status line is not valid. In that last case it shows the decoded
        /// reason, or a generic message if there is none. On success, fields in the destination's
        /// document type decide whether values are UTF-8 decoded or converted as dates.
        /// </summary>
        private bool ProcessLookupResults(string[] lines, Dictionary<string, UltraDropDown> ddDict, ref string reason)
        {
            bool first = false;
            int n = 0;
            string[] d = new string[2];
            DestinationField df = null; ;
            DataTable dt = new DataTable();
            DocumentType doc;
            bool resultOk = false;
            bool unicodeField = false;

            if (lines == null) return false;
            if (lines.Length < 1) return false;
            if (ddDict == null) return false;

            doc = DbScannerHelper.BuildDocumentTypeField(document.DestinationName);

            resultOk = GetLookupValidStatus(lines, ref reason) == 1;

            reason = DbLoginIf.DeUTF8(reason);
            if (!resultOk)
            {

                if (reason != "")
                {
                    MessageBoxEx.ShowErrorMessage(reason, Application.ProductName);
                }
                else
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("MSG_ERR_FAIL_VALIDATION"), Application.ProductName);
                }
                return (false);
            }
            // Parses "name:value" lines until the first line that starts with a form feed. That
            // line sets first, and the next pass takes the else branch, which flushes the pending
            // field and stops. Stripping the prefix and decrementing n only sends control to that
            // else branch.
            while (n < lines.Length)
            {
                if (!first)
                {
                    if (lines[n].StartsWith("\x0c"))
                    {
                        first = true;
                        if (lines[n] != "\x0c")
                        {
                            lines[n] = lines[n].Remove(0, 1);
                            n--;
                        }
                        else
                        {
                            n++;
                        }
                        continue;
                    }

                    string[] value;
                    // Each line is split at its first colon only, so a value may itself contain
                    // colons. Lines with no colon, or with names that match no destination field,
                    // are ignored.
                    if (lines[n].Contains(":"))
                    {
                        int k = lines[n].IndexOf(':');
                        value = new string[] { lines[n].Substring(0, k), lines[n].Remove(0, k + 1) };
                    }
                    else
                    {
                        value = new string[] { lines[n] };
                    }

                    if (value.Length == 2)
                    {
                        // Field names are matched without regard to case, and the field's own
                        // spelling is kept as the key for the drop-down.
                        DestinationField ddf = document.DestinationFields.Find(delegate(DestinationField item) { return item.FieldName.ToUpper() == value[0].ToUpper(); });
                        if (ddf != null)
                        {
                            value[0] = ddf.FieldName;

                            // Consecutive lines for one field build up rows in dt. When the field
                            // changes, a field with more than one row has its default reset to the
                            // first value and gets a drop-down. For example, CUST:A, CUST:B, REF:9
                            // leaves CUST with default "A" and a drop-down, and REF with default
                            // "9".
                            if (ddf != df)
                            {
                                if (dt.Rows.Count > 1)
                                {
                                    df.DefaultValue = dt.Rows[0][0].ToString();
                                    AddDropDown(ddDict, dt, d[0]);
                                }
                                dt = new DataTable();
                            }
                            Field f = doc.Fields.Find(delegate(Field item) { return item.FieldName == ddf.FieldName; });
                            // Field type 15 values are UTF-8 decoded. Date-input fields and field
                            // type 10 values are converted from the returned date format to local
                            // format before being stored.
                            if (f != null && f.FieldType == 15)
                            {
                                unicodeField = true;
                            }
                            else
                            {
                                unicodeField = false;
                            }
                            if (unicodeField)
                            {
                                value[1] = DbLoginIf.DeUTF8(value[1]);
                            }
                            if ((ddf.InputType == FieldInputType.Date) || (f != null && f.FieldType == 10))
                            {
                                value[1] = DbScannerHelper.ConvertUKToLocalDate(value[1]);
                            }

                            // Every value overwrites the default, so a field returned once simply
                            // takes that value.
                            ddf.DefaultValue = value[1];

                            AddDataRow(dt, value[1]);
                            df = ddf;
                            d[0] = value[0];
                            d[1] = value[1];
                        }
                    }
                }
                else
                {
                    // Reaching the form-feed line flushes the field still in progress, with the
                    // same rule as a field change.
                    if (dt.Rows.Count > 1)
                    {
                        df.DefaultValue = dt.Rows[0][0].ToString();
                        AddDropDown(ddDict, dt, d[0]);
                    }
                    break;
                }
                n++;
            }

            return (resultOk);
        }

        /// <summary>
        /// SaveChanges(true) runs and old drop-downs are cleared before the grid is read. The
        /// target document is found in displayBatch by the name of the page's parent document, and
        /// document type fields are looked up only for DbArchive destinations.
        /// </summary>
        private bool ExecuteLookup(bool ignoreErrors)
        {
            SaveChanges(true);
            lookupDropDowns.Clear();
            string destinationName = "";
            string content = "";
            Batch b1 = displayBatch;
            bool empty = true;
            Document d = b1.Documents.Find(delegate(Document item) { return item.Name == this.page.ParentDocument.Name; });
            DocumentType doc = null;
            if (d.DestinationType == DestinationType.DbArchive)
            {
                doc = DbScannerHelper.BuildDocumentTypeField(d.DestinationName);
            }

            // Only rows whose Name passes PassServerForLookup are sent. Each such row updates
            // destinationName, so the last one supplies the header and the tag file name. A row
            // that throws, such as one with a null cell, is skipped silently.
            foreach (UltraGridRow item in gvwTableDetail.Rows)
            {
                try
                {
                    if (!DbScannerHelper.PassServerForLookup(batch.Profile, item.Cells["Name"].Value.ToString())) continue;
                    destinationName = item.Cells["DestinationName"].Value.ToString();
                    Field f;
                    if (doc == null)
                        f = null;
                    else
                    {
                        f = doc.Fields.Find(delegate(Field item1) { return item1.FieldName == destinationName; });
                    }
                    if (item.Cells["DefaultValue"].Value.ToString() != "")
                    {
                        empty = false;
                        if (item.Cells["InputType"].Value.ToString() == "10")
                        {
                            // Rows whose InputType is "10" send the converted date after the
                            // name prefix.
                            content = content + "\r\n" + item.Cells["Name"].Value.ToString() + ":" + DbScannerHelper.ConvertLocalToUKDate(item.Cells["DefaultValue"].Value.ToString());
                        }
                        else if (f != null && f.FieldType == 15)
                        {
                            content = content + "\r\n" + item.Cells["Name"].Value.ToString() + ":" + DbLoginIf.ToUTF8(item.Cells["DefaultValue"].Value.ToString());
                        }
                        else
                        {
                            content = content + "\r\n" + item.Cells["Name"].Value.ToString() + ":" + item.Cells["DefaultValue"].Value.ToString();
                        }
                    }
                }
                catch { }
            }
            // The request is the destination name followed by one "\r\nName:value" line per filled
            // field. For example, destination "INV" with NUM=42 gives "INV\r\nNUM:42".
            content = destinationName + content;
            if (empty)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("ERR_ALL_LOOKUPS_BLANK", "No lookup data supplied"), Application.ProductName);
                return false;
            }

            string lookupFile = DbScannerHelper.SourceTarget + "\\" + destinationName + ".tag";
            bool resultOk = false;
            // lookupFile is passed by ref, so the call may change the path that is then checked
            // and read.
            bool ok = DbScannerHelper.DbCSLookup(DbScannerHelper.m_handleServer, ref lookupFile, content);

            if (ok)
            {
                // If the result file is missing or empty, the method returns false without
                // reloading the data or showing a message.
                if (!File.Exists(lookupFile))
                {
                    return (false);
                }
                string[] lines = DbScannerHelper.GetLookupResultsFromFileAsArray(lookupFile);
                if ((lines == null) || (lines.Length == 0))
                {
                    return (false);
                }
                string failReason = "";
                resultOk = ProcessLookupResults(lines, lookupDropDowns, ref failReason);
                BuildGrid(document);
                isDirty = true;
            }
            // On failure the document is reloaded through LoadData and the drop-downs are cleared.
            // The run-validation message appears only when the server call itself failed, since
            // ProcessLookupResults has already reported parse failures.
            if (!resultOk)
            {
                LoadData(this.batchIndex, this.documentIndex);
                lookupDropDowns.Clear();
                if (!ok)
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("MSG_ERR_FAIL_RUN_VALIDATION"), Application.ProductName);
                }
            }
            // Drop-downs remain only after a successful parse that returned more than one value
            // for some field. The lookup then still counts as failed, so the user can pick a
            // value, and the message is shown unless ignoreErrors is set.
            if (lookupDropDowns.Count > 0)
            {
                if (!ignoreErrors)
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("MSG_ERR_MULTIPLE_VALUES"), Application.ProductName);
                }
                resultOk = false;
            }

            return (resultOk);
        }

        /// <summary>
        /// Returns 1 for Yes after marking the batch Checked, and 0 for No after marking it
        /// Unchecked. It returns -1 for Cancel, and also when the abort tool is disabled, in which
        /// case no prompt is shown.
        /// </summary>
        private int Abort()
        {
            if (this.tbmMain.Tools["tbiAbort"].SharedProps.Enabled)
            {
                DialogResult result = MessageBox.Show(MessageFactory.GetString("AbortMsg") + "\n" + MessageFactory.GetString("StateAsChecked") + "\n" +
                    MessageFactory.GetString("StateAsUnchecked") + "\n" + MessageFactory.GetString("ProcessCancel"), MessageFactory.GetString("Validation"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation);
                if (result == DialogResult.Yes)
                {
                    this.UpdateBatchState(BatchState.Checked);
                    return 1;
                }
                else if (result == DialogResult.No)
                {
                    this.UpdateBatchState(BatchState.Unchecked);
                    return 0;
                }
                else
                {
                    return -1;
                }
            }
            else
            {
                return -1;
            }
        }
    }
}

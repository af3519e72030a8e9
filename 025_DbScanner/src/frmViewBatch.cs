/*
 * Shows the scanned pages of a list of batches in a form with a front and a back image viewer, a
 * toolbar, a docked field grid and a status bar, and can print the page images. The caller fills
 * batches, toolName, viewImageMode and m_ProfileList before the form is shown. The Shown handler
 * restores the window layout from the registry and calls LoadData, which picks a batch and
 * document by 1-based indexes and builds the grid. ProcessImageViewer then loads the document's
 * first page from batchDir\batch name\file name. The caption, status bar and toolbar are then
 * updated from the shared batch, document, page, _scanImage, _pageIndex and _pageCount fields.
 */
using System;
using System.IO;
using System.Windows.Forms;
using SyriRia;
using DbAcquire;
using DbCapAdmin;
using DbCapCommon;
using DbImageViewer;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using ZALBEREN.Globalization;
using System.Collections;
using System.Drawing;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using DBQuery.BusinessEntity;
using DBQuery.BusinessLogic;
using System.Data;
using System.Drawing.Printing;
using System.Threading;
using System.Drawing.Drawing2D;
using System.Collections.Generic;
using ZALBEREN.ProfileUtilities;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using ZALBEREN.Infrastructure.Common.Exceptions;
using DBQuery.Common;
using DbScanner.Properties;

namespace DbScanner
{
    public partial class frmViewBatch : Form
    {
        /// <summary>
        /// Format text whose {0} is a page number and {1} the page total.
        /// </summary>
        private const string PAGE_TITLE = "Document Viewer. Page {0} of {1}";
        private bool _isAnnotationGraphical = true;
        private int _totalPrintPages = 0;
        private int _pageCount = 0;
        private bool abort = false;
        private int _currentPrintPage = 0;
        private bool? _isZoomIn = null;
        /// <summary>
        /// Both flags copy the Checked state of the toggle and front-and-back tools in the Shown
        /// handler, after ProcessImageViewer has set those tools.
        /// </summary>
        private bool m_isToggle = false;
        private bool m_isFrontBack = false;
        private bool isDirty;
        private bool isClosed;
        private bool enableAbort = false;
        private Batch displayBatch;
        private DbCapAdmin.ProfileData profileCapture;
        private string _localImageCacheDir = "";
        private int _blobType = 2;
        public frmMain mainForm = null;
        private int band = 0;
        private bool _IsInEdit = false;
        private DBQuery.BusinessEntity.DocumentType m_docType;
        public string ToolbarName = string.Empty;
        /// <summary>
        /// Image of the current page; InitializeToolbar reads its BackFileName to decide whether
        /// the toggle tools can be used.
        /// </summary>
        private ScanImage _scanImage = new ScanImage();
        /// <summary>
        /// Full paths handed to the front and back viewers, built by ProcessImageViewer from
        /// batchDir, the batch name and the image file names.
        /// </summary>
        private string _frontName = string.Empty;
        private string _backName = string.Empty;
        /// <summary>
        /// Filled by CreatePageList and OpenFile, which both append to it without clearing it
        /// first.
        /// </summary>
        private List<ScanImage> _pageList = new List<ScanImage>();
        /// <summary>
        /// Page position is 1-based: page 1 is document.Pages[0].
        /// </summary>
        private int _pageIndex = 1;
        private int _rowIndex = -1;
        private List<string> _filePrints = new List<string>();
        private System.Drawing.Printing.PrintDocument pd = new System.Drawing.Printing.PrintDocument();
        public string toolName = "";
        private string errMsg = "";
        private Dictionary<string, UltraDropDown> lookupDropDowns =
            new Dictionary<string, UltraDropDown>();
        DataTable dt = new DataTable();
        DataTable dtDocumentSet = new DataTable();
        DataSet ds = new DataSet();
        Hashtable hasParam = new Hashtable();
        /// <summary>
        /// 1-based positions passed to LoadData, so the starting values select the first batch and
        /// its first document.
        /// </summary>
        private int batchIndex = 1;
        private int documentIndex = 1;

        private System.ComponentModel.IContainer components;
        private UltraToolbarsManager tbmMain;
        private UltraToolbarsDockArea _DisplayForm_Toolbars_Dock_Area_Left;
        private UltraToolbarsDockArea _DisplayForm_Toolbars_Dock_Area_Right;
        private UltraToolbarsDockArea _DisplayForm_Toolbars_Dock_Area_Top;
        private UltraToolbarsDockArea _DisplayForm_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinStatusBar.UltraStatusBar stbMain;
        private System.Windows.Forms.PageSetupDialog psdPreview;
        private Infragistics.Win.Misc.UltraPanel upnImageContainer;
        private Infragistics.Win.UltraWinDock.AutoHideControl _DisplayFormAutoHideControl;
        private Infragistics.Win.UltraWinDock.UltraDockManager ultraDockManager1;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea _DisplayFormUnpinnedTabAreaBottom;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea _DisplayFormUnpinnedTabAreaTop;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea _DisplayFormUnpinnedTabAreaRight;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea _DisplayFormUnpinnedTabAreaLeft;
        private Infragistics.Win.Misc.UltraPanel ultraPanel1;
        private Infragistics.Win.UltraWinDock.WindowDockingArea windowDockingArea1;
        private Infragistics.Win.UltraWinDock.DockableWindow dockableWindow1;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtString;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor txtFloatingPoint;
        private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor txtCurrency;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor cboTime;
        private Infragistics.Win.UltraWinSchedule.UltraCalendarCombo cboDate;
        private UltraGrid gvwTableDetail;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;
        private DbAcquire.DbImageAcquire dbImageAcquire1;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private uctlImageViewer imvFront;
        private uctlImageViewer imvBack;

        public List<string> batchName { get; set; }

        public List<Batch> batches { get; set; }

        public Batch batch { get; set; }

        public bool IsValidated { get; set; }

        /// <summary>
        /// Unless the caller sets it, new scans are appended to the batch.
        /// </summary>
        public ScanMode scanMode { get; set; } = ScanMode.AppendToBatch;

        public ScanProfiles m_ProfileList { get; set; }

        public DbAcquire.DbImageAcquire parentIA { get; set; }

        /// <summary>
        /// The public events store their handlers in the private delegate fields cw and cx, so
        /// subscribing or unsubscribing only changes those fields.
        /// </summary>
        public event Ultils.SetScanWizardToolbarStatus setScanWizardToolbarStatus
        {
            add { this.cw += value; }
            remove { this.cw -= value; }
        }

        public event Ultils.UpdateScanProfileValue UpdateScanProfileValue
        {
            add { this.cx += value; }
            remove { this.cx -= value; }
        }

        public Document document { get; set; }
        public Page page { get; set; }

        public ViewImageMode viewImageMode { get; set; }

        /// <summary>
        /// Backing value is overwritten by LoadData, ProcessImageViewer and OpenFile, so a value
        /// set from outside lasts only until one of them runs.
        /// </summary>
        public int PageCount
        {
            get => this._pageCount;
            set => this._pageCount = value;
        }

        private Ultils.SetScanWizardToolbarStatus cw;

        private Ultils.UpdateScanProfileValue cx;
        private string batchDir = "";
        private bool isNewDoc = false;

        public string LocalImageCacheDir
        {
            get => this._localImageCacheDir;
            set => this._localImageCacheDir = value;
        }

        public int BlobType
        {
            get => this._blobType;
            set => this._blobType = value;
        }

        /// <summary>
        /// Creates an empty batch and a document for it so the properties are not null before the
        /// caller assigns real data, and registers the form with UIFactory.
        /// </summary>
        public frmViewBatch()
        {
            this.InitializeComponent();
            this.batchName = new List<string>();
            this.batches = new List<Batch>();
            this.batch = new Batch();
            this.document = new Document(this.batch);
            UIFactory.Instance.AddForm(this);
        }

        /// <summary>
        /// Any exception in these steps, for example Convert.ToChar failing when the culture's time
        /// separator is not exactly one character, skips the remaining steps and shows a single
        /// generic error message.
        /// </summary>
        private void frmViewBatch_Load(object sender, EventArgs e)
        {
            try
            {
                cboTime.PromptChar = Convert.ToChar(
                    Thread.CurrentThread.CurrentCulture.DateTimeFormat
                          .TimeSeparator);
                // The mask is the culture's long time pattern in lower case with a "{LOC}" prefix;
                // a pattern of "HH:mm:ss" gives "{LOC}hh:mm:ss".
                cboTime.MaskInput = "{LOC}" + Thread.CurrentThread
                                                    .CurrentCulture
                                                    .DateTimeFormat
                                                    .LongTimePattern
                                                    .ToLower();
                txtCurrency.MaskInput = UIFactory.GetCurrencyMask();
                batchDir = DbScannerHelper.BatchScanningFolder;

                // The dock layout file sits in the temp folder under the user name with a
                // "_PanelSettingsViewBatch" suffix, and is only loaded when it exists, so a first
                // run keeps the designer layout.
                var panelname =
                    Path.GetTempPath() + DbScannerHelper.m_username + "_PanelSettingsViewBatch";
                if (File.Exists(panelname))
                    ultraDockManager1.LoadFromXML(panelname);
            }
            catch (Exception)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Error_Retrieving_Data"),
                    Application.ProductName);
            }
        }

        /// <summary>
        /// Points each document's ParentBatch back at the batch that holds it, which IsDateField
        /// needs in order to find the document's profile.
        /// </summary>
        private void UpdateParentBatches()
        {
            foreach (var btc in batches)
                foreach (var doc in btc.Documents)
                    doc.ParentBatch = btc;
        }

        private void frmViewBatch_Shown(object sender, EventArgs e)
        {
            // Missing registry values fall back to a 1178 by 788 window at 200,100 in the normal
            // state.
            Left = RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbScanner\ViewBatch", "Left", 200);
            Top = RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbScanner\ViewBatch", "Top", 100);
            Width = RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbScanner\ViewBatch", "Width", 1178);
            Height = RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbScanner\ViewBatch", "Height", 788);
            var wstate = (FormWindowState)RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbScanner\ViewBatch", "State", (int)FormWindowState.Normal);
            WindowState = wstate;
            // The splitter starts at half the container width, giving the front and back viewers
            // equal space.
            splitContainer1.SplitterDistance = splitContainer1.Width / 2;
            isNewDoc = true;
            // LoadData must run before ProcessImageViewer, which reads the batch and document that
            // LoadData selects.
            LoadData(batchIndex, documentIndex);

            UpdateParentBatches();  // An evil hack, but this should make this code work

            InitializationImageViewerAttributes(imvFront);
            InitializationImageViewerAttributes(imvBack);
            ProcessImageViewer();

            // InitializeToolbar runs after ProcessImageViewer because it reads the _scanImage that
            // ProcessImageViewer sets for the first page.
            InitializeToolbar();
            UpdateButtonState();

            m_isToggle =
                ((StateButtonTool)
                 tbmMain.Tools["tbiToggle"]).Checked;
            m_isFrontBack =
                ((StateButtonTool)
                 tbmMain.Tools["tbiFrontAndBack"]).Checked;

            // Relegating to the previous document is offered only in document view mode when the
            // document has pages.
            if (viewImageMode == ViewImageMode.Document && document.Pages.Count > 0)
                tbmMain.Tools["tbiRelegateToPreDoc"].SharedProps.Enabled = true;
            else
                tbmMain.Tools["tbiRelegateToPreDoc"].SharedProps.Enabled = false;

            // The validate tool is hidden for an Indeterminate destination outside image review;
            // otherwise it shows when IsValidated is set or the form is in image review.
            if (document.DestinationType == Helpers.DestinationType.Indeterminate && toolName != "tbiImageReview")
                tbmMain.Tools["tbiValidate"].SharedProps.Visible = false;
            else
                tbmMain.Tools["tbiValidate"].SharedProps.Visible = IsValidated || toolName == "tbiImageReview";

            // The lookup tool shows only when the destination is not DbCapture and the form is not
            // in image review.
            if (batch.Profile.Destination != DestinationType.DbCapture)
                tbmMain.Tools["tbiExecuteLookup"].SharedProps.Visible = toolName != "tbiImageReview";
            else
                tbmMain.Tools["tbiExecuteLookup"].SharedProps.Visible = false;

            BatchStateEnable();
            // Image review hides all docked panes; the other modes show them and put the cursor in
            // the first row's DefaultValue cell when the grid has rows.
            if (toolName == "tbiImageReview")
            {
                ultraDockManager1.HideAll();
            }
            else
            {
                ultraDockManager1.ShowAll();
                this.gvwTableDetail.Focus();
                if (gvwTableDetail.Rows.Count > 0)
                    gvwTableDetail.ActiveCell = gvwTableDetail.Rows[0].Cells["DefaultValue"];
            }

            // Starts in the two-viewer layout when the front-and-back tool ended up checked for
            // the first page.
            if (m_isFrontBack)
                ShowDualPage(true);
        }

        /// <summary>
        /// Returns true only when every batch is in the Checked state, and also for an empty list,
        /// and keeps the result in enableAbort.
        /// </summary>
        private bool EnableAbort()
        {
            bool bEna = true;
            foreach (Batch btc in batches)
            {
                if (btc.State != BatchState.Checked)
                {
                    bEna = false;
                    break;
                }
            }
            enableAbort = bEna;
            return bEna;
        }

        #region Common methods
        /// <summary>
        /// Indexes are 1-based: LoadData(1, 1) selects batches[0] and its Documents[0]. A batch
        /// with no documents leaves document null and the page count at 0, and BuildGrid receives
        /// that null.
        /// </summary>
        private void LoadData(int batchIndex, int documentIndex)
        {
            batch = batches[batchIndex - 1];
            if (batch.Documents.Count > 0)
            {
                document = batch.Documents[documentIndex - 1];
                _pageCount = document.Pages.Count;
            }
            else
            {
                document = null;
                _pageCount = 0;
            }
            // GetOriginalBatch runs only when the selected batch differs by Id from the one
            // already shown, so moving between documents of the same batch keeps displayBatch.
            if (displayBatch == null || displayBatch.Id != batch.Id)
                displayBatch = GetOriginalBatch(batch);

            // An archive connection is made only for destinations other than DbCapture.
            if (batch.Profile.Destination != DestinationType.DbCapture)
                ConnectDbArchive();
            if (document != null)
                document.ParentBatch = batch;
            BuildGrid(document);
        }

        /// <summary>
        /// Decides whether df is a date field by finding the matching field in the document's
        /// profile table and checking its input type.
        /// </summary>
        private bool IsDateField(DestinationField df)
        {
            // Requires document and its ParentBatch to be set, which UpdateParentBatches and
            // LoadData arrange.
            var profile2 = m_ProfileList.GetProfileById(document.ParentBatch.Profile.ProfileId);
            if (profile2 == null)
                return false;
            DestinationTable dtable;
            // With a single table that table is used whatever the document's DestinationName is;
            // with several tables the name must match exactly.
            if (profile2.Tables.Count == 1) // single table 
            {
                dtable = profile2.Tables[0];
            }
            else // multi-table
            {
                dtable = profile2.Tables
                                .Find(item => item.TableName == document.DestinationName);
            }
            // This is false when the profile is not in m_ProfileList, no table matches or the table
            // has no date field of df's name.
            if (dtable == null)
                return false;
            DestinationField field = dtable.Fields.Find(item => item.FieldName == df.FieldName);
            return field != null && field.InputType == FieldInputType.Date;
        }

        private void LoadSystemDoctype()
        {
        }

        private void frmViewBatch_FormClosed(object sender, FormClosedEventArgs e)
        {
        }

        /// <summary>
        /// Hides the zoom mode tool, marks both fit-page tools as checked, and disables the toggle
        /// tools when the current image has no back side.
        /// </summary>
        private void InitializeToolbar()
        {
            tbmMain.Tools["tbcZoomMode"].SharedProps.Visible = false;
            if (_scanImage.BackFileName == string.Empty)
            {
                tbmMain.Tools["tbiToggle"].SharedProps.Enabled = false;
                tbmMain.Tools["mniTogglePage"].SharedProps.Enabled = false;
            }
            SetStateButtonChecked(new string[] { "tbiFitPage", "mniFitAll" }, true);
        }

        /// <summary>
        /// Always shows the first page of the current document and resets _pageIndex to 1; a
        /// document without pages clears both viewers instead. The caption, status bar and
        /// navigation state are updated in both cases.
        /// </summary>
        private void ProcessImageViewer()
        {
            try
            {
                _pageCount = document.Pages.Count;
                if (_pageCount > 0)
                {
                    _pageIndex = 1;

                    page = document.Pages[_pageIndex - 1];
                    _scanImage = page.ScanImage;
                    // With batchDir "D:\scan", batch "B1" and front file "pg1.tif" the path
                    // becomes "D:\scan\B1\pg1.tif".
                    _frontName = batchDir + "\\" + batch.Name + "\\" + _scanImage.FrontFileName;
                    if (_scanImage.BackFileName != string.Empty)
                    {
                        // A page with a back side checks the front-and-back tools and swaps their
                        // icons for the duplex image.
                        SetStateButtonChecked(new string[] { "tbiFrontAndBack", "mniViewPageFrontBack" }, true);
                        (tbmMain.Tools["tbiFrontAndBack"] as StateButtonTool).SharedProps.AppearancesLarge.Appearance.Image = Resources.duplex_doc_one_or_both_sides24_2;
                        (tbmMain.Tools["mniViewPageFrontBack"] as StateButtonTool).SharedProps.AppearancesSmall.Appearance.Image = Resources.duplex_doc_one_or_both_sides24_2;
                        _backName = batchDir + "\\" + batch.Name + "\\" + _scanImage.BackFileName;
                    }
                    else
                    {
                        SetStateButtonChecked(new string[] { "tbiFrontAndBack", "mniViewPageFrontBack" }, false);
                    }
                    // Both viewers close their current image before new file names are assigned.
                    imvFront.CloseImage();
                    imvBack.CloseImage();
                    if (!string.IsNullOrEmpty(_frontName))
                    {
                        imvFront.FileName = _frontName;
                    }
                    else
                    {
                        imvFront.Visible = false;
                    }
                    if (!string.IsNullOrEmpty(_backName))
                    {
                        imvBack.FileName = _backName;
                    }
                    else
                    {
                        // With no back path the right panel is collapsed so the front viewer uses
                        // the whole width.
                        splitContainer1.Panel2Collapsed = true;
                        imvBack.Visible = false;
                    }
                    imvFront.RefreshImage();
                    // Stored rotation codes are turned into viewer rotations by
                    // GetRotationEnumValue.
                    imvFront.Rotation = GetRotationEnumValue(_scanImage.FrontRotation);
                    imvFront.BandingMode = 0;

                    imvBack.Rotation = GetRotationEnumValue(_scanImage.BackRotation);
                    imvBack.RefreshImage();
                    imvBack.BandingMode = 0;
                    EnableActionButton(true);
                }
                else
                {
                    ClearImage();
                }
                UpdateNextPrevious();
                UpdateWindowCaption();
                UpdateStatusbar();
                InitializePrintEnvironment();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Resets both viewers to no file and normal rotation and sets page to null, so
        /// UpdateWindowCaption falls into its no-page branch and shows page 0 of 0.
        /// </summary>
        private void ClearImage()
        {
            imvFront.CloseImage();
            imvBack.CloseImage();
            imvFront.FileName = "";
            imvFront.Rotation = uctlImageViewer.RotationEnums.eRTNormal;
            imvFront.RefreshImage();
            imvBack.FileName = "";
            imvBack.Rotation = uctlImageViewer.RotationEnums.eRTNormal;
            imvBack.RefreshImage();
            page = null;
            EnableActionButton(false);
        }

        /// <summary>
        /// Enables or disables the page actions together; the toggle and front-and-back tools are
        /// disabled whatever enable is, and UpdateWindowCaption enables the toggle tool again for a
        /// page that has a back side.
        /// </summary>
        private void EnableActionButton(bool enable)
        {
            tbmMain.Tools["tbiPrint"].SharedProps.Enabled = enable;
            tbmMain.Tools["tbiZoomIn"].SharedProps.Enabled = enable;
            tbmMain.Tools["tbiZoomOut"].SharedProps.Enabled = enable;
            tbmMain.Tools["tbiZoom100"].SharedProps.Enabled = enable;
            tbmMain.Tools["tbiFitWidth"].SharedProps.Enabled = enable;
            tbmMain.Tools["tbiFitPage"].SharedProps.Enabled = enable;
            tbmMain.Tools["tbiToggle"].SharedProps.Enabled = false;
            tbmMain.Tools["tbiFrontAndBack"].SharedProps.Enabled = false;
            tbmMain.Tools["tbiRotateLeft"].SharedProps.Enabled = enable;
            tbmMain.Tools["tbiRotateRight"].SharedProps.Enabled = enable;
            tbmMain.Tools["tbiRescan"].SharedProps.Enabled = enable;
            tbmMain.Tools["tbiConvertToDocument"].SharedProps.Enabled = enable;
            // Relegating is enabled only in document view mode when the document has pages, and
            // then follows enable.
            if (viewImageMode == ViewImageMode.Document &&
                document.Pages.Count > 0)
                tbmMain.Tools["tbiRelegateToPreDoc"].SharedProps.Enabled = enable;
            else
                tbmMain.Tools["tbiRelegateToPreDoc"].SharedProps.Enabled = false;
            tbmMain.Tools["tbiDelete"].SharedProps.Enabled = enable;
        }

        /// <summary>
        /// Shows the document name and its verification code after localized labels, for example
        /// "Name:Doc1 Status:&lt;code&gt;", or clears the panel when there is no document.
        /// </summary>
        private void UpdateStatusbar()
        {
            if (document != null)
                stbMain.Panels[0].Text = MessageFactory.GetString(
                    "TreeView_DocumentName") + ":" + document.Name + " " +
                    MessageFactory.GetString("Status") + ":" + document.GetDocVerificationCode();
            else
                stbMain.Panels[0].Text = "";
        }

        private void ConfigureDisplayMode()
        {
        }

        private bool IsDisplayTextAnnotation()
        {
            return ((StateButtonTool)
                    tbmMain.Tools["tbiDisplayAnnotation"]).Checked;
        }

        /// <summary>
        /// Sets high-quality interpolation and a yellow note background, then redraws the viewer
        /// and refreshes the button state on every call.
        /// </summary>
        private void InitializationImageViewerAttributes(uctlImageViewer imageViewer)
        {
            imageViewer.InterpolationMode = InterpolationMode.High;
            imageViewer.NoteBackColor = Color.Yellow;
            imageViewer.RefreshImage();
            UpdateButtonState();
        }

        private void LoadLinkDoc()
        {
        }

        private void InitializePrintEnvironment()
        {
        }

        /// <summary>
        /// The thumbnail shares the image's folder and name with a .thm extension: "D:\b\pg1.tif"
        /// gives "D:\b\pg1.thm". Any failure while deleting it is ignored.
        /// </summary>
        private void DeleteThumbnail(string fileName)
        {
            var thumbName = Path.Combine(Path.GetDirectoryName(fileName),
                             Path.GetFileNameWithoutExtension(fileName)) + @".thm";

            try
            {
                File.Delete(thumbName);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Appends front-only entries named pg1.tif through pgN.tif for N = _pageCount; a count of
        /// zero adds nothing.
        /// </summary>
        private void CreatePageList()
        {
            for (int idx = 1; idx <= _pageCount; idx++)
            {
                ScanImage image = new ScanImage();

                image.FrontFileName = "pg" + idx.ToString() + ".tif";
                image.BackFileName = "";
                _pageList.Add(image);
            }
        }

        /// <summary>
        /// Codes are clockwise quarter turns: 0 normal, 1 is 90, 2 is 180, 3 is 270 degrees; any
        /// other value gives the normal rotation.
        /// </summary>
        private uctlImageViewer.RotationEnums GetRotationEnumValue(int rotationValue)
        {
            uctlImageViewer.RotationEnums rotation = uctlImageViewer.RotationEnums.eRTNormal;
            switch (rotationValue)
            {
                case 0:
                    rotation = uctlImageViewer.RotationEnums.eRTNormal;
                    break;

                case 1:
                    rotation = uctlImageViewer.RotationEnums.eRT90Clockwise;
                    break;

                case 2:
                    rotation = uctlImageViewer.RotationEnums.eRT180Clockwise;
                    break;

                case 3:
                    rotation = uctlImageViewer.RotationEnums.eRT270Clockwise;
                    break;
            }
            return rotation;
        }

        /// <summary>
        /// The first two modes are picked by toolName and the last two by ToolbarName; the first
        /// match wins, and when nothing matches the text is "???".
        /// </summary>
        private string GetViewModeText()
        {
            if (this.toolName == "tbiImageReview")
            {
                return MessageFactory.GetString("IR_Mode_Image_Review", "Image Review");
            }
            else if (this.toolName == "tbiViewImage")
            {
                return MessageFactory.GetString("IR_Mode_View", "View");
            }
            else if (this.ToolbarName == "tbiTagValidation")
            {
                return MessageFactory.GetString("IR_Mode_Tag_Validation", "Tag Validation");
            }
            else if (this.ToolbarName == "tbiAdjustDocumentPageCount")
            {
                return MessageFactory.GetString("IR_Mode_Adjust_DPC", "Adjust Page Count");
            }
            else
            {
                return "???";
            }
        }

        /// <summary>
        /// The format arguments are the batch name, document name, page number, page count and mode
        /// text, for example batch "B1", document "Doc1", page 2 of 5.
        /// </summary>
        private void UpdateWindowCaption()
        {
            StateButtonTool frontBack = tbmMain.Tools["tbiFrontAndBack"] as StateButtonTool;
            StateButtonTool toggleFB = tbmMain.Tools["tbiToggle"] as StateButtonTool;
            // When the whole view holds one batch with one document of one page, the single-page
            // caption is used and the method returns before the toggle tool or back viewer are
            // touched.
            if (batches.Count == 1 && batches[0].Documents.Count == 1 && batches[0].Documents[0].Pages.Count == 1)
            {
                Text = @String.Format(MessageFactory.GetString("DisplayForm_Document_View_Page_Single"),
                    batch.Name,
                    document.Name, _pageIndex, _pageCount, GetViewModeText());
                return;
            }

            if (page != null)
            {
                if (frontBack.Checked)
                {
                    if (!String.IsNullOrEmpty(_scanImage.BackFileName))
                    {
                        // In front-and-back mode a page with a back side brings the back panel and
                        // viewer back into view.
                        splitContainer1.Panel2Collapsed = false; // Show it
                        imvBack.Visible = true;
                        Text = String.Format(
                            MessageFactory.GetString("DisplayForm_Document_Viewer_Page_Front_Back"), batch.Name,
                            document.Name, _pageIndex, _pageCount, GetViewModeText());
                    }
                    else
                    {
                        Text = String.Format(MessageFactory.GetString("DisplayForm_Document_Viewer_Page"), batch.Name,
                            document.Name, _pageIndex, _pageCount, GetViewModeText());
                    }
                }
                else
                {
                    // With front-and-back off, the toggle tool is enabled only for pages that have
                    // a back side, and its checked state chooses the front or back caption.
                    if (!String.IsNullOrEmpty(_scanImage.BackFileName))
                    {
                        if (toggleFB.Checked)
                        {
                            Text = String.Format(
                                MessageFactory.GetString(
                                    "DisplayForm_Document_Viewer_Page_Back"), batch.Name, document.Name
                                , _pageIndex, _pageCount, GetViewModeText());
                        }
                        else
                        {
                            Text = String.Format(
                                MessageFactory.GetString(
                                    "DisplayForm_Document_Viewer_Page_Front"),
                                batch.Name, document.Name, _pageIndex, _pageCount, GetViewModeText());
                        }
                        toggleFB.SharedProps.Enabled = true;
                    }
                    else
                    {
                        Text = String.Format(MessageFactory.GetString("DisplayForm_Document_Viewer_Page"), batch.Name,
                            document.Name, _pageIndex, _pageCount, GetViewModeText());
                        toggleFB.SharedProps.Enabled = false;
                    }
                }
            }
            else
            {
                // Without a current page the caption shows page 0 of 0, with an empty document
                // name when there is no document.
                if (document != null)
                {
                    Text = String.Format(MessageFactory.GetString("DisplayForm_Document_Viewer_Page"),
                        batch.Name, document.Name, 0, 0, GetViewModeText());
                    toggleFB.SharedProps.Enabled = false;
                }
                else
                    Text = String.Format(
                        MessageFactory.GetString("DisplayForm_Document_Viewer_Page"),
                        batch.Name, "", 0, 0, GetViewModeText());
            }
        }

        /// <summary>
        /// Reads a comma-separated page list and appends one front/back image per line to
        /// _pageList, then sets _pageCount to the list size. A missing file shows a message and
        /// changes nothing; an empty file returns at once.
        /// </summary>
        private void OpenFile(string fileName)
        {
            var batchName = string.Empty;
            var fullpage = string.Empty;
            var backpage = string.Empty;
            var backtop = string.Empty;
            var fullpagetop = string.Empty;
            var currentRow = string.Empty;

            if (!File.Exists(fileName))
            {
                MessageBoxEx.ShowInformationMessage(
                    string.Format(MessageFactory.GetString("Unable_Find_Image"),
                    fileName), Application.ProductName);
                return;
            }
            try
            {
                var sr = new System.IO.StreamReader(fileName);
                // The first line is read and skipped as a header.
                currentRow = sr.ReadLine();
                if (currentRow == null)
                    return;

                while (true)
                {
                    currentRow = sr.ReadLine();
                    if (currentRow == null) break; // Reached end of file

                    var ds = new ScanImage();
                    var fields = currentRow.Split(',');

                    // The path is taken from inside the quotes and comes out right when the field
                    // starts with the quote: "\"D:\s\pg1.tif\"" has its last quote at 13, giving a
                    // length of 12 and "D:\s\pg1.tif"; an empty "\"\"" gives "".
                    fullpage = fields[0]
                        .Substring(fields[0].IndexOf("\"") + 1,
                        fields[0].LastIndexOf("\"") - 1);
                    // A non-empty second or fourth field must be an integer; otherwise, or when a
                    // line has fewer than four fields, the exception ends the read and
                    // ExceptionHelper decides whether an error message is shown.
                    if (fields[1] != string.Empty)
                        fullpagetop = int.Parse(fields[1]).ToString();

                    backpage = fields[2]
                        .Substring(fields[2].IndexOf("\"") + 1,
                        fields[2].LastIndexOf("\"") - 1);
                    if (fields[3] != string.Empty)
                        backtop = int.Parse(fields[3]).ToString();

                    // Only the file names are kept, so ProcessImageViewer-style paths must add the
                    // batch folder again.
                    ds.FrontFileName = Path.GetFileName(fullpage);
                    ds.BackFileName = Path.GetFileName(backpage);

                    _pageList.Add(ds);
                }
                _pageCount = _pageList.Count;
                sr.Close();

            }
            catch (Exception ex)
            {
                if (ExceptionHelper.ProcessException(ex, "Presentation"))
                {
                    MessageBoxEx.ShowErrorMessage(
                        string.Format(MessageFactory.GetString("Unable_Open"),
                        fileName), Application.ProductName);
                }
            }
        }

        private bool ScanImageProcess(string fullFileName, int pageNo)
        {
            return true;
        }

        private void Print()
        {
            PrintClient();
        }

        /// <summary>
        /// Collects the page files to print; with none collected, or when the print dialog is not
        /// confirmed with OK, nothing is printed.
        /// </summary>
        private void PrintClient()
        {
            try
            {
                _filePrints = new List<string>();
                _filePrints = CollectFileName();
                if (_filePrints.Count > 0)
                {
                    System.Drawing.Printing.PrintDocument prdPrintDoc = new System.Drawing.Printing.PrintDocument();
                    PrintDialog dialog = new PrintDialog();
                    dialog.Document = prdPrintDoc;
                    DialogResult printResult = dialog.ShowDialog();
                    if (printResult != DialogResult.OK)
                        return;
                    // No device context is taken beforehand: nothing used it, and Mono has no printer
                    // measurement graphics.
                    // The page counters are reset on every run, so printing starts from the first
                    // collected file. Each run uses a new PrintDocument, so the handler is
                    // attached once per run.
                    _totalPrintPages = _filePrints.Count;
                    _currentPrintPage = 0;
                    prdPrintDoc.PrintPage += prdPrintDoc_PrintPage;
                    prdPrintDoc.Print();
                }
            }
            catch (Exception ex)
            {
                // Any failure while collecting, showing the dialog or printing is reported with
                // the exception's own message.
                MessageBoxEx.ShowErrorMessage(ex.Message, Application.ProductName);
            }
        }
        #endregion
    }
}

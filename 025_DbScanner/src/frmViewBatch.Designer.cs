using System;
using System.ComponentModel;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinDock;
using System.Windows.Forms;
using System.Security;
using DbImageViewer;

namespace DbScanner
{
public
partial	class frmViewBatch : System.Windows.Forms.Form
{
	#region Windows Form Designer generated code

	private void InitializeComponent()
	{
        this.components = new System.ComponentModel.Container();
        Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton dateButton1 = new Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton();
        Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinGrid.UltraGridBand gvwTableDetail_Band_0 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1);
        Infragistics.Win.UltraWinGrid.UltraGridColumn gvwTableDetail_Column_0 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldName");
        Infragistics.Win.UltraWinGrid.UltraGridColumn gvwTableDetail_Column_1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldValue", -1, null, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Descending, false);
        Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel1 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
        Infragistics.Win.UltraWinDock.DockAreaPane dockAreaPane1 = new Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedLeft, new System.Guid("8ae30924-6fbf-4d7b-8adb-e87c57db73ca"));
        Infragistics.Win.UltraWinDock.DockableControlPane dockableControlPane1 = new Infragistics.Win.UltraWinDock.DockableControlPane(new System.Guid("e4cd50d9-15fd-4ae8-acf9-a3dfd47a6faf"), new System.Guid("00000000-0000-0000-0000-000000000000"), -1, new System.Guid("8ae30924-6fbf-4d7b-8adb-e87c57db73ca"), -1);
        Infragistics.Win.UltraWinToolbars.UltraToolbar tbMainTool = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbMainTool");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiPrint = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPrint");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiZoomIn = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiZoomIn");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiZoomOut = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiZoomOut");
        Infragistics.Win.UltraWinToolbars.StateButtonTool tbiZoom100 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiZoom100", "");
        Infragistics.Win.UltraWinToolbars.StateButtonTool tbiFitWidth = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiFitWidth", "");
        Infragistics.Win.UltraWinToolbars.StateButtonTool tbiFitPage = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiFitPage", "");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiRescan = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRescan");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiConvertToDocument = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConvertToDocument");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiRelegateToPreDoc = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRelegateToPreDoc");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDelete");
        Infragistics.Win.UltraWinToolbars.StateButtonTool tbiToggle = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiToggle", "");
        Infragistics.Win.UltraWinToolbars.StateButtonTool tbiFrontAndBack = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiFrontAndBack", "");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiRotateLeft = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRotateLeft");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiRotateRight = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRotateRight");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiFirst = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiFirst");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiPrevious = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPrevious");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiNext = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiNext");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiLast = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiLast");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiExecuteLookup = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiExecuteLookup");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiAbort = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAbort");
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiValidate = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiValidate");
        Infragistics.Win.UltraWinToolbars.ButtonTool mniPrint = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPrint");
        Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool mniZoomIn = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniZoomIn");
        Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool mniZoomOut = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniZoomOut");
        Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool mniRotateLeft = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRotateLeft");
        Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool mniRotateRight = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRotateRight");
        Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool mniViewPageFront = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniViewPageFront");
        Infragistics.Win.UltraWinToolbars.ButtonTool mniPreviousPage = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPreviousPage");
        Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool mniAbout = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAbout");
        Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiPrintShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPrint");
        Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiZoomInShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiZoomIn");
        Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiZoomOutShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiZoomOut");
        Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiRotateLeftShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRotateLeft");
        Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiRotateRightShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRotateRight");
        Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiPreviousShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPrevious");
        Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiNextShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiNext");
        Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.StateButtonTool tbiFrontShared = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiFront", "");
        Infragistics.Win.UltraWinToolbars.StateButtonTool tbiFrontAndBackShared = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiFrontAndBack", "");
        Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.StateButtonTool tbiFitWidthShared = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiFitWidth", "");
        Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.StateButtonTool tbiFitPageShared = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiFitPage", "");
        Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.StateButtonTool tbiToggleShared = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiToggle", "");
        Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.StateButtonTool tbiZoom100Shared = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiZoom100", "");
        Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool mniNextPage = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniNextPage");
        Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.StateButtonTool tbcZoomMode = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbcZoomMode", "");
        Infragistics.Win.UltraWinToolbars.StateButtonTool mniTogglePage = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniTogglePage", "");
        Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.StateButtonTool mniViewPageFrontBack = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniViewPageFrontBack", "");
        Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.StateButtonTool mniFitAll = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniFitAll", "");
        Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.StateButtonTool mniFitWidth = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniFitWidth", "");
        Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.StateButtonTool mniZoom100 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniZoom100", "");
        Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiRescanShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRescan");
        Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiConvertToDocumentShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConvertToDocument");
        Infragistics.Win.Appearance appearance41 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiRelegateToPreDocShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRelegateToPreDoc");
        Infragistics.Win.Appearance appearance42 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiAbortShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAbort");
        Infragistics.Win.Appearance appearance43 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiValidateShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiValidate");
        Infragistics.Win.Appearance appearance44 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiDeleteShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDelete");
        Infragistics.Win.Appearance appearance45 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiExecuteLookupShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiExecuteLookup");
        Infragistics.Win.Appearance appearance46 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiFirstShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiFirst");
        Infragistics.Win.Appearance appearance47 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinToolbars.ButtonTool tbiLastShared = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiLast");
        Infragistics.Win.Appearance appearance48 = new Infragistics.Win.Appearance();
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmViewBatch));
        this.ultraPanel1 = new Infragistics.Win.Misc.UltraPanel();
        this.txtString = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
        this.txtFloatingPoint = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
        this.txtCurrency = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
        this.cboTime = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
        this.cboDate = new Infragistics.Win.UltraWinSchedule.UltraCalendarCombo();
        this.gvwTableDetail = new Infragistics.Win.UltraWinGrid.UltraGrid();
        this.btnOK = new Infragistics.Win.Misc.UltraButton();
        this.btnCancel = new Infragistics.Win.Misc.UltraButton();
        this._DisplayForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
        this._DisplayForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
        this._DisplayForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
        this._DisplayForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
        this.stbMain = new Infragistics.Win.UltraWinStatusBar.UltraStatusBar();
        this.psdPreview = new System.Windows.Forms.PageSetupDialog();
        this.upnImageContainer = new Infragistics.Win.Misc.UltraPanel();
        this.ultraDockManager1 = new Infragistics.Win.UltraWinDock.UltraDockManager(this.components);
        this._DisplayFormUnpinnedTabAreaLeft = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
        this._DisplayFormUnpinnedTabAreaRight = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
        this._DisplayFormUnpinnedTabAreaTop = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
        this._DisplayFormUnpinnedTabAreaBottom = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
        this._DisplayFormAutoHideControl = new Infragistics.Win.UltraWinDock.AutoHideControl();
        this.windowDockingArea1 = new Infragistics.Win.UltraWinDock.WindowDockingArea();
        this.dockableWindow1 = new Infragistics.Win.UltraWinDock.DockableWindow();
        this.dbImageAcquire1 = new DbAcquire.DbImageAcquire(this.components);
        this.tbmMain = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
        this.splitContainer1 = new System.Windows.Forms.SplitContainer();
        this.imvFront = new DbImageViewer.uctlImageViewer();
        this.imvBack = new DbImageViewer.uctlImageViewer();
        this.ultraPanel1.ClientArea.SuspendLayout();
        this.ultraPanel1.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.txtString)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.txtFloatingPoint)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.txtCurrency)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.cboTime)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.cboDate)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.gvwTableDetail)).BeginInit();
        this.upnImageContainer.ClientArea.SuspendLayout();
        this.upnImageContainer.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.ultraDockManager1)).BeginInit();
        this.windowDockingArea1.SuspendLayout();
        this.dockableWindow1.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.tbmMain)).BeginInit();
        this.splitContainer1.Panel1.SuspendLayout();
        this.splitContainer1.Panel2.SuspendLayout();
        this.splitContainer1.SuspendLayout();
        this.SuspendLayout();
        // 
        // ultraPanel1.ClientArea
        // 
        this.ultraPanel1.ClientArea.Controls.Add(this.txtString);
        this.ultraPanel1.ClientArea.Controls.Add(this.txtFloatingPoint);
        this.ultraPanel1.ClientArea.Controls.Add(this.txtCurrency);
        this.ultraPanel1.ClientArea.Controls.Add(this.cboTime);
        this.ultraPanel1.ClientArea.Controls.Add(this.cboDate);
        this.ultraPanel1.ClientArea.Controls.Add(this.gvwTableDetail);
        this.ultraPanel1.ClientArea.Controls.Add(this.btnOK);
        this.ultraPanel1.ClientArea.Controls.Add(this.btnCancel);
        this.ultraPanel1.Location = new System.Drawing.Point(0, 18);
        this.ultraPanel1.Name = "ultraPanel1";
        this.ultraPanel1.Size = new System.Drawing.Size(281, 667);
        this.ultraPanel1.TabIndex = 2;
        // 
        // txtString
        // 
        this.txtString.Location = new System.Drawing.Point(46, 373);
        this.txtString.Name = "txtString";
        this.txtString.Size = new System.Drawing.Size(100, 21);
        this.txtString.TabIndex = 36;
        this.txtString.Text = "ultraTextEditor1";
        this.txtString.Visible = false;
        // 
        // txtFloatingPoint
        // 
        this.txtFloatingPoint.Location = new System.Drawing.Point(46, 346);
        this.txtFloatingPoint.Name = "txtFloatingPoint";
        this.txtFloatingPoint.Size = new System.Drawing.Size(100, 21);
        this.txtFloatingPoint.TabIndex = 35;
        this.txtFloatingPoint.Visible = false;
        // 
        // txtCurrency
        // 
        this.txtCurrency.AlwaysInEditMode = true;
        this.txtCurrency.Location = new System.Drawing.Point(46, 319);
        this.txtCurrency.MaskInput = "";
        this.txtCurrency.MaxValue = new decimal(new int[] {
                1316134911,
                2328,
                0,
                0});
        this.txtCurrency.MinValue = new decimal(new int[] {
                1316134911,
                2328,
                0,
                -2147483648});
        this.txtCurrency.Name = "txtCurrency";
        this.txtCurrency.Size = new System.Drawing.Size(100, 21);
        this.txtCurrency.TabIndex = 34;
        this.txtCurrency.Visible = false;
        // 
        // cboTime
        // 
        this.cboTime.CausesValidation = false;
        this.cboTime.DateTime = new System.DateTime(((long)(0)));
        this.cboTime.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
        this.cboTime.Location = new System.Drawing.Point(46, 292);
        this.cboTime.MaskInput = "";
        this.cboTime.Name = "cboTime";
        this.cboTime.PromptChar = ' ';
        this.cboTime.Size = new System.Drawing.Size(83, 21);
        this.cboTime.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
        this.cboTime.SpinWrap = true;
        this.cboTime.TabIndex = 33;
        this.cboTime.Value = null;
        this.cboTime.Visible = false;
        // 
        // cboDate
        // 
        this.cboDate.AllowMonthPopup = false;
        this.cboDate.AutoSelect = false;
        this.cboDate.BackColor = System.Drawing.SystemColors.Window;
        this.cboDate.DateButtons.Add(dateButton1);
        this.cboDate.Location = new System.Drawing.Point(46, 265);
        this.cboDate.Name = "cboDate";
        this.cboDate.NonAutoSizeHeight = 21;
        this.cboDate.NullDateLabel = "";
        this.cboDate.Size = new System.Drawing.Size(83, 21);
        this.cboDate.TabIndex = 32;
        this.cboDate.Value = new System.DateTime(2011, 7, 15, 0, 0, 0, 0);
        this.cboDate.Visible = false;
        // 
        // gvwTableDetail
        // 
        this.gvwTableDetail.AllowDrop = true;
        this.gvwTableDetail.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
        appearance1.BackColor = System.Drawing.SystemColors.Window;
        appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
        this.gvwTableDetail.DisplayLayout.Appearance = appearance1;
        this.gvwTableDetail.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
        gvwTableDetail_Column_0.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
        gvwTableDetail_Column_0.Header.Caption = "Field Name";
        gvwTableDetail_Column_0.Header.VisiblePosition = 0;
        gvwTableDetail_Column_0.Width = 133;
        gvwTableDetail_Column_1.AllowGroupBy = Infragistics.Win.DefaultableBoolean.False;
        gvwTableDetail_Column_1.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
        gvwTableDetail_Column_1.Header.Caption = "Field Value";
        gvwTableDetail_Column_1.Header.VisiblePosition = 1;
        gvwTableDetail_Column_1.Width = 100;
        gvwTableDetail_Band_0.Columns.AddRange(new object[] {
                gvwTableDetail_Column_0,
                gvwTableDetail_Column_1});
        this.gvwTableDetail.DisplayLayout.BandsSerializer.Add(gvwTableDetail_Band_0);
        this.gvwTableDetail.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
        this.gvwTableDetail.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
        appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
        appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
        appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
        appearance2.BorderColor = System.Drawing.SystemColors.Window;
        this.gvwTableDetail.DisplayLayout.GroupByBox.Appearance = appearance2;
        appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
        this.gvwTableDetail.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
        this.gvwTableDetail.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
        this.gvwTableDetail.DisplayLayout.GroupByBox.Hidden = true;
        appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
        appearance4.BackColor2 = System.Drawing.SystemColors.Control;
        appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
        appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
        this.gvwTableDetail.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
        this.gvwTableDetail.DisplayLayout.MaxColScrollRegions = 1;
        this.gvwTableDetail.DisplayLayout.MaxRowScrollRegions = 1;
        appearance5.BackColor = System.Drawing.SystemColors.Window;
        appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
        this.gvwTableDetail.DisplayLayout.Override.ActiveCellAppearance = appearance5;
        appearance6.BackColor = System.Drawing.SystemColors.Highlight;
        appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
        this.gvwTableDetail.DisplayLayout.Override.ActiveRowAppearance = appearance6;
        this.gvwTableDetail.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
        this.gvwTableDetail.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
        this.gvwTableDetail.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
        this.gvwTableDetail.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
        this.gvwTableDetail.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
        this.gvwTableDetail.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
        appearance7.BackColor = System.Drawing.SystemColors.Window;
        this.gvwTableDetail.DisplayLayout.Override.CardAreaAppearance = appearance7;
        appearance8.BorderColor = System.Drawing.Color.Silver;
        appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
        this.gvwTableDetail.DisplayLayout.Override.CellAppearance = appearance8;
        this.gvwTableDetail.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
        this.gvwTableDetail.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
        this.gvwTableDetail.DisplayLayout.Override.CellPadding = 0;
        appearance9.BackColor = System.Drawing.SystemColors.Control;
        appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
        appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
        appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
        appearance9.BorderColor = System.Drawing.SystemColors.Window;
        this.gvwTableDetail.DisplayLayout.Override.GroupByRowAppearance = appearance9;
        appearance10.TextHAlignAsString = "Left";
        this.gvwTableDetail.DisplayLayout.Override.HeaderAppearance = appearance10;
        this.gvwTableDetail.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.Select;
        this.gvwTableDetail.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
        appearance11.BackColor = System.Drawing.SystemColors.Window;
        appearance11.BorderColor = System.Drawing.Color.Silver;
        this.gvwTableDetail.DisplayLayout.Override.RowAppearance = appearance11;
        this.gvwTableDetail.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
        this.gvwTableDetail.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
        this.gvwTableDetail.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single;
        this.gvwTableDetail.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
        this.gvwTableDetail.DisplayLayout.Override.SupportDataErrorInfo = Infragistics.Win.UltraWinGrid.SupportDataErrorInfo.RowsAndCells;
        appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
        this.gvwTableDetail.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
        this.gvwTableDetail.DisplayLayout.Override.WrapHeaderText = Infragistics.Win.DefaultableBoolean.True;
        this.gvwTableDetail.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
        this.gvwTableDetail.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
        this.gvwTableDetail.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
        this.gvwTableDetail.Location = new System.Drawing.Point(3, 0);
        this.gvwTableDetail.Name = "gvwTableDetail";
        this.gvwTableDetail.Size = new System.Drawing.Size(275, 591);
        this.gvwTableDetail.TabIndex = 31;
        this.gvwTableDetail.ClickCell += new Infragistics.Win.UltraWinGrid.ClickCellEventHandler(this.gvwTableDetail_ClickCell);
        this.gvwTableDetail.KeyDown += new System.Windows.Forms.KeyEventHandler(this.gvwTableDetail_KeyDown);
        this.gvwTableDetail.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.gvwTableDetail_InitializeRow);
        this.gvwTableDetail.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.gvwTableDetail_KeyPress);
        this.gvwTableDetail.CellDataError += new Infragistics.Win.UltraWinGrid.CellDataErrorEventHandler(this.gvwTableDetail_CellDataError);
        this.gvwTableDetail.AfterRowActivate += new System.EventHandler(this.gvwTableDetail_AfterRowActivate);
        this.gvwTableDetail.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gvwTableDetail_CellChange);
        this.gvwTableDetail.KeyUp += new System.Windows.Forms.KeyEventHandler(this.gvwTableDetail_KeyUp);
        this.gvwTableDetail.BeforePerformAction += new Infragistics.Win.UltraWinGrid.BeforeUltraGridPerformActionEventHandler(this.gvwTableDetail_BeforePerformAction);
        // 
        // btnOK
        // 
        this.btnOK.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
        this.btnOK.Location = new System.Drawing.Point(118, 632);
        this.btnOK.Name = "btnOK";
        this.btnOK.Size = new System.Drawing.Size(75, 25);
        this.btnOK.TabIndex = 30;
        this.btnOK.Tag = "";
        this.btnOK.Text = "OK";
        this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
        // 
        // btnCancel
        // 
        this.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
        this.btnCancel.Location = new System.Drawing.Point(199, 632);
        this.btnCancel.Name = "btnCancel";
        this.btnCancel.Size = new System.Drawing.Size(75, 25);
        this.btnCancel.TabIndex = 29;
        this.btnCancel.Text = "&Cancel";
        this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
        // 
        // _DisplayForm_Toolbars_Dock_Area_Left
        // 
        this._DisplayForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
        this._DisplayForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
        this._DisplayForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
        this._DisplayForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
        this._DisplayForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
        this._DisplayForm_Toolbars_Dock_Area_Left.Name = "_DisplayForm_Toolbars_Dock_Area_Left";
        this._DisplayForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 685);
        this._DisplayForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.tbmMain;
        // 
        // _DisplayForm_Toolbars_Dock_Area_Right
        // 
        this._DisplayForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
        this._DisplayForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
        this._DisplayForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
        this._DisplayForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
        this._DisplayForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(1162, 43);
        this._DisplayForm_Toolbars_Dock_Area_Right.Name = "_DisplayForm_Toolbars_Dock_Area_Right";
        this._DisplayForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 685);
        this._DisplayForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.tbmMain;
        // 
        // _DisplayForm_Toolbars_Dock_Area_Top
        // 
        this._DisplayForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
        this._DisplayForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
        this._DisplayForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
        this._DisplayForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
        this._DisplayForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
        this._DisplayForm_Toolbars_Dock_Area_Top.Name = "_DisplayForm_Toolbars_Dock_Area_Top";
        this._DisplayForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(1162, 43);
        this._DisplayForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.tbmMain;
        // 
        // _DisplayForm_Toolbars_Dock_Area_Bottom
        // 
        this._DisplayForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
        this._DisplayForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
        this._DisplayForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
        this._DisplayForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
        this._DisplayForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 728);
        this._DisplayForm_Toolbars_Dock_Area_Bottom.Name = "_DisplayForm_Toolbars_Dock_Area_Bottom";
        this._DisplayForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(1162, 0);
        this._DisplayForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.tbmMain;
        // 
        // stbMain
        // 
        this.stbMain.Location = new System.Drawing.Point(0, 728);
        this.stbMain.Name = "stbMain";
        ultraStatusPanel1.Key = "StatusInfo";
        ultraStatusPanel1.Width = 2000;
        this.stbMain.Panels.AddRange(new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel[] {
            ultraStatusPanel1});
        this.stbMain.Size = new System.Drawing.Size(1162, 23);
        this.stbMain.TabIndex = 30;
        // 
        // upnImageContainer
        // 
        this.upnImageContainer.AutoSize = true;
        this.upnImageContainer.ClientArea.Controls.Add(this.splitContainer1);
        this.upnImageContainer.Dock = System.Windows.Forms.DockStyle.Fill;
        this.upnImageContainer.Location = new System.Drawing.Point(286, 43);
        this.upnImageContainer.Name = "upnImageContainer";
        this.upnImageContainer.Size = new System.Drawing.Size(876, 685);
        this.upnImageContainer.TabIndex = 36;
        this.upnImageContainer.Text = "ultraPanel1";
        // 
        // ultraDockManager1
        // 
        this.ultraDockManager1.CompressUnpinnedTabs = false;
        dockableControlPane1.Control = this.ultraPanel1;
        dockableControlPane1.OriginalControlBounds = new System.Drawing.Rectangle(229, 69, 200, 388);
        dockableControlPane1.Size = new System.Drawing.Size(100, 100);
        dockableControlPane1.Text = "Tag Data";
        dockAreaPane1.Panes.AddRange(new Infragistics.Win.UltraWinDock.DockablePaneBase[] {
            dockableControlPane1});
        dockAreaPane1.Size = new System.Drawing.Size(281, 685);
        this.ultraDockManager1.DockAreas.AddRange(new Infragistics.Win.UltraWinDock.DockAreaPane[] {
            dockAreaPane1});
        this.ultraDockManager1.HostControl = this;
        this.ultraDockManager1.ShowCloseButton = false;
        this.ultraDockManager1.ShowPinButton = false;
        // 
        // _DisplayFormUnpinnedTabAreaLeft
        // 
        this._DisplayFormUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left;
        this._DisplayFormUnpinnedTabAreaLeft.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this._DisplayFormUnpinnedTabAreaLeft.Location = new System.Drawing.Point(0, 43);
        this._DisplayFormUnpinnedTabAreaLeft.Name = "_DisplayFormUnpinnedTabAreaLeft";
        this._DisplayFormUnpinnedTabAreaLeft.Owner = this.ultraDockManager1;
        this._DisplayFormUnpinnedTabAreaLeft.Size = new System.Drawing.Size(0, 685);
        this._DisplayFormUnpinnedTabAreaLeft.TabIndex = 42;
        // 
        // _DisplayFormUnpinnedTabAreaRight
        // 
        this._DisplayFormUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right;
        this._DisplayFormUnpinnedTabAreaRight.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this._DisplayFormUnpinnedTabAreaRight.Location = new System.Drawing.Point(1162, 43);
        this._DisplayFormUnpinnedTabAreaRight.Name = "_DisplayFormUnpinnedTabAreaRight";
        this._DisplayFormUnpinnedTabAreaRight.Owner = this.ultraDockManager1;
        this._DisplayFormUnpinnedTabAreaRight.Size = new System.Drawing.Size(0, 685);
        this._DisplayFormUnpinnedTabAreaRight.TabIndex = 43;
        // 
        // _DisplayFormUnpinnedTabAreaTop
        // 
        this._DisplayFormUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top;
        this._DisplayFormUnpinnedTabAreaTop.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this._DisplayFormUnpinnedTabAreaTop.Location = new System.Drawing.Point(0, 43);
        this._DisplayFormUnpinnedTabAreaTop.Name = "_DisplayFormUnpinnedTabAreaTop";
        this._DisplayFormUnpinnedTabAreaTop.Owner = this.ultraDockManager1;
        this._DisplayFormUnpinnedTabAreaTop.Size = new System.Drawing.Size(1162, 0);
        this._DisplayFormUnpinnedTabAreaTop.TabIndex = 44;
        // 
        // _DisplayFormUnpinnedTabAreaBottom
        // 
        this._DisplayFormUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
        this._DisplayFormUnpinnedTabAreaBottom.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this._DisplayFormUnpinnedTabAreaBottom.Location = new System.Drawing.Point(0, 728);
        this._DisplayFormUnpinnedTabAreaBottom.Name = "_DisplayFormUnpinnedTabAreaBottom";
        this._DisplayFormUnpinnedTabAreaBottom.Owner = this.ultraDockManager1;
        this._DisplayFormUnpinnedTabAreaBottom.Size = new System.Drawing.Size(1162, 0);
        this._DisplayFormUnpinnedTabAreaBottom.TabIndex = 45;
        // 
        // _DisplayFormAutoHideControl
        // 
        this._DisplayFormAutoHideControl.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this._DisplayFormAutoHideControl.Location = new System.Drawing.Point(21, 64);
        this._DisplayFormAutoHideControl.Name = "_DisplayFormAutoHideControl";
        this._DisplayFormAutoHideControl.Owner = this.ultraDockManager1;
        this._DisplayFormAutoHideControl.Size = new System.Drawing.Size(18, 665);
        this._DisplayFormAutoHideControl.TabIndex = 46;
        // 
        // windowDockingArea1
        // 
        this.windowDockingArea1.Controls.Add(this.dockableWindow1);
        this.windowDockingArea1.Dock = System.Windows.Forms.DockStyle.Left;
        this.windowDockingArea1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.windowDockingArea1.Location = new System.Drawing.Point(0, 43);
        this.windowDockingArea1.Name = "windowDockingArea1";
        this.windowDockingArea1.Owner = this.ultraDockManager1;
        this.windowDockingArea1.Size = new System.Drawing.Size(286, 685);
        this.windowDockingArea1.TabIndex = 52;
        // 
        // dockableWindow1
        // 
        this.dockableWindow1.Controls.Add(this.ultraPanel1);
        this.dockableWindow1.Location = new System.Drawing.Point(0, 0);
        this.dockableWindow1.Name = "dockableWindow1";
        this.dockableWindow1.Owner = this.ultraDockManager1;
        this.dockableWindow1.Size = new System.Drawing.Size(281, 685);
        this.dockableWindow1.TabIndex = 57;
        // 
        // tbmMain
        // 
        this.tbmMain.DesignerFlags = 1;
        this.tbmMain.DockWithinContainer = this;
        this.tbmMain.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
        this.tbmMain.LockToolbars = true;
        this.tbmMain.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
        this.tbmMain.ShowFullMenusDelay = 500;
        this.tbmMain.ShowQuickCustomizeButton = false;
        this.tbmMain.ShowShortcutsInToolTips = true;
        tbMainTool.DockedColumn = 0;
        tbMainTool.DockedRow = 0;
        tbMainTool.FloatingLocation = new System.Drawing.Point(222, -775);
        tbMainTool.FloatingSize = new System.Drawing.Size(630, 126);
        tbiZoomIn.InstanceProps.IsFirstInGroup = true;
        tbiZoom100.InstanceProps.IsFirstInGroup = true;
        tbiRescan.InstanceProps.IsFirstInGroup = true;
        tbiToggle.InstanceProps.IsFirstInGroup = true;
        tbiRotateLeft.InstanceProps.IsFirstInGroup = true;
        tbiFirst.InstanceProps.IsFirstInGroup = true;
        tbiExecuteLookup.InstanceProps.IsFirstInGroup = true;
        tbMainTool.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            tbiPrint,
            tbiZoomIn,
            tbiZoomOut,
            tbiZoom100,
            tbiFitWidth,
            tbiFitPage,
            tbiRescan,
            tbiConvertToDocument,
            tbiRelegateToPreDoc,
            tbiDelete,
            tbiToggle,
            tbiFrontAndBack,
            tbiRotateLeft,
            tbiRotateRight,
            tbiFirst,
            tbiPrevious,
            tbiNext,
            tbiLast,
            tbiExecuteLookup,
            tbiAbort,
            tbiValidate});
        tbMainTool.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
        tbMainTool.ShowInToolbarList = false;
        tbMainTool.Text = "tbMainTool";
        this.tbmMain.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            tbMainTool});
        this.tbmMain.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.True;
        this.tbmMain.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.True;
        appearance13.Image = ((object)(resources.GetObject("appearance39.Image")));
        mniPrint.SharedPropsInternal.AppearancesSmall.Appearance = appearance13;
        mniPrint.SharedPropsInternal.Caption = "&Print";
        mniPrint.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlP;
        appearance14.Image = global::DbScanner.Properties.Resources.Zoom_in16;
        mniZoomIn.SharedPropsInternal.AppearancesSmall.Appearance = appearance14;
        mniZoomIn.SharedPropsInternal.Caption = "Zoom &In";
        appearance15.Image = global::DbScanner.Properties.Resources.Zoom_Out16;
        mniZoomOut.SharedPropsInternal.AppearancesSmall.Appearance = appearance15;
        mniZoomOut.SharedPropsInternal.Caption = "Zoom &Out";
        appearance16.Image = global::DbScanner.Properties.Resources.RotateLeft24;
        mniRotateLeft.SharedPropsInternal.AppearancesSmall.Appearance = appearance16;
        mniRotateLeft.SharedPropsInternal.Caption = "Rotate Le&ft";
        appearance17.Image = ((object)(resources.GetObject("appearance50.Image")));
        mniRotateRight.SharedPropsInternal.AppearancesSmall.Appearance = appearance17;
        mniRotateRight.SharedPropsInternal.Caption = "Rotate &Right";
        mniViewPageFront.SharedPropsInternal.Caption = "View Pa&ge Front";
        appearance18.Image = ((object)(resources.GetObject("appearance53.Image")));
        mniPreviousPage.SharedPropsInternal.AppearancesSmall.Appearance = appearance18;
        mniPreviousPage.SharedPropsInternal.Caption = "Previo&us Page";
        appearance19.Image = global::DbScanner.Properties.Resources.about16;
        mniAbout.SharedPropsInternal.AppearancesSmall.Appearance = appearance19;
        mniAbout.SharedPropsInternal.Caption = "&About";
        mniAbout.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F1;
        appearance20.Image = ((object)(resources.GetObject("appearance21.Image")));
        tbiPrintShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance20;
        tbiPrintShared.SharedPropsInternal.Caption = "Print Document";
        appearance21.Image = ((object)(resources.GetObject("appearance22.Image")));
        tbiZoomInShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance21;
        tbiZoomInShared.SharedPropsInternal.Caption = "Zoom In";
        appearance22.Image = ((object)(resources.GetObject("appearance23.Image")));
        tbiZoomOutShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance22;
        tbiZoomOutShared.SharedPropsInternal.Caption = "Zoom Out";
        appearance23.Image = ((object)(resources.GetObject("appearance26.Image")));
        tbiRotateLeftShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance23;
        tbiRotateLeftShared.SharedPropsInternal.Caption = "Rotate Left";
        appearance24.Image = ((object)(resources.GetObject("appearance27.Image")));
        tbiRotateRightShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance24;
        tbiRotateRightShared.SharedPropsInternal.Caption = "Rotate Right";
        appearance25.Image = ((object)(resources.GetObject("appearance31.Image")));
        tbiPreviousShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance25;
        tbiPreviousShared.SharedPropsInternal.Caption = "Previous";
        appearance26.Image = ((object)(resources.GetObject("appearance32.Image")));
        tbiNextShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance26;
        tbiNextShared.SharedPropsInternal.Caption = "Next";
        tbiFrontShared.SharedPropsInternal.Caption = "Front";
        tbiFrontShared.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
        appearance27.Image = global::DbScanner.Properties.Resources.duplex_doc_one_or_both_sides24;
        tbiFrontAndBackShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance27;
        tbiFrontAndBackShared.SharedPropsInternal.Caption = "View Front And Back";
        appearance28.Image = ((object)(resources.GetObject("appearance24.Image")));
        tbiFitWidthShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance28;
        tbiFitWidthShared.SharedPropsInternal.Caption = "Fit Width";
        appearance29.Image = ((object)(resources.GetObject("appearance25.Image")));
        tbiFitPageShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance29;
        tbiFitPageShared.SharedPropsInternal.Caption = "Fit Page";
        appearance30.Image = global::DbScanner.Properties.Resources.duplex_doc_toggle_front_back_24;
        tbiToggleShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance30;
        tbiToggleShared.SharedPropsInternal.Caption = "Toggle Front and Back";
        appearance31.Image = global::DbScanner.Properties.Resources.Window24;
        tbiZoom100Shared.SharedPropsInternal.AppearancesLarge.Appearance = appearance31;
        tbiZoom100Shared.SharedPropsInternal.Caption = "Zoom 100%";
        appearance32.Image = ((object)(resources.GetObject("appearance56.Image")));
        mniNextPage.SharedPropsInternal.AppearancesSmall.Appearance = appearance32;
        mniNextPage.SharedPropsInternal.Caption = "&Next Page";
        tbcZoomMode.SharedPropsInternal.Caption = "Zoom";
        tbcZoomMode.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
        appearance33.Image = global::DbScanner.Properties.Resources.duplex_doc_toggle_front_back_24;
        mniTogglePage.SharedPropsInternal.AppearancesSmall.Appearance = appearance33;
        mniTogglePage.SharedPropsInternal.Caption = "&Toggle Page Front and Back";
        appearance34.Image = global::DbScanner.Properties.Resources.duplex_doc_one_or_both_sides24;
        mniViewPageFrontBack.SharedPropsInternal.AppearancesSmall.Appearance = appearance34;
        mniViewPageFrontBack.SharedPropsInternal.Caption = "View Page Front &Back";
        appearance36.Image = ((object)(resources.GetObject("appearance29.Image")));
        mniFitAll.SharedPropsInternal.AppearancesSmall.Appearance = appearance36;
        mniFitAll.SharedPropsInternal.Caption = "F&it Page";
        appearance37.Image = ((object)(resources.GetObject("appearance52.Image")));
        mniFitWidth.SharedPropsInternal.AppearancesSmall.Appearance = appearance37;
        mniFitWidth.SharedPropsInternal.Caption = "Fit &Width";
        appearance38.Image = global::DbScanner.Properties.Resources.Window24;
        mniZoom100.SharedPropsInternal.AppearancesLarge.Appearance = appearance38;
        appearance39.Image = global::DbScanner.Properties.Resources.Window24;
        mniZoom100.SharedPropsInternal.AppearancesSmall.Appearance = appearance39;
        mniZoom100.SharedPropsInternal.Caption = "Zoom &100%";
        mniZoom100.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
        appearance40.Image = ((object)(resources.GetObject("appearance11.Image")));
        tbiRescanShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance40;
        tbiRescanShared.SharedPropsInternal.Caption = "Rescan Image";
        appearance41.Image = ((object)(resources.GetObject("appearance12.Image")));
        tbiConvertToDocumentShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance41;
        tbiConvertToDocumentShared.SharedPropsInternal.Caption = "Convert to Document";
        appearance42.Image = ((object)(resources.GetObject("appearance13.Image")));
        tbiRelegateToPreDocShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance42;
        tbiRelegateToPreDocShared.SharedPropsInternal.Caption = "Relegate to previous document";
        appearance43.Image = ((object)(resources.GetObject("appearance14.Image")));
        tbiAbortShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance43;
        tbiAbortShared.SharedPropsInternal.Caption = "Abort";
        appearance44.Image = ((object)(resources.GetObject("appearance15.Image")));
        tbiValidateShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance44;
        tbiValidateShared.SharedPropsInternal.Caption = "Validate";
        appearance45.Image = ((object)(resources.GetObject("appearance16.Image")));
        tbiDeleteShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance45;
        tbiDeleteShared.SharedPropsInternal.Caption = "Delete";
        appearance46.Image = ((object)(resources.GetObject("appearance17.Image")));
        tbiExecuteLookupShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance46;
        tbiExecuteLookupShared.SharedPropsInternal.Caption = "Execute lookup";
        tbiExecuteLookupShared.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F8;
        appearance47.Image = global::DbScanner.Properties.Resources.first24;
        tbiFirstShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance47;
        tbiFirstShared.SharedPropsInternal.Caption = "First";
        appearance48.Image = global::DbScanner.Properties.Resources.last24;
        tbiLastShared.SharedPropsInternal.AppearancesLarge.Appearance = appearance48;
        tbiLastShared.SharedPropsInternal.Caption = "Last";
        this.tbmMain.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mniPrint,
            mniZoomIn,
            mniZoomOut,
            mniRotateLeft,
            mniRotateRight,
            mniViewPageFront,
            mniPreviousPage,
            mniAbout,
            tbiPrintShared,
            tbiZoomInShared,
            tbiZoomOutShared,
            tbiRotateLeftShared,
            tbiRotateRightShared,
            tbiPreviousShared,
            tbiNextShared,
            tbiFrontShared,
            tbiFrontAndBackShared,
            tbiFitWidthShared,
            tbiFitPageShared,
            tbiToggleShared,
            tbiZoom100Shared,
            mniNextPage,
            tbcZoomMode,
            mniTogglePage,
            mniViewPageFrontBack,
            mniFitAll,
            mniFitWidth,
            mniZoom100,
            tbiRescanShared,
            tbiConvertToDocumentShared,
            tbiRelegateToPreDocShared,
            tbiAbortShared,
            tbiValidateShared,
            tbiDeleteShared,
            tbiExecuteLookupShared,
            tbiFirstShared,
            tbiLastShared});
        this.tbmMain.UseLargeImagesOnToolbar = true;
        this.tbmMain.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.tbmMain_ToolClick);
        // 
        // splitContainer1
        // 
        this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
        this.splitContainer1.Location = new System.Drawing.Point(0, 0);
        this.splitContainer1.Name = "splitContainer1";
        // 
        // splitContainer1.Panel1
        // 
        this.splitContainer1.Panel1.Controls.Add(this.imvFront);
        // 
        // splitContainer1.Panel2
        // 
        this.splitContainer1.Panel2.Controls.Add(this.imvBack);
        this.splitContainer1.Size = new System.Drawing.Size(876, 685);
        this.splitContainer1.SplitterDistance = 292;
        this.splitContainer1.TabIndex = 0;
        // 
        // imvFront
        // 
        this.imvFront.AnnotationContextMenu = true;
        this.imvFront.BackColor = System.Drawing.SystemColors.ControlLight;
        this.imvFront.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.None;
        this.imvFront.DisplayAnnotations = false;
        this.imvFront.DisplayHeader = true;
        this.imvFront.Dock = System.Windows.Forms.DockStyle.Fill;
        this.imvFront.FileName = "";
        this.imvFront.FitPage = true;
        this.imvFront.FontName = "Arial";
        this.imvFront.FontSize = 20;
        this.imvFront.HighlightAlpha = 100;
        this.imvFront.HighlightAnnotations = false;
        this.imvFront.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Default;
        this.imvFront.Location = new System.Drawing.Point(0, 0);
        this.imvFront.MultiPage = false;
        this.imvFront.Name = "imvFront";
        this.imvFront.NewAnnotationMode = DbImageViewer.uctlImageViewer.AnnotationEnum.Default;
        this.imvFront.NoteBackColor = System.Drawing.Color.Yellow;
        this.imvFront.NoteForeColor = System.Drawing.Color.Black;
        this.imvFront.PageIdx = 0;
        this.imvFront.PagesCount = 0;
        this.imvFront.Rotation = DbImageViewer.uctlImageViewer.RotationEnums.Clockwise0;
        this.imvFront.Size = new System.Drawing.Size(292, 685);
        this.imvFront.TabIndex = 4;
        // 
        // imvBack
        // 
        this.imvBack.AnnotationContextMenu = true;
        this.imvBack.BackColor = System.Drawing.SystemColors.ControlLight;
        this.imvBack.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.None;
        this.imvBack.DisplayAnnotations = false;
        this.imvBack.DisplayHeader = true;
        this.imvBack.Dock = System.Windows.Forms.DockStyle.Fill;
        this.imvBack.FileName = "";
        this.imvBack.FitPage = true;
        this.imvBack.FontName = "Arial";
        this.imvBack.FontSize = 20;
        this.imvBack.HighlightAlpha = 100;
        this.imvBack.HighlightAnnotations = false;
        this.imvBack.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Default;
        this.imvBack.Location = new System.Drawing.Point(0, 0);
        this.imvBack.MultiPage = false;
        this.imvBack.Name = "imvBack";
        this.imvBack.NewAnnotationMode = DbImageViewer.uctlImageViewer.AnnotationEnum.Default;
        this.imvBack.NoteBackColor = System.Drawing.Color.Yellow;
        this.imvBack.NoteForeColor = System.Drawing.Color.Black;
        this.imvBack.PageIdx = 0;
        this.imvBack.PagesCount = 0;
        this.imvBack.Rotation = DbImageViewer.uctlImageViewer.RotationEnums.Clockwise0;
        this.imvBack.Size = new System.Drawing.Size(580, 685);
        this.imvBack.TabIndex = 6;
        // 
        // frmViewBatch
        // 
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
        this.ClientSize = new System.Drawing.Size(1162, 751);
        this.Controls.Add(this._DisplayFormAutoHideControl);
        this.Controls.Add(this.upnImageContainer);
        this.Controls.Add(this._DisplayFormUnpinnedTabAreaLeft);
        this.Controls.Add(this._DisplayFormUnpinnedTabAreaTop);
        this.Controls.Add(this._DisplayFormUnpinnedTabAreaBottom);
        this.Controls.Add(this._DisplayFormUnpinnedTabAreaRight);
        this.Controls.Add(this.windowDockingArea1);
        this.Controls.Add(this._DisplayForm_Toolbars_Dock_Area_Left);
        this.Controls.Add(this._DisplayForm_Toolbars_Dock_Area_Right);
        this.Controls.Add(this._DisplayForm_Toolbars_Dock_Area_Top);
        this.Controls.Add(this._DisplayForm_Toolbars_Dock_Area_Bottom);
        this.Controls.Add(this.stbMain);
        this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
        this.KeyPreview = true;
        this.MinimumSize = new System.Drawing.Size(400, 300);
        this.Name = "frmViewBatch";
        this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
        this.Text = "Display Form";
        this.Load += new System.EventHandler(this.frmViewBatch_Load);
        this.Shown += new System.EventHandler(this.frmViewBatch_Shown);
        this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmViewBatch_FormClosed);
        this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.frmViewBatch_KeyPress);
        this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.frmViewBatch_KeyUp);
        this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmViewBatch_FormClosing);
        this.ultraPanel1.ClientArea.ResumeLayout(false);
        this.ultraPanel1.ClientArea.PerformLayout();
        this.ultraPanel1.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.txtString)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.txtFloatingPoint)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.txtCurrency)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.cboTime)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.cboDate)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.gvwTableDetail)).EndInit();
        this.upnImageContainer.ClientArea.ResumeLayout(false);
        this.upnImageContainer.ResumeLayout(false);
        this.upnImageContainer.PerformLayout();
        ((System.ComponentModel.ISupportInitialize)(this.ultraDockManager1)).EndInit();
        this.windowDockingArea1.ResumeLayout(false);
        this.dockableWindow1.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.tbmMain)).EndInit();
        this.splitContainer1.Panel1.ResumeLayout(false);
        this.splitContainer1.Panel2.ResumeLayout(false);
        this.splitContainer1.ResumeLayout(false);
        this.ResumeLayout(false);
        this.PerformLayout();

	}
	#endregion
}
}

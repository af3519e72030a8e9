/*
 * Shows a list of image files as one continuous run of pages in a form with a menu bar, a toolbar
 * and a page-count status bar, where the user can page, rotate, zoom, fit and print. The
 * constructor stores the file paths and the caller's total page count, then InitialiseViewer loads
 * the first file. Every menu and toolbar click arrives in toolbarsManager_ToolClick, which routes
 * it to the paging, rotate and scale helpers that drive the uctlImageViewer control. Paging keeps
 * two 1-based counters in step, one over all pages and one over files, while the viewer's own
 * PageIdx tracks the page inside the open file. After each move the status bar text and button
 * states are rebuilt from _currentPage and _totalPages.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinDock;
using SolviFen.BusinessLogic;
using SolviFen.BusinessEntities;
using Infragistics.Win.UltraWinStatusBar;
using SolviFen.Presentation;

namespace SolviFen.Presentation
{
	public class ImageView : BaseForm
	{
        private IContainer components;
        private UltraStatusBar sbStatusBar;
        private UltraToolbarsManager toolbarsManager;
        private UltraToolbarsDockArea _ImageView_Toolbars_Dock_Area_Left;
        private UltraToolbarsDockArea _ImageView_Toolbars_Dock_Area_Right;
        private UltraToolbarsDockArea _ImageView_Toolbars_Dock_Area_Top;
        private UltraToolbarsDockArea _ImageView_Toolbars_Dock_Area_Bottom;
        /// <summary>
        /// Index into _pageList that LoadImage reads; it stays -1 until a file has been loaded.
        /// </summary>
        private int _pageIndex = -1;
        private DbImageViewer.uctlImageViewer uctlImageViewer;
        /// <summary>
        /// File paths supplied by the caller; one file can hold several pages, which the viewer
        /// reports through PagesCount.
        /// </summary>
        private System.Collections.ArrayList _pageList;
        /// <summary>
        /// Taken from the caller's page count rather than counted from the files, and used as the
        /// upper bound for forward paging.
        /// </summary>
        private int _totalPages;
        /// <summary>
        /// 1-based page number shown in the status bar and compared with _totalPages to enable or
        /// disable paging buttons.
        /// </summary>
        private int _currentPage;
        private int _currentPrintPage;
        private int _Pages;
        /// <summary>
        /// 1-based position across all pages of all files, kept in step with the viewer's PageIdx
        /// by the Goto methods.
        /// </summary>
        private int _viewpageidx;
        /// <summary>
        /// 1-based position in _pageList of the open file; GetCurrentFile subtracts 1 before
        /// indexing.
        /// </summary>
        private int _viewfileindex;
        private bool _imageprinted;
        /// <summary>
        /// Receives any error text from OpenImage through its ref parameter.
        /// </summary>
        private string _strerrmsg = "";

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the menu bar and toolbar, the docking areas, the status bar panel keyed
        /// "sbPageCount" and the viewer control. Tools are placed on the bars and in the root Tools
        /// collection under matching keys, and those keys are what the click handler switches on.
        /// The scale items share ScaleOptionSet, and the hidden "mniScale" entry exists so a free
        /// zoom can still show a checked option. KeyPreview lets the form see F1 and F2 before the
        /// viewer does.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            this.sbStatusBar = new Infragistics.Win.UltraWinStatusBar.UltraStatusBar();
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel sbPageCount = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.OptionSet ScaleOptionSet = new Infragistics.Win.UltraWinToolbars.OptionSet("ScaleOptionSet");
            Infragistics.Win.UltraWinToolbars.UltraToolbar mnImageView = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mnImageView");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnFileTool = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnViewTool = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnView");
            Infragistics.Win.UltraWinToolbars.UltraToolbar tbImageView = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbImageView");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiPrint = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPrint");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiFirstPage = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiFirstPage");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiPreviousPage = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPreviousPage");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiNextPage = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiNextPage");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiLastPage = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiLastPage");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiRotateLeft = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRotateLeft");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiRotateRight = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRotateRight");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiZoomIn = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiZoomIn");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiZoomOut = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiZoomOut");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiFitAll = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiFitAll");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnFileTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniPrint = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPrint");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnViewTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnView");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniToolbar = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniToolbar", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniStatusBar = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniStatusBar", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniFirstPage = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniFirstPage");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniPreviousPage = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPreviousPage");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniNextPage = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniNextPage");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniLastPage = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniLastPage");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniRotateLeft = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRotateLeft");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniRotateRight = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRotateRight");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniScale100 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniScale100", "ScaleOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniScale50 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniScale50", "ScaleOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniScale25 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniScale25", "ScaleOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniFitInWindow = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniFitInWindow", "ScaleOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniScale = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniScale", "ScaleOptionSet");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniPrintTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPrint");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool mniExitTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool mniFirstPageTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniFirstPage");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool mniPreviousPageTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPreviousPage");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool mniNextPageTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniNextPage");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool mniLastPageTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniLastPage");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool mniRotateLeftTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRotateLeft");
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool mniRotateRightTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRotateRight");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniToolbarTool = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniToolbar", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniStatusBarTool = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniStatusBar", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiPrintTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPrint");
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiFirstPageTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiFirstPage");
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiPreviousPageTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPreviousPage");
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiNextPageTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiNextPage");
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiLastPageTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiLastPage");
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiRotateLeftTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRotateLeft");
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiRotateRightTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRotateRight");
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiZoomInTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiZoomIn");
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiZoomOutTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiZoomOut");
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiFitAllTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiFitAll");
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool tbPrint = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbPrint");
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniFitInWindowTool = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniFitInWindow", "ScaleOptionSet");
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniScale100Tool = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniScale100", "ScaleOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniScale50Tool = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniScale50", "ScaleOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniScale25Tool = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniScale25", "ScaleOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniScaleTool = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniScale", "ScaleOptionSet");
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ImageView));
            this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._ImageView_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ImageView_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ImageView_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ImageView_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.uctlImageViewer = new DbImageViewer.uctlImageViewer();
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
            this.SuspendLayout();
            // 
            // sbStatusBar
            // 
            this.sbStatusBar.BorderStyle = Infragistics.Win.UIElementBorderStyle.Raised;
            this.sbStatusBar.BorderStylePanel = Infragistics.Win.UIElementBorderStyle.Raised;
            this.sbStatusBar.Location = new System.Drawing.Point(0, 541);
            this.sbStatusBar.Name = "sbStatusBar";
            sbPageCount.BorderStyle = Infragistics.Win.UIElementBorderStyle.Inset;
            sbPageCount.Key = "sbPageCount";
            sbPageCount.Text = "Page Count";
            this.sbStatusBar.Panels.AddRange(new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel[] {
            sbPageCount});
            this.sbStatusBar.Size = new System.Drawing.Size(584, 23);
            this.sbStatusBar.TabIndex = 0;
            this.sbStatusBar.Text = "Page Count";
            // 
            // _ImageView_Toolbars_Dock_Area_Left
            // 
            this._ImageView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ImageView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._ImageView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._ImageView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ImageView_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 64);
            this._ImageView_Toolbars_Dock_Area_Left.Name = "_ImageView_Toolbars_Dock_Area_Left";
            this._ImageView_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 477);
            this._ImageView_Toolbars_Dock_Area_Left.ToolbarsManager = this.toolbarsManager;
            // 
            // toolbarsManager
            // 
            appearance1.BackColor = System.Drawing.SystemColors.Control;
            this.toolbarsManager.Appearance = appearance1;
            this.toolbarsManager.DesignerFlags = 1;
            this.toolbarsManager.DockWithinContainer = this;
            this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.toolbarsManager.LockToolbars = true;
            this.toolbarsManager.OptionSets.Add(ScaleOptionSet);
            this.toolbarsManager.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
            this.toolbarsManager.ShowQuickCustomizeButton = false;
            mnImageView.DockedColumn = 0;
            mnImageView.DockedRow = 0;
            mnImageView.IsMainMenuBar = true;
            mnImageView.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mnFileTool,
            mnViewTool});
            mnImageView.Text = "mnImageView";
            tbImageView.DockedColumn = 0;
            tbImageView.DockedRow = 1;
            tbiPrint.InstanceProps.IsFirstInGroup = true;
            tbiFirstPage.InstanceProps.IsFirstInGroup = true;
            tbiRotateLeft.InstanceProps.IsFirstInGroup = true;
            tbiZoomIn.InstanceProps.IsFirstInGroup = true;
            tbImageView.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            tbiPrint,
            tbiFirstPage,
            tbiPreviousPage,
            tbiNextPage,
            tbiLastPage,
            tbiRotateLeft,
            tbiRotateRight,
            tbiZoomIn,
            tbiZoomOut,
            tbiFitAll});
            tbImageView.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
            tbImageView.Settings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            tbImageView.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
            tbImageView.ShowInToolbarList = false;
            tbImageView.Text = "tImageView";
            this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            mnImageView,
            tbImageView});
            this.toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            mnFileTool1.SharedProps.Caption = "&File";
            mniExit.InstanceProps.IsFirstInGroup = true;
            mnFileTool1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mniPrint,
            mniExit});
            mnViewTool1.SharedProps.Caption = "&View";
            mniToolbar.Checked = true;
            mniStatusBar.Checked = true;
            mniFirstPage.InstanceProps.IsFirstInGroup = true;
            mniRotateLeft.InstanceProps.IsFirstInGroup = true;
            mniScale100.InstanceProps.IsFirstInGroup = true;
            mnViewTool1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mniToolbar,
            mniStatusBar,
            mniFirstPage,
            mniPreviousPage,
            mniNextPage,
            mniLastPage,
            mniRotateLeft,
            mniRotateRight,
            mniScale100,
            mniScale50,
            mniScale25,
            mniFitInWindow,
            mniScale});
            appearance2.Image = global::SolviFen.Presentation.Properties.Resources.Printer16;
            mniPrintTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            mniPrintTool.SharedPropsInternal.Caption = "Print";
            appearance3.Image = global::SolviFen.Presentation.Properties.Resources.Exit16;
            mniExitTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance3;
            mniExitTool.SharedPropsInternal.Caption = "Exit";
            appearance4.Image = global::SolviFen.Presentation.Properties.Resources.MoveFirst24;
            mniFirstPageTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            mniFirstPageTool.SharedPropsInternal.Caption = "First Page";
            appearance5.Image = global::SolviFen.Presentation.Properties.Resources.MovePrevious16;
            mniPreviousPageTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance5;
            mniPreviousPageTool.SharedPropsInternal.Caption = "Previous Page";
            appearance6.Image = global::SolviFen.Presentation.Properties.Resources.MoveNext16;
            mniNextPageTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
            mniNextPageTool.SharedPropsInternal.Caption = "Next Page";
            appearance7.Image = global::SolviFen.Presentation.Properties.Resources.MoveLast24;
            mniLastPageTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance7;
            mniLastPageTool.SharedPropsInternal.Caption = "Last Page";
            appearance8.Image = global::SolviFen.Presentation.Properties.Resources.RotateLeft24;
            mniRotateLeftTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            mniRotateLeftTool.SharedPropsInternal.Caption = "Rotate Left";
            appearance9.Image = global::SolviFen.Presentation.Properties.Resources.RotateRight24;
            mniRotateRightTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance9;
            mniRotateRightTool.SharedPropsInternal.Caption = "Rotate Right";
            mniToolbarTool.Checked = true;
            mniToolbarTool.SharedPropsInternal.Caption = "Toolbar";
            mniStatusBarTool.Checked = true;
            mniStatusBarTool.SharedPropsInternal.Caption = "Status Bar";
            appearance20.Image = global::SolviFen.Presentation.Properties.Resources.Printer24;
            tbiPrintTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance20;
            tbiPrintTool.SharedPropsInternal.Caption = "Print";
            appearance10.Image = global::SolviFen.Presentation.Properties.Resources.MoveFirst24;
            tbiFirstPageTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance10;
            tbiFirstPageTool.SharedPropsInternal.Caption = "First Page";
            appearance11.Image = global::SolviFen.Presentation.Properties.Resources.MovePrevious24;
            tbiPreviousPageTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance11;
            tbiPreviousPageTool.SharedPropsInternal.Caption = "Previous Page";
            appearance12.Image = global::SolviFen.Presentation.Properties.Resources.MoveNext24;
            tbiNextPageTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance12;
            tbiNextPageTool.SharedPropsInternal.Caption = "Next Page";
            appearance13.Image = global::SolviFen.Presentation.Properties.Resources.MoveLast24;
            tbiLastPageTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance13;
            tbiLastPageTool.SharedPropsInternal.Caption = "Last Page";
            appearance14.Image = global::SolviFen.Presentation.Properties.Resources.RotateLeft24;
            tbiRotateLeftTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance14;
            tbiRotateLeftTool.SharedPropsInternal.Caption = "Rotate Left";
            appearance15.Image = global::SolviFen.Presentation.Properties.Resources.RotateRight24;
            tbiRotateRightTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance15;
            tbiRotateRightTool.SharedPropsInternal.Caption = "Rotate Right";
            appearance16.Image = global::SolviFen.Presentation.Properties.Resources.ZoomIn24;
            tbiZoomInTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance16;
            tbiZoomInTool.SharedPropsInternal.Caption = "Zoom In";
            appearance17.Image = global::SolviFen.Presentation.Properties.Resources.ZoomOut24;
            tbiZoomOutTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance17;
            tbiZoomOutTool.SharedPropsInternal.Caption = "Zoom Out";
            appearance18.Image = global::SolviFen.Presentation.Properties.Resources.WindowFitToSize24;
            tbiFitAllTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance18;
            tbiFitAllTool.SharedPropsInternal.Caption = "Fit All";
            appearance19.Image = global::SolviFen.Presentation.Properties.Resources.Printer16;
            tbPrint.SharedPropsInternal.AppearancesLarge.Appearance = appearance19;
            tbPrint.SharedPropsInternal.Caption = "Print";
            tbPrint.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            mniFitInWindowTool.OptionSetKey = "ScaleOptionSet";
            appearance21.Image = global::SolviFen.Presentation.Properties.Resources.WindowFitToSize24;
            mniFitInWindowTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance21;
            mniFitInWindowTool.SharedPropsInternal.Caption = "Fit In Window";
            mniFitInWindowTool.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlF;
            mniScale100Tool.OptionSetKey = "ScaleOptionSet";
            mniScale100Tool.SharedPropsInternal.Caption = "Scale 1:1 (100%)";
            mniScale100Tool.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlF1;
            mniScale50Tool.OptionSetKey = "ScaleOptionSet";
            mniScale50Tool.SharedPropsInternal.Caption = "Scale 2:1 (50%)";
            mniScale25Tool.OptionSetKey = "ScaleOptionSet";
            mniScale25Tool.SharedPropsInternal.Caption = "Scale 4:1 (25%)";
            mniScaleTool.OptionSetKey = "ScaleOptionSet";
            mniScaleTool.SharedPropsInternal.Caption = "Scale";
            mniScaleTool.SharedPropsInternal.Visible = false;
            this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mnFileTool1,
            mnViewTool1,
            mniPrintTool,
            mniExitTool,
            mniFirstPageTool,
            mniPreviousPageTool,
            mniNextPageTool,
            mniLastPageTool,
            mniRotateLeftTool,
            mniRotateRightTool,
            mniToolbarTool,
            mniStatusBarTool,
            tbiPrintTool,
            tbiFirstPageTool,
            tbiPreviousPageTool,
            tbiNextPageTool,
            tbiLastPageTool,
            tbiRotateLeftTool,
            tbiRotateRightTool,
            tbiZoomInTool,
            tbiZoomOutTool,
            tbiFitAllTool,
            tbPrint,
            mniFitInWindowTool,
            mniScale100Tool,
            mniScale50Tool,
            mniScale25Tool,
            mniScaleTool});
            this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
            this.toolbarsManager.BeforeToolDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventHandler(this.toolbarsManager_BeforeToolDropdown);
            // 
            // _ImageView_Toolbars_Dock_Area_Right
            // 
            this._ImageView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ImageView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._ImageView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._ImageView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ImageView_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(584, 64);
            this._ImageView_Toolbars_Dock_Area_Right.Name = "_ImageView_Toolbars_Dock_Area_Right";
            this._ImageView_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 477);
            this._ImageView_Toolbars_Dock_Area_Right.ToolbarsManager = this.toolbarsManager;
            // 
            // _ImageView_Toolbars_Dock_Area_Top
            // 
            this._ImageView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ImageView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._ImageView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._ImageView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ImageView_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._ImageView_Toolbars_Dock_Area_Top.Name = "_ImageView_Toolbars_Dock_Area_Top";
            this._ImageView_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(584, 64);
            this._ImageView_Toolbars_Dock_Area_Top.ToolbarsManager = this.toolbarsManager;
            // 
            // _ImageView_Toolbars_Dock_Area_Bottom
            // 
            this._ImageView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ImageView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._ImageView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._ImageView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ImageView_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 541);
            this._ImageView_Toolbars_Dock_Area_Bottom.Name = "_ImageView_Toolbars_Dock_Area_Bottom";
            this._ImageView_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(584, 0);
            this._ImageView_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.toolbarsManager;
            // 
            // uctlImageViewer
            // 
            this.uctlImageViewer.AnnotationContextMenu = true;
            this.uctlImageViewer.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.Off;
            this.uctlImageViewer.DisplayAnnotations = false;
            this.uctlImageViewer.DisplayHeader = true;
            this.uctlImageViewer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uctlImageViewer.FileName = "";
            this.uctlImageViewer.FitPage = true;
            this.uctlImageViewer.FontName = "Arial";
            this.uctlImageViewer.FontSize = 20;
            this.uctlImageViewer.HighlightAlpha = 100;
            this.uctlImageViewer.HighlightAnnotations = false;
            this.uctlImageViewer.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Default;
            this.uctlImageViewer.Location = new System.Drawing.Point(0, 64);
            this.uctlImageViewer.MultiPage = true;
            this.uctlImageViewer.Name = "uctlImageViewer";
            this.uctlImageViewer.NewAnnotationMode = DbImageViewer.uctlImageViewer.AnnotationEnum.Bookmark;
            this.uctlImageViewer.NoteBackColor = System.Drawing.Color.Yellow;
            this.uctlImageViewer.NoteForeColor = System.Drawing.Color.Black;
            this.uctlImageViewer.PageIdx = 0;
            this.uctlImageViewer.PagesCount = 0;
            this.uctlImageViewer.Rotation = DbImageViewer.uctlImageViewer.RotationEnums.Rotation0;
            this.uctlImageViewer.Size = new System.Drawing.Size(584, 477);
            this.uctlImageViewer.TabIndex = 14;
            // 
            // ImageView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.ClientSize = new System.Drawing.Size(584, 564);
            this.Controls.Add(this.uctlImageViewer);
            this.Controls.Add(this._ImageView_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._ImageView_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._ImageView_Toolbars_Dock_Area_Top);
            this.Controls.Add(this._ImageView_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this.sbStatusBar);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(450, 450);
            this.Name = "ImageView";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Image Viewer";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.ImageView_FormClosed);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.ImageView_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
            this.ResumeLayout(false);

		}

		/// <summary>
		/// imagesPath must contain file path strings, and pageCount is the total number of pages
		/// across them, which the paging logic relies on.
		/// </summary>
		public ImageView(ImageViewType windowType, System.Collections.ArrayList imagesPath, int pageCount)
		{
            InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);

            //Set window title according to the image type
            string title = string.Empty;
            // A window type not listed here leaves the title empty.
            switch (windowType)
            {
                case ImageViewType.BASEIMAGEVIEW:
                    title = ZALBEREN.Globalization.MessageFactory.GetString("ImageViewType_BaseImage");
                    break;

                case ImageViewType.FAXIMAGEVIEW:
                    title = ZALBEREN.Globalization.MessageFactory.GetString("ImageViewType_FaxImage");
                    break;

                case ImageViewType.OVERLAYIMAGEVIEW:
                    title = ZALBEREN.Globalization.MessageFactory.GetString("ImageViewType_OverlayImage");
                    break;
            }
            this.Text = title;

            //Set page list and total page number
			_pageList = imagesPath;
			_Pages = pageCount;
			// Must run after _pageList and _Pages are set, because it reads both.
			InitialiseViewer();
		}

        #region Events

        #region toolbarsManager Events

        /// <summary>
        /// Menu item states are refreshed only when a menu is about to open, while toolbar buttons
        /// are refreshed after every page move.
        /// </summary>
        private void toolbarsManager_BeforeToolDropdown(object sender, BeforeToolDropdownEventArgs e)
        {
            //Update menu items
            UpdateMenuItems();
        }

        /// <summary>
        /// Menu and toolbar tools with the same action share a case, so both behave identically.
        /// </summary>
        private void toolbarsManager_ToolClick(object sender, ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                #region File

                case "mniPrint":
                case "tbiPrint":
                    PrintFaxes();
                    break;

                case "mniExit":
                    Close();
                    break;

                #endregion

                #region View

                case "mniToolbar":
                    StateButtonTool mniToolbarTool = e.Tool as StateButtonTool;
                    // Checked already holds the new state when ToolClick fires, so the toolbar is
                    // shown exactly when the item is ticked.
                    this.toolbarsManager.Toolbars["tbImageView"].Visible = mniToolbarTool.Checked;
                    break;

                case "mniStatusBar":
                    StateButtonTool mniStatusBarTool = e.Tool as StateButtonTool;
                    this.sbStatusBar.Visible = mniStatusBarTool.Checked;
                    break;

                case "mniFirstPage":
                case "tbiFirstPage":
                    GotoFirstPage();
                    break;

                case "mniPreviousPage":
                case "tbiPreviousPage":
                    GotoPreviousPage();
                    break;

                case "mniNextPage":
                case "tbiNextPage":
                    GotoNextPage();
                    break;

                case "mniLastPage":
                case "tbiLastPage":
                    GotoLastPage();
                    break;

                case "mniRotateLeft":
                case "tbiRotateLeft":
                    RotatePageLeft();
                    break;

                case "mniRotateRight":
                case "tbiRotateRight":
                    RotatePageRight();
                    break;

                #region Scale Items

                // ScaleImage maps the first argument to a ratio, so 4 becomes 0.25.
                case "mniScale25":
                    ScaleImage(4, 1);
                    break;

                case "mniScale50":
                    ScaleImage(2, 1);
                    break;

                case "mniScale100":
                    ScaleImage(1, 1);
                    break;

                case "tbiZoomIn":
                    ZoomIn();
                    break;

                case "tbiZoomOut":
                    ZoomOut();
                    break;

                case "mniFitInWindow":
                case "tbiFitAll":
                    FitInWindow();
                    break;

                    #endregion

                #endregion

                default:
                    break;
            }
        }

        #endregion

        #region uctlImageViewer Events

        /// <summary>
        /// Single-key shortcuts in either letter case: x zooms out, z zooms in, a fits the page, ]
        /// and [ rotate, and . and , step pages; any other key is ignored.
        /// </summary>
        private void uctlImageViewer_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == char.Parse("x") || e.KeyChar == char.Parse("X"))
            {
                ZoomOut();
            }
            else if (e.KeyChar == char.Parse("z") || e.KeyChar == char.Parse("Z"))
            {
                ZoomIn();
            }
            else if (e.KeyChar == char.Parse("a") || e.KeyChar == char.Parse("A"))
            {
                FitInWindow();
            }
            else if (e.KeyChar == char.Parse("]"))
            {
                RotatePageRight();
            }
            else if (e.KeyChar == char.Parse("["))
            {
                RotatePageLeft();
            }
            else if (e.KeyChar == char.Parse("."))
            {
                GotoNextPage();
            }
            else if (e.KeyChar == char.Parse(","))
            {
                GotoPreviousPage();
            }            
        }

        #endregion

        #region ImageView Event

        private void ImageView_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Clearing FileName and redrawing leaves the viewer with no open file once the form
            // has closed.
            uctlImageViewer.FileName = string.Empty;
            uctlImageViewer.RefreshImage();
        }

        #endregion

        #endregion

        #region Private Methods

        private void UpdateMenuItems()
        {
            // With a single page, all four navigation items are disabled and the position checks
            // below are skipped.
            if (_totalPages == 1)
            {
                this.toolbarsManager.Tools["mniFirstPage"].SharedProps.Enabled = false;
                this.toolbarsManager.Tools["mniPreviousPage"].SharedProps.Enabled = false;
                this.toolbarsManager.Tools["mniNextPage"].SharedProps.Enabled = false;
                this.toolbarsManager.Tools["mniLastPage"].SharedProps.Enabled = false;
                return;
            }

            // Example: on page 3 of 5, First and Previous are enabled because 3 > 1, and Next and
            // Last are enabled because 3 < 5.
            if (_currentPage > 1)
            {
                this.toolbarsManager.Tools["mniFirstPage"].SharedProps.Enabled = true;
                this.toolbarsManager.Tools["mniPreviousPage"].SharedProps.Enabled = true;
            }
            else
            {
                this.toolbarsManager.Tools["mniFirstPage"].SharedProps.Enabled = false;
                this.toolbarsManager.Tools["mniPreviousPage"].SharedProps.Enabled = false;
            }

            if (_currentPage < _totalPages)
            {
                this.toolbarsManager.Tools["mniNextPage"].SharedProps.Enabled = true;
                this.toolbarsManager.Tools["mniLastPage"].SharedProps.Enabled = true;
            }
            else
            {
                this.toolbarsManager.Tools["mniNextPage"].SharedProps.Enabled = false;
                this.toolbarsManager.Tools["mniLastPage"].SharedProps.Enabled = false;
            }
        }

        /// <summary>
        /// Applies the same rules as UpdateMenuItems to the toolbar buttons, so both sets must be
        /// changed together.
        /// </summary>
        private void UpdatePagingToolbarButtons()
        {
            if (_totalPages == 1)
            {
                this.toolbarsManager.Tools["tbiFirstPage"].SharedProps.Enabled = false;
                this.toolbarsManager.Tools["tbiPreviousPage"].SharedProps.Enabled = false;
                this.toolbarsManager.Tools["tbiNextPage"].SharedProps.Enabled = false;
                this.toolbarsManager.Tools["tbiLastPage"].SharedProps.Enabled = false;
                return;
            }

            if (_currentPage > 1)
            {
                this.toolbarsManager.Tools["tbiFirstPage"].SharedProps.Enabled = true;
                this.toolbarsManager.Tools["tbiPreviousPage"].SharedProps.Enabled = true;
            }
            else
            {
                this.toolbarsManager.Tools["tbiFirstPage"].SharedProps.Enabled = false;
                this.toolbarsManager.Tools["tbiPreviousPage"].SharedProps.Enabled = false;
            }

            if (_currentPage < _totalPages)
            {
                this.toolbarsManager.Tools["tbiNextPage"].SharedProps.Enabled = true;
                this.toolbarsManager.Tools["tbiLastPage"].SharedProps.Enabled = true;
            }
            else
            {
                this.toolbarsManager.Tools["tbiNextPage"].SharedProps.Enabled = false;
                this.toolbarsManager.Tools["tbiLastPage"].SharedProps.Enabled = false;
            }
        }

        /// <summary>
        /// Checking the hidden "mniScale" entry shows that the current zoom matches none of the
        /// preset scales.
        /// </summary>
        private void UncheckScaleMenuItems()
        {
            (this.toolbarsManager.Tools["mniFitInWindow"] as StateButtonTool).Checked = false;
            (this.toolbarsManager.Tools["mniScale100"] as StateButtonTool).Checked = false;
            (this.toolbarsManager.Tools["mniScale50"] as StateButtonTool).Checked = false;
            (this.toolbarsManager.Tools["mniScale25"] as StateButtonTool).Checked = false;
            (this.toolbarsManager.Tools["mniScale"] as StateButtonTool).Checked = true;
        }
        private void InitialiseViewer()
        {
            _totalPages = _Pages;
            _currentPage = 1;
            _viewfileindex = 1;
            _viewpageidx = 1;
            // With an empty list nothing loads and _pageIndex stays -1; later paging relies on the
            // Count and _totalPages guards.
            if (_pageList.Count > 0)
            {
                _pageIndex = 0;               
                LoadImage();
            }    
        }

        private void LoadImage()
        {            
            uctlImageViewer.FileName = (string)_pageList[_pageIndex];        
            uctlImageViewer.RefreshImage();
            // Each file that is loaded starts fitted to the window, which also ticks the fit item.
            FitInWindow();
                        
            // Converts the 0-based index into the 1-based page number that the status bar and
            // button checks expect.
            _currentPage = (_pageIndex + 1);
            this.sbStatusBar.Panels["sbPageCount"].Text = string.Format(ZALBEREN.Globalization.MessageFactory.GetString("ImageViewer_PageCount"), _currentPage.ToString(), _totalPages.ToString());

            UpdatePagingToolbarButtons();
        }

        private void RotatePageLeft()
        {           
            uctlImageViewer.Rotate(false);
        }

        private void RotatePageRight()
        {            
            uctlImageViewer.Rotate(true);
        }

        private void ZoomIn()
        {
            UncheckScaleMenuItems();
            // 1.25 and 0.8 multiply to 1, so one zoom in followed by one zoom out returns to the
            // starting size.
            uctlImageViewer.ZoomBy(1.25F);
        }

        private void ZoomOut()
        {
            UncheckScaleMenuItems();
            uctlImageViewer.ZoomBy(.8F);
        }

        private void FitInWindow()
        {
            // Setting FitPage alone is not enough; RefreshImage redraws the page at the fitted
            // size.
            uctlImageViewer.FitPage = true;                 	
			uctlImageViewer.RefreshImage();
			(this.toolbarsManager.Tools["mniFitInWindow"] as StateButtonTool).Checked = true;   
        }

        /// <summary>
        /// Only scaleN selects the ratio: 1 gives 1.0, 2 gives 0.5 and 4 gives 0.25, and any other
        /// value leaves the ratio at 0.
        /// </summary>
        private void ScaleImage(int scaleN, int scaleM)
        {
            float scaleRatio = 0;
            if (scaleN == 1)
                scaleRatio = 1;
            else if (scaleN == 2)
                scaleRatio = (float)0.5;
            else if (scaleN == 4)
                scaleRatio = (float)0.25;

            // ActualSize is called before ZoomBy so the ratio is applied to the actual-size view
            // and does not stack on an earlier zoom.
            uctlImageViewer.ActualSize();
            uctlImageViewer.ZoomBy(scaleRatio);        
        }

        private void GotoFirstPage()
        {
            // An empty file list makes this a no-op.
            if (_pageList.Count == 0) return;
            _pageIndex = 0; 
                        
            //Update the image file reference        
            _viewfileindex = 1;
            // Reopens file 1 even when it is already open, so the viewer always starts from the
            // first file's first page.
            string currentFilePath = GetCurrentFile(_viewfileindex);
            uctlImageViewer.OpenImage(currentFilePath, ref _strerrmsg);
            uctlImageViewer.PageIdx = _pageIndex;
            uctlImageViewer.RefreshImage();
            
            _viewpageidx = 1;
            _currentPage = 1;
            this.sbStatusBar.Panels["sbPageCount"].Text = string.Format(ZALBEREN.Globalization.MessageFactory.GetString("ImageViewer_PageCount"), _currentPage.ToString(), _totalPages.ToString());
            UpdatePagingToolbarButtons();
        }

        /// <summary>
        /// Steps back one page. It moves within the open file or, from that file's first page,
        /// opens the previous file on its last page.
        /// </summary>
        private void GotoPreviousPage()
        {
            if (_viewpageidx > 1)
            {                
                if (uctlImageViewer.PageIdx == 0)
                {
                    _viewfileindex--;
                    string currentFilePath = GetCurrentFile(_viewfileindex);
                    uctlImageViewer.OpenImage(currentFilePath, ref _strerrmsg);

                    // PagesCount reflects the file just opened, so this selects that file's final
                    // page.
                    uctlImageViewer.PageIdx = uctlImageViewer.PagesCount - 1;
                    uctlImageViewer.RefreshImage();                    
                }
                else
                {
                    uctlImageViewer.PageIdx -= 1;
                    uctlImageViewer.RefreshImage();
                }
  
                // _currentPage is updated before the buttons are refreshed, and _viewpageidx
                // afterwards, so both end up at the same value.
                _currentPage = _viewpageidx - 1;
                this.sbStatusBar.Panels["sbPageCount"].Text = string.Format(ZALBEREN.Globalization.MessageFactory.GetString("ImageViewer_PageCount"), _currentPage.ToString(), _totalPages.ToString());
                UpdatePagingToolbarButtons();
                _viewpageidx -= 1;
            }
        }

        /// <summary>
        /// Steps forward one page. Example with file A of 3 pages and file B of 2: from overall
        /// page 3, PageIdx 2 equals PagesCount-1, so B opens at PageIdx 0 and the counters move to
        /// 4.
        /// </summary>
        private void GotoNextPage()
        {
            // Stops at _totalPages, so the caller's pageCount must match the real page total
            // across the files.
            if (_viewpageidx < _totalPages)
            {                
                if (uctlImageViewer.PageIdx == uctlImageViewer.PagesCount - 1)
                {                    
                    _viewfileindex++;
                    //update the current file
                    string currentFilePath = GetCurrentFile(_viewfileindex);
                    uctlImageViewer.OpenImage(currentFilePath, ref _strerrmsg);
                    
                    uctlImageViewer.PageIdx = 0;
                    UpdatePagingToolbarButtons();
                    uctlImageViewer.RefreshImage();
                }
                else
                {
                    uctlImageViewer.PageIdx += 1;
                    uctlImageViewer.RefreshImage();
                }
                
                // Computed from the old _viewpageidx, which is incremented only after the buttons
                // have been updated.
                _currentPage = _viewpageidx + 1;
                this.sbStatusBar.Panels["sbPageCount"].Text = string.Format(ZALBEREN.Globalization.MessageFactory.GetString("ImageViewer_PageCount"), _currentPage.ToString(), _totalPages.ToString());
                UpdatePagingToolbarButtons();
                _viewpageidx += 1;
            }
        }

        /// <summary>
        /// Also assigns the path to the viewer's FileName as a side effect; viewfileindex is
        /// 1-based.
        /// </summary>
        private string GetCurrentFile(int viewfileindex)
        {
          return uctlImageViewer.FileName = (string)_pageList[viewfileindex-1];                             
          
        }

        /// <summary>
        /// Clamps a page index into 0..PagesCount-1; for example, with 3 pages, -2 becomes 0 and 5
        /// becomes 2. When PagesCount is 0 the result is -1.
        /// </summary>
        private void AdjustToLegalPageIdx(ref int npageidx)
        {            
            if ( npageidx < 0 ) {
                npageidx = 0;
            }

            if ( npageidx > (uctlImageViewer.PagesCount-1)) {
                npageidx = uctlImageViewer.PagesCount-1;
            }
        }

        /// <summary>
        /// Opens the last file and shows its last page, then sets the overall counters to
        /// _totalPages.
        /// </summary>
        private void GotoLastPage()
        {
            if (_viewpageidx > 0 && _pageList.Count > 0)
            {                
		        _viewfileindex = _pageList.Count;
                string currentFilePath = GetCurrentFile(_viewfileindex);
                uctlImageViewer.OpenImage(currentFilePath, ref _strerrmsg);
                // Here _pageIndex holds the page count of the last file, and the next line
                // subtracts 1 to get that file's last page.
                _pageIndex = uctlImageViewer.PagesCount;
		        //shows last page
		        uctlImageViewer.PageIdx = (_pageIndex-1);
                uctlImageViewer.RefreshImage();             

		        _viewpageidx = _totalPages;
                _currentPage = _totalPages;
                this.sbStatusBar.Panels["sbPageCount"].Text = string.Format(ZALBEREN.Globalization.MessageFactory.GetString("ImageViewer_PageCount"), _currentPage.ToString(), _totalPages.ToString());
                UpdatePagingToolbarButtons();
	        }   
        }

        /// <summary>
        /// Queues every file in _pageList for printing, not just the page on screen, and prints
        /// only if the dialog returns OK.
        /// </summary>
        private void PrintFaxes()
        {
            DbPrint.DbPrintHandler handler = new DbPrint.DbPrintHandler();
            foreach (string path in _pageList)
            {
                handler.PrintRefs.Add(path);
            }

            PrintDialog printDialog = new PrintDialog();
            printDialog.ShowNetwork = true;
            // The handler serves as the dialog's print document, so printer choices made in the
            // dialog apply to it.
            printDialog.Document = handler;
            if (printDialog.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    handler.Print();
                }
                catch(Exception ex)
                {
                    // Any exception from printing is shown in full to the user rather than
                    // propagated.
                    MessageBox.Show(ex.ToString(), "Print Image", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>
        /// Fits an image inside maxWidth by maxHeight while keeping its aspect ratio, and never
        /// enlarges it.
        /// </summary>
        private Size GetDimensions(int maxWidth, int maxHeight, ref Bitmap img)
        {
            int imgHeight = img.Height;
            int imgWidth = img.Width;
            // An image that already fits is returned at its own size.
            if (imgHeight <= maxHeight && imgWidth <= maxWidth)
                return new Size(imgWidth, imgHeight);

            float xRatio;

            //calculate scale ratio
            xRatio = (float)maxWidth / (float)imgWidth; 

            // Width-limited case: a 2000x1000 image in an 800x600 box gives a ratio of 0.4 and a
            // height of 400, so the result is 800x400.
            if (imgHeight * xRatio <= maxHeight)
            {
                imgHeight = (int)(imgHeight * xRatio);
                return new Size(maxWidth, imgHeight);
            }

            // Height-limited case: a 1000x2000 image in an 800x600 box gives a ratio of 600/2000 =
            // 0.3, so the result is 300x600.
            xRatio = (float)maxHeight / (float)imgHeight;
            imgWidth = (int)(imgWidth * xRatio);
            return new Size(imgWidth, maxHeight);
        }

        #endregion

        #region Control Event Handlers

        private void ImageView_KeyUp(object sender, KeyEventArgs e)
        {
            // The key name ("F1" or "F2") is passed to the help lookup, and Handled stops further
            // processing of the key.
            if (e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
            {
                string key = e.KeyCode.ToString();
                SyriRia.HelpFile.GetHelp(this, "14", "", key);
                e.Handled = true;
            }
        }
        #endregion
	}
}

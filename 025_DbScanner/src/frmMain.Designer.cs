using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

using ZALBEREN.Globalization;
using ZALBEREN.ProfileUtilities;
using DbAcquire;
using DbImageViewer;
using DBQuery.BusinessEntity;
using DBQuery.BusinessLogic;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using Infragistics.Win;
using Infragistics.Win.IGControls;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinToolbars;
namespace DbScanner {
	public partial class frmMain : System.Windows.Forms.Form {
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager tbmMainToolbar;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _DocumentTypeForm_Toolbars_Dock_Area_Left;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _DocumentTypeForm_Toolbars_Dock_Area_Right;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _DocumentTypeForm_Toolbars_Dock_Area_Top;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _DocumentTypeForm_Toolbars_Dock_Area_Bottom;
		private Infragistics.Win.UltraWinStatusBar.UltraStatusBar statusBar;
		internal Infragistics.Win.UltraWinGrid.UltraGrid gridMain;
		private Infragistics.Win.UltraWinListView.UltraListView lvwDetail;
		private IGContextMenu ctxThumbnailImages;
		private IGContextMenu ctxGrid;
		private AutoHideControl _frmMainAutoHideControl;
		private UltraDockManager ultraDockManager1;
		private UnpinnedTabArea _frmMainUnpinnedTabAreaLeft;
		private UnpinnedTabArea _frmMainUnpinnedTabAreaTop;
		private UnpinnedTabArea _frmMainUnpinnedTabAreaBottom;
		private UnpinnedTabArea _frmMainUnpinnedTabAreaRight;
		private Infragistics.Win.Misc.UltraPanel panelDocuments;
		private Infragistics.Win.Misc.UltraPanel panelTagData;
		private Infragistics.Win.Misc.UltraPanel panelThumbnails;
		private WindowDockingArea windowDockingArea4;
		private DockableWindow dockableWindow2;
		private WindowDockingArea windowDockingArea3;
		private DockableWindow dockableWindow1;
		private DockableWindow dockableWindow3;
		private WindowDockingArea windowDockingArea2;
		private WindowDockingArea windowDockingArea6;
		private WindowDockingArea windowDockingArea1;
		private UltraListView lvTagData;
		private DbImageAcquire dbImageAcquire1;
		private DbScanner.BusinessEntities.Page m_CutPage;
		private bool bAutoValidateInProgress = false;
		private DragDropManager dragManager;
		private DragDropManager dropGridViewManager;
		private DragDropManager dropListViewManager;
		private Cursor[] dragCursors = new Cursor[3];
		private bool isDrapFromListView;
		private bool isDisplayFrontAndBackSide;
		private System.Object m_SelectedObject;
		private System.Collections.Hashtable m_hasParam;
		public bool isLoginSucc = false;
		private bool isOneClick = false;
		private bool fillingThumbnails = false;
		private ScanProfile m_scanProfile = null;
		private ScanProfiles m_ProfileList = null;
		private int m_adminLevel = 0;
		private bool comboInit = false;
		private string m_runningEvn = "B";
		private ScanProfile m_activeScanProfile1;
		private ScanProfile m_activeScanProfile2;
		private bool isClickRow = false;
		private ScanMode scanMode;
		private bool isRunningOneClick = false;
		private bool m_missingServer = false;
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if(disposing && components != null) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}

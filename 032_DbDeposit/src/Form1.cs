using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using DbArchiveLib;
using System.Threading;
using System.Globalization;
using System.IO;
using SyriRia;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinToolbars;
using DbLoginLib;
using System.Xml;
using System.Collections;
using System.Configuration;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using RegEdit = DbArchiveLib.RegEdit;

namespace DbDeposit
{
    public class Form1 : BaseForm 
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.NotifyIcon notifyIcon1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager tbMgr;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _Form1_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _Form1_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _Form1_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _Form1_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinDataSource.UltraDataSource ultraDataSource1;
        private System.Windows.Forms.Panel Form1_Fill_Panel;
        private Infragistics.Win.UltraWinGrid.UltraGrid dataGridFields;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private Infragistics.Win.Misc.UltraGroupBox gbFile;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtFile;
        private Infragistics.Win.Misc.UltraButton cmdBrowse;
        private Infragistics.Win.Misc.UltraGroupBox gbTagEntry;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtStatus;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cbDocTypes;
        private Infragistics.Win.UltraWinEditors.UltraCurrencyEditor txtCurrency;
        private Infragistics.Win.UltraWinSchedule.UltraCalendarCombo cboDate;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor txtFloatingPoint;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor cboTime;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtString;
        private Infragistics.Win.AppStyling.Runtime.AppStylistRuntime appStylistRuntime1;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor ultraComboEditor1;
        private Infragistics.Win.UltraWinDataSource.UltraDataSource ultraDataSource2;
        private System.Windows.Forms.CheckBox check_attachments;

        /// <summary>
        /// Connection and document-type state for the server; LoadData replaces this instance with
        /// a new one, which drops any earlier connection object.
        /// </summary>
        DbArchiveLib.DbDeposit m_objdbarchive = new DbArchiveLib.DbDeposit();
        private string dbLoginSID = string.Empty;
        /// <summary>
        /// Value of the -t switch, passed to CreateDepositSet when a deposit set is built; cleared
        /// by PostDepositedCleanup and ConfigureSettings.
        /// </summary>
        private string m_tagfile;
        /// <summary>
        /// True when the file came from the -b or FE: switch. In this mode txtFile is disabled, the
        /// browse button is hidden and drops are ignored.
        /// </summary>
        private bool m_printdrvmode;
        /// <summary>
        /// Server version, fetched only while this is 0; TerminateSession and ConfigureSettings set
        /// it back to 0 so the next connect fetches it again.
        /// </summary>
        private int m_dbarchver;
        private string m_doctypename;
        /// <summary>
        /// DbClientStates value returned by ConnectToDocumentType. Callers compare it with &lt; and
        /// &gt;=, so they depend on the numeric order of the states.
        /// </summary>
        private int m_clientstate;
        private string m_password = "";
        private string[] m_args;
        /// <summary>
        /// Internal document-type names, kept index-aligned with cbDocTypes.Items so that
        /// SelectedIndex maps a display name to its internal name.
        /// </summary>
        private List<string> m_doctypenames;
        /// <summary>
        /// Files to deposit. Every writer clears the list before adding, so it holds at most one
        /// path.
        /// </summary>
        private List<string> m_files;
        /// <summary>
        /// Tag field names in grid row order; row i of dataGridFields belongs to m_tagnames[i].
        /// Rebuilt by DisplayTagEntry.
        /// </summary>
        private List<string> m_tagnames;
        /// <summary>
        /// Paths from the last .msg drop or browse. The first entry is the original or first
        /// written file, the last is the copy saved without attachments; check_attachments chooses
        /// between them.
        /// </summary>
        private List<string> m_email;
        private string outlookFile = string.Empty;
        /// <summary>
        /// emailText is built by GetAttachments from the subject and sender, and SetFileControl
        /// shows it in txtFile in place of a path.
        /// </summary>
        private string attachmentFile = string.Empty;
        private string emailText = string.Empty;
        /// <summary>
        /// True when the first virtual file in a drop was not a .msg, so the dropped items are
        /// treated as plain files rather than as a message.
        /// </summary>
        private bool m_attachmentdrop;
        private bool m_bformclosing;
        private bool m_bformshownexecuted;
        private bool m_bformfirstactivated;
        /// <summary>
        /// Static, so the re-entrancy guards below are shared by every Form1 instance in the
        /// process.
        /// </summary>
        private static bool m_event_flag1_inuse = false;
        /// <summary>
        /// bsaveclickprocessing and bcheckclickprocessing block a second save or check while one is
        /// still running.
        /// </summary>
        private static bool bsaveclickprocessing = false;
        private static bool bcheckclickprocessing = false;
        private bool m_bformfirstactivating;
        private bool m_bformloading;
        private bool m_tagvaluesautoediting;
        private bool m_taggridgenerating;
        private bool m_txtfileupdating;
        private bool m_tagautoselecting;
        private bool m_doctypeconnectfail;
        private bool m_showconfiguration;
        /// <summary>
        /// Last parsed message. cbDocTypes_SelectionChanged applies it again through ReadXML, so
        /// the mapped email fields follow a change of document type.
        /// </summary>
        private static OutLookStorage.OutlookStorage.Message message = null;       
        private int m_selectedcomboidx = -1;
        /// <summary>
        /// Starts from the lookupenabled registry setting, but ConnectToDocumentType overwrites it
        /// with Globals.DefFileUsedWithDocType each time it runs.
        /// </summary>
        private bool m_lookupenabled = true;
        /// <summary>
        /// Overwritten in CommandLineSwitchOptions by the TI: switch value, which is null when the
        /// switch is absent; SetWindowsCaption then shows the plain title.
        /// </summary>
        private string m_caption = "DbArchive Deposit";
        DbLoginLib.Session m_dblilogon = new DbLoginLib.Session();
        private bool m_selectionchanged;
        private Hashtable m_hasParam = new Hashtable();
        private bool bGridInEditMode;
        /// <summary>
        /// Makes FormClosing ask for confirmation; SetDirty keeps it true while m_files holds a
        /// path.
        /// </summary>
        private bool m_isdirty;
        /// <summary>
        /// Set to ACTION.BUTTON on every toolbar click and not reset in this class, so after the
        /// first click DocumentValidationStatusFeedback always reports the deposit's StatusMessage.
        /// </summary>
        private int m_Action;
        private string m_username;
        /// <summary>
        /// Environment name passed to DbCSGetEnvAppXML in ReadXML; it is set from the session after
        /// login and by ChangeEnvironment.
        /// </summary>
        private string m_runningEvn;
        private string m_runningLanguage;
        /// <summary>
        /// Server name and port of the last failed connect. ManualInterventionConnect prefills its
        /// dialog with them, and a successful ConfigureSettings clears them.
        /// </summary>
        public static string serverNameFail;
        public static int serverPortFail;


        /// <summary>
        /// Index of the last clicked grid row; ProcessDeposit and the timer use it, and
        /// ProcessDeposit wraps it to 0 when it is out of range.
        /// </summary>
        private int m_rowindex;
        /// <summary>
        /// Mode of the one-shot timer1: 1 moves the selection to the value cell of m_rowindex, 2
        /// finishes a grid update, and 0 means idle.
        /// </summary>
        private int ltimermode;
        /// <summary>
        /// BLOB type from the switches. BLOB_TYPE_DEFINE leaves the deposit set's own BLOB type in
        /// place.
        /// </summary>
        private int m_blobtype;
        /// <summary>
        /// Deposit set for the selected document type, obtained from FindDepositSet or
        /// CreateDepositSet; ConfigureSettings sets it to null until the next connect.
        /// </summary>
        DocumentDeposit m_documentdeposit;

        public Form1(string[] args)
        {
            // The switches are stored before InitializeComponent, because CommandLineSwitchOptions
            // reads m_args at the end of the constructor.
            m_args = args;

	    m_doctypenames = new List<string>();
            m_dbarchver = 0;
            m_doctypename = "";
            m_files = new List<string>();
            m_tagnames = new List<string>();
            m_email = new List<string>();

            // InitializeComponent must run first, because the geometry below is applied to the
            // controls it creates.
            InitializeComponent();
            this.MinimumSize = new System.Drawing.Size(600, 400);
            
            {
                // Restores the window from the DbDeposit MainForm registry key, defaulting to 150,
                // 150, 800 by 500; TerminateSession writes these values back.
                this.Left = RegEdit.GetSetting(
                    "HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm",
                    "Left", 150);
                this.Top = RegEdit.GetSetting(
                    "HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm",
                    "Top", 150);
                this.Width = RegEdit.GetSetting(
                    "HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm",
                    "Width", 800);
                this.Height = RegEdit.GetSetting(
                    "HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm",
                    "Height", 500);
                int splitterHeight = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm", "splitterheight",
                    80);
            }
            
            // CommandLineSwitchOptions runs before SetWindowsCaption because it sets m_caption
            // from the TI: switch.
            CommandLineSwitchOptions();
            LookupAvailability();
            SetWindowsCaption();
            // Registers the form with the UIFactory instance, whose ApplyCulture is later called
            // by ChangeLanguage.
            UIFactory.Instance.AddForm(this);
        }

        /// <summary>
        /// Standard designer dispose: releases the components container that owns the timer, the
        /// notify icon, the toolbar manager and the data sources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-generated layout. The tool keys such as tbbtnSave and tbbtnCheck are looked up
        /// by string in tbMgr_ToolClick, SetSaveControl and SetCheckControl. The hidden editors
        /// txtCurrency, txtString, cboTime, txtFloatingPoint and cboDate serve as cell editors in
        /// dataGridFields_InitializeRow, and every DragEnter and DragDrop handler is wired here.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbrMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnSave");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnCancel");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnSettings");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnCheck");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnAbout");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("PopupMenuTool1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnSave");
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnCancel");
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnSettings");
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnCheck");
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnAbout");
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnChangeEnvironment");
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnChangeUser");
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnChangePassword");
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnChangeLanguage");
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("PopupMenuTool1");
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnCurrentStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbbtnCurrentStatus");
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton dateButton1 = new Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton();
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldValue", -1, null, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Ascending, false);
            Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance41 = new Infragistics.Win.Appearance();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.notifyIcon1 = new System.Windows.Forms.NotifyIcon(this.components);
            this._Form1_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.tbMgr = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._Form1_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._Form1_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._Form1_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraDataSource1 = new Infragistics.Win.UltraWinDataSource.UltraDataSource(this.components);
            this.gbFile = new Infragistics.Win.Misc.UltraGroupBox();
            this.check_attachments = new System.Windows.Forms.CheckBox();
            this.txtFile = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.cmdBrowse = new Infragistics.Win.Misc.UltraButton();
            this.ultraComboEditor1 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.cboDate = new Infragistics.Win.UltraWinSchedule.UltraCalendarCombo();
            this.cbDocTypes = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.txtStatus = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.dataGridFields = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.gbTagEntry = new Infragistics.Win.Misc.UltraGroupBox();
            this.txtCurrency = new Infragistics.Win.UltraWinEditors.UltraCurrencyEditor();
            this.txtString = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.cboTime = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.txtFloatingPoint = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.Form1_Fill_Panel = new System.Windows.Forms.Panel();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.appStylistRuntime1 = new Infragistics.Win.AppStyling.Runtime.AppStylistRuntime(this.components);
            this.ultraDataSource2 = new Infragistics.Win.UltraWinDataSource.UltraDataSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.tbMgr)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraDataSource1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbFile)).BeginInit();
            this.gbFile.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtFile)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboDate)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDocTypes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtStatus)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridFields)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbTagEntry)).BeginInit();
            this.gbTagEntry.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtCurrency)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtString)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFloatingPoint)).BeginInit();
            this.Form1_Fill_Panel.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraDataSource2)).BeginInit();
            this.SuspendLayout();
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // notifyIcon1
            // 
            this.notifyIcon1.Icon = ((System.Drawing.Icon)(resources.GetObject("notifyIcon1.Icon")));
            this.notifyIcon1.Text = ":D";
            this.notifyIcon1.DoubleClick += new System.EventHandler(this.notifyIcon1_DoubleClick);
            // 
            // _Form1_Toolbars_Dock_Area_Left
            // 
            this._Form1_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._Form1_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._Form1_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._Form1_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._Form1_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
            this._Form1_Toolbars_Dock_Area_Left.Name = "_Form1_Toolbars_Dock_Area_Left";
            this._Form1_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 509);
            this._Form1_Toolbars_Dock_Area_Left.ToolbarsManager = this.tbMgr;
            // 
            // tbMgr
            // 
            this.tbMgr.AlwaysShowMenusExpanded = Infragistics.Win.DefaultableBoolean.False;
            this.tbMgr.DesignerFlags = 1;
            this.tbMgr.DockWithinContainer = this;
            this.tbMgr.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.tbMgr.LockToolbars = true;
            this.tbMgr.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
            this.tbMgr.ShowFullMenusDelay = 500;
            this.tbMgr.ShowQuickCustomizeButton = false;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            buttonTool3.InstanceProps.IsFirstInGroup = true;
            buttonTool4.InstanceProps.IsFirstInGroup = true;
            buttonTool5.InstanceProps.IsFirstInGroup = true;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            popupMenuTool1});
            ultraToolbar1.Text = "Toolbar";
            this.tbMgr.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.tbMgr.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.tbMgr.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            this.tbMgr.ToolbarSettings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
            this.tbMgr.ToolbarSettings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.None;
            appearance23.Image = resources.GetObject("appearance23.Image");
            buttonTool6.SharedPropsInternal.AppearancesLarge.Appearance = appearance23;
            appearance29.Image = resources.GetObject("appearance29.Image");
            buttonTool6.SharedPropsInternal.AppearancesSmall.Appearance = appearance29;
            buttonTool6.SharedPropsInternal.Caption = "Archive document";
            buttonTool6.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            buttonTool6.SharedPropsInternal.ShowInCustomizer = false;
            appearance24.Image = resources.GetObject("appearance24.Image");
            buttonTool7.SharedPropsInternal.AppearancesLarge.Appearance = appearance24;
            appearance11.Image = resources.GetObject("appearance11.Image");
            buttonTool7.SharedPropsInternal.AppearancesSmall.Appearance = appearance11;
            buttonTool7.SharedPropsInternal.Caption = "Cancel deposit";
            buttonTool7.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance25.Image = resources.GetObject("appearance25.Image");
            buttonTool8.SharedPropsInternal.AppearancesLarge.Appearance = appearance25;
            appearance12.Image = resources.GetObject("appearance12.Image");
            buttonTool8.SharedPropsInternal.AppearancesSmall.Appearance = appearance12;
            buttonTool8.SharedPropsInternal.Caption = "Settings";
            buttonTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance26.Image = resources.GetObject("appearance26.Image");
            buttonTool9.SharedPropsInternal.AppearancesLarge.Appearance = appearance26;
            appearance13.Image = resources.GetObject("appearance13.Image");
            buttonTool9.SharedPropsInternal.AppearancesSmall.Appearance = appearance13;
            buttonTool9.SharedPropsInternal.Caption = "Execute lookup";
            buttonTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance27.Image = resources.GetObject("appearance27.Image");
            buttonTool10.SharedPropsInternal.AppearancesLarge.Appearance = appearance27;
            appearance14.Image = resources.GetObject("appearance14.Image");
            buttonTool10.SharedPropsInternal.AppearancesSmall.Appearance = appearance14;
            appearance28.Image = resources.GetObject("appearance28.Image");
            buttonTool10.SharedPropsInternal.AppearancesSmall.HotTrackAppearanceOnMenu = appearance28;
            buttonTool10.SharedPropsInternal.Caption = "About";
            buttonTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance15.Image = resources.GetObject("appearance15.Image");
            buttonTool11.SharedPropsInternal.AppearancesLarge.Appearance = appearance15;
            buttonTool11.SharedPropsInternal.Caption = "Change Environment";
            buttonTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance16.Image = resources.GetObject("appearance16.Image");
            buttonTool12.SharedPropsInternal.AppearancesLarge.Appearance = appearance16;
            buttonTool12.SharedPropsInternal.Caption = "Change User";
            buttonTool12.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance17.Image = resources.GetObject("appearance17.Image");
            buttonTool13.SharedPropsInternal.AppearancesLarge.Appearance = appearance17;
            buttonTool13.SharedPropsInternal.Caption = "Change Password";
            buttonTool13.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance18.Image = resources.GetObject("appearance18.Image");
            buttonTool14.SharedPropsInternal.AppearancesLarge.Appearance = appearance18;
            buttonTool14.SharedPropsInternal.Caption = "Change Language";
            buttonTool14.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance20.Image = resources.GetObject("appearance20.Image");
            popupMenuTool2.SharedPropsInternal.AppearancesLarge.Appearance = appearance20;
            popupMenuTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool15,
            buttonTool16,
            buttonTool17,
            buttonTool18,
            buttonTool19});
            buttonTool20.SharedPropsInternal.Caption = "Current Status";
            this.tbMgr.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool6,
            buttonTool7,
            buttonTool8,
            buttonTool9,
            buttonTool10,
            buttonTool11,
            buttonTool12,
            buttonTool13,
            buttonTool14,
            popupMenuTool2,
            buttonTool20});
            this.tbMgr.UseLargeImagesOnToolbar = true;
            this.tbMgr.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.tbMgr_ToolClick);
            // 
            // _Form1_Toolbars_Dock_Area_Right
            // 
            this._Form1_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._Form1_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._Form1_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._Form1_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._Form1_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(793, 43);
            this._Form1_Toolbars_Dock_Area_Right.Name = "_Form1_Toolbars_Dock_Area_Right";
            this._Form1_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 509);
            this._Form1_Toolbars_Dock_Area_Right.ToolbarsManager = this.tbMgr;
            // 
            // _Form1_Toolbars_Dock_Area_Top
            // 
            this._Form1_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._Form1_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._Form1_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._Form1_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._Form1_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._Form1_Toolbars_Dock_Area_Top.Name = "_Form1_Toolbars_Dock_Area_Top";
            this._Form1_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(793, 43);
            this._Form1_Toolbars_Dock_Area_Top.ToolbarsManager = this.tbMgr;
            // 
            // _Form1_Toolbars_Dock_Area_Bottom
            // 
            this._Form1_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._Form1_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._Form1_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._Form1_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._Form1_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 552);
            this._Form1_Toolbars_Dock_Area_Bottom.Name = "_Form1_Toolbars_Dock_Area_Bottom";
            this._Form1_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(793, 0);
            this._Form1_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.tbMgr;
            // 
            // gbFile
            // 
            this.gbFile.AllowDrop = true;
            this.gbFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbFile.Controls.Add(this.check_attachments);
            this.gbFile.Controls.Add(this.txtFile);
            this.gbFile.Controls.Add(this.cmdBrowse);
            this.gbFile.Location = new System.Drawing.Point(16, 17);
            this.gbFile.Name = "gbFile";
            this.gbFile.Size = new System.Drawing.Size(749, 84);
            this.gbFile.TabIndex = 0;
            this.gbFile.Text = "Deposit Reference";
            this.gbFile.DragDrop += new System.Windows.Forms.DragEventHandler(this.gbFile_DragDrop);
            this.gbFile.DragEnter += new System.Windows.Forms.DragEventHandler(this.gbFile_DragEnter);
            // 
            // check_attachments
            // 
            this.check_attachments.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.check_attachments.Location = new System.Drawing.Point(509, 15);
            this.check_attachments.Name = "check_attachments";
            this.check_attachments.Size = new System.Drawing.Size(123, 17);
            this.check_attachments.TabIndex = 2;
            this.check_attachments.Text = "Discard attachments";
            this.check_attachments.UseVisualStyleBackColor = true;
            this.check_attachments.Visible = false;
            this.check_attachments.CheckedChanged += new System.EventHandler(this.checkBox1_CheckedChanged);
            // 
            // txtFile
            // 
            this.txtFile.AllowDrop = true;
            this.txtFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtFile.Location = new System.Drawing.Point(17, 21);
            this.txtFile.Name = "txtFile";
            this.txtFile.Size = new System.Drawing.Size(412, 21);
            this.txtFile.TabIndex = 0;
            this.txtFile.TextChanged += new System.EventHandler(this.txtFile_TextChanged);
            this.txtFile.DragDrop += new System.Windows.Forms.DragEventHandler(this.txtFile_DragDrop);
            this.txtFile.DragEnter += new System.Windows.Forms.DragEventHandler(this.txtFile_DragEnter);
            // 
            // cmdBrowse
            // 
            this.cmdBrowse.AllowDrop = true;
            this.cmdBrowse.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdBrowse.Location = new System.Drawing.Point(528, 20);
            this.cmdBrowse.Name = "cmdBrowse";
            this.cmdBrowse.Size = new System.Drawing.Size(25, 20);
            this.cmdBrowse.TabIndex = 1;
            this.cmdBrowse.Text = "...";
            this.cmdBrowse.Click += new System.EventHandler(this.cmdBrowse_Click);
            this.cmdBrowse.DragDrop += new System.Windows.Forms.DragEventHandler(this.cmdBrowse_DragDrop);
            this.cmdBrowse.DragEnter += new System.Windows.Forms.DragEventHandler(this.cmdBrowse_DragEnter);
            // 
            // ultraComboEditor1
            // 
            this.ultraComboEditor1.AllowDrop = true;
            this.ultraComboEditor1.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Never;
            this.ultraComboEditor1.Location = new System.Drawing.Point(180, 3);
            this.ultraComboEditor1.Name = "ultraComboEditor1";
            this.ultraComboEditor1.Size = new System.Drawing.Size(494, 21);
            this.ultraComboEditor1.TabIndex = 2;
            this.ultraComboEditor1.Visible = false;
            // 
            // cboDate
            // 
            this.cboDate.AllowMonthPopup = false;
            appearance19.ForeColor = System.Drawing.Color.White;
            this.cboDate.Appearance = appearance19;
            this.cboDate.AutoSelect = false;
            this.cboDate.BackColor = System.Drawing.SystemColors.Window;
            this.cboDate.DateButtons.Add(dateButton1);
            this.cboDate.Location = new System.Drawing.Point(187, 20);
            this.cboDate.Name = "cboDate";
            this.cboDate.NonAutoSizeHeight = 21;
            this.cboDate.NullDateLabel = "";
            this.cboDate.Size = new System.Drawing.Size(121, 21);
            this.cboDate.TabIndex = 12;
            this.cboDate.Visible = false;
            // 
            // cbDocTypes
            // 
            this.cbDocTypes.AllowDrop = true;
            this.cbDocTypes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cbDocTypes.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cbDocTypes.Location = new System.Drawing.Point(17, 19);
            this.cbDocTypes.Name = "cbDocTypes";
            this.cbDocTypes.Size = new System.Drawing.Size(164, 21);
            this.cbDocTypes.TabIndex = 0;
            this.cbDocTypes.SelectionChanged += new System.EventHandler(this.cbDocTypes_SelectionChanged);
            this.cbDocTypes.ValueChanged += new System.EventHandler(this.cbDocTypes_ValueChanged);
            this.cbDocTypes.DragDrop += new System.Windows.Forms.DragEventHandler(this.cbDocTypes_DragDrop);
            this.cbDocTypes.DragEnter += new System.Windows.Forms.DragEventHandler(this.cbDocTypes_DragEnter);
            // 
            // txtStatus
            // 
            this.txtStatus.AllowDrop = true;
            this.txtStatus.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtStatus.Location = new System.Drawing.Point(16, 12);
            this.txtStatus.Multiline = true;
            this.txtStatus.Name = "txtStatus";
            this.txtStatus.ReadOnly = true;
            this.txtStatus.Size = new System.Drawing.Size(749, 137);
            this.txtStatus.TabIndex = 0;
            this.txtStatus.TextChanged += new System.EventHandler(this.txtStatus_TextChanged);
            this.txtStatus.DragDrop += new System.Windows.Forms.DragEventHandler(this.txtStatus_DragDrop);
            this.txtStatus.DragEnter += new System.Windows.Forms.DragEventHandler(this.txtStatus_DragEnter);
            // 
            // dataGridFields
            // 
            this.dataGridFields.AllowDrop = true;
            this.dataGridFields.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance30.BackColor = System.Drawing.SystemColors.Window;
            appearance30.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.dataGridFields.DisplayLayout.Appearance = appearance30;
            this.dataGridFields.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
            ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn1.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            ultraGridColumn1.Header.Caption = "Field Name";
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.Width = 133;
            ultraGridColumn2.AllowGroupBy = Infragistics.Win.DefaultableBoolean.False;
            ultraGridColumn2.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            ultraGridColumn2.Header.Caption = "Field Value";
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn2.Width = 345;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2});
            this.dataGridFields.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.dataGridFields.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.dataGridFields.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance31.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance31.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance31.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance31.BorderColor = System.Drawing.SystemColors.Window;
            this.dataGridFields.DisplayLayout.GroupByBox.Appearance = appearance31;
            appearance32.ForeColor = System.Drawing.SystemColors.GrayText;
            this.dataGridFields.DisplayLayout.GroupByBox.BandLabelAppearance = appearance32;
            this.dataGridFields.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.dataGridFields.DisplayLayout.GroupByBox.Hidden = true;
            appearance33.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance33.BackColor2 = System.Drawing.SystemColors.Control;
            appearance33.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance33.ForeColor = System.Drawing.SystemColors.GrayText;
            this.dataGridFields.DisplayLayout.GroupByBox.PromptAppearance = appearance33;
            this.dataGridFields.DisplayLayout.MaxColScrollRegions = 1;
            this.dataGridFields.DisplayLayout.MaxRowScrollRegions = 1;
            appearance34.BackColor = System.Drawing.SystemColors.Window;
            appearance34.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dataGridFields.DisplayLayout.Override.ActiveCellAppearance = appearance34;
            appearance35.BackColor = System.Drawing.SystemColors.Highlight;
            appearance35.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.dataGridFields.DisplayLayout.Override.ActiveRowAppearance = appearance35;
            this.dataGridFields.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.dataGridFields.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.dataGridFields.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.dataGridFields.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.dataGridFields.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.dataGridFields.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance36.BackColor = System.Drawing.SystemColors.Window;
            this.dataGridFields.DisplayLayout.Override.CardAreaAppearance = appearance36;
            appearance37.BorderColor = System.Drawing.Color.Silver;
            appearance37.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.dataGridFields.DisplayLayout.Override.CellAppearance = appearance37;
            this.dataGridFields.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.dataGridFields.DisplayLayout.Override.CellPadding = 0;
            appearance38.BackColor = System.Drawing.SystemColors.Control;
            appearance38.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance38.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance38.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance38.BorderColor = System.Drawing.SystemColors.Window;
            this.dataGridFields.DisplayLayout.Override.GroupByRowAppearance = appearance38;
            appearance39.TextHAlignAsString = "Left";
            this.dataGridFields.DisplayLayout.Override.HeaderAppearance = appearance39;
            this.dataGridFields.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.dataGridFields.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance40.BackColor = System.Drawing.SystemColors.Window;
            appearance40.BorderColor = System.Drawing.Color.Silver;
            this.dataGridFields.DisplayLayout.Override.RowAppearance = appearance40;
            this.dataGridFields.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.dataGridFields.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.dataGridFields.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.dataGridFields.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.dataGridFields.DisplayLayout.Override.SupportDataErrorInfo = Infragistics.Win.UltraWinGrid.SupportDataErrorInfo.RowsAndCells;
            appearance41.BackColor = System.Drawing.SystemColors.ControlLight;
            this.dataGridFields.DisplayLayout.Override.TemplateAddRowAppearance = appearance41;
            this.dataGridFields.DisplayLayout.Override.WrapHeaderText = Infragistics.Win.DefaultableBoolean.True;
            this.dataGridFields.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.dataGridFields.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.dataGridFields.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.dataGridFields.Location = new System.Drawing.Point(17, 46);
            this.dataGridFields.Name = "dataGridFields";
            this.dataGridFields.Size = new System.Drawing.Size(700, 85);
            this.dataGridFields.TabIndex = 1;
            this.dataGridFields.AfterExitEditMode += new System.EventHandler(this.dataGridFields_AfterExitEditMode);
            this.dataGridFields.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.dataGridFields_CellChange);
            this.dataGridFields.Enter += new System.EventHandler(this.dataGridFields_Enter);
            this.dataGridFields.ClickCell += new Infragistics.Win.UltraWinGrid.ClickCellEventHandler(this.dataGridFields_ClickCell);
            this.dataGridFields.DragDrop += new System.Windows.Forms.DragEventHandler(this.dataGridFields_DragDrop);
            this.dataGridFields.DragEnter += new System.Windows.Forms.DragEventHandler(this.dataGridFields_DragEnter);
            this.dataGridFields.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.dataGridFields_KeyPress);
            this.dataGridFields.BeforeExitEditMode += new Infragistics.Win.UltraWinGrid.BeforeExitEditModeEventHandler(this.dataGridFields_BeforeExitEditMode);
            this.dataGridFields.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.dataGridFields_CellChange);
            // 
            // gbTagEntry
            // 
            this.gbTagEntry.AllowDrop = true;
            this.gbTagEntry.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbTagEntry.Controls.Add(this.txtCurrency);
            this.gbTagEntry.Controls.Add(this.txtString);
            this.gbTagEntry.Controls.Add(this.cboTime);
            this.gbTagEntry.Controls.Add(this.txtFloatingPoint);
            this.gbTagEntry.Controls.Add(this.cboDate);
            this.gbTagEntry.Controls.Add(this.dataGridFields);
            this.gbTagEntry.Controls.Add(this.cbDocTypes);
            this.gbTagEntry.Location = new System.Drawing.Point(16, 107);
            this.gbTagEntry.Name = "gbTagEntry";
            this.gbTagEntry.Size = new System.Drawing.Size(749, 154);
            this.gbTagEntry.TabIndex = 1;
            this.gbTagEntry.Text = "Table and Field Values";
            this.gbTagEntry.DragDrop += new System.Windows.Forms.DragEventHandler(this.gbTagEntry_DragDrop);
            this.gbTagEntry.DragEnter += new System.Windows.Forms.DragEventHandler(this.gbTagEntry_DragEnter);
            // 
            // txtCurrency
            // 
            this.txtCurrency.AlwaysInEditMode = true;
            this.txtCurrency.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtCurrency.Location = new System.Drawing.Point(403, 19);
            this.txtCurrency.MaskInput = "";
            this.txtCurrency.MaxValue = new decimal(new int[] {
            -159383553,
            46653770,
            5421,
            0});
            this.txtCurrency.MinValue = new decimal(new int[] {
            -159383553,
            46653770,
            5421,
            -2147483648});
            this.txtCurrency.Name = "txtCurrency";
            this.txtCurrency.Size = new System.Drawing.Size(100, 21);
            this.txtCurrency.TabIndex = 11;
            this.txtCurrency.Visible = false;
            // 
            // txtString
            // 
            this.txtString.Location = new System.Drawing.Point(617, 19);
            this.txtString.Name = "txtString";
            this.txtString.Size = new System.Drawing.Size(100, 21);
            this.txtString.TabIndex = 15;
            this.txtString.Text = "ultraTextEditor1";
            this.txtString.Visible = false;
            // 
            // cboTime
            // 
            this.cboTime.CausesValidation = false;
            this.cboTime.DateTime = new System.DateTime(((long)(0)));
            this.cboTime.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Never;
            this.cboTime.Location = new System.Drawing.Point(314, 19);
            this.cboTime.MaskInput = "";
            this.cboTime.Name = "cboTime";
            this.cboTime.PromptChar = ' ';
            this.cboTime.Size = new System.Drawing.Size(83, 21);
            this.cboTime.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.cboTime.SpinWrap = true;
            this.cboTime.TabIndex = 14;
            this.cboTime.Value = null;
            this.cboTime.Visible = false;
            // 
            // txtFloatingPoint
            // 
            this.txtFloatingPoint.Location = new System.Drawing.Point(509, 19);
            this.txtFloatingPoint.Name = "txtFloatingPoint";
            this.txtFloatingPoint.Size = new System.Drawing.Size(100, 21);
            this.txtFloatingPoint.TabIndex = 13;
            this.txtFloatingPoint.Visible = false;
            // 
            // Form1_Fill_Panel
            // 
            this.Form1_Fill_Panel.AllowDrop = true;
            this.Form1_Fill_Panel.Controls.Add(this.splitContainer1);
            this.Form1_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.Form1_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Form1_Fill_Panel.Location = new System.Drawing.Point(0, 43);
            this.Form1_Fill_Panel.Name = "Form1_Fill_Panel";
            this.Form1_Fill_Panel.Size = new System.Drawing.Size(793, 509);
            this.Form1_Fill_Panel.TabIndex = 1;
            this.Form1_Fill_Panel.DragDrop += new System.Windows.Forms.DragEventHandler(this.Form1_Fill_Panel_DragDrop);
            this.Form1_Fill_Panel.DragEnter += new System.Windows.Forms.DragEventHandler(this.Form1_Fill_Panel_DragEnter);
            // 
            // splitContainer1
            // 
            this.splitContainer1.AllowDrop = true;
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.AllowDrop = true;
            this.splitContainer1.Panel1.Controls.Add(this.ultraComboEditor1);
            this.splitContainer1.Panel1.Controls.Add(this.gbFile);
            this.splitContainer1.Panel1.Controls.Add(this.gbTagEntry);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.AllowDrop = true;
            this.splitContainer1.Panel2.Controls.Add(this.txtStatus);
            this.splitContainer1.Size = new System.Drawing.Size(793, 509);
            this.splitContainer1.SplitterDistance = 328;
            this.splitContainer1.TabIndex = 2;
            this.splitContainer1.TabStop = false;
            this.splitContainer1.DragDrop += new System.Windows.Forms.DragEventHandler(this.splitContainer1_DragDrop);
            this.splitContainer1.DragEnter += new System.Windows.Forms.DragEventHandler(this.splitContainer1_DragEnter);
            // 
            // Form1
            // 
            this.AllowDrop = true;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(793, 552);
            this.Controls.Add(this.Form1_Fill_Panel);
            this.Controls.Add(this._Form1_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._Form1_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._Form1_Toolbars_Dock_Area_Top);
            this.Controls.Add(this._Form1_Toolbars_Dock_Area_Bottom);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.Name = "Form1";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "DbArchive Deposit";
            this.Load += new System.EventHandler(this.Form1_Load);
            this.Shown += new System.EventHandler(this.Form1_Shown);
            this.Activated += new System.EventHandler(this.Form1_Activated);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.Form1_DragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.Form1_DragEnter);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.Form1_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.Form1_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.tbMgr)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraDataSource1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbFile)).EndInit();
            this.gbFile.ResumeLayout(false);
            this.gbFile.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtFile)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboDate)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDocTypes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtStatus)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridFields)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbTagEntry)).EndInit();
            this.gbTagEntry.ResumeLayout(false);
            this.gbTagEntry.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtCurrency)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtString)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFloatingPoint)).EndInit();
            this.Form1_Fill_Panel.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraDataSource2)).EndInit();
            this.ResumeLayout(false);
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // Drops stay enabled at load time; the designer and Form1_Load set the same flag.
            this.AllowDrop = true;
        }

        /// <summary>
        /// Sets localized captions for the Yes and No message-box buttons and registers them with
        /// MessageBoxManager; if registration throws, the standard captions stay.
        /// </summary>
        private void TranslateMessageButtons()
        {
            MessageBoxManager.Yes = MessageFactory.GetString("MessageYes");
            MessageBoxManager.No = MessageFactory.GetString("MessageNo");
            try
            {
                MessageBoxManager.Register();
            }
            catch
            {
            }
        }

        /// <summary>
        /// 2018.07.10. Check whether support query.
        /// </summary>
        private void LookupAvailability()
        {
            // The comparison ignores case, and only the text "false" disables lookup: "False"
            // disables it, but "0" or "no" leave it enabled.
            string lookup = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "lookupenabled", "true");
            if (lookup.ToUpper() == "FALSE")
            {
                m_lookupenabled = false;
            }
        }

        private void SetWindowsCaption()
        {
            // A null caption gives the plain title; an empty caption still gets the parentheses.
            if (m_caption != null)
            {
                this.Text = "DbArchive Deposit (" + m_caption + ")";
                return;
            }
            this.Text = "DbArchive Deposit";
        }

        /// <summary>
        /// Reads the command-line switches into the form and into m_objdbarchive. -b takes
        /// precedence over FE:, and when neither is present BuildFileDeposits takes the first
        /// argument that is not a switch. An unparsable -o value leaves Port alone, so
        /// ConnectToDocumentType falls back to the registry.
        /// </summary>
        private void CommandLineSwitchOptions()
        {
            string strswitch = null;
            string strswitchserver = null;
            string switchvaluename = null;
            string switchvaluepswd = null;
            string strswitchdb = null;
            m_printdrvmode = false;

            // Process printer file    
            strswitch = Command.GetSwitch(m_args, "-b", false);
            if (strswitch != null)
            {
                m_files.Clear();
                m_files.Add(strswitch);
                m_printdrvmode = true;
            }
            else
            {
                strswitch = Command.GetSwitch(m_args, "FE:", false);
                if (strswitch != null)
                {
                    m_files.Clear();
                    m_files.Add(strswitch);
                    m_printdrvmode = true;
                }
                else
                {
                    BuildFileDeposits(m_args, m_files);
                }
            }

            // -t names a tag file and TI: a caption; both end up null when absent.
            m_tagfile = Command.GetSwitch(m_args, "-t", true);
            m_caption = Command.GetSwitch(m_args, "TI:", false);

            strswitchserver = Command.GetSwitch(m_args, "-s", true);
            if (strswitchserver != null)
            {
                m_objdbarchive.Servername = strswitchserver;
            }
            string strswitchport = Command.GetSwitch(m_args, "-o", true);
            int port = 0;
            if (strswitchport != null && int.TryParse(strswitchport, out port))
            {
                m_objdbarchive.Port = port;
            }
            switchvaluename = Command.GetSwitch(m_args, "-u", true);
            if (switchvaluename != null)
            {
                m_objdbarchive.UserName = switchvaluename;
            }
            //DbLogin
            switchvaluepswd = Command.GetSwitch(m_args, "-p", true);
            if (switchvaluepswd != null)
            {
                m_password = switchvaluepswd;
            }
            strswitchdb = Command.GetSwitch(m_args, "-d", true);
            if (strswitchdb != null)
            {
                m_doctypename = strswitchdb;
            }

            // Printer drive mode require document data object  
            if (m_printdrvmode)
            {
                // Printer-driver mode defaults to a document-data BLOB, but -y is read afterwards
                // and can override it.
                m_blobtype = (int)BLOBType.BLOB_TYPE_DOCUMENTDATA;
            }

            // Overwrite BLOB type
            string strswitcblobtype = Command.GetSwitch(m_args, "-y", true);
            if (strswitcblobtype != null)
            {
                // A result of 0 means the -y text was not a known type name, so it is then tried
                // as a number; a value that is neither leaves m_blobtype unchanged.
                int itype = DbArchiveIF.GetBLOBTypeFromString(strswitcblobtype);
                if (itype == 0)
                {
                    if (int.TryParse(strswitcblobtype, out itype))
                    {
                        m_blobtype = itype;
                    }
                }
                else
                {
                    m_blobtype = itype;
                }
            }
        }

        /// <summary>
        /// Scans m_args for the first entry that starts with none of the known switch prefixes and
        /// makes it the only file. -s, -o, -u, -p, -d and -t match case-sensitively, the rest
        /// ignore case. An argument must be longer than its prefix to match, so a bare "-d" with
        /// nothing after it is taken as the file.
        /// </summary>
        void BuildFileDeposits(string[] strfiles, List<string> files)
        {
            bool bfirst = true;
            foreach (string strfile in m_args)
            {
                // Each argument starts out as a candidate; any prefix match below rules it out.
                bfirst = true;
                if (bfirst && "-s".Length < strfile.Length && strfile.Substring(0, "-s".Length) == "-s")
                {
                    bfirst = false;
                }
                if (bfirst && "-o".Length < strfile.Length && strfile.Substring(0, "-o".Length) == "-o")
                {
                    bfirst = false;
                }
                if (bfirst && "-u".Length < strfile.Length && strfile.Substring(0, "-u".Length) == "-u")
                {
                    bfirst = false;
                }
                if (bfirst && "-p".Length < strfile.Length && strfile.Substring(0, "-p".Length) == "-p")
                {
                    bfirst = false;
                }
                if (bfirst && "-v".Length < strfile.Length && strfile.Substring(0, "-v".Length).ToUpper() == "-V")
                {
                    bfirst = false;
                }
                if (bfirst && "-y".Length < strfile.Length && strfile.Substring(0, "-y".Length).ToUpper() == "-Y")
                {
                    bfirst = false;
                }
                if (bfirst && "-b".Length < strfile.Length && strfile.Substring(0, "-b".Length).ToUpper() == "-B")
                {
                    bfirst = false;
                }
                if (bfirst && "-i".Length < strfile.Length && strfile.Substring(0, "-i".Length).ToUpper() == "-I")
                {
                    bfirst = false;
                }
                if (bfirst && "-x".Length < strfile.Length && strfile.Substring(0, "-x".Length).ToUpper() == "-X")
                {
                    bfirst = false;
                }
                if (bfirst && "-g".Length < strfile.Length && strfile.Substring(0, "-g".Length).ToUpper() == "-G")
                {
                    bfirst = false;
                }
                if (bfirst && "-sidmode".Length < strfile.Length && strfile.Substring(0, "-sidmode".Length).ToUpper() == "-SIDMODE")
                {
                    bfirst = false;
                }
                if (bfirst && "-d".Length < strfile.Length && strfile.Substring(0, "-d".Length) == "-d")
                {
                    bfirst = false;
                }
                if (bfirst && "-t".Length < strfile.Length && strfile.Substring(0, "-t".Length) == "-t")
                {
                    bfirst = false;
                }
                if (bfirst && "FE:".Length < strfile.Length && strfile.Substring(0, "FE:".Length).ToUpper() == "FE:")
                {
                    bfirst = false;
                }
                if (bfirst && "TI:".Length < strfile.Length && strfile.Substring(0, "TI:".Length).ToUpper() == "TI:")
                {
                    bfirst = false;
                }
                // The first surviving argument replaces the list and ends the scan, so later file
                // arguments are ignored.
                if (bfirst == true)
                {
                    files.Clear();
                    files.Add(strfile);
                    break;
                }
            }
        }

        /// <summary>
        /// Applies the last valid file dependent on if the user has dropped attachments.
        /// If the user drops attachments then the last attachment is the email file.
        /// </summary>
        void SetFileControl()
        {
            // Shows the current file or email text in txtFile and fits the surrounding controls.
            // m_txtfileupdating is raised for the whole method so that txtFile_TextChanged does
            // not record the text a second time.
            string strfile = "";
            m_txtfileupdating = true;

            if (m_files.Count > 0)
            {
                strfile = m_files[0];
            }

            // A message whose items were not a plain attachment drop is shown by its email text
            // rather than by a temporary path.
            if (m_email.Count > 0 && m_attachmentdrop == false)   
            {
                txtFile.Text = emailText;
            }
            else
            {
                txtFile.Text = strfile;
            }

            // The discard option only makes sense with both the original and the stripped copy
            // present, that is, with at least two entries.
            if (m_email.Count > 1)
            {
                check_attachments.Visible = true;
            }
            else
            {
                check_attachments.Visible = false;
            }

            // With the checkbox shown, txtFile ends 50 px to the left of it; otherwise it ends 10
            // px before the browse button.
            if (check_attachments.Visible)
            {
                txtFile.Width = check_attachments.Left - txtFile.Left - 50;
                check_attachments.Top = cmdBrowse.Top;
            }
            else
            {
                txtFile.Width = cmdBrowse.Left - txtFile.Left - 10;
            }

            // In printer-driver mode the file came from the command line and must not be edited.
            if (m_printdrvmode)
            {
                txtFile.Enabled = false;
            }
            else
            {
                txtFile.Enabled = true;
            }
            m_txtfileupdating = false;
        }

        void DepositTagControlsAccessible(object container, bool benabled)
        {
            ToolBarBtnsEnabled(benabled);
            DepositControlsVisible(container, benabled);
        }

        /// <summary>
        /// Toggles the check and save tools; each one also applies its own condition (lookup
        /// enabled, files present).
        /// </summary>
        void ToolBarBtnsEnabled(bool benabled)
        {
            SetCheckControl(benabled);
            SetSaveControl(benabled);
        }

        /// <summary>
        /// Shows or hides the whole entry area. In printer-driver mode the browse button stays
        /// hidden even when everything else is shown.
        /// </summary>
        void DepositControlsVisible(object container, bool bvisible)
        {
            gbFile.Visible = bvisible;
            gbTagEntry.Visible = bvisible;
            cbDocTypes.Visible = bvisible;
            txtFile.Visible = bvisible;
            if (m_printdrvmode)
            {
                cmdBrowse.Visible = false;
            }
            else
            {
                cmdBrowse.Visible = bvisible;
            }
            dataGridFields.Visible = bvisible;
            txtStatus.Visible = bvisible;
            // Only a Panel or a SplitContainer is toggled; any other container is left as it is.
            if (container != null)
            {
                if (container is System.Windows.Forms.Panel)
                {
                    System.Windows.Forms.Panel objpanel = (System.Windows.Forms.Panel)container;
                    objpanel.Visible = bvisible;
                }
                else if (container is System.Windows.Forms.SplitContainer)
                {
                    System.Windows.Forms.SplitContainer objpanel = (System.Windows.Forms.SplitContainer)container;
                    objpanel.Visible = bvisible;
                }
            }
        }

        /// <summary>
        /// Makes the status box fill the given panel; DisplayDbDepositState passes the lower split
        /// panel.
        /// </summary>
        void SizeControlsStatus(System.Windows.Forms.Panel objpanel)
        {
            txtStatus.Top = objpanel.ClientRectangle.Top;
            txtStatus.Left = objpanel.ClientRectangle.Left;
            txtStatus.Width = objpanel.ClientRectangle.Width;
            txtStatus.Height = objpanel.ClientRectangle.Height;
        }

        /// <summary>
        /// Stacks the file group box over the tag group box inside the upper split panel. For
        /// example, with a 328 px panel and a 21 px txtFile, gbFile is 41 px high and gbTagEntry
        /// starts at 41 with the remaining 287 px.
        /// </summary>
        void SizeControlsTagEntry(System.Windows.Forms.Panel objpanel)
        {
            // File Browse
            gbFile.Left = objpanel.ClientRectangle.Left;
            gbFile.Width = objpanel.ClientRectangle.Width;
            gbFile.Top = objpanel.ClientRectangle.Top;
            gbFile.Top = objpanel.ClientRectangle.Top;
            gbFile.Height = txtFile.Height + 20;

            txtFile.Left = gbFile.ClientRectangle.Left + 2;
            txtFile.Top = gbFile.ClientRectangle.Top + 15;
            cmdBrowse.Top = txtFile.Top + (txtFile.Height / 2) - (cmdBrowse.Height / 2);
            // Right-aligns the browse button 4 px from the panel edge, and txtFile stretches up to
            // 10 px before it.
            cmdBrowse.Left = objpanel.ClientRectangle.Width - cmdBrowse.Width - 4;
            txtFile.Width = cmdBrowse.Left - txtFile.Left - 10;

            // Deposit Entry
            gbTagEntry.Left = objpanel.ClientRectangle.Left;
            gbTagEntry.Width = objpanel.ClientRectangle.Width;
            gbTagEntry.Top = gbFile.Top + gbFile.Height;
            gbTagEntry.Height = objpanel.ClientRectangle.Height - gbTagEntry.Top;

            // Document Type
            cbDocTypes.Top = gbTagEntry.ClientRectangle.Top + 15;
            cbDocTypes.Left = gbTagEntry.ClientRectangle.Left + 2;
            cbDocTypes.Width = gbTagEntry.ClientRectangle.Width - 4;

            // The grid sits 2 px below the document-type combo and fills the rest of the tag group
            // box.
            dataGridFields.Top = cbDocTypes.Top + cbDocTypes.Height + 2;
            dataGridFields.Left = gbTagEntry.ClientRectangle.Left + 2;
            dataGridFields.Width = gbTagEntry.ClientRectangle.Width - 4;
            dataGridFields.Height = gbTagEntry.ClientRectangle.Height - dataGridFields.Top - 2;
        }

        /// <summary>
        /// Writes an Explorer shell verb for every file type under HKEY_CLASSES_ROOT whose command
        /// starts this executable with the clicked file as its argument; writing there needs the
        /// matching registry rights.
        /// </summary>
        void LoadCommandlineRightClick()
        {
            string CmdLine = System.Windows.Forms.Application.StartupPath + "\\DbDeposit.exe \"%1\"";
            RegEdit.SaveSetting("HKEY_CLASSES_ROOT\\*\\Shell\\DbDeposit\\", "", "&Send to DbArchive");
            RegEdit.SaveSetting("HKEY_CLASSES_ROOT\\*\\Shell\\DbDeposit\\Command", "", CmdLine);
        }

        /// <summary>
        /// Fills the combo only when the types have been retrieved and the combo is empty; LoadData
        /// and ConfigureSettings empty it, so this happens once per LoadData or server change.
        /// Items and m_doctypenames are added in step.
        /// </summary>
        void DisplayDocumentTypes()
        {
            try
            {
                if (m_clientstate >= (int)DbClientStates.DBCS_RETRIEVED_DOCTYPE && cbDocTypes.Items.Count == 0)
                {
                    // Load and Display Installed Document Types
                    string name;
                    foreach (DbArchiveLib.DocumentType doctype in m_objdbarchive.DocumentTypes)
                    {
                        // Turns the display name into bytes with the system default code page and
                        // decodes those bytes as UTF-8.
                        name = Encoding.UTF8.GetString(System.Text.Encoding.Default.GetBytes(doctype.DisplayName));
                        cbDocTypes.Items.Add(name);
                        // Items and internal names are added in the same loop, which keeps their
                        // indexes aligned.
                        m_doctypenames.Add(doctype.Name);
                    }
                    // Preselects the deposit's current type. If m_documentdeposit is null, the
                    // exception is swallowed by the catch below.
                    cbDocTypes.Text = m_documentdeposit.DocumentType.DisplayName;
                }
            }
            catch (Exception objexception) 
            { 
            }
        }

        /// <summary>
        /// Save is enabled only when asked for and the deposit set holds at least one file.
        /// </summary>
        void SetSaveControl(bool benabled)
        {
            if (benabled)
            {
                if (m_documentdeposit.Files.Count > 0)
                {
                    tbMgr.Tools["tbbtnSave"].SharedProps.Enabled = true;
                }
                else
                {
                    tbMgr.Tools["tbbtnSave"].SharedProps.Enabled = false;
                }
            }
            else
            {
                tbMgr.Tools["tbbtnSave"].SharedProps.Enabled = false;
            }
        }

        /// <summary>
        /// Runs ConnectToDocumentType under the wait cursor; the state it returns is passed through
        /// unchanged.
        /// </summary>
        int ConnectToDocumentTypeCursor(ref string strdoctypename)
        {
            int nresult = 0;
            WaitCursorEnabled(true);
            nresult = ConnectToDocumentType(ref strdoctypename);
            WaitCursorEnabled(false);
            return nresult;
        }

        /// <summary>
        /// Brings the connection up step by step and returns the last state reached: connect and
        /// SID logon, server version, document-type list, type selection, then the deposit set. An
        /// early return hands back the state of the step that failed. Each step is skipped when its
        /// result already exists, so repeated calls are cheap. strdoctypename is updated by
        /// reference when a fallback type is chosen.
        /// </summary>
        int ConnectToDocumentType(ref string strdoctypename)
        {
            int lReturnValue = 0;
            int retcode = 0;
            int ret = 0;
            int connection = 0;
            m_doctypeconnectfail = false;

            //  Server Connect
            if (m_objdbarchive.Connection == 0)
            {
                // A server name from the -s switch wins; otherwise the saved one is used, and with
                // neither, 0 is returned so that the caller asks for configuration.
                if (m_objdbarchive.Servername == "")
                {
                    m_objdbarchive.Servername = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "servername", "");
                    if (m_objdbarchive.Servername == "")
                    {
                        // Configuration Necessary
                        return ret;
                    }
                }
                if (m_objdbarchive.Port == 0)
                {
                    int port = 0;
                    string strport = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "serverport", "");
                    if (int.TryParse(strport, out port))
                    {
                        m_objdbarchive.Port = port;
                    }
                    else
                    {
                        // Configuration Necessary
                        return ret;
                    }
                }

                // Remote connect and logon
                connection = m_objdbarchive.RemoteConnect();
                // Logs on with the SID obtained from m_dblilogon; a non-zero retcode stops the
                // connection.
                m_objdbarchive.SID = DbCSArchiveLib.DbCSSIDLogon(connection, dbLoginSID, ref retcode);
                if (retcode != 0)
                {
                    // Configuration Necessary
                    return ret;
                }
                if (connection == 0)
                {
                    // Configuration Necessary
                    return ret;
                }
                // Server and port are saved only after a successful connect and logon.
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "servername", m_objdbarchive.Servername);
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "serverport", m_objdbarchive.Port.ToString());
            }
            ret = (int)DbClientStates.DBCS_CONNECTED;
            
            // 2. GetDbArchiveVersion
            ret = (int)DbClientStates.DBCS_INCOMPATIBLE_VER;
            // The CONNECTED state is immediately replaced, so a failure to fetch document types
            // returns INCOMPATIBLE_VER, which DisplayDbDepositState reports as a retrieval error.
            if (m_dbarchver == 0)
            {
                m_dbarchver = m_objdbarchive.RemoteServerVersion();
            }

            //  Retrieve installed list
            if (m_objdbarchive.Numdoctypes == 0)
            {
                lReturnValue = m_objdbarchive.RemoteGetDocumentTypes();
                if (lReturnValue == 0)
                {
                    // Configuration Necessary
                    return ret;
                }
            }
            ret = (int)DbClientStates.DBCS_RETRIEVED_DOCTYPE;

            // Select Document Type
            DocumentType documenttype;
            // The name comparison ignores case, and the type is reselected only when it differs
            // from the current selection.
            if (m_objdbarchive.SelectedDocumentType == null || m_objdbarchive.SelectedDocumentType.Name.ToUpper() != strdoctypename.ToUpper())
            {
                documenttype = m_objdbarchive.SelectDocumentType(strdoctypename);
                if (documenttype == null)
                {
                    // An unknown name falls back to the first type. The failure flag is set only
                    // when a name was actually requested, so an empty name falls back without a
                    // warning.
                    documenttype = m_objdbarchive.SelectDocumentType(0);
                    if (documenttype == null)
                    {
                        // Configuration Necessary
                        return ret;
                    }
                    else
                    {
                        if (strdoctypename != "")
                        {
                            // Document type config failure
                            m_doctypeconnectfail = true;
                        }
                        strdoctypename = documenttype.Name;
                    }
                }
                // Persists the selected type name so that the next start without -d selects it
                // again.
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "DocTypeName", strdoctypename.ToString());
            }
            ret = (int)DbClientStates.DBCS_SELECTEDDOCTYPE;  
            
            // PARSE COMMAND LINE 
            m_documentdeposit = m_objdbarchive.FindDepositSet(m_objdbarchive.SelectedDocumentType.Name);
            if (m_documentdeposit == null)
            {
                m_documentdeposit = m_objdbarchive.CreateDepositSet(m_tagfile, m_objdbarchive.SelectedDocumentType, m_files);
                if (m_blobtype != (int)BLOBType.BLOB_TYPE_DEFINE)
                {
                    m_documentdeposit.BLOBType = m_blobtype;
                }
                m_lookupenabled = Globals.DefFileUsedWithDocType(m_args, m_objdbarchive, m_documentdeposit.DocumentType.Name);

                // Printer-driver BLOB types read their document list from the first file; if that
                // fails, the deposit reverts to an ordinary one with no files and the user is
                // warned.
                if ((m_blobtype == (int)BLOBType.BLOB_TYPE_PRINTERDRIVE || m_blobtype == (int)BLOBType.BLOB_TYPE_PRINTERDRIVE_ONLY) && m_files.Count > 0)
                {
                    string strfile = m_files[0];
                    string strerr = null;
                    if (m_documentdeposit.SetDocumentList(strfile, ref strerr) < 0)
                    {
                        m_documentdeposit.BLOBType = (int)BLOBType.BLOB_TYPE_DEFINE;
                        m_documentdeposit.ClearDocumentList();
                        m_files.Clear();
                        m_printdrvmode = false;
                        MessageBox.Show(strerr, MessageFactory.GetString("DocumentDeposit"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
            }
            else
            {
                m_lookupenabled = Globals.DefFileUsedWithDocType(m_args, m_objdbarchive, m_documentdeposit.DocumentType.Name);
            }

            // Other BLOB types take the current file list as the content to deposit.
            if (m_blobtype != (int)BLOBType.BLOB_TYPE_PRINTERDRIVE && m_blobtype != (int)BLOBType.BLOB_TYPE_PRINTERDRIVE_ONLY)
            {
                m_documentdeposit.SetDepositContent(m_files);
            }
            ret = (int)DbClientStates.DBCS_CONFIGURED;
            return ret;
        }

        /// <summary>
        /// Runs the server lookup when it is enabled. Otherwise it marks the deposit successful
        /// with an empty message, checks only the tag formats and returns true, so callers continue
        /// as if the lookup had passed.
        /// </summary>
        bool ExexcuteQueryTransaction()
        {
            if (m_lookupenabled)
            {
                return m_documentdeposit.ExexcuteQueryTransaction();
            }
            {
                // Bypass lookup procedure
                m_documentdeposit.Status = (int)DbString.USER_SUCCESS;
                m_documentdeposit.StatusMessage = "";

                // Validate per spec
                m_documentdeposit.ValidateTagDataFormat();
                return true;
            }
        }

        /// <summary>
        /// Releases the document types and disconnects, then saves the UI state. Column widths are
        /// saved only while the grid is visible, and position and size only in the Normal state, so
        /// a maximized window does not overwrite the restore size.
        /// </summary>
        void TerminateSession()
        {
            // Tidy ...
            m_objdbarchive.RemoteReleaseDocumentTypes();
            m_objdbarchive.RemoteDisconnect();

            m_dbarchver = 0;
            m_clientstate = (int)DbClientStates.DBCS_INITIALIZED;
            if (dataGridFields.Visible == true)
            {
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm", "DGColumnNameWidth", dataGridFields.DisplayLayout.Bands[0].Columns[0].Width);
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm", "DGColumnValueWidth", dataGridFields.DisplayLayout.Bands[0].Columns[1].Width);
            }
            if (WindowState == FormWindowState.Normal)
            {
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm", "Left", Left);
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm", "Top", Top);
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm", "Width", Width);
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm", "Height", Height);
            }
            RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm", "State", (int)WindowState);
        }

        private void Form1_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Unsaved work asks for confirmation; answering No cancels the close and keeps the
            // session open.
            if (m_isdirty == true)
            {
                if (MessageBox.Show(MessageFactory.GetString("ConfirmExit1") + "\n" + MessageFactory.GetString("ConfirmExit2"), MessageFactory.GetString("TitleConfirm"), MessageBoxButtons.YesNo,
                MessageBoxIcon.Question) == DialogResult.No)
                {
                    e.Cancel = true;
                    return;
                }
            }
            if (UseDbLogin())
            {
                m_dblilogon.EndSession();
            }
            // m_bformclosing makes handlers fired during teardown return early.
            m_bformclosing = true;
            TerminateSession();
            m_bformclosing = false;
        }

        private void cbDocTypes_SelectionChanged(object sender, EventArgs e)
        {
            // These guards stop programmatic selection changes, for example the one made by
            // DisplayDocumentTypes during LoadData, from reconnecting.
            if (m_bformloading)
            {
                return;
            }
            if (m_bformfirstactivating == true)
            {
                return;
            }
            if (m_bformshownexecuted == true)
            {
                return;
            }
            if (m_bformclosing == true)
            {
                return;
            }

            string strname;
            string strvalue;
            strname = cbDocTypes.SelectedItem.ToString();
            // The selected index maps to the internal name through m_doctypenames, which is filled
            // in step with the items.
            strvalue = m_doctypenames[cbDocTypes.SelectedIndex];
            System.Console.WriteLine("cbDocTypes_SelectedIndexChanged");
            m_clientstate = ConnectToDocumentTypeCursor(ref strvalue);

            // A failed connect is reported, but the display below is still refreshed from whatever
            // deposit set is current.
            if (m_clientstate < (int)DbClientStates.DBCS_CONFIGURED)
            {
                System.Windows.Forms.MessageBox.Show(
                    MessageFactory.GetString("ErrorUnexpected")
                    + " " + strname + "\n" + MessageFactory.GetString("TitleError"),
                   "DbDeposit",
                   System.Windows.Forms.MessageBoxButtons.OK,
                   System.Windows.Forms.MessageBoxIcon.Warning);
            }
            // Must be set before ReadXML, because ReadXML matches the mapping entries against
            // m_doctypename.
            m_doctypename = strvalue;

            m_selectedcomboidx = cbDocTypes.SelectedIndex;
            DisplayTagEntry();              // tag values can expect valid tags and it's settings.
            SetTagDisplayControlStatus();
            SetTagDisplayControlTooltip();
            SelectCellUponErrorStatus(false);
            DocumentValidationStatusFeedback();
            // Applies the last message's email mapping to the fields of the newly selected type.
            if (message != null)
            {
                ReadXML(message);
            }

            SetCheckControl(true);
        }

        //Converting the Value to UTF8 for grid and Configured to deliver proper values to the configured tags
        void DisplayTagEntry()
        {
            // Builds a three-column table of display name, value and Information text from the
            // deposit's tags and binds it to the grid. The third column stays hidden but is still
            // used to recognize date tags.
            DataTable dt = new DataTable();
            dt.Columns.Add("Name", typeof(string));
            dt.Columns.Add("Value", typeof(string)); 
            dt.Columns.Add("Type", typeof(string));

            // m_taggridgenerating makes the handlers fired while the grid is rebuilt return early.
            m_taggridgenerating = true;
            m_tagnames.Clear();
         
            DateTime dtest = DateTime.Now;
            foreach (DbArchiveLib.Tag tag in m_documentdeposit.Tags)
            {
                // The ARCH_USER tag is filled with the logged-on user name; any error from the
                // session is ignored and the value kept.
                if (tag.Name.ToString() == "ARCH_USER" && tag.Name != "")
                {
                    try
                    {
                        m_username = m_dblilogon.GetUserName();

                        tag.Value = m_username;
                    }
                    catch
                    {
                    }

                }
                // A date value is first brought into the current format, then parsed with the
                // current culture and stored as day/month/year without leading zeros; on a parse
                // error the value is kept as it is.
                if (tag.Information.ToLower().Contains("date") == true)
                {
                    if (tag.Value != "")
                    {
                        try
                        {
                            tag.Value = UIFactory.GetCurrentFormat(tag.Information.ToLower(), tag.Value);
                            dtest = System.DateTime.Parse(tag.Value);
                            tag.Value = string.Format("{0}/{1}/{2}", dtest.Day, dtest.Month, dtest.Year);
                        }
                        catch
                        {
                        }
                    }
                }
                else
                {
                    tag.Value = UIFactory.GetCurrentFormat(tag.Information.ToLower(), tag.Value);
                }
                string[] sNew = new string[3] { tag.Field.DisplayName, tag.Value, tag.Information };
                dt.Rows.Add(sNew);
                // Row i and m_tagnames[i] refer to the same tag from here on.
                m_tagnames.Add(tag.Field.Name);
            }
            // Converts the date rows into the current culture's short date form for display.
            dt = ChangeFormatDate(dt);
           
            m_documentdeposit.ValidateTagDataFormat();
            
            foreach (DataRow row in dt.Rows)
            {
                // Decodes the display name column with DeUTF8 before binding.
                row[0] = DbLoginIf.DeUTF8(row[0].ToString());
                if (row[2].ToString().Contains("UTF-8"))
                {
                    row[1] = row[1].ToString();
                }
            }

            // Binding raises InitializeRow for each row, which indexes m_documentdeposit.Tags by
            // row number and assigns the cell editors.
            dataGridFields.DataSource = dt;

            m_taggridgenerating = false;
            // The name column is read-only and clicking it selects the row; the value column is
            // editable and selects its text on click.
            dataGridFields.DisplayLayout.Bands[0].Columns[0].CellClickAction = CellClickAction.RowSelect;
            dataGridFields.DisplayLayout.Bands[0].Columns[0].CellActivation = Activation.NoEdit;
            dataGridFields.DisplayLayout.Bands[0].Columns[1].CellClickAction = CellClickAction.EditAndSelectText;
            dataGridFields.DisplayLayout.Bands[0].Columns[1].CellActivation = Activation.AllowEdit;

            dataGridFields.DisplayLayout.Bands[0].Columns[0].Header.Caption = UIFactory.GetString(this.Name + "." + dataGridFields.Name + ".FieldName.Caption");
            dataGridFields.DisplayLayout.Bands[0].Columns[1].Header.Caption = UIFactory.GetString(this.Name + "." + dataGridFields.Name + ".FieldValue.Caption");
            dataGridFields.DisplayLayout.Bands[0].Columns[2].Hidden = true;
            
        }

        /// <summary>
        /// Converting the Date format to current culture format.
        /// </summary>
        /// <param name="dateString"></param>
        private string ConvertDateToCurrentCulture(String dateString)
        {
            if (Thread.CurrentThread.CurrentCulture.Name.Equals("en-GB") || string.IsNullOrEmpty(dateString))
                return dateString;
            try
            {
                
                DateTime dNew = Convert.ToDateTime(dateString, (new CultureInfo("en-GB")));               
                DateTime dt = Convert.ToDateTime(dNew, new CultureInfo(Thread.CurrentThread.CurrentCulture.Name));
                return dt.ToString("d");
            }
            catch
            {
            }
            return dateString;
        }

        /// <summary>
        /// Returns a new table rather than editing the given one. Date rows are reformatted to the
        /// current culture, or passed through GetCurrentFormat when the culture is en-GB or the
        /// value is empty; a failed parse keeps the original value, and all other rows are copied.
        /// </summary>
        private DataTable ChangeFormatDate(DataTable table)
        {            
            string strDate = "";
            string strNewDate = "";
            DataTable dataTable = new DataTable();
            dataTable.Columns.Add("Name", typeof(string));
            dataTable.Columns.Add("Value", typeof(string));
            dataTable.Columns.Add("Type", typeof(string));
            for (int i = 0; i < table.Rows.Count; i++)
            {
                if (table.Rows[i].ItemArray[2].ToString().ToLower().Contains("date"))
                {
                    strDate = table.Rows[i].ItemArray[1].ToString();
                    strNewDate = strDate;
                    if (Thread.CurrentThread.CurrentCulture.Name.Equals("en-GB") || string.IsNullOrEmpty(strDate))
                    {
                        strNewDate = UIFactory.GetCurrentFormat(table.Rows[i].ItemArray[2].ToString().ToLower(), table.Rows[i].ItemArray[1].ToString());
                        object[] newRow = new object[] { table.Rows[i].ItemArray[0], strNewDate, table.Rows[i].ItemArray[2]
                    };
                        dataTable.Rows.Add(newRow);
                    }
                    else
                    {
                        try
                        {
                            DateTime dNew = Convert.ToDateTime(strDate, (new CultureInfo("en-GB")));
                            DateTime dt = Convert.ToDateTime(dNew, new CultureInfo(Thread.CurrentThread.CurrentCulture.Name));
                            strNewDate = dt.ToString("d");
                            object[] newRow = new object[] { table.Rows[i].ItemArray[0], strNewDate, table.Rows[i].ItemArray[2]
                    };
                            dataTable.Rows.Add(newRow);
                        }
                        catch
                        {
                            object[] newRow = new object[] { table.Rows[i].ItemArray[0], table.Rows[i].ItemArray[1], table.Rows[i].ItemArray[2]
                    };
                            dataTable.Rows.Add(newRow);
                        }
                    }
                }
                else
                {
                    object[] newRow = new object[] { table.Rows[i].ItemArray[0], table.Rows[i].ItemArray[1], table.Rows[i].ItemArray[2]
                    };
                    dataTable.Rows.Add(newRow);
                }
            }


            return dataTable;
        }

        /// <summary>
        /// Return the format date for the datatable.
        /// </summary>
        /// <param name="dateString"></param>
        /// <returns></returns>
        private string ReturnFormatDate(String dateString)
        {
            if (Thread.CurrentThread.CurrentCulture.Name.Equals("en-GB") || string.IsNullOrEmpty(dateString))
                return dateString;
            try
            {
                DateTime dNew = Convert.ToDateTime(dateString, (new CultureInfo(Thread.CurrentThread.CurrentCulture.Name)));
                DateTime dt = Convert.ToDateTime(dNew, new CultureInfo("en-GB"));
                return string.Format("{0}/{1}/{2}", dt.Day, dt.Month, dt.Year);
            }
            catch
            {
                try
                {
                    DateTime dNew = Convert.ToDateTime(dateString, (new CultureInfo("en-GB")));
                    return string.Format("{0}/{1}/{2}", dNew.Day, dNew.Month, dNew.Year);
                }
                catch
                {
                }
            }
            return dateString;
        }

        /// <summary>
        /// Runs the lookup under the wait cursor. On failure it only marks the error cell and
        /// reports the status; on success it first writes the looked-up values back into the grid,
        /// keeping cells whose tag value is empty.
        /// </summary>
        void CheckData()
        {
            bool btxn = false;
            WaitCursorEnabled(true);
            btxn = ExexcuteQueryTransaction();
            WaitCursorEnabled(false);
            if (!btxn)
            {
                SelectCellUponErrorStatus(true);
                DocumentValidationStatusFeedback();
                return;
            }
            SetTagDisplayControlValues(false);
            SetTagDisplayControlTooltip();
            SelectCellUponErrorStatus(true);
            DocumentValidationStatusFeedback();
        }

        /// <summary>
        /// Three stages, each ending the process on failure with err set: tag format, lookup, then
        /// ValidateData. The status is reset first so that an earlier failure does not linger.
        /// Format and data failures report FailedValidation, lookup failures report ReportLookup,
        /// and each appends the reason when one is given.
        /// </summary>
        bool ValidateDocumentProcess(ref string err)
        {
            string strerr = null;
            bool btxn = false;
            bool bval = false;

            m_documentdeposit.Status = (int)DbString.USER_SUCCESS;
            m_documentdeposit.ValidateTagDataFormat();
            if (m_documentdeposit.Status == (int)DbString.USER_FAIL)
            {
                strerr = MessageFactory.GetString("FailedValidation");
                if (m_documentdeposit.StatusMessage != "")
                {
                    strerr = strerr + "\n" + MessageFactory.GetString("Reason") + ":" + m_documentdeposit.StatusMessage;
                }
                err = strerr;
                return false;
            }

            WaitCursorEnabled(true);
            btxn = ExexcuteQueryTransaction();
            WaitCursorEnabled(false);
            if (!btxn)
            {
                err = m_documentdeposit.LastErrorMessage;
                return false;
            }

            if (m_documentdeposit.Status == (int)DbString.USER_FAIL)
            {
                strerr = MessageFactory.GetString("ReportLookup");
                if (m_documentdeposit.StatusMessage != "")
                {
                    strerr = strerr + "\n" + MessageFactory.GetString("Reason") + ":" + m_documentdeposit.StatusMessage;
                }
                err = strerr;
                return false;
            }

            WaitCursorEnabled(true);
            bval = m_documentdeposit.ValidateData();
            WaitCursorEnabled(false);
            if (!bval)
            {
                err = m_documentdeposit.LastErrorMessage;
                return false;
            }
            if (m_documentdeposit.Status == (int)DbString.USER_FAIL)
            {
                strerr = MessageFactory.GetString("FailedValidation");
                if (m_documentdeposit.StatusMessage != "")
                {
                    strerr = strerr + "\n" + MessageFactory.GetString("Reason") + ":" + m_documentdeposit.StatusMessage;
                }
                err = strerr;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Validates, refreshes the grid from the tags whether or not validation passed, and then
        /// either marks the failing cell or deposits the file. After a successful deposit the -x
        /// switch value, if it is an integer, is passed to DeleteFiles, and the form is reset for
        /// the next document.
        /// </summary>
        void ProcessDeposit()
        {
            int nret = 0;
            bool bstatus = false;
            string strerr = "";

            bstatus = ValidateDocumentProcess(ref strerr);

            SetTagDisplayControlValues(false);
            SetTagDisplayControlStatus();
            SetTagDisplayControlTooltip();
            DocumentValidationStatusFeedback();

            if (!bstatus)
            {
                if (m_tagnames.Count > 0)
                {
                    // m_rowindex may refer to a grid from before a rebuild, so it is wrapped to
                    // the first row.
                    if (m_rowindex >= m_tagnames.Count)
                    {
                        m_rowindex = 0;
                    }
                    string strname = m_tagnames[m_rowindex];
                    DbArchiveLib.Tag tag = m_documentdeposit.FindTag(strname);
                    if (tag != null)
                    {
                        if (tag.Status == (int)DbString.TAG_SUCCESS)
                        {
                            // Clear previous
                            CheckValidateCell(dataGridFields.Rows[m_rowindex], "");
                        }
                        else
                        {
                            CheckValidateCell(dataGridFields.Rows[m_rowindex], tag.StatusMessage);
                        }
                    }
                }
                SelectCellUponErrorStatus(true);
                return;
            }

            // Process the entered document manual tags, entered details and files        
            string strsource = null;
            // Records the origin of the deposit: command line for printer-driver mode, drag and
            // drop otherwise.
            if (m_printdrvmode == true)
            {
                strsource = m_objdbarchive.SourceDetails("Command line, GUI enabled.");
            }
            else
            {
                strsource = m_objdbarchive.SourceDetails("Drag drop.");
            }

            WaitCursorEnabled(true);
            nret = m_documentdeposit.Deposit(strsource, false);
            WaitCursorEnabled(false);
            // A negative result from Deposit means failure; the form keeps its values so that the
            // user can correct them and retry.
            if (nret < 0)
            {
                MessageBox.Show(m_documentdeposit.LastErrorMessage, MessageFactory.GetString("DocumentDeposit"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                SelectCellUponErrorStatus(true);
                return;
            }

            int strswitch2 = 0;
            string strswitchcheckstatus = Command.GetSwitch(m_args, "-x", true);
            if (int.TryParse(strswitchcheckstatus, out strswitch2))
            {
                m_documentdeposit.DeleteFiles(strswitch2);
            }

            MessageBox.Show(MessageFactory.GetString("SuccessArchived"), MessageFactory.GetString("DocumentDeposit"), MessageBoxButtons.OK, MessageBoxIcon.Information);
            PostDepositedCleanup();
            SelectCellUponErrorStatus(true);
        }

        /// <summary>
        /// Clears all per-document state and rebuilds the deposit set and the grid for the same
        /// document type. ConfigureSettings and the cancel button reuse this path.
        /// </summary>
        void PostDepositedCleanup()
        {
            // Some event handlers execute as doc type changes and fail.
            try
            {
                m_files.Clear();
                m_blobtype = (int)BLOBType.BLOB_TYPE_DEFINE;
                m_email.Clear();
                check_attachments.Visible = false;
                // The handler is detached while the box is unchecked, because it would index
                // m_email, which has just been emptied.
                check_attachments.CheckedChanged -= new System.EventHandler(this.checkBox1_CheckedChanged);
                check_attachments.Checked = false;
                check_attachments.CheckedChanged += new System.EventHandler(this.checkBox1_CheckedChanged);
                m_tagfile = null;
                m_printdrvmode = false;
                m_caption = null;

                // Emptying the container makes ConnectToDocumentTypeCursor create a fresh deposit
                // set instead of finding the old one.
                m_objdbarchive.ClearDepositContainer();
                ConnectToDocumentTypeCursor(ref m_doctypename);
                foreach (string tag in m_tagnames)
                {
                    DbArchiveLib.Tag tagi = m_documentdeposit.FindTag(tag);
                    if (tagi.Information.ToLower().Contains("date") == true && tagi != null)
                    {
                        // Dashes in date values are turned into slashes before format validation.
                        tagi.Value = tagi.Value.Replace("-", "/");
                    }
                }
                m_documentdeposit.ValidateTagDataFormat();
                DisplayTagEntry();
                // Passing true writes every tag value into the grid, including empty ones, so the
                // old entries disappear.
                SetTagDisplayControlValues(true);
                SetTagDisplayControlStatus();
                SetTagDisplayControlTooltip();

                SetSaveControl(true);
                SetFileControl();
                SetWindowsCaption();
                SetDirty(false);
            }
            catch (System.Exception objexception)
            {
                
            }
        }
        /// <summary>
        /// If the user selects attachments, then dirty.
        /// </summary>
        /// <returns></returns>
        private bool SetDirtyUponAttachments()
        {
            if (m_files.Count > 0)
            {
                m_isdirty = true;
                return m_isdirty;
            }
            else
                return false;
        }
        /// <summary>
        /// A pending file overrides the argument: SetDirty(false) with a file in m_files leaves
        /// m_isdirty true.
        /// </summary>
        void SetDirty(bool bdirty)
        {
            if (SetDirtyUponAttachments()) 
                return;
            
            m_isdirty = bdirty;
        }

        /// <summary>
        /// Reads a dropped item and returns its path through filename. Only drops that allow Copy
        /// are handled. A single file from the file system is taken as it is; virtual files
        /// described by FileGroupDescriptor are written into the temp folder first, and filename
        /// ends up as the last file written. A .msg is parsed, its mapped fields and attachments
        /// are applied, and a copy without attachments is saved as messagewithout.msg in the temp
        /// folder.
        /// </summary>
        bool GetFilename(out string filename, System.Windows.Forms.DragEventArgs e)
        {
            bool bret = false;
            filename = String.Empty;
            string m_file = Path.GetTempPath() + "messagewithout.msg";

            // Each drop starts a fresh m_email list.
            m_email.Clear();
            OutLookFile.Windows.Forms.OutlookDataObject dataObject = new OutLookFile.Windows.Forms.OutlookDataObject(e.Data);

            if ((e.AllowedEffect & DragDropEffects.Copy) == DragDropEffects.Copy)
            {
                /* Explorer initiated drop */

                Array filenames = e.Data.GetData("FileName") as Array ?? e.Data.GetData(DataFormats.FileDrop) as Array;   // Mono's drops carry FileDrop only

                if (filenames != null)
                {
                    if (filenames.Length == 1)
                    {
                        if (filenames.GetValue(0) is string)
                        {
                            filename = ((string[])filenames)[0];
                            filename = DbArchiveLib.Kernel32.ToLongPathName(filename);
                            // The extension comparison is case-sensitive, so ".MSG" is deposited
                            // as a plain file.
                            if (Path.GetExtension(filename) == ".msg")
                            {
                                System.IO.Stream strm = System.IO.File.Open(filenames.GetValue(0).ToString(),
                                System.IO.FileMode.Open,
                                System.IO.FileAccess.Read);

                                message = new OutLookStorage.OutlookStorage.Message(strm);
                                strm.Close();
                                ReadXML(message);
                                GetAttachments(message);

                                // The original path comes first and the stripped copy last, which
                                // is the order checkBox1_CheckedChanged relies on.
                                m_email.Add(filename);
                                message.ClearSubMessagesAndAttachments();
                                message.Save(m_file);
                                m_email.Add(m_file);
                            }
                            bret = true;
                        }
                    }
                }
                else if (e.Data.GetDataPresent("FileGroupDescriptorW") || e.Data.GetDataPresent("FileGroupDescriptor"))
                {
                    string[] fileDescriptor = null;
                    MemoryStream[] fileContents = (MemoryStream[])dataObject.GetData("FileContents");
                    try
                    {
                        // The Unicode descriptor is tried first, the ANSI one only when that
                        // throws.
                        fileDescriptor = (string[])dataObject.GetData("FileGroupDescriptorW");
                    }
                    catch
                    {
                        fileDescriptor = (string[])dataObject.GetData("FileGroupDescriptor");
                    }


                    // The first item decides the mode for the whole drop: anything other than .msg
                    // counts as an attachment drop.
                    string extension = Path.GetExtension(fileDescriptor[0].ToString());

                    if (extension != ".msg")
                    {
                        m_attachmentdrop = true;

                    }
                    else
                    {
                        m_attachmentdrop = false;
                    }

                    fileContents = (MemoryStream[])dataObject.GetData("FileContents");
                    string temppath = Path.GetTempPath();


                    // fileDescriptor and fileContents are matched by index, so both must describe
                    // the same items.
                    for (int fileIndex = 0; fileIndex < fileDescriptor.Length; fileIndex++)
                    {
                        string name = fileDescriptor[fileIndex];

                        MemoryStream contents = fileContents[fileIndex];

                        string name2 = Path.GetFileNameWithoutExtension(name);

                        try
                        {
                            // TempFilePath keeps the written name inside the temp folder; a name
                            // it rejects throws, and the exception is shown in a message box
                            // before the loop continues.
                            FileStream outputStream = File.Create(TempFilePath(name));

                            contents.WriteTo(outputStream);
                            outlookFile = outputStream.Name.ToString();
                            outputStream.Close();
                            m_email.Add(outlookFile); ;
                        }
                        catch (Exception ex)
                        {
                            MessageBox.Show(ex.ToString());

                        }
                        // For a message drop, the in-memory contents are parsed as a message and a
                        // stripped copy is appended after each written file.
                        if (m_attachmentdrop != true)
                        {
                            message = new OutLookStorage.OutlookStorage.Message(contents);
                            ReadXML(message);
                            GetAttachments(message);

                            message.ClearSubMessagesAndAttachments();
                            message.Save(m_file);

                            m_email.Add(m_file);
                        }

                        filename = outlookFile;
                        bret = true;
                    }
                }
            }

            return bret;
        }

        /// <summary>
        /// Writes every attachment into the temp folder, overwriting existing files of the same
        /// name and skipping names that TempFilePath rejects. It then builds emailText from the
        /// localized Email format, with the subject as argument 0 and the sender as argument 1.
        /// </summary>
        void GetAttachments(OutLookStorage.OutlookStorage.Message message)
        {
            foreach (OutLookStorage.OutlookStorage.Attachment attachment in message.Attachments)
            {
                var data = attachment.Data;
                string attachmentPath;
                try
                {
                    attachmentPath = TempFilePath(attachment.Filename);
                }
                catch (ArgumentException)
                {
                    continue;
                }
                var outputStream = File.Create(attachmentPath);
                outputStream.Write(data, 0, data.Length);
                outputStream.Close();


            }
            emailText = String.Format(MessageFactory.GetString("Email"), message.Subject, message.From);
        }

        /// <summary>
        /// Maps a name to a file directly inside the temp folder. Path.GetFileName drops any
        /// directories, and the result must be longer than the temp path and start with it. For
        /// example, ".." resolves to the parent folder and "" to the folder itself; both fail that
        /// test and throw ArgumentException.
        /// </summary>
        private static string TempFilePath(string name)
        {
            string tempPath = Path.GetFullPath(Path.GetTempPath());
            string path = Path.GetFullPath(Path.Combine(tempPath, Path.GetFileName(name)));
            if (path.Length <= tempPath.Length || !path.StartsWith(tempPath, StringComparison.OrdinalIgnoreCase))
            {
                throw new ArgumentException("File name does not denote a file in the temporary folder.", "name");
            }
            return path;
        }

        private void txtFile_StyleChanged(object sender, EventArgs e)
        {

        }

                     
        /// <summary>
        /// Applies the EmailMapping entries of the DbArchive application XML for the current
        /// environment. Each entry whose first child matches m_doctypename (trimmed,
        /// case-sensitive) names a tag in its Field element and a message property in its Email
        /// element. The value is written both to the deposit tag and to the grid cell.
        /// </summary>
        void ReadXML(OutLookStorage.OutlookStorage.Message message)
        {
            XmlDocument complete = new XmlDocument();
            // With XmlResolver set to null, external references in the XML are not resolved.
            complete.XmlResolver = null;
            StringBuilder bufInfo = new StringBuilder(32000);
            int lenInfo = bufInfo.Capacity;
            int nRet = -1;
            string xmlFile = string.Empty;
                                
            Dictionary<string, int> fieldnames = new Dictionary<string, int>();
            int count = 0;
            int rowcount = 0;
                // Maps each field name to its row index. This runs before the try block, so a
                // duplicate name makes Add throw out of the method.
                foreach (string tag in m_tagnames)
                {
                    fieldnames.Add(tag, count);                   
                    count++;
                }
                    
            try
            {
                // The buffer holds 32000 characters. On ERR_BUF_OVERFLOW the call is repeated once
                // with the length it reported.
                nRet = DbLoginIf.DbCSGetEnvAppXML(m_runningEvn, "DbArchive", bufInfo, ref lenInfo);
                if (nRet == (int)DbLoginLib.DbLogin.EnErrorCode.ERR_BUF_OVERFLOW)
                {
                    bufInfo = new StringBuilder(lenInfo);
                    nRet = DbLoginIf.DbCSGetEnvAppXML(m_runningEvn, "DbArchive", bufInfo, ref lenInfo);
                }

                if (nRet != (int)DbLoginLib.DbLogin.EnErrorCode.Success)
                {
                    MessageBoxEx.ShowErrorMessage(DbLoginIf.ConvertErrorToString(nRet));
                    return;
                }

                xmlFile = bufInfo.ToString();
                complete.LoadXml(xmlFile);

                string value = string.Empty;
                XmlNodeList nodelist = complete.SelectNodes("//EmailMapping");

                if (nodelist != null)
                {
                    foreach (XmlNode nodecheck in nodelist)
                    {
                        if (nodecheck.FirstChild.InnerText.Trim() == m_doctypename)
                        {
                            // The value is reset for each entry, so a keyword FindEmailRef does
                            // not know writes an empty string into the field.
                            value = string.Empty;
                            XmlNode field = nodecheck.SelectSingleNode("./Field");                            
                            XmlNode email = nodecheck.SelectSingleNode("./Email");
                            
                            try
                            {
                                FindEmailRef(message, ref value, email.InnerText.ToString());
                            }
                            catch (Exception ex)
                            {
                                MessageBox.Show(ex.ToString() + email.InnerText.ToString());
                                                                                                                                         
                            }

                            // Mapping entries for fields that the current type lacks are skipped.
                            if (fieldnames.ContainsKey(field.InnerText.Trim().ToString()))
                            {

                                rowcount = fieldnames[field.InnerText.Trim().ToString()];
                                UpdateField(rowcount, value);
                                dataGridFields.Rows[rowcount].Cells[1].Value = value;                             
                            }
                        }


                    }

                    
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }
        }
                    
        /// <summary>
        /// Turns one keyword into text from the message: sender, received or sent time, subject,
        /// recipient names, attachment count, attachment names, To addresses or CC addresses. Lists
        /// are joined with commas and the trailing comma is removed, so recipients A and B give
        /// "A,B". An unknown keyword leaves value unchanged, and any exception is swallowed, which
        /// can leave a partly built list.
        /// </summary>
        void FindEmailRef(OutLookStorage.OutlookStorage.Message message, ref string value, string xmlValue)
        {
            List<string> recpt = new List<string>();
            try
            {
                switch (xmlValue.Trim())
                {
                    case "SENDER":
                        value = message.From.ToString(); 
                        break;
                    case "DATERCVD":
                        value = message.ReceivedOrSentTime.ToString();
                        break;
                    case "SUBJECT":
                        value = message.Subject.ToString();
                        break;
                    case "RECIPIENT":
                        if (message.Recipients.Count > 0)
                        {
                            foreach (OutLookStorage.OutlookStorage.Recipient recipient in message.Recipients)
                            {
                                recpt.Add(recipient.DisplayName.ToString());
                                foreach (string obj in recpt)
                                {
                                    value = value + obj + ",";
                                }
                                recpt.Clear();
                            }
                        }
                        if (value != string.Empty)
                        {
                            value = value.Remove(value.Length - 1, 1);
                        }
                        break;
                    case "NATTACH":                        
                        value = message.Attachments.Count.ToString();
                        break;                    
                    case "ATTACHLIST":
                        if (message.Attachments.Count > 0)
                        {
                            foreach (OutLookStorage.OutlookStorage.Attachment attachment in message.Attachments)
                            {
                                recpt.Add(attachment.Filename.ToString());
                                foreach (string obj in recpt)
                                {
                                    value = value + obj + ",";
                                }
                                recpt.Clear();
                            }
                            if (value != string.Empty)
                            {
                                value = value.Remove(value.Length - 1, 1);
                            }
                        }
                        break;
                    case "TOLIST":
                        if (message.Recipients.Count > 0)
                        {
                            foreach (OutLookStorage.OutlookStorage.Recipient recipient in message.Recipients)
                            {
                                // For To and CC lists the email address is used, with the display
                                // name as the fallback when reading the address throws.
                                if (recipient.Type == OutLookStorage.OutlookStorage.RecipientType.To)
                                {
                                    try
                                    {
                                        recpt.Add(recipient.Email.ToString());
                                    }
                                    catch
                                    {
                                        recpt.Add(recipient.DisplayName.ToString());
                                    }
                                    foreach (string obj in recpt)
                                    {
                                        value = value + obj + ",";
                                    }
                                    recpt.Clear();
                                }
                            }
                            if (value != string.Empty)
                            {
                                value = value.Remove(value.Length - 1, 1);
                            }
                        }
                        break;
                    case "CCLIST":
                        if (message.Recipients.Count > 0)
                        {
                            foreach (OutLookStorage.OutlookStorage.Recipient recipient in message.Recipients)
                            {
                                if (recipient.Type == OutLookStorage.OutlookStorage.RecipientType.CC)
                                {
                                    try
                                    {
                                        recpt.Add(recipient.Email.ToString());
                                    }
                                    catch
                                    {
                                        recpt.Add(recipient.DisplayName.ToString());
                                    }
                                    foreach (string obj in recpt)
                                    {
                                        value = value + obj + ",";
                                    }
                                    recpt.Clear();
                                }
                            }
                            if (value != string.Empty)
                            {
                                value = value.Remove(value.Length - 1, 1);
                            }
                        }
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {

            }
        }

        /// <summary>
        /// Restores the window from the notify icon.
        /// </summary>
        void notifyIcon1_DoubleClick(object sender, EventArgs e)
        {
            this.Show();
            this.WindowState = FormWindowState.Normal;
        }

        /// <summary>
        /// With lookup disabled, this only shows a notice. Otherwise it runs the check, moves to
        /// the first error cell without taking focus and marks the form dirty.
        /// </summary>
        void CheckDocument()
        {
            if (!m_lookupenabled)
            {
                MessageBox.Show(MessageFactory.GetString("ErrorLookup"),
                    MessageFactory.GetString("TitleLookup"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            CheckData();
            SelectCellUponErrorStatus(false);		// ohne Focus
            SetDirty(true);
        }

        /// <summary>
        /// Deposits the document, then activates the cell with the worst error status.
        /// </summary>
        void DepositDocument()
        {
            ProcessDeposit();
            SelectCellNameUponErrorStatus();			// mit Focus
            SelectCellUponErrorStatus(false);		// ohne Focus

        }

        /// <summary>
        /// Lets the user enter a new server, then resets everything that belongs to the old one:
        /// types, combo items, deposit sets, user, SID, version and the saved SID. On a successful
        /// logon it reconnects and redisplays without closing on failure. On failure it hides the
        /// entry panel and remembers the server for the next dialog.
        /// </summary>
        void ConfigureSettings()
        {
            string sName = m_objdbarchive.Servername;
            int nPort = m_objdbarchive.Port;
            bool bCancel = false;

            int lReturnValue = 0;
            int retcode = 0;
            // m_showconfiguration makes dataGridFields_Enter ignore the focus changes caused by
            // the dialogs.
            m_showconfiguration = true;
            lReturnValue = ManualInterventionConnect(ref sName, ref nPort, ref bCancel);
            // -1 means the details were unchanged or the reconnect was declined; in either case
            // the current session is left as it is.
            if (bCancel == true || lReturnValue == -1)
            {
                m_showconfiguration = false;
                return;
            }
            if (lReturnValue == 0)
            {
                m_clientstate = (int)DbClientStates.DBCS_CONNECTED;
            }
            m_files.Clear();
            m_blobtype = (int)BLOBType.BLOB_TYPE_DEFINE;
            m_tagfile = null;
            m_printdrvmode = false;
            m_caption = null;
            try
            {
                m_objdbarchive.ClearDocumentTypes();
                cbDocTypes.Items.Clear();
                m_doctypenames.Clear();
                m_objdbarchive.ClearDepositContainer();
                m_objdbarchive.UserName = "";
                m_objdbarchive.SID = (int)DbArchiveSIDMode.DBCS_SIDMODE_INCORRECT;
                m_dbarchver = 0;
                m_objdbarchive.SelectedDocumentType = null;
                m_documentdeposit = null;
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "SID", "");
		
                // lReturnValue is the connection handle from ManualInterventionConnect, and 0
                // means the connect failed.
                DbCSArchiveLib.DbCSSIDLogon(lReturnValue, dbLoginSID, ref retcode);
                if (lReturnValue == 0 || retcode != 0)
                {
                    System.Windows.Forms.MessageBox.Show(
                       MessageFactory.GetString("ErrorConnection"),
                       "DbDeposit",
                       System.Windows.Forms.MessageBoxButtons.OK,
                       System.Windows.Forms.MessageBoxIcon.Warning);
                    Form1_Fill_Panel.Visible = false;
                    serverNameFail = sName;
                    serverPortFail = nPort;
                }
                else
                {                              

                    Form1_Fill_Panel.Visible = true;
                    m_clientstate = (int)DbClientStates.DBCS_CONNECTED;
                    RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "servername", m_objdbarchive.Servername);
                    RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "serverport", m_objdbarchive.Port.ToString());
                    m_clientstate = ConnectToDocumentTypeCursor(ref m_doctypename);
                    DisplayDbDepositState(false);
                    serverNameFail = "";
                    serverPortFail = 0;
                }
            }
            catch
            {
            }
            m_showconfiguration = false;
        }

        private void tbMgr_ToolClick(object sender, ToolClickEventArgs e)
        {
            // Commits any cell still in edit mode first, so that the tool acts on the value shown.
            VerifyGridUpdate(dataGridFields);
            m_Action = (int)ACTION.BUTTON;
            switch (e.Tool.Key)
            {
                case "tbbtnSave":
                    if (Form1_Fill_Panel.Visible == false)
                    {
                        return;
                    }
                    // The static flag blocks a second save while the first is still running,
                    // whether started by the toolbar or by Ctrl+Alt+A.
                    if (bsaveclickprocessing == true)
                    {
                        return;
                    }
                    bsaveclickprocessing = true;
                    tbMgr.Tools["tbbtnSave"].SharedProps.Enabled = !bsaveclickprocessing;    // Disable button pending processing.
                    DepositDocument();
                    bsaveclickprocessing = false;
                    // After the deposit, save is re-enabled unless a check is still in progress.
                    SetSaveControl(!bcheckclickprocessing);
                    if (cmdBrowse.Visible == false && txtFile.Enabled == true)
                    {
                        cmdBrowse.Visible = true;
                    }
                    break;
                case "tbbtnCancel":
                    if (Form1_Fill_Panel.Visible == false)
                    {
                        return;
                    }

                    DialogResult dialogResult = DialogResult.None;
                    dialogResult = MessageBox.Show(MessageFactory.GetString("ConfirmCancel1") + "\n" + MessageFactory.GetString("ConfirmCancel2"),
                    MessageFactory.GetString("TitleCancel"), MessageBoxButtons.YesNo, MessageBoxIcon.Information);
                    // Only an explicit Yes discards the entries; the reset is the same one used
                    // after a successful deposit.
                    if (dialogResult != DialogResult.Yes)
                    {
                        return;
                    }
                    PostDepositedCleanup();                                
                    SelectCellNameUponErrorStatus();
                    SelectCellUponErrorStatus(false);
                    if (cmdBrowse.Visible == false && txtFile.Enabled == true)
                    {
                        cmdBrowse.Visible = true;
                    }
                    break;
                case "tbbtnSettings":
                    ConfigureSettings();
                    break;
                case "tbbtnCheck":
                    if (Form1_Fill_Panel.Visible == false)
                    {
                        return;
                    }
                    if (bcheckclickprocessing == true)
                    {
                        return;
                    }
                    bcheckclickprocessing = true;
                    SetCheckControl(!bcheckclickprocessing);
                    CheckDocument();
                    bcheckclickprocessing = false;
                    SetCheckControl(!bcheckclickprocessing);
                    break;
                case "tbbtnAbout":
                    AboutBox objaboutbox = new AboutBox();
                    objaboutbox.ShowDialog();
                    break;
                case "tbbtnChangeEnvironment":
                    m_hasParam = new Hashtable();
                    m_hasParam.Add("UserName", m_dblilogon.GetUserName());
                    m_hasParam.Add("CurrEnv", m_runningEvn);
                    m_hasParam.Add("DefaultEnv", m_dblilogon.GetCurDefaultEnv());
                    m_hasParam.Add("AppName", "Dbarchive");
                    m_hasParam.Add("CurrLanguage", m_runningLanguage);
                    frmChangeEnvironment f = new frmChangeEnvironment(m_hasParam);
                    // The dialog reports the chosen environment through this event, which
                    // reconnects through ChangeEnvironment.
                    f.changeEnvironment += this.ChangeEnvironment;
                    f.ShowDialog(this);

                    if (f.DialogResult != DialogResult.OK)
                    {
                        UpdateStatus(MessageFactory.GetString("NoChange"));
                    }
                    break;
                case "tbbtnChangeUser":
                    string prevUser = m_dblilogon.GetUserName();

                    LogbackInSelection();
                    AfterChangeUser();

                    // A changed user name after the logon dialog switches to that user's startup
                    // environment and language; an unchanged name reports no change.
                    if (prevUser != m_dblilogon.GetUserName())
                    {
                        m_runningEvn = m_dblilogon.GetStartupEnvironment();
                        ChangeLanguage(m_dblilogon.GetCurLanguage(m_runningEvn), false);
                        UpdateStatus(MessageFactory.GetString("NewUser"));
                    }
                    else
                    {
                        UpdateStatus(MessageFactory.GetString("NoChange"));
                    }
                    break;
                case "tbbtnChangePassword":
                    m_hasParam = new Hashtable();
                    m_hasParam.Add("UserName", m_dblilogon.GetUserName());
                    m_hasParam.Add("CurrLanguage", m_runningLanguage);
                    frmChangePassword f2 = new frmChangePassword(m_hasParam);
                    f2.ShowDialog(this);
                    if (f2.DialogResult != DialogResult.OK)
                    {
                        UpdateStatus(MessageFactory.GetString("NoChange"));
                    }
                    break;
                case "tbbtnChangeLanguage":
                    m_hasParam = new Hashtable();
                    m_hasParam.Add("UserName", m_dblilogon.GetUserName());
                    m_hasParam.Add("EnvName", m_runningEvn);
                    m_hasParam.Add("CurrLanguage", m_runningLanguage);
                    // The LanguageList app setting must exist, because ToString is called on its
                    // value.
                    m_hasParam.Add("LanguageList", ConfigurationManager.AppSettings["LanguageList"].ToString());
                    m_hasParam.Add("DefaultLanguage", m_dblilogon.GetCurLanguage(m_runningEvn));
                    frmChangeLanguage f3 = new frmChangeLanguage(m_hasParam);
                    f3.changeLanguage += this.ChangeLanguage;
                    f3.ShowDialog(this);

                    if (f3.DialogResult != DialogResult.OK)
                    {
                        UpdateStatus(MessageFactory.GetString("NoChange"));
                    }
                    break;
                case "tbbtnCurrentStatus":
                    m_hasParam = new Hashtable();
                    m_hasParam.Add("UserName", m_dblilogon.GetUserName());
                    m_hasParam.Add("CurEnvName", m_runningEvn);
                    m_hasParam.Add("DefaultEnvName", m_dblilogon.GetCurDefaultEnv());
                    m_hasParam.Add("CurrLanguage", m_runningLanguage);
                    m_hasParam.Add("DefaultLanguage", m_dblilogon.GetCurLanguage(m_runningEvn));
                    frmCurrentStatus f4 = new frmCurrentStatus(m_hasParam);
                    f4.ShowDialog(this);
                    break;
            }

        }

        /// <summary>
        /// Leaves edit mode on the active cell and commits the grid. It returns false when the cell
        /// stays in edit mode, for example when the grid refuses the value; otherwise it pushes
        /// pending data with UpdateData.
        /// </summary>
        private bool VerifyGridUpdate(Infragistics.Win.UltraWinGrid.UltraGrid dataGridFields)
        {
            if ((dataGridFields.ContainsFocus == true) && dataGridFields.ActiveCell != null && dataGridFields.ActiveCell.IsInEditMode == true)
            {
                dataGridFields.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode);

                if (dataGridFields.ActiveCell.IsInEditMode == true)
                {
                    return false;
                }
            }

            dataGridFields.UpdateData();
            return true;
        }

        #region Environment/User/Language/Login
        /// <summary>
        /// Switching to another environment logs off, disconnects and reloads through LoadData,
        /// which creates a new connection object, and then applies that environment's language.
        /// Choosing the current environment only reports no change.
        /// </summary>
        protected void ChangeEnvironment(string EvnName)
        {
            if (EvnName == m_runningEvn)
            {
                UpdateStatus(MessageFactory.GetString("NoChange"));
                return;
            }

            m_runningEvn = EvnName;
            UpdateStatus(MessageFactory.GetString("NewEnvironment") + " - " + EvnName);

            if (m_objdbarchive.Connection != 0)
            {
                m_objdbarchive.RemoteLogOff(m_objdbarchive.Connection);
            }
            m_objdbarchive.RemoteDisconnect();
            LoadData();
            ChangeLanguage(m_dblilogon.GetCurLanguage(m_runningEvn), false);
        }

        /// <summary>
        /// One-argument overload used as the language dialog's event handler; it always reports the
        /// result in the status box.
        /// </summary>
        protected void ChangeLanguage(string LanguageName)
        {
            ChangeLanguage(LanguageName, true);
        }
        /// <summary>
        /// The culture is applied to both factories even when the language is unchanged, and the
        /// grid header captions are then reloaded. An exception while reading the headers, for
        /// example before the grid has bands, is ignored.
        /// </summary>
        protected void ChangeLanguage(string LanguageName, bool bUpdateStatus)
        {
            UIFactory.Instance.ApplyCulture(new CultureInfo(LanguageName));
            MessageFactory.Instance.ApplyCulture(new CultureInfo(LanguageName));
            if (LanguageName == m_runningLanguage)
            {
                if (bUpdateStatus)
                {
                    UpdateStatus(MessageFactory.GetString("NoChange"));
                }
                return;
            }

            m_runningLanguage = LanguageName;
            if (bUpdateStatus)
            {
                UpdateStatus(MessageFactory.GetString("NewLanguage") + " - " + MessageFactory.GetString(m_runningLanguage));
            }

            try
            {
                dataGridFields.DisplayLayout.Bands[0].Columns[0].Header.Caption = UIFactory.GetString(this.Name + "." + dataGridFields.Name + ".FieldName.Caption");
                dataGridFields.DisplayLayout.Bands[0].Columns[1].Header.Caption = UIFactory.GetString(this.Name + "." + dataGridFields.Name + ".FieldValue.Caption");
            }
            catch
            {
            }
        }

        //fresh logon user, reset process env and ui
        private void AfterChangeUser()
        {
            tbMgr.Tools["tbbtnChangeEnvironment"].SharedProps.Enabled = true;
            if (m_dblilogon.IsGuestUser() || m_dblilogon.DefaultLoginType == Session.LoginTypes.OSIntegrate || m_dblilogon.DefaultLoginType == Session.LoginTypes.WindowsUser)
            {
                tbMgr.Tools["tbbtnChangePassword"].SharedProps.Enabled = false;
            }
            else
            {
                tbMgr.Tools["tbbtnChangePassword"].SharedProps.Enabled = true;
            }
            tbMgr.Tools["tbbtnChangeLanguage"].SharedProps.Enabled = true;
        }

        #endregion


        /// <summary>
        /// Menu handlers that restore the window or close it.
        /// </summary>
        private void resrToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.Show();
            this.WindowState = FormWindowState.Normal;
        }

        private void oreToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// One-shot timer: it disables itself first, so each Enabled = true gives exactly one tick.
        /// Mode 1 selects the value cell of m_rowindex after the click that scheduled it has
        /// finished. Mode 2 ends a grid update and refreshes values, error cell and tooltips.
        /// </summary>
        void timer1_Tick(object sender, EventArgs e)
        {
            timer1.Enabled = false;

            if (ltimermode == 1)
            {
                // m_tagautoselecting keeps the selection change from re-entering the click logic.
                m_tagautoselecting = true;
                dataGridFields.Rows[m_rowindex].Cells[1].Selected = true;
                m_tagautoselecting = false;

            }

            if (ltimermode == 2)
            {
                dataGridFields.EndUpdate();
                SetTagDisplayControlValues(true);
                SelectCellUponErrorStatus(false);
                SetTagDisplayControlTooltip();
            }
            ltimermode = 0;

        }

        /// <summary>
        /// Writes the overall validation result into txtStatus. After a toolbar action it uses the
        /// deposit's StatusMessage, decoded with DeUTF8 unless DocumentDeposit._resourcemessage is
        /// set; otherwise it uses IsValidDoc. The text "dd/mm/yyyy" in a message is replaced by the
        /// current short date pattern, for example "M/d/yyyy" under en-US.
        /// </summary>
        void DocumentValidationStatusFeedback()
        {
            string strfdbk = "";

            if (m_Action == (int)ACTION.BUTTON)
            {
                if(m_documentdeposit.StatusMessage!="")
                {
                    string message = m_documentdeposit.StatusMessage;
                    if (!DocumentDeposit._resourcemessage)
                    message = DbLoginIf.DeUTF8(m_documentdeposit.StatusMessage);
                  strfdbk = MessageFactory.GetString("FailedDocument") + "\r\n" + MessageFactory.GetString("ValidationReported") + ": " + message + "\r\n";
                }                                               
                else
                {
                    strfdbk = MessageFactory.GetString("ValidTag") + "\r\n";
                }
            }
            else if (IsValidDoc() == true)
            {
                strfdbk = MessageFactory.GetString("ValidTag") + "\r\n";
            }
            else
            {                
                    strfdbk = MessageFactory.GetString("FailedDocument") + "\r\n" + MessageFactory.GetString("ValidationReported") + ": " + m_documentdeposit.StatusMessage + "\r\n";
              
            }

            if (strfdbk.Contains("dd/mm/yyyy"))
            {
                CultureInfo culture = new CultureInfo(Thread.CurrentThread.CurrentCulture.Name);
                strfdbk = strfdbk.Replace("dd/mm/yyyy", culture.DateTimeFormat.ShortDatePattern);
            }
            txtStatus.Text = strfdbk;
        }
        /// <summary>
        /// True when no tag carries a status message; an empty tag list counts as valid.
        /// </summary>
        public bool IsValidDoc()
        {
            bool ret = true;
            foreach (Tag tag in m_documentdeposit.Tags)
            {
                if (tag.StatusMessage != "")
                {
                    ret = false;
                    break;
                }
            }
            return ret;
        }
        /// <summary>
        /// Shows the entry instruction and validation state of one tag. A successful tag with an
        /// empty value adds no status line, and any other status besides error or success is
        /// reported as not validated.
        /// </summary>
        void FieldValidationStatusFeedback(string strname)
        {
            string strfdbk = "";
            if (m_documentdeposit != null)
            {
                DbArchiveLib.Tag tag = m_documentdeposit.FindTag(strname);
                strfdbk = strfdbk + tag.EntryInstruction() + "\r\n";
                if (tag.Status == (int)DbString.TAG_ERROR)
                {
                    strfdbk = strfdbk + MessageFactory.GetString("FailedValidation") + "\r\n";
                }
                else if (tag.Status == (int)DbString.TAG_SUCCESS)
                {
                    if (tag.Value != "")
                    {
                        strfdbk = strfdbk + MessageFactory.GetString("ValidData") + "\r\n";
                    }
                }
                else
                {
                    strfdbk = strfdbk + MessageFactory.GetString("NotValidated") + "\r\n";
                }
                if (tag.StatusMessage != "")
                {
                    strfdbk = strfdbk + MessageFactory.GetString("ValidationReported") + ": " + tag.StatusMessage + "\r\n";
                }
                if (strfdbk.Contains("dd/mm/yyyy"))
                {
                    CultureInfo culture = new CultureInfo(Thread.CurrentThread.CurrentCulture.Name);
                    strfdbk = strfdbk.Replace("dd/mm/yyyy", culture.DateTimeFormat.ShortDatePattern);
                }
                txtStatus.Text = strfdbk;
            }
        
            System.Console.WriteLine("FieldValidationStatusFeedback:" + strfdbk);
        }

        /// <summary>
        /// Converts a value in the current culture's currency format to one with a plain "."
        /// decimal point and no group separators. For example, en-US "1,234.56" splits on "." into
        /// "1,234" and "56", loses its "," and becomes "1234.56". Both separators must be single
        /// characters, since Convert.ToChar throws on longer strings.
        /// </summary>
        string ConvertCurrencyToServer(string value)
        {
            StringBuilder nVal = new StringBuilder();
            string[] result_dec;	//the currency value string array after remove decimal part
            string[] result_int;	//the currency value string array after remove integral part
            int nFile;				//for loop index

            result_dec = value.Split(Convert.ToChar(CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator));

            result_int = result_dec[0].Split(Convert.ToChar(CultureInfo.CurrentCulture.NumberFormat.CurrencyGroupSeparator));
            foreach (string nFile2 in result_int)
            {
                nVal.Append(nFile2);
            }

            if (result_dec.Length > 1)
            {
                for (nFile = 1; nFile < result_dec.Length; nFile++)
                {
                    nVal.Append("." + result_dec[nFile]);
                }
            }

            return nVal.ToString();

        }

        void SetTagDisplayControlStatus()
        {
            int index = 0;
            foreach (string strname in m_tagnames)
            {
                DbArchiveLib.Tag tag = m_documentdeposit.FindTag(strname);
                if (tag != null)
                {
                    int nstatus = tag.Status;
                }
                index++;
            }
        }

        /// <summary>
        /// Writes tag values into the grid rows by m_tagnames index, with m_tagvaluesautoediting
        /// raised so that handlers ignore the changes. With boverwrite every row is written, empty
        /// values included. Without it, only non-empty tags are written, and tags with several
        /// options or of string type get a drop-down list.
        /// </summary>
        void SetTagDisplayControlValues(bool boverwrite)
        {
            int index = 0;
            m_tagvaluesautoediting = true;
            foreach (string strname in m_tagnames)
            {
                DbArchiveLib.Tag tag = m_documentdeposit.FindTag(strname);
                if (tag != null)
                {
                    if (boverwrite)
                    {
                        if (tag.Information.ToLower().Contains("date") == true)
                        {
                            dataGridFields.Rows[index].Cells[1].Value = UIFactory.GetCurrentFormat(tag.Information.ToLower(), tag.Value);
                        }
                        else if (tag.Field.Type == (int)DbTagType.TT_STRING)
                        {
                            dataGridFields.Rows[index].Cells[1].Value = tag.Value;
                        }
                        else
                        {
                            dataGridFields.Rows[index].Cells[1].Value = tag.Value;
                        }
                    }
                    else
                    {
                        if (tag.Value != "")
                        {
                            if (tag.Information.ToLower().Contains("date") == true)
                            {
                                if (tag.Options.Count > 1)
                                {
                                    PopulateDropDown(tag.Options, index, false);
                                }
                                else
                                {
                                    dataGridFields.Rows[index].Cells[1].Value = UIFactory.GetCurrentFormat(tag.Information.ToLower(), tag.Value);
                                }
                            }
                            else if (tag.Field.Type == (int)DbTagType.TT_STRING)
                            {
                                // String tags always go through PopulateDropDown, which selects
                                // the first option, and then get their own value written over it.
                                PopulateDropDown(tag.Options, index, true);
                                dataGridFields.Rows[index].Cells[1].Value = tag.Value;
                            }
                            else if (tag.Options.Count > 1)
                            {
                                PopulateDropDown(tag.Options, index, false);                               
                            }
                            else
                            {
                                dataGridFields.Rows[index].Cells[1].Value = tag.Value;
                            }
                        }
                    }
                }
                index++;
            }
            m_tagvaluesautoediting = false;
        }

        /// <summary>
        /// Turns the tag's options into an UltraDropDown on the row's value cell and preselects the
        /// first option's first column. Any exception, such as one from an empty option list, is
        /// swallowed and leaves the cell unchanged.
        /// </summary>
        private void PopulateDropDown(List<string[]> list, int tagrowidx, bool UTF8)
        {
            try
            {
		DataTable dataTable = new DataTable();
                string firstitem = list[0].GetValue(0).ToString();
                // Set the DisplayMember and ValueMember
                UltraDropDown dropDown = new UltraDropDown();
                dropDown.InitializeLayout += new InitializeLayoutEventHandler(dropDown_InitializeLayout);
                dataTable = ParseDataToTable(list);
                dropDown.DataSource = dataTable;
                dropDown.ValueMember = "Column 1";
                dropDown.DisplayMember = "Column 1";

                // Adjust the width of the column like the Windowing combo
                dropDown.DisplayLayout.PerformAutoResizeColumns(false, PerformAutoSizeType.VisibleRows);

                // Hide the column headers/borders? This will make it look like the Windowing combo
                dropDown.DisplayLayout.Bands[0].ColHeadersVisible = false;

                // Change the style and value for the cell
                dataGridFields.Rows[tagrowidx].Cells[1].Style = ColumnStyle.DropDownList;
                dataGridFields.Rows[tagrowidx].Cells[1].Value = firstitem;

                // Set the value list so it will populate the drop down
                dataGridFields.Rows[tagrowidx].Cells[1].ValueList = dropDown;
            }
            catch (Exception objexception)
            {

            }
        }
        /// <summary>
        /// Builds a table with one string column per entry of the first option ("Column 1" to
        /// "Column n") and one row per option. An option with more items than columns has its extra
        /// items joined into the last position; with two columns, ["a","b","c"] becomes
        /// ["a","b,c"], and only Column 1 is then filled, with "a". A one-item option fills the
        /// first column.
        /// </summary>
        private DataTable ParseDataToTable(List<string[]> list)
        {
            DataTable dataTable = new DataTable();
            string columnname = string.Empty;
            int columncount = list[0].Length; 
            for (int i = 1; i <= columncount; i++)
            {
                columnname = "Column " + i.ToString();
                DataColumn dataColumn = new DataColumn(columnname, typeof(string));
                dataTable.Columns.Add(dataColumn);
            }
            
            DataRow NewRow = null;
            foreach (string[] str in list)
            {
                int j = 1;
                bool MultiColumns = false;
                if(columncount > 1)
                {
                MultiColumns = true;
                }
                NewRow = dataTable.NewRow();
                if (str.Length > 1)
                {
                    // index counts the items from the last column onward, so RemoveRange drops the
                    // index - 1 items that were merged.
                    if (str.Length > columncount)
                    {
                        var list1 = new List<string>(str);
                        int index = str.Length + 1 - columncount;
                        list1[columncount - 1] = string.Join(",", str, columncount - 1, index);
                        list1.RemoveRange(columncount, index - 1);
                        NewRow[j - 1] = list1[j - 1];
                    }
                    else
                    {
                        foreach (string item in str)
                        {
                            NewRow[j - 1] = str[j - 1];
                            j++;
                        }
                    }
                }
                else
                {
                    if(columncount > 1 && MultiColumns != false)
                    {
                        NewRow[0] = str[0];
                    }
                    else
                    {
                        NewRow[columnname] = str[0];
                }
                }
                dataTable.Rows.Add(NewRow);
            }
            return dataTable;
        }

        void dropDown_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            
        }

        /// <summary>
        /// Result of the last date-format check made by SetTagDisplayControlTooltip or
        /// dataGridFields_Enter.
        /// </summary>
        private bool IsValid = true;
        /// <summary>
        /// Sets tooltips and cell error marks from each tag, by m_tagnames index. Information must
        /// contain a ":" with the type after it, since type[1] is read. A date cell whose text is
        /// not in the current short date form is marked as a tag error with InvalidDate.
        /// </summary>
        void SetTagDisplayControlTooltip()
        {
            int index = 0;
            string strinformation = null;
            foreach (string strname in m_tagnames)
            {
                DbArchiveLib.Tag tag = m_documentdeposit.FindTag(strname);
                if (tag != null)
                {
                    string[] type = tag.Information.Split(':');
                    if (type[1].ToLower() == "date")
                    {
                        IsValid = IsValidFormat(dataGridFields.Rows[index].Cells[1].Text);
                        if (IsValid == false)
                        {
                            tag.Status = (int)DbString.TAG_ERROR;
                            tag.StatusMessage = MessageFactory.GetString("InvalidDate");
                        }
                    }
                    strinformation = tag.Information;
                    strinformation = strinformation.Replace(":", ": ");
		
		if (strinformation != null)
                    {
                        dataGridFields.Rows[index].Cells[0].ToolTipText = strinformation;
                    }
                    else
                    {
                        dataGridFields.Rows[index].Cells[0].ToolTipText = tag.Name;
                    }

                    // A tag message becomes the value cell's tooltip and its error mark; otherwise
                    // the row's column error is cleared directly.
                    if (tag.StatusMessage != "")
                    {
                        dataGridFields.Rows[index].Cells[1].ToolTipText = tag.StatusMessage;
                        CheckValidateCell(dataGridFields.Rows[index], tag.StatusMessage);
                    }
                    else
                    {
                        System.Data.DataRowView row = (System.Data.DataRowView)dataGridFields.Rows[index].ListObject;
                        row.Row.SetColumnError(1, string.Empty);
                    }

                }
                index++;
            }
        }

        /// <summary>
        /// Activates the value cell of the row with the worst error (row 0 when there is none),
        /// optionally moving focus to the grid. m_tagautoselecting keeps ClickCell from treating
        /// this as a user click.
        /// </summary>
        void SelectCellUponErrorStatus(bool bsetfocus)
        {
            int nrow = 0;
            m_tagautoselecting = true;

            nrow = NextCellUponErrorStatus();
            if (dataGridFields.Rows.Count > 0)
            {
                dataGridFields.Rows[nrow].Cells[1].Activated = true;
            }
            if (bsetfocus)
            {
                ActiveControl = dataGridFields;
            }
            m_tagautoselecting = false;
        }

        /// <summary>
        /// Same as SelectCellUponErrorStatus without focus and without the empty-grid test, so the
        /// grid must have at least one row.
        /// </summary>
        void SelectCellNameUponErrorStatus()
        {
            int nrow = 0;
            m_tagautoselecting = true;
            nrow = NextCellUponErrorStatus();
            dataGridFields.Rows[nrow].Cells[1].Activated = true;
            m_tagautoselecting = false;
        }

        /// <summary>
        /// Returns the row of the failing tag with the highest status value; the strict comparison
        /// keeps the earliest row on ties. Failing tags with statuses 2, 5 and 5 give row 1. With
        /// no failing tag, or only non-positive statuses, row 0 is returned.
        /// </summary>
        int NextCellUponErrorStatus()
        {
            int nrow = 0;
            int nhighstatus = 0;
            int nindex = 0;

            foreach (string strname in m_tagnames)
            {
                DbArchiveLib.Tag tag = m_documentdeposit.FindTag(strname);
                if (tag != null)
                {
                    if (tag.Status != (int)DbString.TAG_SUCCESS)
                    {
                        if (nhighstatus < tag.Status)
                        {
                            nhighstatus = tag.Status;
                            nrow = nindex;
                        }
                    }
                }
                nindex++;
            }
            return nrow;
        }

        /// <summary>
        /// Records the first activation in m_bformfirstactivated; later activations do nothing. The
        /// static m_event_flag1_inuse guards against re-entry during the first one.
        /// </summary>
        private void Form1_Activated(object sender, EventArgs e)
        {

            if (!m_bformfirstactivated)
            {
                if (m_event_flag1_inuse) return;
                m_event_flag1_inuse = true;

                m_bformfirstactivating = true;
               


                // temporary disable event
                m_bformfirstactivating = false;
                m_event_flag1_inuse = false;
            }
            m_bformfirstactivated = true;
        }

        private void cmdBrowse_Click(object sender, EventArgs e)
        {
            RequestFile();
        }

        /// <summary>
        /// Lets the user pick a file with an open dialog, reopening at the saved filter index and
        /// folder and saving them again after a pick. A .msg is parsed like a dropped one: its
        /// attachments are written to the temp folder, its mapping is applied and a stripped copy
        /// is saved. The chosen path then becomes the file to deposit.
        /// </summary>
        void RequestFile()
        {
            string strPathName = "";
            string strfilter = null;
            int nfilterindex = DbArchiveLib.RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbDeposit\Settings", "filedialogfilter", 1);
            string strinitdir = null;

            //Do not change this order                                                              change number of index also
            strfilter = @"Text Documents (*.txt)|*.txt|PDF Documents (*.pdf)|*.pdf|Microsoft Word Documents (*.doc)|*.doc|Microsoft Excel Documents (*.xls)|*.xls|All Files|*.*";
            openFileDialog1.Title = MessageFactory.GetString("InsertDocument");
            openFileDialog1.FileName = "";
            openFileDialog1.Filter = strfilter;
            openFileDialog1.FilterIndex = nfilterindex;
            openFileDialog1.InitialDirectory = DbArchiveLib.RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbDeposit\Settings", "filedialoginitdir", "");
            // Cancel leaves the current file and state untouched.
            if (openFileDialog1.ShowDialog() == DialogResult.Cancel)
            {
                return;
            }

            strPathName = openFileDialog1.FileName;
            string path = Path.GetExtension(strPathName);

            if (path == ".msg")
            {
                m_email.Clear();
                var m_file = Path.GetTempPath() + "messagewithout.msg";
                System.IO.Stream strm = System.IO.File.Open(strPathName,
                   System.IO.FileMode.Open,
                   System.IO.FileAccess.Read);

                message = new OutLookStorage.OutlookStorage.Message(strm);
                GetAttachments(message);
                ReadXML(message);
                strm.Close();
                m_email.Add(strPathName);
                message.ClearSubMessagesAndAttachments();
                message.Save(m_file);
                m_email.Add(m_file);
            }

            if (strPathName == null || strPathName == "")
            {
                return;
            }



            // The chosen filter and the folder part of the path are saved for the next dialog; a
            // path without a backslash keeps the old folder.
            RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbDeposit\Settings", "filedialogfilter", openFileDialog1.FilterIndex.ToString());
            int ncnt = strPathName.LastIndexOf("\\");
            if (ncnt > 0)
            {
                strinitdir = strPathName.Substring(0, ncnt);
                RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbDeposit\Settings", "filedialoginitdir", strinitdir);
            }

            RecordValidFile(strPathName);
            SetDirty(true);
        }

        /// <summary>
        /// Makes the path the single file to deposit and updates the text box, the deposit set and
        /// the save button; a null or empty path is ignored.
        /// </summary>
        void RecordValidFile(string strfile)
        {
            if (strfile == null || strfile == "")
            {
                return;
            }
            m_files.Clear();
            m_files.Add(strfile);
            SetFileControl();
            UpdateDepositFiles();
            SetSaveControl(true);
        }

        /// <summary>
        /// Clears the file, which disables save through SetSaveControl.
        /// </summary>
        void InvalidFileRef()
        {
            m_files.Clear();
            UpdateDepositFiles();
            SetSaveControl(true);
        }

        /// <summary>
        /// Copies m_files into the deposit set, so m_documentdeposit must not be null.
        /// </summary>
        void UpdateDepositFiles()
        {
            m_documentdeposit.Files.Clear();
            foreach (string strpathname in m_files)
            {
                m_documentdeposit.Files.Add(strpathname);
            }
        }

        private void Form1_Shown(object sender, EventArgs e)
        {
            // The entry area stays hidden until DisplayDbDepositState reaches the CONFIGURED
            // state.
            Form1_Fill_Panel.Visible = false;
            m_bformshownexecuted = true;
            // Status messages from the logon session are shown in txtStatus.
            m_dblilogon.updateStatus += UpdateStatus;
            if (UseDbLogin() == true)
            {
                UpdateStatus(MessageFactory.GetString("Authenticate_UserLogin"));
                // A failed or declined authentication closes the window.
                if (!DbLIAuthenticationProcess())
                {
                    Close();
                    return;
                }
		  
                AfterChangeUser();
		//Retaining the Login User's Language
                m_runningEvn = m_dblilogon.GetStartupEnvironment();
                ChangeLanguage(m_dblilogon.GetCurLanguage(m_runningEvn), true);
            }
          
            LoadData();
            m_bformshownexecuted = false;
        }

        /// <summary>
        /// Connects using the saved or given document type and shows the result. The whole reload
        /// runs with m_bformshownexecuted raised, so reloads after a user or environment change
        /// also keep handlers quiet.
        /// </summary>
        void LoadData(){
		            m_bformshownexecuted = true;
            if (m_doctypename == "")
            {
                m_doctypename = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "DocTypeName", "");
            }

            m_objdbarchive = new DbArchiveLib.DbDeposit();
            // Emptying the combo allows DisplayDocumentTypes to refill it for the new connection.
            cbDocTypes.Items.Clear();
            m_doctypenames.Clear();

            dbLoginSID = m_dblilogon.GetSID();
            m_clientstate = ConnectToDocumentTypeCursor(ref m_doctypename);
            // A further handler is attached on each call, so after n loads InitializeRow runs n
            // times per row.
            dataGridFields.InitializeRow += new InitializeRowEventHandler(dataGridFields_InitializeRow);
            DisplayDbDepositState(true);
            SetDirtyUponAttachments();
            
            m_bformshownexecuted = false;
        }

        /// <summary>
        /// Chooses the value cell's editor from the tag's Information text. The tests run in order
        /// (date, time, currency unless string, floating point, int, then string), and that order
        /// matters because "floating point" also contains "int". Several assignments act on the
        /// whole column, so the last row bound decides the column editor.
        /// </summary>
        void dataGridFields_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            DbArchiveLib.Tag tag = m_documentdeposit.Tags[e.Row.Index];
            var itemtype = new EditorWithMask();
            if (tag != null)
            {
                if (tag.Information.ToLower().Contains("date") == true)
                {
                    // A date with several options gets a plain edit cell, and
                    // SetTagDisplayControlValues later turns it into a drop-down.
                    if (tag.Options.Count > 1)
                    {
                        e.Row.Cells[1].EditorControl = null;
                        e.Row.Cells[1].Style = ColumnStyle.Edit;
                    }
                    else
                    {
                        e.Row.Cells[1].EditorControl = cboDate;
                    }
                }
                else if (tag.Information.ToLower().Contains("time") == true)
                {
                    e.Row.Cells[1].EditorControl = cboTime;
                }
                else if ((tag.Information.ToLower().Contains("currency") == true) && (tag.Information.ToLower().Contains("string") == false))
                {
                    e.Row.Cells[1].Column.EditorControl = txtCurrency;
                    e.Row.Cells[1].Column.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                    itemtype.ExpectedType = typeof(decimal);
                    e.Row.Cells[1].Column.Editor = itemtype;
                }
                else if (tag.Information.ToLower().Contains("floating point") == true)
                {
                    e.Row.Cells[1].Column.EditorControl = txtFloatingPoint;
                    e.Row.Cells[1].Style = ColumnStyle.Double;
                }
                else if (tag.Information.ToLower().Contains("int") == true)
                {
                    e.Row.Cells[1].Column.EditorControl = txtFloatingPoint;
                    e.Row.Cells[1].Style = ColumnStyle.Integer;
                    e.Row.Cells[1].Column.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                }
                else
                {
                    e.Row.Cells[1].Column.EditorControl = txtString;
                    e.Row.Cells[1].Style = ColumnStyle.Edit;
                }
                e.Row.Cells[1].Column.PromptChar = ' ';
            }
        }

        /// <summary>
        /// Reports the client state and, where possible, moves it forward before showing the entry
        /// area. INITIALIZED asks for server details and reconnects, CONNECTED repeats the SID
        /// logon and reconnects, and INCOMPATIBLE_VER or anything below CONFIGURED shows an error.
        /// Execution continues after Close(), so later checks may show further messages. At
        /// CONFIGURED the controls are laid out, filled and validated.
        /// </summary>
        void DisplayDbDepositState(bool bcloseonfail)
        {
            Form1_Fill_Panel.Visible = false;

            // Captures the requested type before reconnecting, because the fallback in
            // ConnectToDocumentType may rewrite m_doctypename.
            string strdoctypename = m_doctypename;
            int connection = 0;
            bool cancel = false;
            int retcode = 0;
            if (m_clientstate == (int)DbClientStates.DBCS_INITIALIZED)
            {
                if (m_objdbarchive.LastErrorMessage != "")
                {
                    System.Windows.Forms.MessageBox.Show(
                        m_objdbarchive.LastErrorMessage,
                        "DbDeposit",
                        System.Windows.Forms.MessageBoxButtons.OK,
                        System.Windows.Forms.MessageBoxIcon.Warning);
                    if (bcloseonfail)
                    {
                        Close();
                    }
                }

                string stype = m_objdbarchive.Servername;
                int iport = m_objdbarchive.Port;
                // A port of 0 is replaced by this default before the server dialog is shown.
                if (iport == 0)
                {
                    iport = 31417;
                }
                connection = ManualInterventionConnect(ref stype, ref iport, ref cancel);
                try
                {
                    DbCSArchiveLib.DbCSSIDLogon(connection, dbLoginSID, ref retcode);
                }
                catch { }
                m_objdbarchive.Servername = stype;
                m_objdbarchive.Port = iport;

                if (connection == 0 || retcode != 0)
                {
                    System.Windows.Forms.MessageBox.Show(
                        MessageFactory.GetString("ErrorConnection"),
                        "DbDeposit",
                        System.Windows.Forms.MessageBoxButtons.OK,
                        System.Windows.Forms.MessageBoxIcon.Warning);
                    if (bcloseonfail)
                    {
                        Close();
                    }
                }
                else
                {
                    RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "servername", m_objdbarchive.Servername);
                    RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "serverport", m_objdbarchive.Port.ToString());
                    m_clientstate = ConnectToDocumentTypeCursor(ref m_doctypename);
                }
            }

            if (m_clientstate == (int)DbClientStates.DBCS_CONNECTED)
            {

                string strname = m_objdbarchive.UserName;
                int sid = DbCSArchiveLib.DbCSSIDLogon(connection, dbLoginSID, ref retcode);
                m_objdbarchive.UserName = strname;
                m_objdbarchive.SID = sid;
                if (m_objdbarchive.SID == (int)DbArchiveSIDMode.DBCS_SIDMODE_INCORRECT)
                {
                    System.Windows.Forms.MessageBox.Show(
                        MessageFactory.GetString("ErrorLogin"),
                        "DbDeposit",
                        System.Windows.Forms.MessageBoxButtons.OK,
                        System.Windows.Forms.MessageBoxIcon.Warning);
                    if (bcloseonfail)
                    {
                        Close();
                    }
                }
                else
                {
                    // After a valid logon the user and SID are saved, and the connection is driven
                    // on to the document-type stages.
                    RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "User", m_objdbarchive.UserName);
                    RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "SID", m_objdbarchive.SID.ToString());
                    m_clientstate = ConnectToDocumentTypeCursor(ref m_doctypename);
                }
            }

            if (m_clientstate == (int)DbClientStates.DBCS_INCOMPATIBLE_VER)
            {
                System.Windows.Forms.MessageBox.Show(
                    MessageFactory.GetString("ErrorRetrieveDocType"),
                    "DbDeposit",
                    System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Warning);
                if (bcloseonfail)
                {
                    Close();
                }
            }

            if (m_clientstate < (int)DbClientStates.DBCS_CONFIGURED)
            {
                System.Windows.Forms.MessageBox.Show(
                    MessageFactory.GetString("ErrorType"),
                    "DbDeposit",
                    System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Warning);
                if (bcloseonfail)
                {
                    Close();
                }
            }
            // The type name is saved even after a failure, so the fallback type chosen during
            // connect is remembered.
            RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\Settings", "DocTypeName", m_doctypename.ToString());

            if (m_clientstate >= (int)DbClientStates.DBCS_CONFIGURED)
            {
                Form1_Fill_Panel.Visible = true;
                DepositTagControlsAccessible(splitContainer1, true);
                SizeControlsTagEntry(splitContainer1.Panel1);
                SizeControlsStatus(splitContainer1.Panel2);

                SetFileControl();
                SetSaveControl(true);
                DisplayDocumentTypes();
                DisplayTagEntry();
                SetTagDisplayControlStatus();
                SelectCellUponErrorStatus(true);
                DocumentValidationStatusFeedback();

                SetTagDisplayControlTooltip();
                SetCheckControl(true);
                // Warns that the requested document type was replaced by the default one.
                if (m_doctypeconnectfail)
                {
                    if (strdoctypename != null)
                    {
                        System.Windows.Forms.MessageBox.Show(
                         MessageFactory.GetString("ConfirmTypeDefault"),
                         MessageFactory.GetString("DocumentDeposit"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
            }
        }

        /// <summary>
        /// Check is enabled only when asked for and lookup is enabled.
        /// </summary>
        void SetCheckControl(bool benabled)
        {
            if (benabled)
            {
                if (m_lookupenabled)
                {
                    tbMgr.Tools["tbbtnCheck"].SharedProps.Enabled = true;
                }
                else
                {
                    tbMgr.Tools["tbbtnCheck"].SharedProps.Enabled = false;
                }
            }
            else
            {
                tbMgr.Tools["tbbtnCheck"].SharedProps.Enabled = false;
            }
        }

        /// <summary>
        /// Shows the server dialog and connects to the details entered. It returns the connection
        /// handle (0 on failure), or -1 when the user declines the reconnect or the details are
        /// unchanged with no complete previous server. Cancel returns 0 with cancel set. Details
        /// from a failed attempt are offered in preference to the current ones.
        /// </summary>
        int ManualInterventionConnect(ref string servername, ref int port, ref bool cancel)
        {
            int retcode = 0;
            int outport = 0;
            string svrport = "";
            string svrname = "";
            int inport = 0;
            frmInput f2 = new frmInput();
            f2.ErrorLableVisible(false);
            f2.Title = MessageFactory.GetString("ServerDetails");
		svrport = port.ToString();
            svrname = servername;
            inport = port;
            if (string.IsNullOrEmpty(serverNameFail) && serverPortFail == 0)
            {
                f2.Value1 = servername;
                // A port of 0 is left out of the dialog rather than shown as "0".
                if(svrport != "0")
                {
                f2.Value2 = svrport;
            }
            }
            else
            {
                f2.Value1 = serverNameFail;
                if (serverPortFail != 0)
                {
                    f2.Value2 = serverPortFail + string.Empty;
		
                }
            }

            f2.ShowDialog();
            if (f2.OkClicked)
            {
                servername = f2.Value1;
                // An unparsable port only warns, and the connect below uses the previous port.
                if (!int.TryParse(f2.Value2, out outport))
                {
                    MessageBoxEx.ShowWarningMessage(MessageFactory.GetString("ServerPort_Illegal"));
                }
                else
                {
                    port = outport;
                    // The && binds before ||, so confirmation is asked when the name or port
                    // changed, or when a non-empty name and non-zero port were already set.
                    // Unchanged details with no complete previous server return -1 without a
                    // question.
                    if (svrname != servername || inport != port || !(string.IsNullOrEmpty(svrname)) && inport != 0)
                    {
                        if (System.Windows.Forms.DialogResult.Yes != MessageBox.Show(MessageFactory.GetString("Server_Reconnect_Confirm"), "DbArchive", MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                        {
                            return -1;
                        }
                    }
                    else
                    {
                        return -1;
                    }
                    if (string.IsNullOrEmpty(servername))
                    {
                        MessageBoxEx.ShowWarningMessage(MessageFactory.GetString("Server_Illegal"));
                    }
                }

                // Any open connection is logged off and closed before the new connect.
                if (m_objdbarchive.Connection != 0)
                {
                    m_objdbarchive.RemoteLogOff(m_objdbarchive.Connection);
                    m_objdbarchive.RemoteDisconnect(m_objdbarchive.Connection);
                    retcode = 0;
                }
                retcode = m_objdbarchive.RemoteConnect(servername, port);
                if (retcode == 0)
                {
                    MessageBoxEx.ShowWarningMessage(MessageFactory.GetString("ErrorConnection"));
                    serverNameFail = servername;
                    serverPortFail = port;
		
                }
            }
            else
            {
                cancel = true;
            }
            f2.Close();
            return retcode;
        }

        /// <summary>
        /// Typing or pasting a path records it when the file exists and clears the file otherwise,
        /// on every text change; changes made by code are filtered out by the guard flags.
        /// </summary>
        private void txtFile_TextChanged(object sender, EventArgs e)
        {
            if (m_bformloading)
            {
                return;
            }
            if (m_bformfirstactivating == true)
            {
                return;
            }
            if (m_bformshownexecuted == true)
            {
                return;
            }
            if (m_taggridgenerating == true)
            {
                return;
            }
            if (m_tagvaluesautoediting == true)
            {
                return;
            }
            if (m_txtfileupdating == true)
            {
                return;
            }
            if (m_bformclosing == true)
            {
                return;
            }

            if (File.Exists(txtFile.Text))
            {
                RecordValidFile(txtFile.Text);
            }
            else
            {
                InvalidFileRef();
            }
        }

        /// <summary>
        /// KeyPreview lets the form see keys before its controls. Ctrl+Alt+A deposits, Ctrl+Alt+C
        /// checks and Ctrl+Alt+F browses; F1 and F2 open help, F8 checks and Alt+X closes. F8 runs
        /// the check without testing bcheckclickprocessing first.
        /// </summary>
        private void Form1_KeyDown(object sender, KeyEventArgs e)
        {
            int keyval = (int)e.KeyCode;
            System.Console.WriteLine("keyval = " + keyval);

            if ((ModifierKeys & Keys.Control) > 0 && (ModifierKeys & Keys.Alt) > 0)
            {
                if (e.KeyCode == Keys.A)
                {
                    if (bsaveclickprocessing == true)
                    {
                        return;
                    }
                    bsaveclickprocessing = true;
                    tbMgr.Tools["tbbtnSave"].SharedProps.Enabled = !bsaveclickprocessing;    // Disable button pending processing.
                    DepositDocument();
                    bsaveclickprocessing = false;
                    SetSaveControl(!bcheckclickprocessing);
                }
                if (e.KeyCode == Keys.C)
                {
                    if (bcheckclickprocessing == true)
                    {
                        return;
                    }
                    bcheckclickprocessing = true;
                    SetCheckControl(!bcheckclickprocessing);
                    CheckDocument();
                    bcheckclickprocessing = false;
                    SetCheckControl(!bcheckclickprocessing);
                }
                if (e.KeyCode == Keys.F)
                {
                    RequestFile();
                }
            }
            if (e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
            {
                string strName = e.KeyCode.ToString();
                HelpFile.GetHelp(this, "9", "", strName);
                e.Handled = true;
            }
            if (e.KeyCode == Keys.F8)
            {
                bcheckclickprocessing = true;
                SetCheckControl(!bcheckclickprocessing);
                CheckDocument();
                bcheckclickprocessing = false;
                SetCheckControl(!bcheckclickprocessing);
            }
            if (ModifierKeys == Keys.Alt && e.KeyCode == Keys.X)
            {
                this.Close();
            }
        }

        private void cbDocTypes_ValueChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Logs the field and value being left; an active row is required.
        /// </summary>
        private void dataGridFields_BeforeExitEditMode(object sender, BeforeExitEditModeEventArgs e)
        {
            bGridInEditMode = false;
            System.Console.WriteLine(string.Format("[Event-ExitEditMode]:Field={0};Value={1}", dataGridFields.ActiveRow.Cells[0].Text, dataGridFields.ActiveRow.Cells[1].Text));
        }

        /// <summary>
        /// Reuses the Enter and ClickCell handlers so that the edited value reaches the deposit and
        /// the field feedback is refreshed.
        /// </summary>
        private void dataGridFields_AfterExitEditMode(object sender, EventArgs e)
        {
            bGridInEditMode = true;
            dataGridFields_Enter(sender, e);
            Infragistics.Win.UltraWinGrid.ClickCellEventArgs argsevt = new Infragistics.Win.UltraWinGrid.ClickCellEventArgs(dataGridFields.ActiveCell);
            dataGridFields_ClickCell(sender, argsevt);
        }

        /// <summary>
        /// Writes the active row's value into its tag and marks the form dirty. Date text is first
        /// converted back to day/month/year through ReturnFormatDate, and only non-empty text
        /// triggers format validation.
        /// </summary>
        private void dataGridFields_Enter(object sender, EventArgs e)
        {
            if (m_bformloading)
            {
                return;
            }
            if (m_bformfirstactivating == true)
            {
                return;
            }
            if (m_bformshownexecuted == true)
            {
                return;
            }
            if (m_taggridgenerating == true)
            {
                return;
            }
            if (m_tagvaluesautoediting == true)
            {
                return;
            }
            if (m_bformclosing == true)
            {
                return;
            }
            if (m_showconfiguration)
            {
                return;
            }
            SetDirty(true);
            if (dataGridFields.Rows.Count == 0)
                return;

            string sText;
            DbArchiveLib.Tag tag = null;
            if (dataGridFields.ActiveRow.Cells[1].Text == null)
            {
                sText = "";
            }
            else
            {
                string strfield = m_tagnames[dataGridFields.ActiveRow.Index];
                tag = m_documentdeposit.FindTag(strfield);
                if (tag != null && tag.Information.ToLower().Contains("date") == true)
                {
                    IsValid = IsValidFormat(dataGridFields.ActiveRow.Cells[1].Text);
                    sText = ReturnFormatDate(dataGridFields.ActiveRow.Cells[1].Text);
                }
                else
                {
                    sText = dataGridFields.ActiveRow.Cells[1].Text;
                }
            }
            UpdateField(dataGridFields.ActiveRow.Index, sText);
            if(!string.IsNullOrEmpty(sText))
            m_documentdeposit.ValidateTagDataFormat();
        }

        /// <summary>
        /// Normalizes a grid value and stores it in the tag at idx, by field name. Dates are parsed
        /// as en-GB and written as day/month/year. For currency and floating point, de-DE "1.234,50
        /// €" loses "€" and ".", gets "." for ",", parses as 1234.50 and, after the culture round
        /// trip, is stored as "1234.50". A failed parse keeps the stripped text.
        /// </summary>
        void UpdateField(int idx, string strvalue)
        {
            string strfield = m_tagnames[idx];
            if (m_documentdeposit.Tags[idx].Information.ToLower().Contains("date") == true)
            {
                try
                {
                    CultureInfo englishDateFormat = new CultureInfo("en-GB");
                    DateTime dt = DateTime.Parse(strvalue, englishDateFormat.DateTimeFormat);
                    strvalue = string.Format("{0}/{1}/{2}", dt.Day, dt.Month, dt.Year);
                }
                catch
                {
                }
            }
            else if (m_documentdeposit.Tags[idx].Information.ToLower().Contains("currency") == true ||
                m_documentdeposit.Tags[idx].Information.ToLower().Contains("floating point") == true)
            {
                // Inconsistent among cultures, decimal separator of currency and number format could differ
                strvalue = strvalue.Replace(Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencySymbol, "");
                strvalue = strvalue.Replace(Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyGroupSeparator, "");
                if (m_documentdeposit.Tags[idx].Information.ToLower().Contains("floating point") == true)
                {
                    strvalue = strvalue.Replace(Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".");
                }
                else
                {
                    strvalue = strvalue.Replace(Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator, ".");
                }
                try
                {
                    strvalue = Decimal.Parse(strvalue, CultureInfo.InvariantCulture.NumberFormat).ToString();
                    // Decimal.ToString uses the current culture, so the decimal separator is
                    // replaced by "." once more.
                    strvalue = strvalue.Replace(Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator, ".");
                }
                catch
                {
                }
            }

            int nTagType = m_documentdeposit.Tags[idx].Field.Type;

            m_documentdeposit.SetTag(strfield, strvalue);
            System.Console.WriteLine(String.Format("UpdateField applied fieldname:{0} (fieldtype={1}) with value:{2}", strfield, m_documentdeposit.Tags[idx].Field.Type, strvalue));
        }
        /// <summary>
        /// True for empty text or text that equals the current culture's short date form of itself,
        /// ignoring case. Text that parses but is written differently, for example with padded
        /// digits where the pattern has none, is false. When parsing fails, the current time's
        /// short date is compared instead.
        /// </summary>
        private bool IsValidFormat(string dateString)
        {
            if (dateString == "")
            {
                return true;
            }
            DateTime oDate = DateTime.Now;
            try
            {
                oDate = Convert.ToDateTime(dateString, new CultureInfo(Thread.CurrentThread.CurrentCulture.Name));
            }
            catch { }
            if (oDate.ToShortDateString().ToLower() == dateString.ToLower())
            {
                return true;
            }
            return false;
        }


        /// <summary>
        /// Records the clicked row even when a guard flag returns early. A click on the name cell
        /// schedules timer mode 1 with a 1 ms interval, so that the value cell is selected after
        /// this click finishes. Tooltips and field feedback are then refreshed.
        /// </summary>
        private void dataGridFields_ClickCell(object sender, ClickCellEventArgs e)
        {
           
            if (dataGridFields.ActiveRow != null)
            {
                m_rowindex = dataGridFields.ActiveRow.Index;
            }

            if (m_tagautoselecting)
            {
                return;
            }
            if (m_bformloading) 
            {
                return; 
            }
            if (m_bformfirstactivating == true) 
            {
                return; 
            }
            if (m_bformshownexecuted == true) 
            {
                return; 
            }
            if (m_taggridgenerating == true)
            {
                return;
            }
            if (m_tagvaluesautoediting == true)
            {
                return;
            }
            if (m_bformclosing == true)
            {
                return;
            }
            if (m_rowindex < 0)
            {
                return;
            }
            if (dataGridFields.ActiveRow.Cells[0].IsActiveCell == true)
            {
                m_tagautoselecting = true;
                timer1.Interval = 1;
                ltimermode = 1;
                timer1.Enabled = true;
                m_tagautoselecting = false;
            }
            string strfield = m_tagnames[m_rowindex];
            SetTagDisplayControlTooltip();       
            FieldValidationStatusFeedback(strfield);
        }

        /// <summary>
        /// Common handler for every DragDrop. It clears all cell error marks first, ignores drops
        /// in printer-driver mode or before the CONFIGURED state, records the file and reconnects
        /// so that the deposit set takes the new content.
        /// </summary>
        void DoDragDrop(object sender, DragEventArgs e)
        {
            foreach (UltraGridRow row in dataGridFields.Rows)
            {
                CheckValidateCell(row, "");
            }
            string filename;
            bool fileresult = false;
            if (m_printdrvmode)
            {
                return;
            }
            if (m_clientstate < (int)DbClientStates.DBCS_CONFIGURED)
            {
                return;
            }
            fileresult = GetFilename(out filename, e);
            if (!fileresult)
            {
                return;
            }
            RecordValidFile(filename);
            ConnectToDocumentTypeCursor(ref m_doctypename);
            SetDirty(true);
        }

        /// <summary>
        /// Shows the drop-down button only when there is more than one item to choose from.
        /// </summary>
        private void DropDownEnabled()
        {
            if (ultraComboEditor1.Items.Count > 1)
            {
                ultraComboEditor1.DropDownButtonDisplayStyle = ButtonDisplayStyle.Always;
            }
            else
            {
                ultraComboEditor1.DropDownButtonDisplayStyle = ButtonDisplayStyle.Never;
            }
        }
        private void dataGridFields_CellChange(object sender, CellEventArgs e)
        {
        }
        /// <summary>
        /// Each DragDrop handler below funnels into DoDragDrop.
        /// </summary>
        private void txtFile_DragDrop(object sender, DragEventArgs e)
        {
            DoDragDrop(sender, e);
        }

        /// <summary>
        /// Each DragEnter handler offers Copy for any data, which is the effect GetFilename tests
        /// for.
        /// </summary>
        private void txtFile_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        private void txtStatus_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        private void txtStatus_DragDrop(object sender, DragEventArgs e)
        {
            DoDragDrop(sender, e);
        }
        private void dataGridFields_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        private void dataGridFields_DragDrop(object sender, DragEventArgs e)
        {
            DoDragDrop(sender, e);
        }

        private void cbDocTypes_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        private void cbDocTypes_DragDrop(object sender, DragEventArgs e)
        {
            DoDragDrop(sender, e);
        }

        private void cmdBrowse_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        private void cmdBrowse_DragDrop(object sender, DragEventArgs e)
        {
            DoDragDrop(sender, e);
        }

        private void splitContainer1_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        private void splitContainer1_DragDrop(object sender, DragEventArgs e)
        {
            DoDragDrop(sender, e);
        }

        private void Form1_DragDrop(object sender, DragEventArgs e)
        {
            DoDragDrop(sender, e);
        }

        private void Form1_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        private void Form1_Fill_Panel_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        private void Form1_Fill_Panel_DragDrop(object sender, DragEventArgs e)
        {
            DoDragDrop(sender, e);
        }

        private void gbTagEntry_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        private void gbTagEntry_DragDrop(object sender, DragEventArgs e)
        {
            DoDragDrop(sender, e);
        }

        private void gbFile_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        private void gbFile_DragDrop(object sender, DragEventArgs e)
        {
            DoDragDrop(sender, e);
        }

        /// <summary>
        /// Checked (discard attachments) selects the last entry of m_email, the copy saved without
        /// attachments; unchecked selects the first entry. The box is only visible with two or more
        /// entries, and PostDepositedCleanup detaches this handler before emptying the list.
        /// </summary>
        private void checkBox1_CheckedChanged(object sender, EventArgs e)
        {
            if (check_attachments.Checked)
            {
                RecordValidFile(m_email[m_email.Count - 1]);
            }
            else
            {
                RecordValidFile(m_email[0]);
            }
        }
        private void Form1_Load(object sender, EventArgs e)
        {
            // m_bformloading covers the window state change, which may raise handlers.
            m_bformloading = true;
            AllowDrop = true;
            // The saved state is read through SyriRia.RegEdit rather than the aliased RegEdit used
            // elsewhere.
            FormWindowState state = (FormWindowState)SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbDeposit\\MainForm",
                         "State", 0);
            WindowState = state;
            m_bformloading = false;

            // Configure for culture
            cboTime.PromptChar = Convert.ToChar(Thread.CurrentThread.CurrentCulture.DateTimeFormat.TimeSeparator);
            cboTime.MaskInput = "{LOC}" + Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.ToLower();
            txtCurrency.MaskInput = UIFactory.GetCurrencyMask();

        }

        /// <summary>
        /// Enter moves to the value cell of the next row, wrapping from the last row to the first,
        /// and starts editing. With 3 rows and row 2 active, it walks 0 siblings from the first row
        /// and lands on row 0.
        /// </summary>
        private void dataGridFields_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                if (dataGridFields.ActiveRow != null)
                {
                    int NextRowIndex = dataGridFields.ActiveRow.Index + 1 < dataGridFields.Rows.Count ? dataGridFields.ActiveRow.Index + 1 : 0;
                    var NextRow = dataGridFields.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First);
                    for (int i = 1; i <= NextRowIndex; i++)
                    {
                        NextRow = NextRow.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.Next);
                    }

                    dataGridFields.ActiveRow = NextRow;
                    dataGridFields.ActiveCell = NextRow.Cells[1];
                    dataGridFields.PerformAction(UltraGridAction.EnterEditMode, false, false);

                    ClickCellEventArgs val = new ClickCellEventArgs(NextRow.Cells[1]);
                    dataGridFields_ClickCell(sender, val);
                }

            }
            
        }
        
        /// <summary>
        /// Sets the cell error only while txtStatus holds text; with an empty status any error is
        /// cleared, and an empty error always clears the mark.
        /// </summary>
        void CheckValidateCell(UltraGridRow row, string error)
        {
            System.Data.DataRowView drv = (System.Data.DataRowView)row.ListObject;
            if (!string.IsNullOrEmpty(txtStatus.Text.Trim()))
            {
                drv.Row.SetColumnError(1 , error);
            }
            else
            {
                drv.Row.SetColumnError(1, string.Empty);
            }
        }
        /// <summary>
        /// Copies the reported validation message from the status box onto the active row as a cell
        /// error; the first row is skipped. For example, a status ending in the ValidationReported
        /// label followed by ": bad value" gives "bad value". Rows that already have a tooltip keep
        /// their mark, and a status without the label clears it.
        /// </summary>
        private void txtStatus_TextChanged(object sender, EventArgs e)
        {
            string strrecordcolumn = string.Empty;
            if (dataGridFields.ActiveRow != null && dataGridFields.ActiveRow.Index != -1 && dataGridFields.ActiveRow.Index != 0)
            {
                int startindex = txtStatus.Text.IndexOf(MessageFactory.GetString("ValidationReported"));
                if (startindex != -1)
                {
                    string textshow = txtStatus.Text.Substring(startindex + MessageFactory.GetString("ValidationReported").Length).Trim();
                    string strfield = m_tagnames[dataGridFields.ActiveRow.Index];
                    DbArchiveLib.Tag tag = m_documentdeposit.FindTag(strfield);
                    if (tag != null && dataGridFields.ActiveRow.Cells[1].ToolTipText == "")
                    {
                        CheckValidateCell(dataGridFields.ActiveRow, textshow.Replace(": ", ""));
                    }
                }
                else
                {
                    CheckValidateCell(dataGridFields.ActiveRow, string.Empty);
                }
            }
        }
        /// <summary>
        /// Connects to the login server named in HKEY_LOCAL_MACHINE (defaults localhost and 32000)
        /// and asks for a session. On success it stores the user name and SID used by later server
        /// logons. A refused session with no message fails silently.
        /// </summary>
        private bool DbLIAuthenticationProcess()
        {
            bool bRetValue = false;
            string errormessage = "";

            string strServerName = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerName", "localhost");
            string strServerPort = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerPort", "32000");
            WaitCursorEnabled(true);
            bRetValue = m_dblilogon.Connect(strServerName, strServerPort, 1540, 770, ref errormessage);
            WaitCursorEnabled(false);
            if (!bRetValue)
            {                
                ErrorAlert(MessageFactory.GetString("DbBackup"), errormessage);
                return false;
            }

            if (!m_dblilogon.GrantSession("", "", null, true, ref errormessage))
            {
                if (errormessage != "")
                {
                    ErrorAlert(MessageFactory.GetString("DbBackup"), errormessage);
                }
                return false;
            }
            m_username = m_dblilogon.GetUserName();
            dbLoginSID = m_dblilogon.GetSID();
            return true;
        }
        /// <summary>
        /// Shows the logon dialog for a user change. Result 0 shows the error, 1 means no change,
        /// and -1 shows any error and closes the window. Any other result logs the server
        /// connection off and reloads it as the new user.
        /// </summary>
        private void LogbackInSelection()
        {
            string errmsg = "";
            int nLauch = 0;
            int nRetry = 0;

            string strServerName = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerName", "localhost");
            string strServerPort = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerPort", "32000");
            UpdateStatus(MessageFactory.GetString("Authenticate_On") + " " + strServerName + ":" + strServerPort);

            m_dblilogon.CurrLanguage = m_runningLanguage;
            int ret = m_dblilogon.DbLIManualInterventionLogon(m_dblilogon.GetUserName(), null, ref nLauch, ref nRetry, ref errmsg);
            if (ret == 0)
            {
                MessageBoxEx.ShowErrorMessage(errmsg, MessageFactory.GetString("Authenticate_DbLogin_Title"));
                return;
            }

            if (ret == 1)
            {
                UpdateStatus(MessageFactory.GetString("NoChange"));
                return;
            }
            else if (ret == -1)
            {
                if (errmsg != "")
                {
                    MessageBoxEx.ShowErrorMessage(errmsg, "DbLogin Authenticate");
                }
                Close();
                return;
            }
            if (m_objdbarchive.Connection != 0)
            {
                m_objdbarchive.RemoteLogOff(m_objdbarchive.Connection);
            }
            m_objdbarchive.RemoteDisconnect();
            LoadData();
        }

        /// <summary>
        /// Refresh and Update repaint at once, so the message is visible during the blocking work
        /// that follows.
        /// </summary>
        void UpdateStatus(string strmsg)
        {
            txtStatus.Text = strmsg;
            txtStatus.Refresh();
            txtStatus.Update();
        }

        public static void ErrorAlert(string title, string msg1, string msg2)
        {
            MessageBox.Show(msg1 + "\n" + msg2, title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        public static void ErrorAlert(string title, string msg1)
        {
            MessageBox.Show(msg1, title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        /// <summary>
        /// Toggles the form's wait cursor; the work it surrounds runs on the UI thread.
        /// </summary>
        void WaitCursorEnabled(bool enabled)
        {
            if (enabled)
            {
                UseWaitCursor = true;      
            }
            else
            {
                UseWaitCursor = false;
            }
        }
        /// <summary>
        /// Login through m_dblilogon is on unless the DbLogin setting exists with a value other
        /// than "1".
        /// </summary>
        private bool UseDbLogin()
        {
            string strchkval = SyriRia.RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbDeposit\Settings", "DbLogin", "1");
            bool bchkval = false;

            // enable DbLogin authentication 
            if (strchkval == "1")
            {
                bchkval = true;
            }
            return bchkval;
        }
        /// <summary>
        /// Keeps the user in the cell after invalid input instead of raising the grid's error
        /// event.
        /// </summary>
        private void dataGridFields_CellDataError(object sender, CellDataErrorEventArgs e)
        {
            e.RaiseErrorEvent = false;
            e.StayInEditMode = true;
        }
    }
}

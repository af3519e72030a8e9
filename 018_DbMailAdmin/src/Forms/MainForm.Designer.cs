namespace DbMailAdmin.Forms
{
    partial class MainForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose( bool disposing )
        {
            if( disposing && (components != null) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("MailInfo", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("To", -1, null, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Ascending, false);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("From");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Cc");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Bcc");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Subject");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Information");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ReceivedDate");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SentStatus");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Attachment");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LogMailHeader");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Picture");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance51 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance46 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance41 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance42 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance47 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mnuStandardMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mniFile");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mniView");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mniConfigure");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mniHelp");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar2 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbrMainToolButton");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnNew");
            Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnOpen");
            Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnSave");
            Infragistics.Win.Appearance appearance48 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("btnShowOk", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("btnShowFail", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnViewDetail");
            Infragistics.Win.Appearance appearance43 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnConfigureDBMail");
            Infragistics.Win.Appearance appearance60 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnEditIni");
            Infragistics.Win.Appearance appearance50 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnAbout");
            Infragistics.Win.Appearance appearance55 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool1 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("btnUserConfig");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mniFile");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniNew");
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniOpen");
            Infragistics.Win.Appearance appearance44 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSave");
            Infragistics.Win.Appearance appearance52 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSaveAs");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool9 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mniView");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniViewDetail");
            Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool3 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniToolbarShow", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool4 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniShowOk", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool5 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniShowFail", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool6 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniStatusBarShow", "");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool10 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mniConfigure");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniConfigureDbMail");
            Infragistics.Win.Appearance appearance53 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniEditIni");
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool11 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mniHelp");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mnuHelp");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAbout");
            Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniNew");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniOpen");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSave");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSaveAs");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniViewDetail");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniConfigureDbMail");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool29 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniEditIni");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool30 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAbout");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool31 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRegisterDbMail");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool32 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnNew");
            Infragistics.Win.Appearance appearance49 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool33 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnOpen");
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool34 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnSave");
            Infragistics.Win.Appearance appearance54 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool35 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnViewDetail");
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool36 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnConfigureDBMail");
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool37 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnEditIni");
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool38 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnAbout");
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool7 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniShowOk", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool8 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniShowFail", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool9 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("btnShowOk", "");
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool10 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("btnShowFail", "");
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool11 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniToolbarShow", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool12 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniStatusBarShow", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool39 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool40 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool41 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool42 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeLanguage");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool2 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("btnUserConfig");
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool43 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnCurrentStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool44 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool45 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool46 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool47 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool48 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnCurrentStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool49 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool50 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool51 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool52 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool53 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mnuHelp");
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.MainFrom_Fill_Panel = new System.Windows.Forms.Panel();
            this.gvMailInfo = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.mailInfoBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this._MainForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.tbmMain = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.stbMain = new Infragistics.Win.UltraWinStatusBar.UltraStatusBar();
            this._MainForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._MainForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._MainForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ofOpenFile = new System.Windows.Forms.OpenFileDialog();
            this.sfSaveFile = new System.Windows.Forms.SaveFileDialog();
            this.mainStyler = new SkinSoft.VisualStyler.VisualStyler(this.components);
            this.MainFrom_Fill_Panel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gvMailInfo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.mailInfoBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbmMain)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.mainStyler)).BeginInit();
            this.SuspendLayout();
            // 
            // MainFrom_Fill_Panel
            // 
            this.MainFrom_Fill_Panel.Controls.Add(this.gvMailInfo);
            this.MainFrom_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.MainFrom_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MainFrom_Fill_Panel.Location = new System.Drawing.Point(0, 64);
            this.MainFrom_Fill_Panel.Name = "MainFrom_Fill_Panel";
            this.MainFrom_Fill_Panel.Size = new System.Drawing.Size(946, 507);
            this.MainFrom_Fill_Panel.TabIndex = 0;
            this.MainFrom_Fill_Panel.MouseMove += new System.Windows.Forms.MouseEventHandler(this.MainFrom_Fill_Panel_MouseMove);
            // 
            // gvMailInfo
            // 
            this.gvMailInfo.AllowDrop = true;
            this.gvMailInfo.DataSource = this.mailInfoBindingSource;
            appearance2.BackColor = System.Drawing.SystemColors.Window;
            appearance2.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.gvMailInfo.DisplayLayout.Appearance = appearance2;
            this.gvMailInfo.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
            ultraGridColumn1.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Suggest;
            ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn1.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            ultraGridColumn1.Header.VisiblePosition = 1;
            ultraGridColumn1.Width = 314;
            ultraGridColumn2.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Suggest;
            ultraGridColumn2.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            ultraGridColumn2.Header.VisiblePosition = 2;
            ultraGridColumn2.Width = 279;
            ultraGridColumn3.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Suggest;
            ultraGridColumn3.Header.VisiblePosition = 3;
            ultraGridColumn3.Hidden = true;
            ultraGridColumn3.Width = 91;
            ultraGridColumn4.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Suggest;
            ultraGridColumn4.Header.VisiblePosition = 4;
            ultraGridColumn4.Hidden = true;
            ultraGridColumn4.Width = 100;
            ultraGridColumn5.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Suggest;
            ultraGridColumn5.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn5.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            ultraGridColumn5.Header.VisiblePosition = 5;
            ultraGridColumn5.Width = 167;
            ultraGridColumn6.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Suggest;
            ultraGridColumn6.Header.VisiblePosition = 6;
            ultraGridColumn6.Hidden = true;
            ultraGridColumn6.Width = 111;
            ultraGridColumn7.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Suggest;
            ultraGridColumn7.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn7.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            ultraGridColumn7.Format = "dd/MM/yy HH:mm";
            ultraGridColumn7.Header.Caption = "Date";
            ultraGridColumn7.Header.VisiblePosition = 7;
            ultraGridColumn7.Width = 141;
            ultraGridColumn8.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Suggest;
            ultraGridColumn8.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn8.Header.Caption = "Status";
            ultraGridColumn8.Header.VisiblePosition = 0;
            ultraGridColumn8.Width = 43;
            ultraGridColumn9.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Suggest;
            ultraGridColumn9.Header.VisiblePosition = 8;
            ultraGridColumn9.Hidden = true;
            ultraGridColumn9.Width = 143;
            ultraGridColumn10.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Suggest;
            ultraGridColumn10.Header.VisiblePosition = 9;
            ultraGridColumn10.Hidden = true;
            ultraGridColumn10.Width = 172;
            ultraGridColumn11.AllowGroupBy = Infragistics.Win.DefaultableBoolean.True;
            ultraGridColumn11.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Suggest;
            ultraGridColumn11.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance9.ImageHAlign = Infragistics.Win.HAlign.Center;
            ultraGridColumn11.CellAppearance = appearance9;
            ultraGridColumn11.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            ultraGridColumn11.Header.VisiblePosition = 10;
            ultraGridColumn11.Hidden = true;
            ultraGridColumn11.Width = 23;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6,
            ultraGridColumn7,
            ultraGridColumn8,
            ultraGridColumn9,
            ultraGridColumn10,
            ultraGridColumn11});
            this.gvMailInfo.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.gvMailInfo.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gvMailInfo.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance51.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance51.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance51.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance51.BorderColor = System.Drawing.SystemColors.Window;
            this.gvMailInfo.DisplayLayout.GroupByBox.Appearance = appearance51;
            appearance10.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gvMailInfo.DisplayLayout.GroupByBox.BandLabelAppearance = appearance10;
            this.gvMailInfo.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gvMailInfo.DisplayLayout.GroupByBox.Hidden = true;
            appearance26.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance26.BackColor2 = System.Drawing.SystemColors.Control;
            appearance26.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance26.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gvMailInfo.DisplayLayout.GroupByBox.PromptAppearance = appearance26;
            this.gvMailInfo.DisplayLayout.MaxColScrollRegions = 1;
            this.gvMailInfo.DisplayLayout.MaxRowScrollRegions = 1;
            appearance33.BackColor = System.Drawing.SystemColors.Window;
            appearance33.ForeColor = System.Drawing.SystemColors.ControlText;
            this.gvMailInfo.DisplayLayout.Override.ActiveCellAppearance = appearance33;
            appearance46.BackColor = System.Drawing.SystemColors.Highlight;
            appearance46.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.gvMailInfo.DisplayLayout.Override.ActiveRowAppearance = appearance46;
            this.gvMailInfo.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.gvMailInfo.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.WithinBand;
            this.gvMailInfo.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.WithinBand;
            this.gvMailInfo.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.gvMailInfo.DisplayLayout.Override.AllowMultiCellOperations = Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.None;
            this.gvMailInfo.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
            this.gvMailInfo.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.gvMailInfo.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance41.BackColor = System.Drawing.SystemColors.Window;
            this.gvMailInfo.DisplayLayout.Override.CardAreaAppearance = appearance41;
            appearance42.BorderColor = System.Drawing.Color.Silver;
            appearance42.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.gvMailInfo.DisplayLayout.Override.CellAppearance = appearance42;
            this.gvMailInfo.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.gvMailInfo.DisplayLayout.Override.CellPadding = 0;
            this.gvMailInfo.DisplayLayout.Override.FilterClearButtonLocation = Infragistics.Win.UltraWinGrid.FilterClearButtonLocation.RowAndCell;
            this.gvMailInfo.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;
            appearance47.BackColor = System.Drawing.SystemColors.Control;
            appearance47.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance47.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance47.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance47.BorderColor = System.Drawing.SystemColors.Window;
            this.gvMailInfo.DisplayLayout.Override.GroupByRowAppearance = appearance47;
            appearance13.TextHAlignAsString = "Left";
            this.gvMailInfo.DisplayLayout.Override.HeaderAppearance = appearance13;
            this.gvMailInfo.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.gvMailInfo.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.gvMailInfo.DisplayLayout.Override.RowAppearance = appearance11;
            this.gvMailInfo.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance24.BackColor = System.Drawing.SystemColors.ControlLight;
            this.gvMailInfo.DisplayLayout.Override.TemplateAddRowAppearance = appearance24;
            this.gvMailInfo.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.gvMailInfo.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.gvMailInfo.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.gvMailInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gvMailInfo.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gvMailInfo.Location = new System.Drawing.Point(0, 0);
            this.gvMailInfo.Name = "gvMailInfo";
            this.gvMailInfo.Size = new System.Drawing.Size(946, 507);
            this.gvMailInfo.TabIndex = 1;
            this.gvMailInfo.DoubleClickRow += new Infragistics.Win.UltraWinGrid.DoubleClickRowEventHandler(this.gvMailInfo_DoubleClickRow);
            this.gvMailInfo.DragDrop += new System.Windows.Forms.DragEventHandler(this.gvMailInfo_DragDrop);
            this.gvMailInfo.DragEnter += new System.Windows.Forms.DragEventHandler(this.gvMailInfo_DragEnter);
            this.gvMailInfo.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.gvMailInfo_KeyPress);
            this.gvMailInfo.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.gvMailInfo_InitializeLayout);
            this.gvMailInfo.BeforeRowFilterChanged += new Infragistics.Win.UltraWinGrid.BeforeRowFilterChangedEventHandler(this.gvMailInfo_BeforeRowFilterChanged);
            this.gvMailInfo.MouseMove += new System.Windows.Forms.MouseEventHandler(this.gvMailInfo_MouseMove);
            // 
            // mailInfoBindingSource
            // 
            this.mailInfoBindingSource.DataSource = typeof(DbMailAdmin.Forms.MailInfo);
            // 
            // _MainForm_Toolbars_Dock_Area_Left
            // 
            this._MainForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._MainForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._MainForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._MainForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._MainForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 64);
            this._MainForm_Toolbars_Dock_Area_Left.Name = "_MainForm_Toolbars_Dock_Area_Left";
            this._MainForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 507);
            this._MainForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.tbmMain;
            // 
            // tbmMain
            // 
            this.tbmMain.AlwaysShowMenusExpanded = Infragistics.Win.DefaultableBoolean.False;
            this.tbmMain.AutoGenerateKeyTips = false;
            this.tbmMain.DesignerFlags = 1;
            this.tbmMain.DockWithinContainer = this;
            this.tbmMain.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.tbmMain.LockToolbars = true;
            this.tbmMain.MenuSettings.PopupStyle = Infragistics.Win.UltraWinToolbars.PopupStyle.Menu;
            this.tbmMain.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
            this.tbmMain.ShowFullMenusDelay = 500;
            this.tbmMain.ShowQuickCustomizeButton = false;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.IsMainMenuBar = true;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1,
            popupMenuTool2,
            popupMenuTool3,
            popupMenuTool4});
            ultraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.ShowInToolbarList = false;
            ultraToolbar1.Text = "Standard Menu";
            ultraToolbar2.DockedColumn = 0;
            ultraToolbar2.DockedRow = 1;
            appearance40.Image = global::DbMailAdmin.Forms.Properties.Resources.New24;
            buttonTool1.InstanceProps.AppearancesSmall.AppearanceOnToolbar = appearance40;
            buttonTool1.InstanceProps.IsFirstInGroup = true;
            appearance38.Image = global::DbMailAdmin.Forms.Properties.Resources.Open24;
            buttonTool2.InstanceProps.AppearancesSmall.AppearanceOnToolbar = appearance38;
            appearance48.Image = global::DbMailAdmin.Forms.Properties.Resources.Save24;
            buttonTool3.InstanceProps.AppearancesSmall.AppearanceOnToolbar = appearance48;
            stateButtonTool1.InstanceProps.IsFirstInGroup = true;
            appearance43.Image = global::DbMailAdmin.Forms.Properties.Resources.Print_Preview24;
            buttonTool4.InstanceProps.AppearancesSmall.AppearanceOnToolbar = appearance43;
            appearance60.Image = global::DbMailAdmin.Forms.Properties.Resources.Settings24;
            buttonTool5.InstanceProps.AppearancesSmall.AppearanceOnToolbar = appearance60;
            buttonTool5.InstanceProps.IsFirstInGroup = true;
            appearance50.Image = global::DbMailAdmin.Forms.Properties.Resources.Edit__Pencil_24;
            buttonTool6.InstanceProps.AppearancesSmall.AppearanceOnToolbar = appearance50;
            appearance55.Image = global::DbMailAdmin.Forms.Properties.Resources.about24;
            buttonTool7.InstanceProps.AppearancesSmall.AppearanceOnToolbar = appearance55;
            ultraToolbar2.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            stateButtonTool1,
            stateButtonTool2,
            buttonTool4,
            buttonTool5,
            buttonTool6,
            buttonTool7,
            popupGalleryTool1});
            ultraToolbar2.ShowInToolbarList = false;
            ultraToolbar2.Text = "Main Tool Button";
            this.tbmMain.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1,
            ultraToolbar2});
            this.tbmMain.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.tbmMain_ToolClick);
            this.tbmMain.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.tbmMain.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            this.tbmMain.ToolbarSettings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
            this.tbmMain.ToolbarSettings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.Standard;
            this.tbmMain.ToolbarSettings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
            popupMenuTool8.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Filled;
            popupMenuTool8.SharedPropsInternal.AllowMultipleInstances = false;
            popupMenuTool8.SharedPropsInternal.Caption = "&File";
            popupMenuTool8.SharedPropsInternal.KeyTip = "&F";
            appearance22.Image = global::DbMailAdmin.Forms.Properties.Resources.New24;
            buttonTool8.InstanceProps.AppearancesSmall.AppearanceOnMenu = appearance22;
            buttonTool8.InstanceProps.IsFirstInGroup = true;
            appearance44.Image = global::DbMailAdmin.Forms.Properties.Resources.Open24;
            buttonTool9.InstanceProps.AppearancesSmall.AppearanceOnMenu = appearance44;
            appearance52.Image = global::DbMailAdmin.Forms.Properties.Resources.Save24;
            buttonTool10.InstanceProps.AppearancesSmall.AppearanceOnMenu = appearance52;
            buttonTool10.InstanceProps.IsFirstInGroup = true;
            appearance29.Image = global::DbMailAdmin.Forms.Properties.Resources.Home_Cancel24;
            buttonTool12.InstanceProps.AppearancesSmall.AppearanceOnMenu = appearance29;
            buttonTool12.InstanceProps.IsFirstInGroup = true;
            popupMenuTool8.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool8,
            buttonTool9,
            buttonTool10,
            buttonTool11,
            buttonTool12});
            popupMenuTool9.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Filled;
            popupMenuTool9.SharedPropsInternal.AllowMultipleInstances = false;
            popupMenuTool9.SharedPropsInternal.Caption = "&View";
            popupMenuTool9.SharedPropsInternal.KeyTip = "&V";
            appearance39.Image = ((object)(resources.GetObject("appearance24.Image")));
            buttonTool13.InstanceProps.AppearancesSmall.AppearanceOnMenu = appearance39;
            buttonTool13.InstanceProps.IsFirstInGroup = true;
            stateButtonTool3.Checked = true;
            stateButtonTool3.InstanceProps.IsFirstInGroup = true;
            stateButtonTool6.Checked = true;
            popupMenuTool9.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool13,
            stateButtonTool3,
            stateButtonTool4,
            stateButtonTool5,
            stateButtonTool6});
            popupMenuTool10.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Filled;
            popupMenuTool10.SharedPropsInternal.AllowMultipleInstances = false;
            popupMenuTool10.SharedPropsInternal.Caption = "&Configure";
            popupMenuTool10.SharedPropsInternal.KeyTip = "&C";
            appearance53.Image = global::DbMailAdmin.Forms.Properties.Resources.Settings24;
            buttonTool14.InstanceProps.AppearancesSmall.AppearanceOnMenu = appearance53;
            appearance14.Image = global::DbMailAdmin.Forms.Properties.Resources.Edit__Pencil_24;
            buttonTool15.InstanceProps.AppearancesSmall.AppearanceOnMenu = appearance14;
            popupMenuTool10.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool14,
            buttonTool15});
            popupMenuTool11.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Filled;
            popupMenuTool11.SharedPropsInternal.AllowMultipleInstances = false;
            popupMenuTool11.SharedPropsInternal.Caption = "&Help";
            appearance35.Image = global::DbMailAdmin.Forms.Properties.Resources.about24;
            buttonTool17.InstanceProps.AppearancesSmall.AppearanceOnMenu = appearance35;
            popupMenuTool11.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool16,
            buttonTool17,
            buttonTool18,
            buttonTool19,
            buttonTool20,
            buttonTool21});
            buttonTool22.SharedPropsInternal.AllowMultipleInstances = false;
            buttonTool22.SharedPropsInternal.Caption = "&New";
            buttonTool22.SharedPropsInternal.KeyTip = "&N";
            buttonTool22.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlN;
            buttonTool23.SharedPropsInternal.AllowMultipleInstances = false;
            buttonTool23.SharedPropsInternal.Caption = "&Open";
            buttonTool23.SharedPropsInternal.KeyTip = "&O";
            buttonTool23.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlO;
            buttonTool24.SharedPropsInternal.AllowMultipleInstances = false;
            buttonTool24.SharedPropsInternal.Caption = "&Save";
            buttonTool24.SharedPropsInternal.Enabled = false;
            buttonTool24.SharedPropsInternal.KeyTip = "&S";
            buttonTool24.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlS;
            buttonTool25.SharedPropsInternal.AllowMultipleInstances = false;
            buttonTool25.SharedPropsInternal.Caption = "Save &As";
            buttonTool25.SharedPropsInternal.Enabled = false;
            buttonTool25.SharedPropsInternal.KeyTip = "&A";
            buttonTool26.SharedPropsInternal.AllowMultipleInstances = false;
            buttonTool26.SharedPropsInternal.Caption = "E&xit";
            buttonTool26.SharedPropsInternal.KeyTip = "&x";
            buttonTool27.SharedPropsInternal.AllowMultipleInstances = false;
            buttonTool27.SharedPropsInternal.Caption = "View Detail";
            buttonTool27.SharedPropsInternal.Enabled = false;
            buttonTool28.SharedPropsInternal.AllowMultipleInstances = false;
            buttonTool28.SharedPropsInternal.Caption = "Confi&gure DbMailAdmin";
            buttonTool28.SharedPropsInternal.KeyTip = "&g";
            buttonTool29.SharedPropsInternal.AllowMultipleInstances = false;
            buttonTool29.SharedPropsInternal.Caption = "&Edit DbMail INI File";
            buttonTool29.SharedPropsInternal.KeyTip = "&E";
            buttonTool30.SharedPropsInternal.AllowMultipleInstances = false;
            buttonTool30.SharedPropsInternal.Caption = "&About DbMailAdmin...";
            buttonTool30.SharedPropsInternal.KeyTip = "&A";
            buttonTool31.SharedPropsInternal.Caption = "Register DbMail";
            buttonTool32.SharedPropsInternal.AllowMultipleInstances = false;
            appearance49.Image = global::DbMailAdmin.Forms.Properties.Resources.New24;
            buttonTool32.SharedPropsInternal.AppearancesLarge.Appearance = appearance49;
            buttonTool32.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyInMenus;
            buttonTool32.SharedPropsInternal.ShowInCustomizer = false;
            buttonTool33.SharedPropsInternal.AllowMultipleInstances = false;
            appearance28.Image = global::DbMailAdmin.Forms.Properties.Resources.Open24;
            buttonTool33.SharedPropsInternal.AppearancesLarge.Appearance = appearance28;
            buttonTool34.SharedPropsInternal.AllowMultipleInstances = false;
            appearance54.Image = global::DbMailAdmin.Forms.Properties.Resources.Save24;
            buttonTool34.SharedPropsInternal.AppearancesLarge.Appearance = appearance54;
            buttonTool34.SharedPropsInternal.Enabled = false;
            buttonTool35.SharedPropsInternal.AllowMultipleInstances = false;
            appearance12.Image = ((object)(resources.GetObject("appearance17.Image")));
            buttonTool35.SharedPropsInternal.AppearancesLarge.Appearance = appearance12;
            buttonTool35.SharedPropsInternal.Enabled = false;
            buttonTool35.SharedPropsInternal.Visible = false;
            buttonTool36.SharedPropsInternal.AllowMultipleInstances = false;
            appearance34.Image = global::DbMailAdmin.Forms.Properties.Resources.Settings24;
            buttonTool36.SharedPropsInternal.AppearancesLarge.Appearance = appearance34;
            buttonTool37.SharedPropsInternal.AllowMultipleInstances = false;
            appearance23.Image = global::DbMailAdmin.Forms.Properties.Resources.Edit__Pencil_24;
            buttonTool37.SharedPropsInternal.AppearancesLarge.Appearance = appearance23;
            buttonTool37.SharedPropsInternal.ToolTipText = "Edit DbMail\'s INI file";
            buttonTool37.SharedPropsInternal.Visible = false;
            buttonTool38.SharedPropsInternal.AllowMultipleInstances = false;
            appearance36.Image = global::DbMailAdmin.Forms.Properties.Resources.about24;
            buttonTool38.SharedPropsInternal.AppearancesLarge.Appearance = appearance36;
            stateButtonTool7.SharedPropsInternal.Caption = "Show OK";
            stateButtonTool7.SharedPropsInternal.Enabled = false;
            stateButtonTool7.SharedPropsInternal.Visible = true;
            stateButtonTool8.SharedPropsInternal.Caption = "Show Fail";
            stateButtonTool8.SharedPropsInternal.Enabled = false;
            stateButtonTool8.SharedPropsInternal.Visible = true;
            appearance27.Image = global::DbMailAdmin.Forms.Properties.Resources.OK24;
            stateButtonTool9.SharedPropsInternal.AppearancesLarge.Appearance = appearance27;
            stateButtonTool9.SharedPropsInternal.Enabled = false;
            stateButtonTool9.SharedPropsInternal.Visible = true;
            appearance20.Image = global::DbMailAdmin.Forms.Properties.Resources.Delete24;
            stateButtonTool10.SharedPropsInternal.AppearancesLarge.Appearance = appearance20;
            stateButtonTool10.SharedPropsInternal.Enabled = false;
            stateButtonTool10.SharedPropsInternal.Visible = true;
            stateButtonTool11.Checked = true;
            stateButtonTool11.SharedPropsInternal.AllowMultipleInstances = false;
            stateButtonTool11.SharedPropsInternal.Caption = "Toolbar";
            stateButtonTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            stateButtonTool11.SharedPropsInternal.KeyTip = "&T";
            stateButtonTool12.Checked = true;
            stateButtonTool12.SharedPropsInternal.AllowMultipleInstances = false;
            stateButtonTool12.SharedPropsInternal.Caption = "Status Bar";
            stateButtonTool12.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            stateButtonTool12.SharedPropsInternal.KeyTip = "&S";
            buttonTool39.SharedPropsInternal.Caption = "Change Environment";
            buttonTool40.SharedPropsInternal.Caption = "Change User";
            buttonTool41.SharedPropsInternal.Caption = "Change Password";
            buttonTool42.SharedPropsInternal.Caption = "Change Language";
            appearance30.Image = ((object)(resources.GetObject("appearance25.Image")));
            popupGalleryTool2.SharedPropsInternal.AppearancesSmall.Appearance = appearance30;
            popupGalleryTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            popupGalleryTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool43,
            buttonTool44,
            buttonTool45,
            buttonTool46,
            buttonTool47});
            buttonTool48.SharedPropsInternal.Caption = "Current Status";
            buttonTool49.SharedPropsInternal.Caption = "Change Environment";
            buttonTool50.SharedPropsInternal.Caption = "Change User";
            buttonTool51.SharedPropsInternal.Caption = "Chang Password";
            buttonTool52.SharedPropsInternal.Caption = "Change Language";
            buttonTool53.SharedPropsInternal.Caption = "DbMailAdmin Help";
            buttonTool53.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F1;
            this.tbmMain.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool8,
            popupMenuTool9,
            popupMenuTool10,
            popupMenuTool11,
            buttonTool22,
            buttonTool23,
            buttonTool24,
            buttonTool25,
            buttonTool26,
            buttonTool27,
            buttonTool28,
            buttonTool29,
            buttonTool30,
            buttonTool31,
            buttonTool32,
            buttonTool33,
            buttonTool34,
            buttonTool35,
            buttonTool36,
            buttonTool37,
            buttonTool38,
            stateButtonTool7,
            stateButtonTool8,
            stateButtonTool9,
            stateButtonTool10,
            stateButtonTool11,
            stateButtonTool12,
            buttonTool39,
            buttonTool40,
            buttonTool41,
            buttonTool42,
            popupGalleryTool2,
            buttonTool48,
            buttonTool49,
            buttonTool50,
            buttonTool51,
            buttonTool52,
            buttonTool53});
            this.tbmMain.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.tbmMain_MouseEnterElement);
            // 
            // stbMain
            // 
            this.stbMain.Location = new System.Drawing.Point(0, 571);
            this.stbMain.Name = "stbMain";
            this.stbMain.Size = new System.Drawing.Size(946, 21);
            this.stbMain.TabIndex = 1;
            this.tbmMain.SetContextMenuUltra(this.stbMain, "View");
            this.stbMain.MouseMove += new System.Windows.Forms.MouseEventHandler(this.stbMain_MouseMove);
            // 
            // _MainForm_Toolbars_Dock_Area_Right
            // 
            this._MainForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._MainForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._MainForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._MainForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._MainForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(946, 64);
            this._MainForm_Toolbars_Dock_Area_Right.Name = "_MainForm_Toolbars_Dock_Area_Right";
            this._MainForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 507);
            this._MainForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.tbmMain;
            // 
            // _MainForm_Toolbars_Dock_Area_Top
            // 
            this._MainForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._MainForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._MainForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._MainForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._MainForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._MainForm_Toolbars_Dock_Area_Top.Name = "_MainForm_Toolbars_Dock_Area_Top";
            this._MainForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(946, 64);
            this._MainForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.tbmMain;
            // 
            // _MainForm_Toolbars_Dock_Area_Bottom
            // 
            this._MainForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._MainForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._MainForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._MainForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._MainForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 571);
            this._MainForm_Toolbars_Dock_Area_Bottom.Name = "_MainForm_Toolbars_Dock_Area_Bottom";
            this._MainForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(946, 0);
            this._MainForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.tbmMain;
            // 
            // ofOpenFile
            // 
            this.ofOpenFile.DefaultExt = "log";
            this.ofOpenFile.Filter = "All files (*.*)|*.*";
            this.ofOpenFile.SupportMultiDottedExtensions = true;
            this.ofOpenFile.Title = "DbMail Log File Selection";
            // 
            // sfSaveFile
            // 
            this.sfSaveFile.DefaultExt = "log";
            this.sfSaveFile.Filter = "All Files(*.*)|*.*";
            // 
            // MainForm
            // 
            this.AllowDrop = true;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(946, 592);
            this.Controls.Add(this.MainFrom_Fill_Panel);
            this.Controls.Add(this._MainForm_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._MainForm_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._MainForm_Toolbars_Dock_Area_Top);
            this.Controls.Add(this._MainForm_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this.stbMain);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "MainForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "DbMailAdmin";
            this.Shown += new System.EventHandler(this.MainFrom_Shown);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.MainFrom_DragDrop);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.MainFrom_DragEnter);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainFrom_FormClosing);
            this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.MainFrom_MouseMove);
            this.MainFrom_Fill_Panel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gvMailInfo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.mailInfoBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbmMain)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.mainStyler)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Panel MainFrom_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager tbmMain;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MainForm_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MainForm_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MainForm_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MainForm_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinStatusBar.UltraStatusBar stbMain;
        private System.Windows.Forms.OpenFileDialog ofOpenFile;
        private System.Windows.Forms.SaveFileDialog sfSaveFile;
        private System.Windows.Forms.BindingSource mailInfoBindingSource;
        private SkinSoft.VisualStyler.VisualStyler mainStyler;
        private Infragistics.Win.UltraWinGrid.UltraGrid gvMailInfo;
    }
}

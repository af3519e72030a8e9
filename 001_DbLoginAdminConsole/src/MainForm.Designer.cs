using DbLogin.BusinessEntities;
using DbLogin.AdminConsole.Properties;
namespace DbLogin.AdminConsole
{
    partial class MainForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
		private void InitializeComponent()
		{
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("UserDataInfo", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsSelected");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Environments");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UID");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Handle");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UserName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Password");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ForeName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SurName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Email");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SamAccountName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AccountType");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UserLevel");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("NeverExpires");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("MustChange");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CannotChange");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn17 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EnvironmentList", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn18 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ApplicationList", 1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn19 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName", 2);
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand2 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Environments", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn20 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UID");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn21 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn22 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Description");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn23 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Applications");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn24 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsNew");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn25 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsDeleted");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn26 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsDirty");
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand3 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Applications", 1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn27 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn28 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Version");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn29 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UserOptionXml");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn30 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Options");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn31 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsNew");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn32 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsDeleted");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn33 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsDirty");
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand4 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Options", 2);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn34 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Key");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn35 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Value");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel1 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel2 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel3 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("utbTopMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmFile");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmUsers");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmEnvironment");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmApplication");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmHelp");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar2 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbCommand");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool31 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRefresh");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool32 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConfigure");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool33 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAccessTokens");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool34 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiUserSettings");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool35 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiUserDetails");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool36 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiEnvironments");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool37 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiApplications");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool38 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPasswordRulesManagement");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool39 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAbout");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mniUserConfig");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool24 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmFile");
            Infragistics.Win.Appearance Appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool108 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniConfigureServer");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool78 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRefresh");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool79 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool40 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRefresh");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool41 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool25 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmUsers");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool80 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniUserSettings");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool81 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniUserDetails");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool82 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPasswordSettings");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool83 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAccessToken");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool74 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniManageGroups");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool84 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniUserSettings");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool85 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniUserDetails");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool26 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbar3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniManageEnvironment");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool27 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmApplication");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool88 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniManageApplication");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool89 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniConfigureDbLogin");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool28 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmHelp");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool90 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniOnlineHelp");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool91 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAbout");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool92 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool93 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool94 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool95 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniManageEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool96 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniManageApplication");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool97 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniOnlineHelp");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool98 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAbout");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbar10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRefresh");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbar11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiUserSettings");
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbar13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiUserDetails");
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbar14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiEnvironments");
            Infragistics.Win.Appearance Appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbar15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiApplications");
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbar16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAbout");
            Infragistics.Win.Appearance appearance4x = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbar17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConfigure");
            Infragistics.Win.Appearance appearance15x = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbar18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniConfigure");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool99 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniConfigureServer");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool100 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAccessToken");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool101 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAccessTokens");
            Infragistics.Win.Appearance Appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool102 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool103 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool104 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool105 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPasswordRulesManagement");
            Infragistics.Win.Appearance appearance13x = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbar19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPasswordSettings");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool ultraToolbar20 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mniUserConfig");
            Infragistics.Win.Appearance appearance2x = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool106 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnCurrentStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool107 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool109 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool110 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool111 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnCurrentStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool112 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool113 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool114 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool115 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniConfigureDbLogin");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool42 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniManageGroups");
            Infragistics.Win.UltraWinDock.DockAreaPane dockAreaPane1 = new Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedTop, new System.Guid("961f3ca9-046f-4b90-b9cc-0011ee80f087"));
            Infragistics.Win.UltraWinDock.DockableControlPane dockableControlPane1 = new Infragistics.Win.UltraWinDock.DockableControlPane(new System.Guid("7faeba6f-1de5-44e4-8885-5d95d5cf843c"), new System.Guid("00000000-0000-0000-0000-000000000000"), -1, new System.Guid("961f3ca9-046f-4b90-b9cc-0011ee80f087"), -1);
			
			components = new System.ComponentModel.Container();
			Infragistics.Win.Layout.GridBagConstraint gridBagConstraint1 = new Infragistics.Win.Layout.GridBagConstraint();
			Infragistics.Win.Layout.GridBagConstraint gridBagConstraint3 = new Infragistics.Win.Layout.GridBagConstraint();
			Infragistics.Win.Layout.GridBagConstraint gridBagConstraint2 = new Infragistics.Win.Layout.GridBagConstraint();
			this.usbMain = new Infragistics.Win.UltraWinStatusBar.UltraStatusBar();
			this.gblPanel = new Infragistics.Win.Misc.UltraGridBagLayoutPanel();
			this.lvGroups = new Infragistics.Win.UltraWinListView.UltraListView();
			this.lvEnvironments = new Infragistics.Win.UltraWinListView.UltraListView();
			this.lvApplications = new Infragistics.Win.UltraWinListView.UltraListView();
			this._MainForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.utmMainMenu = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this._MainForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._MainForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._MainForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.userBindingSource = new System.Windows.Forms.BindingSource(this.components);
			this.gvUserSettings = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this._MainFormAutoHideControl = new Infragistics.Win.UltraWinDock.AutoHideControl();
			this.dockManager = new Infragistics.Win.UltraWinDock.UltraDockManager(this.components);
			this._MainFormUnpinnedTabAreaLeft = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
			this._MainFormUnpinnedTabAreaRight = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
			this._MainFormUnpinnedTabAreaTop = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
			this._MainFormUnpinnedTabAreaBottom = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
			this.windowDockingArea2 = new Infragistics.Win.UltraWinDock.WindowDockingArea();
			this.dockableWindow2 = new Infragistics.Win.UltraWinDock.DockableWindow();
			((System.ComponentModel.ISupportInitialize)(this.gblPanel)).BeginInit();
			this.gblPanel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.lvGroups)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.lvEnvironments)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.lvApplications)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.utmMainMenu)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.userBindingSource)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.gvUserSettings)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dockManager)).BeginInit();
			this.windowDockingArea2.SuspendLayout();
			this.dockableWindow2.SuspendLayout();
			this.SuspendLayout();
			// 
			// usbMain
			// 
			this.usbMain.Location = new System.Drawing.Point(0, 578);
			this.usbMain.Name = "usbMain";
			ultraStatusPanel1.Key = "ServerInfo";
			ultraStatusPanel1.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring;
			ultraStatusPanel1.Width = 300;
			ultraStatusPanel2.Key = "UserInfo";
			ultraStatusPanel2.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring;
			ultraStatusPanel2.Width = 200;
			ultraStatusPanel3.Key = "EnvInfo";
			ultraStatusPanel3.Width = 200;
			this.usbMain.Panels.AddRange(new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel[] {
            ultraStatusPanel1,
            ultraStatusPanel2,
            ultraStatusPanel3});
			this.usbMain.Size = new System.Drawing.Size(824, 23);
			this.usbMain.TabIndex = 2;
			// 
			// gblPanel
			// 
			this.gblPanel.Controls.Add(this.lvGroups);
			this.gblPanel.Controls.Add(this.lvEnvironments);
			this.gblPanel.Controls.Add(this.lvApplications);
			this.gblPanel.Dock = System.Windows.Forms.DockStyle.Top;
			this.gblPanel.ExpandToFitHeight = true;
			this.gblPanel.ExpandToFitWidth = true;
			this.gblPanel.Location = new System.Drawing.Point(0, 0);
			this.gblPanel.Name = "gblPanel";
			this.gblPanel.Padding = new System.Windows.Forms.Padding(0, 5, 0, 0);
			this.gblPanel.Size = new System.Drawing.Size(824, 206);
			this.gblPanel.TabIndex = 3;
			// 
			// lvGroups
			// 
			gridBagConstraint1.Fill = Infragistics.Win.Layout.FillType.Both;
			gridBagConstraint1.OriginX = 2;
			gridBagConstraint1.OriginY = 0;
			this.gblPanel.SetGridBagConstraint(this.lvGroups, gridBagConstraint1);
			this.lvGroups.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.False;
			this.lvGroups.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Extended;
			this.lvGroups.Location = new System.Drawing.Point(549, 5);
			this.lvGroups.MainColumn.Key = "GroupName";
			this.lvGroups.MainColumn.Text = "Groups";
			this.lvGroups.Name = "lvGroups";
			this.gblPanel.SetPreferredSize(this.lvGroups, new System.Drawing.Size(121, 97));
			this.lvGroups.Size = new System.Drawing.Size(275, 201);
			this.lvGroups.TabIndex = 2;
			this.lvGroups.Text = "ultraListView1";
			this.lvGroups.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details;
			this.lvGroups.ViewSettingsDetails.AllowColumnMoving = false;
			this.lvGroups.ViewSettingsDetails.AllowColumnSizing = false;
			this.lvGroups.ViewSettingsDetails.AllowColumnSorting = false;
			this.lvGroups.ViewSettingsDetails.AutoFitColumns = Infragistics.Win.UltraWinListView.AutoFitColumns.ResizeAllColumns;
			this.lvGroups.Visible = false;
			this.lvGroups.ItemDoubleClick += new Infragistics.Win.UltraWinListView.ItemDoubleClickEventHandler(this.lvGroups_ItemDoubleClick);
			// 
			// lvEnvironments
			// 
			this.lvEnvironments.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			gridBagConstraint3.Anchor = Infragistics.Win.Layout.AnchorType.East;
			gridBagConstraint3.Fill = Infragistics.Win.Layout.FillType.Both;
			gridBagConstraint3.OriginX = 0;
			gridBagConstraint3.OriginY = 0;
			this.gblPanel.SetGridBagConstraint(this.lvEnvironments, gridBagConstraint3);
			this.lvEnvironments.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.False;
			this.lvEnvironments.ItemSettings.HideSelection = false;
			this.lvEnvironments.Location = new System.Drawing.Point(0, 5);
			this.lvEnvironments.MainColumn.Key = "EnvironmentName";
			this.lvEnvironments.MainColumn.Text = "Environments";
			this.lvEnvironments.Name = "lvEnvironments";
			this.gblPanel.SetPreferredSize(this.lvEnvironments, new System.Drawing.Size(121, 97));
			this.lvEnvironments.ShowGroups = false;
			this.lvEnvironments.Size = new System.Drawing.Size(274, 201);
			this.lvEnvironments.TabIndex = 1;
			this.lvEnvironments.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details;
			this.lvEnvironments.ViewSettingsDetails.AllowColumnMoving = false;
			this.lvEnvironments.ViewSettingsDetails.AllowColumnSizing = false;
			this.lvEnvironments.ViewSettingsDetails.AllowColumnSorting = false;
			this.lvEnvironments.ViewSettingsDetails.AutoFitColumns = Infragistics.Win.UltraWinListView.AutoFitColumns.ResizeAllColumns;
			this.lvEnvironments.ViewSettingsDetails.CheckBoxStyle = Infragistics.Win.UltraWinListView.CheckBoxStyle.CheckBox;
			this.lvEnvironments.ViewSettingsDetails.FullRowSelect = true;
			this.lvEnvironments.ViewSettingsDetails.ImageSize = new System.Drawing.Size(0, 0);
			this.lvEnvironments.ViewSettingsDetails.SubItemColumnsVisibleByDefault = false;
			this.lvEnvironments.ItemCheckStateChanged += new Infragistics.Win.UltraWinListView.ItemCheckStateChangedEventHandler(this.lvEnvironments_ItemCheckStateChanged);
			// 
			// lvApplications
			// 
			this.lvApplications.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			gridBagConstraint2.Anchor = Infragistics.Win.Layout.AnchorType.West;
			gridBagConstraint2.Fill = Infragistics.Win.Layout.FillType.Both;
			gridBagConstraint2.OriginX = 1;
			gridBagConstraint2.OriginY = 0;
			this.gblPanel.SetGridBagConstraint(this.lvApplications, gridBagConstraint2);
			this.lvApplications.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.False;
			this.lvApplications.ItemSettings.HideSelection = false;
			this.lvApplications.Location = new System.Drawing.Point(274, 5);
			this.lvApplications.MainColumn.Key = "ApplicationName";
			this.lvApplications.MainColumn.Text = "Applications";
			this.lvApplications.Name = "lvApplications";
			this.gblPanel.SetPreferredSize(this.lvApplications, new System.Drawing.Size(121, 97));
			this.lvApplications.Size = new System.Drawing.Size(275, 201);
			this.lvApplications.TabIndex = 0;
			this.lvApplications.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details;
			this.lvApplications.ViewSettingsDetails.AllowColumnMoving = false;
			this.lvApplications.ViewSettingsDetails.AllowColumnSizing = false;
			this.lvApplications.ViewSettingsDetails.AllowColumnSorting = false;
			this.lvApplications.ViewSettingsDetails.AutoFitColumns = Infragistics.Win.UltraWinListView.AutoFitColumns.ResizeAllColumns;
			this.lvApplications.ViewSettingsDetails.CheckBoxStyle = Infragistics.Win.UltraWinListView.CheckBoxStyle.CheckBox;
			this.lvApplications.ViewSettingsDetails.FullRowSelect = true;
			this.lvApplications.ViewSettingsDetails.ImageSize = new System.Drawing.Size(0, 0);
			this.lvApplications.ItemCheckStateChanged += new Infragistics.Win.UltraWinListView.ItemCheckStateChangedEventHandler(this.lvApplications_ItemCheckStateChanged);
			// 
			// _MainForm_Toolbars_Dock_Area_Left
			// 
			this._MainForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._MainForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._MainForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._MainForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._MainForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 62);
			this._MainForm_Toolbars_Dock_Area_Left.Name = "_MainForm_Toolbars_Dock_Area_Left";
			this._MainForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 516);
			this._MainForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.utmMainMenu;
			// 
			// utmMainMenu
			// 
			this.utmMainMenu.AlwaysShowMenusExpanded = Infragistics.Win.DefaultableBoolean.False;
			this.utmMainMenu.DesignerFlags = 1;
			this.utmMainMenu.DockWithinContainer = this;
			this.utmMainMenu.DockWithinContainerBaseType = typeof(DbLogin.AdminConsole.FormBase);
			this.utmMainMenu.LockToolbars = true;
			this.utmMainMenu.MenuSettings.PopupStyle = Infragistics.Win.UltraWinToolbars.PopupStyle.Fancy;
			this.utmMainMenu.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
			this.utmMainMenu.ShowFullMenusDelay = 500;
			this.utmMainMenu.ShowQuickCustomizeButton = false;
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool2,
            popupMenuTool3,
            popupMenuTool4,
            popupMenuTool5,
            popupMenuTool6});
			ultraToolbar1.ShowInToolbarList = false;
			ultraToolbar1.Text = "Main Menu";
			ultraToolbar2.DockedColumn = 0;
			ultraToolbar2.DockedRow = 1;
			buttonTool34.InstanceProps.IsFirstInGroup = true;
			buttonTool36.InstanceProps.IsFirstInGroup = true;
			buttonTool39.InstanceProps.IsFirstInGroup = true;
			ultraToolbar2.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool31,
            buttonTool32,
            buttonTool33,
            buttonTool34,
            buttonTool35,
            buttonTool36,
            buttonTool37,
            buttonTool38,
            buttonTool39,
            popupMenuTool7});
			ultraToolbar2.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar2.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
			ultraToolbar2.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
			ultraToolbar2.Text = "Command Bar";
			this.utmMainMenu.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1,
            ultraToolbar2});
			this.utmMainMenu.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.utmMainMenu.ToolbarSettings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
			popupMenuTool24.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Standard;
			Appearance16.Image = global::DbLogin.AdminConsole.Properties.Resources.Settings24;
			popupMenuTool24.SharedPropsInternal.AppearancesLarge.Appearance = Appearance16;
			popupMenuTool24.SharedPropsInternal.Caption = "&File";
			buttonTool79.InstanceProps.IsFirstInGroup = true;
			popupMenuTool24.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool108,
            buttonTool78,
            buttonTool79});
			buttonTool40.SharedPropsInternal.Caption = "Refresh";
			buttonTool40.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F5;
			buttonTool41.SharedPropsInternal.Caption = "&Exit";
			popupMenuTool25.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Standard;
			popupMenuTool25.SharedPropsInternal.Caption = "&Users";
			buttonTool83.InstanceProps.IsFirstInGroup = true;
			popupMenuTool25.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool80,
            buttonTool81,
            buttonTool82,
            buttonTool83,
            buttonTool74});
			buttonTool84.SharedPropsInternal.Caption = "Manage User &Settings";
			buttonTool84.SharedPropsInternal.Enabled = false;
			buttonTool85.SharedPropsInternal.Caption = "Manage User &Details";
			popupMenuTool26.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Standard;
			popupMenuTool26.SharedPropsInternal.Caption = "&Environment";
			popupMenuTool26.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ultraToolbar3});
			popupMenuTool27.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Standard;
			popupMenuTool27.SharedPropsInternal.Caption = "&Application";
			popupMenuTool27.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool88,
            buttonTool89});
			popupMenuTool28.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Standard;
			popupMenuTool28.SharedPropsInternal.Caption = "&Help";
			buttonTool92.InstanceProps.IsFirstInGroup = true;
			popupMenuTool28.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool90,
            buttonTool91,
            buttonTool92,
            buttonTool93,
            buttonTool94});
			buttonTool95.SharedPropsInternal.Caption = "Manage &Environment";
			buttonTool96.SharedPropsInternal.Caption = "Manage &Application";
			buttonTool97.SharedPropsInternal.Caption = "DbLogin Admin Console Help";
			buttonTool97.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F1;
			appearance1.Image = global::DbLogin.AdminConsole.Properties.Resources.about24;
			buttonTool98.SharedPropsInternal.AppearancesSmall.Appearance = appearance1;
			buttonTool98.SharedPropsInternal.Caption = "&About";
			appearance2.Image = global::DbLogin.AdminConsole.Properties.Resources.Refresh_Purple32;
			ultraToolbar10.SharedPropsInternal.AppearancesLarge.Appearance = appearance2;
			appearance18.Image = global::DbLogin.AdminConsole.Properties.Resources.Settings32;
			ultraToolbar10.SharedPropsInternal.AppearancesSmall.Appearance = appearance18;
			ultraToolbar10.SharedPropsInternal.Caption = "Refresh";
			ultraToolbar10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
			ultraToolbar10.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F5;
			appearance22.Image = global::DbLogin.AdminConsole.Properties.Resources.Keys32;
			ultraToolbar11.SharedPropsInternal.AppearancesLarge.Appearance = appearance22;
			appearance3.Image = global::DbLogin.AdminConsole.Properties.Resources.KeyConfigure32;
			ultraToolbar11.SharedPropsInternal.AppearancesSmall.Appearance = appearance3;
			ultraToolbar11.SharedPropsInternal.Caption = "User Settings";
			ultraToolbar11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
			ultraToolbar11.SharedPropsInternal.Enabled = false;
			appearance25.Image = global::DbLogin.AdminConsole.Properties.Resources.Group_of_Users32;
			ultraToolbar13.SharedPropsInternal.AppearancesLarge.Appearance = appearance25;
			appearance24.Image = global::DbLogin.AdminConsole.Properties.Resources.UserConfigure32;
			ultraToolbar13.SharedPropsInternal.AppearancesSmall.Appearance = appearance24;
			ultraToolbar13.SharedPropsInternal.Caption = "User Details";
			ultraToolbar13.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
			Appearance26.Image = global::DbLogin.AdminConsole.Properties.Resources.department32;
			ultraToolbar14.SharedPropsInternal.AppearancesSmall.Appearance = Appearance26;
			ultraToolbar14.SharedPropsInternal.Caption = "Environments";
			ultraToolbar14.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
			appearance26.Image = global::DbLogin.AdminConsole.Properties.Resources.WindowMasterDetail32;
			ultraToolbar15.SharedPropsInternal.AppearancesLarge.Appearance = appearance26;
			appearance27.Image = global::DbLogin.AdminConsole.Properties.Resources.WindowMasterDetailConfigure32;
			ultraToolbar15.SharedPropsInternal.AppearancesSmall.Appearance = appearance27;
			ultraToolbar15.SharedPropsInternal.Caption = "Applications ";
			ultraToolbar15.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
			appearance4x.Image = global::DbLogin.AdminConsole.Properties.Resources.about32;
			ultraToolbar16.SharedPropsInternal.AppearancesSmall.Appearance = appearance4x;
			ultraToolbar16.SharedPropsInternal.Caption = "About";
			ultraToolbar16.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
			appearance15x.Image = global::DbLogin.AdminConsole.Properties.Resources.Settings32;
			ultraToolbar17.SharedPropsInternal.AppearancesLarge.Appearance = appearance15x;
			ultraToolbar17.SharedPropsInternal.Caption = "Configure";
			ultraToolbar18.SharedPropsInternal.Caption = "Configure";
			ultraToolbar18.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F3;
			buttonTool99.SharedPropsInternal.Caption = "&Configure";
			buttonTool99.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F3;
			buttonTool100.SharedPropsInternal.Caption = "Manage &Access Tokens";
			appearance17.BackColor = System.Drawing.Color.Transparent;
			appearance17.Image = global::DbLogin.AdminConsole.Properties.Resources.Lock32;
			buttonTool101.SharedPropsInternal.AppearancesLarge.Appearance = appearance17;
			Appearance17.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched;
			buttonTool101.SharedPropsInternal.AppearancesLarge.AppearanceOnToolbar = Appearance17;
			buttonTool101.SharedPropsInternal.Caption = "Manage Access Tokens";
			buttonTool102.SharedPropsInternal.Caption = "Change User";
			buttonTool103.SharedPropsInternal.Caption = "Change Password";
			buttonTool104.SharedPropsInternal.Caption = "Change Language";
			appearance13x.Image = global::DbLogin.AdminConsole.Properties.Resources.UserAuthentication32;
			buttonTool105.SharedPropsInternal.AppearancesLarge.Appearance = appearance13x;
			buttonTool105.SharedPropsInternal.Caption = "Password Rules Management";
			ultraToolbar19.SharedPropsInternal.Caption = "Password Settings";
			ultraToolbar20.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
			appearance2x.Image = global::DbLogin.AdminConsole.Properties.Resources.UserConfigure32;
			ultraToolbar20.SharedPropsInternal.AppearancesLarge.Appearance = appearance2x;
			ultraToolbar20.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyInMenus;
			ultraToolbar20.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool106,
            buttonTool107,
            buttonTool109,
            buttonTool110});
			buttonTool111.SharedPropsInternal.Caption = "Current Status";
			buttonTool112.SharedPropsInternal.Caption = "Change User";
			buttonTool113.SharedPropsInternal.Caption = "Change Password";
			buttonTool114.SharedPropsInternal.Caption = "Change Language";
			buttonTool115.SharedPropsInternal.Caption = "Manage Login Types";
            buttonTool42.SharedPropsInternal.Caption = "Manage Groups";
			this.utmMainMenu.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool24,
            buttonTool40,
            buttonTool41,
            popupMenuTool25,
            buttonTool84,
            buttonTool85,
            popupMenuTool26,
            popupMenuTool27,
            popupMenuTool28,
            buttonTool95,
            buttonTool96,
            buttonTool97,
            buttonTool98,
            ultraToolbar10,
            ultraToolbar11,
            ultraToolbar13,
            ultraToolbar14,
            ultraToolbar15,
            ultraToolbar16,
            ultraToolbar17,
            ultraToolbar18,
            buttonTool99,
            buttonTool100,
            buttonTool101,
            buttonTool102,
            buttonTool103,
            buttonTool104,
            buttonTool105,
            ultraToolbar19,
            ultraToolbar20,
            buttonTool111,
            buttonTool112,
            buttonTool113,
            buttonTool114,
            buttonTool115,
            buttonTool42});
			this.utmMainMenu.UseLargeImagesOnToolbar = true;
			this.utmMainMenu.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.utmMainMenu_ToolClick);
			this.utmMainMenu.BeforeToolDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventHandler(this.utmMainMenu_BeforeToolDropdown);
			// 
			// _MainForm_Toolbars_Dock_Area_Right
			// 
			this._MainForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._MainForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._MainForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._MainForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._MainForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(824, 62);
			this._MainForm_Toolbars_Dock_Area_Right.Name = "_MainForm_Toolbars_Dock_Area_Right";
			this._MainForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 516);
			this._MainForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.utmMainMenu;
			// 
			// _MainForm_Toolbars_Dock_Area_Top
			// 
			this._MainForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._MainForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._MainForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._MainForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._MainForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._MainForm_Toolbars_Dock_Area_Top.Name = "_MainForm_Toolbars_Dock_Area_Top";
			this._MainForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(824, 62);
			this._MainForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.utmMainMenu;
			// 
			// _MainForm_Toolbars_Dock_Area_Bottom
			// 
			this._MainForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._MainForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._MainForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._MainForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._MainForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 578);
			this._MainForm_Toolbars_Dock_Area_Bottom.Name = "_MainForm_Toolbars_Dock_Area_Bottom";
			this._MainForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(824, 0);
			this._MainForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.utmMainMenu;
			// 
			// userBindingSource
			// 
			this.userBindingSource.DataSource = typeof(DbLogin.BusinessEntities.UserDataInfo);
			// 
			// gvUserSettings
			// 
			this.gvUserSettings.DataSource = this.userBindingSource;
			appearance4.BackColor = System.Drawing.SystemColors.Window;
			appearance4.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.gvUserSettings.DisplayLayout.Appearance = appearance4;
			this.gvUserSettings.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
			ultraGridColumn2.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn2.Header.Caption = "Edit";
			ultraGridColumn2.Header.CheckBoxAlignment = Infragistics.Win.UltraWinGrid.HeaderCheckBoxAlignment.Center;
			ultraGridColumn2.Header.CheckBoxSynchronization = Infragistics.Win.UltraWinGrid.HeaderCheckBoxSynchronization.RowsCollection;
			ultraGridColumn2.Header.CheckBoxVisibility = Infragistics.Win.UltraWinGrid.HeaderCheckBoxVisibility.Always;
			ultraGridColumn2.Header.VisiblePosition = 0;
			ultraGridColumn3.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn3.Header.VisiblePosition = 17;
			ultraGridColumn4.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn4.Header.VisiblePosition = 1;
			ultraGridColumn4.Hidden = true;
			ultraGridColumn5.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn5.Header.VisiblePosition = 3;
			ultraGridColumn5.Hidden = true;
			ultraGridColumn6.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn6.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			ultraGridColumn6.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.StartsWith;
			ultraGridColumn6.Header.Caption = "User Name";
			ultraGridColumn6.Header.VisiblePosition = 2;
			ultraGridColumn6.Width = 167;
			ultraGridColumn7.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn7.Header.VisiblePosition = 5;
			ultraGridColumn7.Hidden = true;
			ultraGridColumn8.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn8.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			ultraGridColumn8.Header.Caption = "Fore Name";
			ultraGridColumn8.Header.VisiblePosition = 6;
			ultraGridColumn8.Hidden = true;
			ultraGridColumn8.Width = 171;
			ultraGridColumn9.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn9.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			ultraGridColumn9.Header.Caption = "Sur Name";
			ultraGridColumn9.Header.VisiblePosition = 7;
			ultraGridColumn9.Hidden = true;
			ultraGridColumn9.Width = 170;
			ultraGridColumn10.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn10.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			ultraGridColumn10.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.StartsWith;
			ultraGridColumn10.Header.VisiblePosition = 8;
			ultraGridColumn10.Width = 81;
			ultraGridColumn11.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn11.Header.VisiblePosition = 9;
			ultraGridColumn11.Hidden = true;
			ultraGridColumn12.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn12.Header.VisiblePosition = 10;
			ultraGridColumn12.Hidden = true;
			ultraGridColumn12.Width = 160;
			ultraGridColumn13.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn13.Header.VisiblePosition = 11;
			ultraGridColumn14.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn14.Header.VisiblePosition = 13;
			ultraGridColumn14.Hidden = true;
			ultraGridColumn15.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn15.Header.VisiblePosition = 15;
			ultraGridColumn15.Hidden = true;
			ultraGridColumn16.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn16.Header.VisiblePosition = 16;
			ultraGridColumn16.Hidden = true;
			ultraGridColumn17.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn17.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			ultraGridColumn17.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.StartsWith;
			ultraGridColumn17.Header.Caption = "Environments";
			ultraGridColumn17.Header.VisiblePosition = 12;
			ultraGridColumn17.Width = 86;
			ultraGridColumn18.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn18.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			ultraGridColumn18.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.StartsWith;
			ultraGridColumn18.Header.Caption = "Applications";
			ultraGridColumn18.Header.VisiblePosition = 14;
			ultraGridColumn18.Width = 101;
			ultraGridColumn19.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn19.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.StartsWith;
			ultraGridColumn19.Header.Caption = "Display Name";
			ultraGridColumn19.Header.VisiblePosition = 4;
			ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6,
            ultraGridColumn7,
            ultraGridColumn8,
            ultraGridColumn9,
            ultraGridColumn10,
            ultraGridColumn11,
            ultraGridColumn12,
            ultraGridColumn13,
            ultraGridColumn14,
            ultraGridColumn15,
            ultraGridColumn16,
            ultraGridColumn17,
            ultraGridColumn18,
            ultraGridColumn19});
			ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
			ultraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.ColumnLayout;
			ultraGridColumn20.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn20.Header.VisiblePosition = 0;
			ultraGridColumn21.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn21.Header.VisiblePosition = 1;
			ultraGridColumn22.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn22.Header.VisiblePosition = 2;
			ultraGridColumn23.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn23.Header.VisiblePosition = 6;
			ultraGridColumn24.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn24.Header.VisiblePosition = 3;
			ultraGridColumn25.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn25.Header.VisiblePosition = 4;
			ultraGridColumn26.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn26.Header.VisiblePosition = 5;
			ultraGridBand2.Columns.AddRange(new object[] {
            ultraGridColumn20,
            ultraGridColumn21,
            ultraGridColumn22,
            ultraGridColumn23,
            ultraGridColumn24,
            ultraGridColumn25,
            ultraGridColumn26});
			ultraGridBand2.Hidden = true;
			ultraGridColumn27.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn27.Header.VisiblePosition = 0;
			ultraGridColumn28.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn28.Header.VisiblePosition = 1;
			ultraGridColumn29.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn29.Header.VisiblePosition = 2;
			ultraGridColumn30.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn30.Header.VisiblePosition = 6;
			ultraGridColumn31.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn31.Header.VisiblePosition = 3;
			ultraGridColumn32.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn32.Header.VisiblePosition = 4;
			ultraGridColumn33.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn33.Header.VisiblePosition = 5;
			ultraGridBand3.Columns.AddRange(new object[] {
            ultraGridColumn27,
            ultraGridColumn28,
            ultraGridColumn29,
            ultraGridColumn30,
            ultraGridColumn31,
            ultraGridColumn32,
            ultraGridColumn33});
			ultraGridBand3.Hidden = true;
			ultraGridColumn34.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn34.Header.VisiblePosition = 0;
			ultraGridColumn35.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
			ultraGridColumn35.Header.VisiblePosition = 1;
			ultraGridBand4.Columns.AddRange(new object[] {
            ultraGridColumn34,
            ultraGridColumn35});
			ultraGridBand4.Hidden = true;
			this.gvUserSettings.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
			this.gvUserSettings.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
			this.gvUserSettings.DisplayLayout.BandsSerializer.Add(ultraGridBand3);
			this.gvUserSettings.DisplayLayout.BandsSerializer.Add(ultraGridBand4);
            this.gvUserSettings.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.gvUserSettings.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance5.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance5.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance5.BorderColor = System.Drawing.SystemColors.Window;
			this.gvUserSettings.DisplayLayout.GroupByBox.Appearance = appearance5;
			appearance6.ForeColor = System.Drawing.SystemColors.GrayText;
			this.gvUserSettings.DisplayLayout.GroupByBox.BandLabelAppearance = appearance6;
			this.gvUserSettings.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.gvUserSettings.DisplayLayout.GroupByBox.Hidden = true;
			appearance7.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance7.BackColor2 = System.Drawing.SystemColors.Control;
			appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance7.ForeColor = System.Drawing.SystemColors.GrayText;
			this.gvUserSettings.DisplayLayout.GroupByBox.PromptAppearance = appearance7;
			this.gvUserSettings.DisplayLayout.MaxColScrollRegions = 1;
			this.gvUserSettings.DisplayLayout.MaxRowScrollRegions = 1;
			appearance8.BackColor = System.Drawing.SystemColors.Window;
			appearance8.ForeColor = System.Drawing.SystemColors.ControlText;
			this.gvUserSettings.DisplayLayout.Override.ActiveCellAppearance = appearance8;
			appearance9.BackColor = System.Drawing.SystemColors.Highlight;
			appearance9.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.gvUserSettings.DisplayLayout.Override.ActiveRowAppearance = appearance9;
			this.gvUserSettings.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
			this.gvUserSettings.DisplayLayout.Override.AllowRowLayoutCellSizing = Infragistics.Win.UltraWinGrid.RowLayoutSizing.Horizontal;
			this.gvUserSettings.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.gvUserSettings.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance10.BackColor = System.Drawing.SystemColors.Window;
			this.gvUserSettings.DisplayLayout.Override.CardAreaAppearance = appearance10;
			appearance11.BorderColor = System.Drawing.Color.Silver;
			appearance11.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.gvUserSettings.DisplayLayout.Override.CellAppearance = appearance11;
			this.gvUserSettings.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.gvUserSettings.DisplayLayout.Override.CellPadding = 0;
			this.gvUserSettings.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.VisibleRows;
			this.gvUserSettings.DisplayLayout.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.EntireColumn;
			this.gvUserSettings.DisplayLayout.Override.DefaultRowHeight = 20;
			this.gvUserSettings.DisplayLayout.Override.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.Equals;
			this.gvUserSettings.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;
			appearance12.BackColor = System.Drawing.SystemColors.Control;
			appearance12.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance12.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance12.BorderColor = System.Drawing.SystemColors.Window;
			this.gvUserSettings.DisplayLayout.Override.GroupByRowAppearance = appearance12;
			appearance13.TextHAlignAsString = "Left";
			this.gvUserSettings.DisplayLayout.Override.HeaderAppearance = appearance13;
			this.gvUserSettings.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.gvUserSettings.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance14.BackColor = System.Drawing.SystemColors.Window;
			appearance14.BorderColor = System.Drawing.Color.Silver;
			this.gvUserSettings.DisplayLayout.Override.RowAppearance = appearance14;
			this.gvUserSettings.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			this.gvUserSettings.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.gvUserSettings.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.gvUserSettings.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended;
			appearance15.BackColor = System.Drawing.SystemColors.ControlLight;
			this.gvUserSettings.DisplayLayout.Override.TemplateAddRowAppearance = appearance15;
			this.gvUserSettings.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.gvUserSettings.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.gvUserSettings.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
			this.gvUserSettings.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
			this.gvUserSettings.Dock = System.Windows.Forms.DockStyle.Fill;
			this.gvUserSettings.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.gvUserSettings.Location = new System.Drawing.Point(0, 273);
			this.gvUserSettings.Name = "gvUserSettings";
			this.gvUserSettings.Size = new System.Drawing.Size(824, 305);
			this.gvUserSettings.TabIndex = 4;
			this.gvUserSettings.Text = "gvUserSettings";
			this.gvUserSettings.DoubleClickRow += new Infragistics.Win.UltraWinGrid.DoubleClickRowEventHandler(this.gvUserSettings_DoubleClickRow);
			this.gvUserSettings.ClickCell += new Infragistics.Win.UltraWinGrid.ClickCellEventHandler(this.gvUserSettings_ClickCell);
			this.gvUserSettings.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.gvUserSettings_InitializeRow);
			this.gvUserSettings.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.gvUserSettings_KeyPress);
			this.gvUserSettings.BeforeHeaderCheckStateChanged += new Infragistics.Win.UltraWinGrid.BeforeHeaderCheckStateChangedEventHandler(this.gvUserSettings_BeforeHeaderCheckStateChanged);
			this.gvUserSettings.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.gvUserSettings_InitializeLayout);
			this.gvUserSettings.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gvUserSettings_CellChange);
            //
            // _MainFormAutoHideControl
            // 
            this._MainFormAutoHideControl.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._MainFormAutoHideControl.Location = new System.Drawing.Point(0, 64);
            this._MainFormAutoHideControl.Name = "_MainFormAutoHideControl";
            this._MainFormAutoHideControl.Owner = this.dockManager;
            this._MainFormAutoHideControl.Size = new System.Drawing.Size(784, 211);
            this._MainFormAutoHideControl.TabIndex = 12;
            // 
            // dockManager
            // 
            this.dockManager.BorderStyleSplitterBars = Infragistics.Win.UIElementBorderStyle.None;
            this.dockManager.CompressUnpinnedTabs = false;
            this.dockManager.DefaultPaneSettings.AllowResize = Infragistics.Win.DefaultableBoolean.True;
            this.dockManager.DefaultPaneSettings.ShowCaption = Infragistics.Win.DefaultableBoolean.False;
            dockableControlPane1.Control = this.gblPanel;
            dockableControlPane1.FlyoutSize = new System.Drawing.Size(-1, 206);
            dockableControlPane1.OriginalControlBounds = new System.Drawing.Rectangle(0, 0, 784, 170);
            dockableControlPane1.Size = new System.Drawing.Size(100, 100);
            dockAreaPane1.Panes.AddRange(new Infragistics.Win.UltraWinDock.DockablePaneBase[] {
            dockableControlPane1});
            dockAreaPane1.Size = new System.Drawing.Size(824, 206);
            this.dockManager.DockAreas.AddRange(new Infragistics.Win.UltraWinDock.DockAreaPane[] {
            dockAreaPane1});
            this.dockManager.HostControl = this;
            this.dockManager.ShowCloseButton = false;
            this.dockManager.ShowDisabledButtons = false;
            this.dockManager.ShowMenuButton = Infragistics.Win.DefaultableBoolean.False;
            this.dockManager.ShowPinButton = false;
            this.dockManager.ShowToolTips = false;
            this.dockManager.ShowUnpinnedTabAreas = Infragistics.Win.DefaultableBoolean.False;
            // 
            // _MainFormUnpinnedTabAreaLeft
            // 
            this._MainFormUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this._MainFormUnpinnedTabAreaLeft.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._MainFormUnpinnedTabAreaLeft.Location = new System.Drawing.Point(0, 62);
            this._MainFormUnpinnedTabAreaLeft.Name = "_MainFormUnpinnedTabAreaLeft";
            this._MainFormUnpinnedTabAreaLeft.Owner = this.dockManager;
            this._MainFormUnpinnedTabAreaLeft.Size = new System.Drawing.Size(0, 516);
            this._MainFormUnpinnedTabAreaLeft.TabIndex = 8;
            // 
            // _MainFormUnpinnedTabAreaRight
            // 
            this._MainFormUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right;
            this._MainFormUnpinnedTabAreaRight.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._MainFormUnpinnedTabAreaRight.Location = new System.Drawing.Point(824, 62);
            this._MainFormUnpinnedTabAreaRight.Name = "_MainFormUnpinnedTabAreaRight";
            this._MainFormUnpinnedTabAreaRight.Owner = this.dockManager;
            this._MainFormUnpinnedTabAreaRight.Size = new System.Drawing.Size(0, 516);
            this._MainFormUnpinnedTabAreaRight.TabIndex = 9;
            // 
            // _MainFormUnpinnedTabAreaTop
            // 
            this._MainFormUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top;
            this._MainFormUnpinnedTabAreaTop.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._MainFormUnpinnedTabAreaTop.Location = new System.Drawing.Point(0, 62);
            this._MainFormUnpinnedTabAreaTop.Name = "_MainFormUnpinnedTabAreaTop";
            this._MainFormUnpinnedTabAreaTop.Owner = this.dockManager;
            this._MainFormUnpinnedTabAreaTop.Size = new System.Drawing.Size(824, 0);
            this._MainFormUnpinnedTabAreaTop.TabIndex = 10;
            // 
            // _MainFormUnpinnedTabAreaBottom
            // 
            this._MainFormUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this._MainFormUnpinnedTabAreaBottom.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._MainFormUnpinnedTabAreaBottom.Location = new System.Drawing.Point(0, 578);
            this._MainFormUnpinnedTabAreaBottom.Name = "_MainFormUnpinnedTabAreaBottom";
            this._MainFormUnpinnedTabAreaBottom.Owner = this.dockManager;
            this._MainFormUnpinnedTabAreaBottom.Size = new System.Drawing.Size(824, 0);
            this._MainFormUnpinnedTabAreaBottom.TabIndex = 11;
            // 
            // windowDockingArea2
            // 
            this.windowDockingArea2.Controls.Add(this.dockableWindow2);
            this.windowDockingArea2.Dock = System.Windows.Forms.DockStyle.Top;
            this.windowDockingArea2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.windowDockingArea2.Location = new System.Drawing.Point(0, 62);
            this.windowDockingArea2.Name = "windowDockingArea2";
            this.windowDockingArea2.Owner = this.dockManager;
            this.windowDockingArea2.Size = new System.Drawing.Size(824, 211);
            this.windowDockingArea2.TabIndex = 18;
            // 
            // dockableWindow2
            // 
            this.dockableWindow2.Controls.Add(this.gblPanel);
            this.dockableWindow2.Location = new System.Drawing.Point(0, 0);
            this.dockableWindow2.Name = "dockableWindow2";
            this.dockableWindow2.Owner = this.dockManager;
            this.dockableWindow2.Size = new System.Drawing.Size(824, 206);
            this.dockableWindow2.TabIndex = 23;
            // 
            // MainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(824, 601);
            this.Controls.Add(this._MainFormAutoHideControl);
            this.Controls.Add(this.gvUserSettings);
            this.Controls.Add(this._MainFormUnpinnedTabAreaLeft);
            this.Controls.Add(this._MainFormUnpinnedTabAreaTop);
            this.Controls.Add(this._MainFormUnpinnedTabAreaBottom);
            this.Controls.Add(this._MainFormUnpinnedTabAreaRight);
            this.Controls.Add(this.windowDockingArea2);
            this.Controls.Add(this._MainForm_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._MainForm_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._MainForm_Toolbars_Dock_Area_Top);
            this.Controls.Add(this._MainForm_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this.usbMain);
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(400, 300);
            this.Name = "MainForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "DbLogin Admin Console";
            this.Shown += new System.EventHandler(this.MainForm_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.gblPanel)).EndInit();
            this.gblPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.lvGroups)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lvEnvironments)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lvApplications)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.utmMainMenu)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.userBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gvUserSettings)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dockManager)).EndInit();
            this.windowDockingArea2.ResumeLayout(false);
            this.dockableWindow2.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion

        private Infragistics.Win.UltraWinStatusBar.UltraStatusBar usbMain;
        private Infragistics.Win.Misc.UltraGridBagLayoutPanel gblPanel;
        private Infragistics.Win.UltraWinListView.UltraListView lvEnvironments;
        private Infragistics.Win.UltraWinListView.UltraListView lvApplications;
       
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager utmMainMenu;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MainForm_Toolbars_Dock_Area_Left;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MainForm_Toolbars_Dock_Area_Right;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MainForm_Toolbars_Dock_Area_Top;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _MainForm_Toolbars_Dock_Area_Bottom;
        private System.Windows.Forms.BindingSource userBindingSource;
        private Infragistics.Win.UltraWinGrid.UltraGrid gvUserSettings;
        private Infragistics.Win.UltraWinDock.AutoHideControl _MainFormAutoHideControl;
        private Infragistics.Win.UltraWinDock.UltraDockManager dockManager;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea _MainFormUnpinnedTabAreaBottom;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea _MainFormUnpinnedTabAreaTop;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea _MainFormUnpinnedTabAreaRight;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea _MainFormUnpinnedTabAreaLeft;
        private Infragistics.Win.UltraWinDock.WindowDockingArea windowDockingArea2;
        private Infragistics.Win.UltraWinDock.DockableWindow dockableWindow2;
        private Infragistics.Win.UltraWinListView.UltraListView lvGroups;

		
	}
}

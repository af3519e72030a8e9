namespace SolviFen.Presentation
{
    partial class FaxAdminView
    {
        /// <summary>
        /// This method is automatically regenerated
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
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
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("btmMyFaxes");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("btnClientFaxes");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool3 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("btmAllFaxes");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool4 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("btmToolbar");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool5 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("btmToolbar");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool6 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("btmMyFaxes");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool7 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("btnClientFaxes");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool8 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("btmAllFaxes");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool9 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("sbtStatusBar");
            Infragistics.Win.UltraWinTree.Override _tvFaxQueue_Override = new Infragistics.Win.UltraWinTree.Override();
            Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FaxId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Message");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UserName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ContactNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("NickName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ToName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FromName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Company");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Phone", -1, null, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Ascending, false);
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Cover");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CoverFile");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SendNow");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Day");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Month");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Year");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Hour");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column17 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Minute");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column18 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Mail");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column19 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Priority");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column20 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Popup");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column21 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Quality");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column22 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Resolution");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column23 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FaxSubject");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column24 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FaxStatus");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column25 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FaxGroup");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column26 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Fail");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column27 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Pages");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column28 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Filtered");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column29 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FaxTime");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column30 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Unprotected");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column31 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ControlId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column32 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Merge");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column33 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("MergeFile");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column34 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("HardCopy");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column35 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Printer");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column36 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayFaxTime");
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band0_Column37 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Attachments");
            Infragistics.Win.UltraWinGrid.UltraGridBand gvFaxQueue_Band0 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Fax", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn _gv_FaxQueue_DisplayLayout_Band1_Column0 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Value");
            Infragistics.Win.UltraWinGrid.UltraGridBand gvFaxQueue_Band1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Attachments", 0);
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ssAdmin = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            Infragistics.Win.UltraWinToolbars.UltraToolbar faxAdminToolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mainToolbar");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmFile = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmFile");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmCommunication = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmCommunication");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmView = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmView");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmTools = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmTools");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmScheduler = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmScheduler");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmHelp = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmHelp");
            Infragistics.Win.UltraWinToolbars.UltraToolbar faxQueueContextMenu = new Infragistics.Win.UltraWinToolbars.UltraToolbar("faxQueueContextMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmFaxQueue = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmFaxQueue");
            Infragistics.Win.UltraWinToolbars.UltraToolbar adminViewToolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("adminViewToolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonNewFax1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonNewFax");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonRefresh1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonRefresh");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonPhoneBook1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonPhoneBook");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool btnUserConfig1 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("btnUserConfig");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmFile1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmFile");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmPrint = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmPrint");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmNewFax = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmNewFax");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmExit");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnuPrint = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuPrint");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnuNewFax = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuNewFax");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnuExit = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmPrint1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmPrint");
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool btmNewFax1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmNewFax");
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool btmExit1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmExit");
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmCommunication1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmCommunication");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmServerReconnect = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmServerReconnect");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmServerDisconnect = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmServerDisconnect");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmQueueRefresh = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmQueueRefresh");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmConfiguration = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmConfiguration");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmServerReconnect1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmServerReconnect");
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool btmServerDisconnect1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmServerDisconnect");
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool btmQueueRefresh1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmQueueRefresh");
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool btmConfiguration1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmConfiguration");
            Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmView1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmView");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmFaxDisplay = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmFaxDisplay");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmFaxLog = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmFaxLog");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmFaxDetails = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmFaxDetails");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmDetailColumns = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmDetailColumns");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmFaxDisplay1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmFaxDisplay");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmFaxDetails1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmFaxDetails");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmTools1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmTools");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmLocalPhonebook = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmLocalPhonebook");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmSystemPhonebook = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmSystemPhonebook");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmAuditMaintaince = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmAuditMaintaince");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmEditConfiguration = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmEditConfiguration");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmCommunicationConfig = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmCommunicationConfig");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmCoverSheets = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmCoverSheets");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmOverlays = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmOverlays");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmCancelFax = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmCancelFax");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmRetryFax = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmRetryFax");
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnQueueFax");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmOptions = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmOptions");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmScheduler1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmScheduler");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmStart = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmStart");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmStop = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmStop");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmViewSchedulerStatus = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmViewSchedulerStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmViewSchedulerLog = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmViewSchedulerLog");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmHelp1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmHelp");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmSolviFen = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmSolviFen");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmAbout = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmAbout");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniChangeEnvironment = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniChangeUser = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniChangePassword = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniChangeLanguage = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmSolviFen1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmSolviFen");
            Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool btmAbout1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmAbout");
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool btmLocalPhonebook1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmLocalPhonebook");
            Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool btmSystemPhonebook1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmSystemPhonebook");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmAuditMaintaince1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmAuditMaintaince");
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool btmEditConfiguration1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmEditConfiguration");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmCommunicationConfig1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmCommunicationConfig");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmCoverSheets1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmCoverSheets");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmOverlays1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmOverlays");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmCancelFax1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmCancelFax");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmRetryFax1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmRetryFax");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnQueueFax1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnQueueFax");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmOptions1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmOptions");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmStart1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmStart");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmStop1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmStop");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmViewSchedulerStatus1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmViewSchedulerStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmViewSchedulerLog1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmViewSchedulerLog");
            Infragistics.Win.UltraWinToolbars.TaskPaneTool TaskPaneTool1 = new Infragistics.Win.UltraWinToolbars.TaskPaneTool("TaskPaneTool1");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool pmFaxQueue1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmFaxQueue");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcFaxDisplay = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcFaxDisplay");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcFaxLog = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcFaxLog");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcCancel = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcCancel");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcRetry = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcRetry");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcRequeue = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcRequeue");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcFaxDetails = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcFaxDetails");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcPrintSelection = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcPrintSelection");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcFaxDisplay1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcFaxDisplay");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcFaxLog1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcFaxLog");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcCancel1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcCancel");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcRetry1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcRetry");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcRequeue1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcRequeue");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcFaxDetails1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcFaxDetails");
            Infragistics.Win.UltraWinToolbars.ButtonTool btcPrintSelection1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcPrintSelection");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonNewFax = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonNewFax");
            Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonRefresh = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonRefresh");
            Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonPhoneBook = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonPhoneBook");
            Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool btmDetailColumns1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmDetailColumns");
            Infragistics.Win.UltraWinToolbars.ButtonTool btmFaxLog1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btmFaxLog");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniChangeEnvironment1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniChangeUser1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniChangePassword1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniChangeLanguage1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeLanguage");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool btnUserConfig = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("btnUserConfig");
            Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool btnCurrentStatus = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnCurrentStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnChangeEnvironment = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnChangeUser = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnChangePassword = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnChangeLanguage = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnCurrentStatus1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnCurrentStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnChangeEnvironment1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnChangeUser1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnChangePassword1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool btnChangeLanguage1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnChangeLanguage");
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FaxAdminView));
            this.tvFaxQueue = new Infragistics.Win.UltraWinTree.UltraTree();
            this.FaxAdmin_Fill_Panel = new System.Windows.Forms.Panel();
            this.splitContainer = new System.Windows.Forms.SplitContainer();
            this.lbFaxQuery = new Infragistics.Win.Misc.UltraLabel();
            this.gv_FaxQueue = new ZALBEREN.CustomControls.UltraGridCustom(this.components);
            this.faxBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.lbFaxQueue = new Infragistics.Win.Misc.UltraLabel();
            this.tmQueueReqUpdate = new System.Windows.Forms.Timer(this.components);
            this.sbFaxAdmin = new Infragistics.Win.UltraWinStatusBar.UltraStatusBar();
            this._FaxAdmin_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.tbManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._FaxAdmin_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._FaxAdmin_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._FaxAdmin_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            ((System.ComponentModel.ISupportInitialize)(this.tvFaxQueue)).BeginInit();
            this.FaxAdmin_Fill_Panel.SuspendLayout();
            this.splitContainer.Panel1.SuspendLayout();
            this.splitContainer.Panel2.SuspendLayout();
            this.splitContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gv_FaxQueue)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.faxBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbManager)).BeginInit();
            this.SuspendLayout();
            // 
            // tvFaxQueue
            // 
            this.tvFaxQueue.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tvFaxQueue.Location = new System.Drawing.Point(0, 17);
            this.tvFaxQueue.Name = "tvFaxQueue";
            _tvFaxQueue_Override.CellClickAction = Infragistics.Win.UltraWinTree.CellClickAction.SelectNodeOnly;
            this.tvFaxQueue.Override = _tvFaxQueue_Override;
            this.tvFaxQueue.Size = new System.Drawing.Size(172, 485);
            this.tvFaxQueue.TabIndex = 2;
            this.tvFaxQueue.KeyDown += new System.Windows.Forms.KeyEventHandler(this.tvFaxQueue_KeyDown);
            this.tvFaxQueue.Enter += new System.EventHandler(this.tvFaxQueue_Enter);
            this.tvFaxQueue.AfterActivate += new Infragistics.Win.UltraWinTree.AfterNodeChangedEventHandler(this.tvFaxQueue_AfterActivate);
            // 
            // FaxAdmin_Fill_Panel
            // 
            this.FaxAdmin_Fill_Panel.BackColor = System.Drawing.SystemColors.Control;
            this.FaxAdmin_Fill_Panel.Controls.Add(this.splitContainer);
            this.FaxAdmin_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.FaxAdmin_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.FaxAdmin_Fill_Panel.Location = new System.Drawing.Point(0, 64);
            this.FaxAdmin_Fill_Panel.Name = "FaxAdmin_Fill_Panel";
            this.FaxAdmin_Fill_Panel.Size = new System.Drawing.Size(934, 502);
            this.FaxAdmin_Fill_Panel.TabIndex = 0;
            // 
            // splitContainer
            // 
            this.splitContainer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer.Location = new System.Drawing.Point(0, 0);
            this.splitContainer.Name = "splitContainer";
            // 
            // splitContainer.Panel1
            // 
            this.splitContainer.Panel1.Controls.Add(this.tvFaxQueue);
            this.splitContainer.Panel1.Controls.Add(this.lbFaxQuery);
            // 
            // splitContainer.Panel2
            // 
            this.splitContainer.Panel2.BackColor = System.Drawing.SystemColors.Control;
            this.splitContainer.Panel2.Controls.Add(this.gv_FaxQueue);
            this.splitContainer.Panel2.Controls.Add(this.lbFaxQueue);
            this.splitContainer.Size = new System.Drawing.Size(934, 502);
            this.splitContainer.SplitterDistance = 172;
            this.splitContainer.TabIndex = 0;
            // 
            // lbFaxQuery
            // 
            this.lbFaxQuery.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.InsetSoft;
            this.lbFaxQuery.Dock = System.Windows.Forms.DockStyle.Top;
            this.lbFaxQuery.Location = new System.Drawing.Point(0, 0);
            this.lbFaxQuery.Name = "lbFaxQuery";
            this.lbFaxQuery.Size = new System.Drawing.Size(172, 17);
            this.lbFaxQuery.TabIndex = 1;
            this.lbFaxQuery.Text = "Fax Queries";
            // 
            // gv_FaxQueue
            // 
            this.gv_FaxQueue.DataSource = this.faxBindingSource;
            appearance32.BackColor = System.Drawing.SystemColors.Window;
            appearance32.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.gv_FaxQueue.DisplayLayout.Appearance = appearance32;
            this.gv_FaxQueue.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
            gvFaxQueue_Band0.CardSettings.ShowCaption = false;
            _gv_FaxQueue_DisplayLayout_Band0_Column1.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column1.Format = "00000";
            _gv_FaxQueue_DisplayLayout_Band0_Column1.Header.VisiblePosition = 0;
            _gv_FaxQueue_DisplayLayout_Band0_Column1.Width = 14;
            _gv_FaxQueue_DisplayLayout_Band0_Column2.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column2.Header.VisiblePosition = 1;
            _gv_FaxQueue_DisplayLayout_Band0_Column2.Width = 14;
            _gv_FaxQueue_DisplayLayout_Band0_Column3.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column3.Header.VisiblePosition = 20;
            _gv_FaxQueue_DisplayLayout_Band0_Column3.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column4.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column4.Header.VisiblePosition = 6;
            _gv_FaxQueue_DisplayLayout_Band0_Column4.Width = 14;
            _gv_FaxQueue_DisplayLayout_Band0_Column5.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column5.Header.VisiblePosition = 21;
            _gv_FaxQueue_DisplayLayout_Band0_Column5.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column6.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column6.Header.VisiblePosition = 2;
            _gv_FaxQueue_DisplayLayout_Band0_Column6.Width = 14;
            _gv_FaxQueue_DisplayLayout_Band0_Column7.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column7.Header.VisiblePosition = 5;
            _gv_FaxQueue_DisplayLayout_Band0_Column7.Width = 14;
            _gv_FaxQueue_DisplayLayout_Band0_Column8.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column8.Header.VisiblePosition = 3;
            _gv_FaxQueue_DisplayLayout_Band0_Column8.Width = 14;
            _gv_FaxQueue_DisplayLayout_Band0_Column9.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column9.Header.VisiblePosition = 4;
            _gv_FaxQueue_DisplayLayout_Band0_Column9.Width = 14;
            _gv_FaxQueue_DisplayLayout_Band0_Column10.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column10.Header.VisiblePosition = 28;
            _gv_FaxQueue_DisplayLayout_Band0_Column10.Width = 29;
            _gv_FaxQueue_DisplayLayout_Band0_Column11.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column11.Header.VisiblePosition = 29;
            _gv_FaxQueue_DisplayLayout_Band0_Column11.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column12.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column12.Header.VisiblePosition = 8;
            _gv_FaxQueue_DisplayLayout_Band0_Column12.Width = 56;
            _gv_FaxQueue_DisplayLayout_Band0_Column13.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column13.Header.VisiblePosition = 10;
            _gv_FaxQueue_DisplayLayout_Band0_Column14.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column14.Header.VisiblePosition = 12;
            _gv_FaxQueue_DisplayLayout_Band0_Column15.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column15.Header.VisiblePosition = 14;
            _gv_FaxQueue_DisplayLayout_Band0_Column16.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column16.Header.VisiblePosition = 16;
            _gv_FaxQueue_DisplayLayout_Band0_Column17.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column17.Header.VisiblePosition = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column18.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column18.Header.VisiblePosition = 15;
            _gv_FaxQueue_DisplayLayout_Band0_Column18.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column19.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column19.Header.VisiblePosition = 30;
            _gv_FaxQueue_DisplayLayout_Band0_Column19.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column20.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column20.Header.VisiblePosition = 34;
            _gv_FaxQueue_DisplayLayout_Band0_Column20.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column21.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column21.Header.VisiblePosition = 32;
            _gv_FaxQueue_DisplayLayout_Band0_Column21.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column22.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column22.Header.VisiblePosition = 7;
            _gv_FaxQueue_DisplayLayout_Band0_Column22.Width = 59;
            _gv_FaxQueue_DisplayLayout_Band0_Column23.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column23.Header.VisiblePosition = 9;
            _gv_FaxQueue_DisplayLayout_Band0_Column23.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column24.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column24.Header.VisiblePosition = 11;
            _gv_FaxQueue_DisplayLayout_Band0_Column24.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column25.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column25.Header.VisiblePosition = 13;
            _gv_FaxQueue_DisplayLayout_Band0_Column25.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column26.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column26.Header.VisiblePosition = 17;
            _gv_FaxQueue_DisplayLayout_Band0_Column26.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column27.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column27.Header.VisiblePosition = 19;
            _gv_FaxQueue_DisplayLayout_Band0_Column27.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column28.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column28.Header.VisiblePosition = 22;
            _gv_FaxQueue_DisplayLayout_Band0_Column28.Width = 29;
            _gv_FaxQueue_DisplayLayout_Band0_Column29.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column29.Header.VisiblePosition = 23;
            _gv_FaxQueue_DisplayLayout_Band0_Column29.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column30.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column30.Header.VisiblePosition = 24;
            _gv_FaxQueue_DisplayLayout_Band0_Column30.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column31.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column31.Header.VisiblePosition = 25;
            _gv_FaxQueue_DisplayLayout_Band0_Column31.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column32.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column32.Header.VisiblePosition = 26;
            _gv_FaxQueue_DisplayLayout_Band0_Column32.Width = 29;
            _gv_FaxQueue_DisplayLayout_Band0_Column33.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column33.Header.VisiblePosition = 27;
            _gv_FaxQueue_DisplayLayout_Band0_Column33.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column34.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column34.Header.VisiblePosition = 31;
            _gv_FaxQueue_DisplayLayout_Band0_Column34.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column35.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column35.Header.VisiblePosition = 33;
            _gv_FaxQueue_DisplayLayout_Band0_Column35.Width = 18;
            _gv_FaxQueue_DisplayLayout_Band0_Column36.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column36.FilterOperandStyle = Infragistics.Win.UltraWinGrid.FilterOperandStyle.UseColumnEditor;
            _gv_FaxQueue_DisplayLayout_Band0_Column36.Header.VisiblePosition = 35;
            _gv_FaxQueue_DisplayLayout_Band0_Column36.MaskInput = "{date}";
            _gv_FaxQueue_DisplayLayout_Band0_Column36.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DateTime;
            _gv_FaxQueue_DisplayLayout_Band0_Column36.Width = 92;
            _gv_FaxQueue_DisplayLayout_Band0_Column37.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band0_Column37.Header.VisiblePosition = 36;
            gvFaxQueue_Band0.Columns.AddRange(new object[] {
            _gv_FaxQueue_DisplayLayout_Band0_Column1,
            _gv_FaxQueue_DisplayLayout_Band0_Column2,
            _gv_FaxQueue_DisplayLayout_Band0_Column3,
            _gv_FaxQueue_DisplayLayout_Band0_Column4,
            _gv_FaxQueue_DisplayLayout_Band0_Column5,
            _gv_FaxQueue_DisplayLayout_Band0_Column6,
            _gv_FaxQueue_DisplayLayout_Band0_Column7,
            _gv_FaxQueue_DisplayLayout_Band0_Column8,
            _gv_FaxQueue_DisplayLayout_Band0_Column9,
            _gv_FaxQueue_DisplayLayout_Band0_Column10,
            _gv_FaxQueue_DisplayLayout_Band0_Column11,
            _gv_FaxQueue_DisplayLayout_Band0_Column12,
            _gv_FaxQueue_DisplayLayout_Band0_Column13,
            _gv_FaxQueue_DisplayLayout_Band0_Column14,
            _gv_FaxQueue_DisplayLayout_Band0_Column15,
            _gv_FaxQueue_DisplayLayout_Band0_Column16,
            _gv_FaxQueue_DisplayLayout_Band0_Column17,
            _gv_FaxQueue_DisplayLayout_Band0_Column18,
            _gv_FaxQueue_DisplayLayout_Band0_Column19,
            _gv_FaxQueue_DisplayLayout_Band0_Column20,
            _gv_FaxQueue_DisplayLayout_Band0_Column21,
            _gv_FaxQueue_DisplayLayout_Band0_Column22,
            _gv_FaxQueue_DisplayLayout_Band0_Column23,
            _gv_FaxQueue_DisplayLayout_Band0_Column24,
            _gv_FaxQueue_DisplayLayout_Band0_Column25,
            _gv_FaxQueue_DisplayLayout_Band0_Column26,
            _gv_FaxQueue_DisplayLayout_Band0_Column27,
            _gv_FaxQueue_DisplayLayout_Band0_Column28,
            _gv_FaxQueue_DisplayLayout_Band0_Column29,
            _gv_FaxQueue_DisplayLayout_Band0_Column30,
            _gv_FaxQueue_DisplayLayout_Band0_Column31,
            _gv_FaxQueue_DisplayLayout_Band0_Column32,
            _gv_FaxQueue_DisplayLayout_Band0_Column33,
            _gv_FaxQueue_DisplayLayout_Band0_Column34,
            _gv_FaxQueue_DisplayLayout_Band0_Column35,
            _gv_FaxQueue_DisplayLayout_Band0_Column36,
            _gv_FaxQueue_DisplayLayout_Band0_Column37});
            gvFaxQueue_Band0.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
            gvFaxQueue_Band0.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            gvFaxQueue_Band0.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;
            _gv_FaxQueue_DisplayLayout_Band1_Column0.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            _gv_FaxQueue_DisplayLayout_Band1_Column0.Header.VisiblePosition = 0;
            gvFaxQueue_Band1.Columns.AddRange(new object[] {
            _gv_FaxQueue_DisplayLayout_Band1_Column0});
            this.gv_FaxQueue.DisplayLayout.BandsSerializer.Add(gvFaxQueue_Band0);
            this.gv_FaxQueue.DisplayLayout.BandsSerializer.Add(gvFaxQueue_Band1);
            this.gv_FaxQueue.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gv_FaxQueue.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance3.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance3.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance3.BorderColor = System.Drawing.SystemColors.Window;
            this.gv_FaxQueue.DisplayLayout.GroupByBox.Appearance = appearance3;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gv_FaxQueue.DisplayLayout.GroupByBox.BandLabelAppearance = appearance4;
            this.gv_FaxQueue.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance5.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance5.BackColor2 = System.Drawing.SystemColors.Control;
            appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance5.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gv_FaxQueue.DisplayLayout.GroupByBox.PromptAppearance = appearance5;
            this.gv_FaxQueue.DisplayLayout.MaxColScrollRegions = 1;
            appearance6.BackColor = System.Drawing.SystemColors.Window;
            appearance6.ForeColor = System.Drawing.SystemColors.ControlText;
            this.gv_FaxQueue.DisplayLayout.Override.ActiveCellAppearance = appearance6;
            appearance7.BackColor = System.Drawing.SystemColors.Highlight;
            appearance7.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.gv_FaxQueue.DisplayLayout.Override.ActiveRowAppearance = appearance7;
            this.gv_FaxQueue.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
            this.gv_FaxQueue.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.gv_FaxQueue.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance8.BackColor = System.Drawing.SystemColors.Window;
            this.gv_FaxQueue.DisplayLayout.Override.CardAreaAppearance = appearance8;
            appearance9.BorderColor = System.Drawing.Color.Silver;
            appearance9.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.gv_FaxQueue.DisplayLayout.Override.CellAppearance = appearance9;
            this.gv_FaxQueue.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.gv_FaxQueue.DisplayLayout.Override.CellPadding = 0;
            this.gv_FaxQueue.DisplayLayout.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.EntireColumn;
            this.gv_FaxQueue.DisplayLayout.Override.FilterOperandStyle = Infragistics.Win.UltraWinGrid.FilterOperandStyle.Combo;
            this.gv_FaxQueue.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;
            appearance10.BackColor = System.Drawing.SystemColors.Control;
            appearance10.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance10.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance10.BorderColor = System.Drawing.SystemColors.Window;
            this.gv_FaxQueue.DisplayLayout.Override.GroupByRowAppearance = appearance10;
            appearance11.TextHAlignAsString = "Left";
            this.gv_FaxQueue.DisplayLayout.Override.HeaderAppearance = appearance11;
            this.gv_FaxQueue.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.gv_FaxQueue.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance12.BackColor = System.Drawing.SystemColors.Window;
            appearance12.BorderColor = System.Drawing.Color.Silver;
            this.gv_FaxQueue.DisplayLayout.Override.RowAppearance = appearance12;
            this.gv_FaxQueue.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButton;
            this.gv_FaxQueue.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            this.gv_FaxQueue.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.gv_FaxQueue.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.gv_FaxQueue.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended;
            appearance13.BackColor = System.Drawing.SystemColors.ControlLight;
            this.gv_FaxQueue.DisplayLayout.Override.TemplateAddRowAppearance = appearance13;
            this.gv_FaxQueue.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.gv_FaxQueue.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.gv_FaxQueue.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.gv_FaxQueue.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gv_FaxQueue.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gv_FaxQueue.HideGroupPanel = false;
            this.gv_FaxQueue.LayoutFile = "FaxAdminView.gv_FaxQueue.xml";
            this.gv_FaxQueue.Location = new System.Drawing.Point(0, 17);
            this.gv_FaxQueue.Name = "gv_FaxQueue";
            this.gv_FaxQueue.Size = new System.Drawing.Size(758, 485);
            this.gv_FaxQueue.TabIndex = 2;
            this.gv_FaxQueue.Text = "gvFaxQueue";
            this.gv_FaxQueue.MouseDown += new System.Windows.Forms.MouseEventHandler(this.gv_FaxQueue_MouseDown);
            this.gv_FaxQueue.BeforeColumnChooserDisplayed += new Infragistics.Win.UltraWinGrid.BeforeColumnChooserDisplayedEventHandler(this.gv_FaxQueue_BeforeColumnChooserDisplayed);
            this.gv_FaxQueue.AfterColPosChanged += new Infragistics.Win.UltraWinGrid.AfterColPosChangedEventHandler(this.gv_FaxQueue_AfterColPosChanged);
            this.gv_FaxQueue.ClickCell += new Infragistics.Win.UltraWinGrid.ClickCellEventHandler(this.gv_FaxQueue_ClickCell);
            this.gv_FaxQueue.KeyDown += new System.Windows.Forms.KeyEventHandler(this.gv_FaxQueue_KeyDown);
            this.gv_FaxQueue.DoubleClickCell += new Infragistics.Win.UltraWinGrid.DoubleClickCellEventHandler(this.gv_FaxQueue_DoubleClickCell);
            this.gv_FaxQueue.BeforeRowFilterChanged += new Infragistics.Win.UltraWinGrid.BeforeRowFilterChangedEventHandler(this.gv_FaxQueue_BeforeRowFilterChanged);
            // 
            // faxBindingSource
            // 
            this.faxBindingSource.AllowNew = false;
            this.faxBindingSource.DataSource = typeof(SolviFen.BusinessEntities.Fax);
            // 
            // lbFaxQueue
            // 
            this.lbFaxQueue.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.InsetSoft;
            this.lbFaxQueue.Dock = System.Windows.Forms.DockStyle.Top;
            this.lbFaxQueue.Location = new System.Drawing.Point(0, 0);
            this.lbFaxQueue.Name = "lbFaxQueue";
            this.lbFaxQueue.Size = new System.Drawing.Size(758, 17);
            this.lbFaxQueue.TabIndex = 1;
            this.lbFaxQueue.Text = "Fax Queue";
            // 
            // tmQueueReqUpdate
            // 
            this.tmQueueReqUpdate.Interval = 1000;
            this.tmQueueReqUpdate.Tick += new System.EventHandler(this.tmQueueReqUpdate_Tick);
            // 
            // sbFaxAdmin
            // 
            this.sbFaxAdmin.Location = new System.Drawing.Point(0, 566);
            this.sbFaxAdmin.Name = "sbFaxAdmin";
            ssAdmin.Width = 300;
            this.sbFaxAdmin.Panels.AddRange(new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel[] {
            ssAdmin});
            this.sbFaxAdmin.Size = new System.Drawing.Size(934, 23);
            this.sbFaxAdmin.TabIndex = 6;
            // 
            // _FaxAdmin_Toolbars_Dock_Area_Right
            // 
            this._FaxAdmin_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FaxAdmin_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._FaxAdmin_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._FaxAdmin_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FaxAdmin_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(934, 64);
            this._FaxAdmin_Toolbars_Dock_Area_Right.Name = "_FaxAdmin_Toolbars_Dock_Area_Right";
            this._FaxAdmin_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 502);
            this._FaxAdmin_Toolbars_Dock_Area_Right.ToolbarsManager = this.tbManager;
            // 
            // tbManager
            // 
            this.tbManager.AlwaysShowMenusExpanded = Infragistics.Win.DefaultableBoolean.False;
            this.tbManager.DesignerFlags = 1;
            this.tbManager.DockWithinContainer = this;
            this.tbManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.tbManager.FormDisplayStyle = Infragistics.Win.UltraWinToolbars.FormDisplayStyle.RoundedSizable;
            this.tbManager.LockToolbars = true;
            this.tbManager.MiniToolbar.ToolRowCount = 3;
            this.tbManager.Office2007UICompatibility = false;
            this.tbManager.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
            this.tbManager.ShowFullMenusDelay = 500;
            this.tbManager.ShowQuickCustomizeButton = false;
            faxAdminToolbar.DockedColumn = 0;
            faxAdminToolbar.DockedRow = 0;
            faxAdminToolbar.IsMainMenuBar = true;
            faxAdminToolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            pmFile,
            pmCommunication,
            pmView,
            pmTools,
            pmScheduler,
            pmHelp});
            faxAdminToolbar.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
            faxAdminToolbar.Text = "mainToolbar";
            faxQueueContextMenu.DockedColumn = 0;
            faxQueueContextMenu.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Floating;
            faxQueueContextMenu.DockedRow = 2;
            faxQueueContextMenu.FloatingLocation = new System.Drawing.Point(2218, 320);
            faxQueueContextMenu.FloatingSize = new System.Drawing.Size(161, 44);
            faxQueueContextMenu.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            pmFaxQueue});
            faxQueueContextMenu.ShowInToolbarList = false;
            faxQueueContextMenu.Text = "Fax Queue Context Menu";
            faxQueueContextMenu.Visible = false;
            adminViewToolbar.DockedColumn = 0;
            adminViewToolbar.DockedRow = 1;
            adminViewToolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonNewFax1,
            buttonRefresh1,
            buttonPhoneBook1,
            btnUserConfig1});
            adminViewToolbar.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
            adminViewToolbar.Settings.ToolSpacing = 5;
            adminViewToolbar.ShowInToolbarList = false;
            adminViewToolbar.Text = "adminViewToolbar";
            this.tbManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            faxAdminToolbar,
            faxQueueContextMenu,
            adminViewToolbar});
            pmFile1.SharedProps.Caption = "&File";
            btmNewFax.InstanceProps.IsFirstInGroup = true;
            btmExit.InstanceProps.IsFirstInGroup = true;
            pmFile1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            btmPrint,
            btmNewFax,
            btmExit});
            mnuPrint.SharedProps.Caption = "Print";
            mnuNewFax.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False;
            mnuNewFax.SharedProps.Caption = "New Fax";
            mnuExit.SharedProps.Caption = "Exit";
            appearance15.Image = global::SolviFen.Presentation.Properties.Resources.Printer16;
            btmPrint1.SharedProps.AppearancesSmall.Appearance = appearance15;
            btmPrint1.SharedProps.Caption = "Print";
            appearance16.Image = global::SolviFen.Presentation.Properties.Resources.NewFax16;
            btmNewFax1.SharedProps.AppearancesSmall.Appearance = appearance16;
            btmNewFax1.SharedProps.Caption = "New Fax";
            btmNewFax1.SharedProps.Shortcut = System.Windows.Forms.Shortcut.CtrlN;
            appearance17.Image = global::SolviFen.Presentation.Properties.Resources.Exit16;
            btmExit1.SharedProps.AppearancesSmall.Appearance = appearance17;
            btmExit1.SharedProps.Caption = "Exit";
            pmCommunication1.SharedProps.Caption = "&Communication";
            btmQueueRefresh.InstanceProps.IsFirstInGroup = true;
            btmConfiguration.InstanceProps.IsFirstInGroup = true;
            pmCommunication1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            btmServerReconnect,
            btmServerDisconnect,
            btmQueueRefresh,
            btmConfiguration});
            appearance28.Image = global::SolviFen.Presentation.Properties.Resources.ThreadingIn16;
            btmServerReconnect1.SharedProps.AppearancesSmall.Appearance = appearance28;
            btmServerReconnect1.SharedProps.Caption = "Server Reconnect";
            appearance29.Image = global::SolviFen.Presentation.Properties.Resources.ThreadingOut16;
            btmServerDisconnect1.SharedProps.AppearancesSmall.Appearance = appearance29;
            btmServerDisconnect1.SharedProps.Caption = "Server Disconnect";
            appearance30.Image = global::SolviFen.Presentation.Properties.Resources.Refresh16;
            btmQueueRefresh1.SharedProps.AppearancesSmall.Appearance = appearance30;
            btmQueueRefresh1.SharedProps.Caption = "Fax Queue Refresh";
            btmQueueRefresh1.SharedProps.Shortcut = System.Windows.Forms.Shortcut.F5;
            appearance31.Image = global::SolviFen.Presentation.Properties.Resources.Settings16;
            btmConfiguration1.SharedProps.AppearancesSmall.Appearance = appearance31;
            btmConfiguration1.SharedProps.Caption = "Configuration";
            pmView1.SharedProps.Caption = "&View";
            stateButtonTool1.Checked = true;
            stateButtonTool3.InstanceProps.IsFirstInGroup = true;
            btmFaxDisplay.InstanceProps.IsFirstInGroup = true;
            btmDetailColumns.InstanceProps.IsFirstInGroup = true;
            stateButtonTool4.Checked = true;
            stateButtonTool4.InstanceProps.IsFirstInGroup = true;
            pmView1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            stateButtonTool1,
            stateButtonTool2,
            stateButtonTool3,
            btmFaxDisplay,
            btmFaxLog,
            btmFaxDetails,
            btmDetailColumns,
            stateButtonTool4});
            btmFaxDisplay1.SharedProps.Caption = "Fax Display";
            btmFaxDetails1.SharedProps.Caption = "Fax Details";
            stateButtonTool5.Checked = true;
            stateButtonTool5.SharedProps.Caption = "Toolbar";
            stateButtonTool6.Checked = true;
            stateButtonTool6.SharedProps.Caption = "My Faxes";
            stateButtonTool7.SharedProps.Caption = "Other Client Faxes";
            stateButtonTool8.SharedProps.Caption = "All Faxes";
            pmTools1.SharedProps.Caption = "Tools";
            btmAuditMaintaince.InstanceProps.IsFirstInGroup = true;
            btmEditConfiguration.InstanceProps.IsFirstInGroup = true;
            btmCoverSheets.InstanceProps.IsFirstInGroup = true;
            btmCancelFax.InstanceProps.IsFirstInGroup = true;
            btmOptions.InstanceProps.IsFirstInGroup = true;
            pmTools1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            btmLocalPhonebook,
            btmSystemPhonebook,
            btmAuditMaintaince,
            btmEditConfiguration,
            btmCommunicationConfig,
            btmCoverSheets,
            btmOverlays,
            btmCancelFax,
            btmRetryFax,
            ButtonTool1,
            btmOptions});
            pmScheduler1.SharedProps.Caption = "&Scheduler";
            btmViewSchedulerStatus.InstanceProps.IsFirstInGroup = true;
            pmScheduler1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            btmStart,
            btmStop,
            btmViewSchedulerStatus,
            btmViewSchedulerLog});
            pmHelp1.SharedProps.Caption = "&Help";
            btmAbout.InstanceProps.IsFirstInGroup = true;
            pmHelp1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            btmSolviFen,
            btmAbout,
            mniChangeEnvironment,
            mniChangeUser,
            mniChangePassword,
            mniChangeLanguage});
            appearance33.Image = global::SolviFen.Presentation.Properties.Resources.Help16;
            btmSolviFen1.SharedProps.AppearancesSmall.Appearance = appearance33;
            btmSolviFen1.SharedProps.Caption = "SolviFen Help";
            btmSolviFen1.SharedProps.Shortcut = System.Windows.Forms.Shortcut.F1;
            appearance34.Image = global::SolviFen.Presentation.Properties.Resources.About16;
            btmAbout1.SharedProps.AppearancesSmall.Appearance = appearance34;
            btmAbout1.SharedProps.Caption = "About SolviFen Client...";
            appearance35.Image = global::SolviFen.Presentation.Properties.Resources.PhoneBook24;
            btmLocalPhonebook1.SharedProps.AppearancesSmall.Appearance = appearance35;
            btmLocalPhonebook1.SharedProps.Caption = "Local Phonebook Maintenance";
            btmSystemPhonebook1.SharedProps.Caption = "System Phonebook Maintenance";
            appearance36.Image = global::SolviFen.Presentation.Properties.Resources.RunDbAudit16;
            btmAuditMaintaince1.SharedProps.AppearancesSmall.Appearance = appearance36;
            btmAuditMaintaince1.SharedProps.Caption = "Audit Maintenance";
            btmEditConfiguration1.SharedProps.Caption = "Edit Fax Configuration";
            btmCommunicationConfig1.SharedProps.Caption = "Communications Configuration";
            btmCoverSheets1.SharedProps.Caption = "Cover Sheets";
            btmOverlays1.SharedProps.Caption = "Overlays";
            btmCancelFax1.SharedProps.Caption = "Cancel Fax";
            btmRetryFax1.SharedProps.Caption = "Retry Fax";
            btnQueueFax1.SharedProps.Caption = "Queue Fax";
            btmOptions1.SharedProps.Caption = "Options";
            btmStart1.SharedProps.Caption = "Start";
            btmStop1.SharedProps.Caption = "Stop";
            btmViewSchedulerStatus1.SharedProps.Caption = "View Status";
            btmViewSchedulerLog1.SharedProps.Caption = "View Log";
            TaskPaneTool1.SharedProps.Caption = "TaskPaneTool1";
            pmFaxQueue1.SharedProps.Caption = "FaxQueue Context Menu";
            btcFaxLog.InstanceProps.IsFirstInGroup = true;
            btcCancel.InstanceProps.IsFirstInGroup = true;
            btcFaxDetails.InstanceProps.IsFirstInGroup = true;
            btcPrintSelection.InstanceProps.IsFirstInGroup = true;
            pmFaxQueue1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            btcFaxDisplay,
            btcFaxLog,
            btcCancel,
            btcRetry,
            btcRequeue,
            btcFaxDetails,
            btcPrintSelection});
            btcFaxDisplay1.SharedProps.Caption = "View Fax Display";
            btcFaxLog1.SharedProps.Caption = "View Fax Log";
            btcCancel1.SharedProps.Caption = "Cancel";
            btcRetry1.SharedProps.Caption = "Retry";
            btcRequeue1.SharedProps.Caption = "Requeue";
            btcFaxDetails1.SharedProps.Caption = "View Fax Details";
            btcPrintSelection1.SharedProps.Caption = "Print Selection";
            appearance37.Image = global::SolviFen.Presentation.Properties.Resources.NewFax24;
            buttonNewFax.SharedPropsInternal.AppearancesLarge.Appearance = appearance37;
            buttonNewFax.SharedProps.Caption = "New Fax";
            buttonNewFax.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance38.Image = global::SolviFen.Presentation.Properties.Resources.Refresh24;
            buttonRefresh.SharedPropsInternal.AppearancesLarge.Appearance = appearance38;
            buttonRefresh.SharedProps.Caption = "Refresh Fax Queue";
            appearance39.Image = global::SolviFen.Presentation.Properties.Resources.PhoneBook24;
            buttonPhoneBook.SharedPropsInternal.AppearancesLarge.Appearance = appearance39;
            buttonPhoneBook.SharedProps.Caption = "Local Phonebook Maintenance";
            btmDetailColumns1.SharedProps.Caption = "Fax Detail Columns";
            btmFaxLog1.SharedProps.Caption = "Fax Log";
            stateButtonTool9.Checked = true;
            stateButtonTool9.SharedProps.Caption = "Status bar";
            mniChangeEnvironment1.SharedProps.Caption = "Change Environment";
            mniChangeUser1.SharedProps.Caption = "Change User";
            mniChangePassword1.SharedProps.Caption = "Change Password";
            mniChangeLanguage1.SharedProps.Caption = "Change Language";
            appearance40.Image = global::SolviFen.Presentation.Properties.Resources.UserConfigure24;
            btnUserConfig.SharedPropsInternal.AppearancesSmall.Appearance = appearance40;
            btnUserConfig.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            btnUserConfig.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            btnCurrentStatus,
            btnChangeEnvironment,
            btnChangeUser,
            btnChangePassword,
            btnChangeLanguage});
            btnCurrentStatus1.SharedProps.Caption = "Current Status";
            btnChangeEnvironment1.SharedProps.Caption = "Change Environment";
            btnChangeUser1.SharedProps.Caption = "Change User";
            btnChangePassword1.SharedProps.Caption = "Change Password";
            btnChangeLanguage1.SharedProps.Caption = "Change Language";
            this.tbManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            pmFile1,
            mnuPrint,
            mnuNewFax,
            mnuExit,
            btmPrint1,
            btmNewFax1,
            btmExit1,
            pmCommunication1,
            btmServerReconnect1,
            btmServerDisconnect1,
            btmQueueRefresh1,
            btmConfiguration1,
            pmView1,
            btmFaxDisplay1,
            btmFaxDetails1,
            stateButtonTool5,
            stateButtonTool6,
            stateButtonTool7,
            stateButtonTool8,
            pmTools1,
            pmScheduler1,
            pmHelp1,
            btmSolviFen1,
            btmAbout1,
            btmLocalPhonebook1,
            btmSystemPhonebook1,
            btmAuditMaintaince1,
            btmEditConfiguration1,
            btmCommunicationConfig1,
            btmCoverSheets1,
            btmOverlays1,
            btmCancelFax1,
            btmRetryFax1,
            btnQueueFax1,
            btmOptions1,
            btmStart1,
            btmStop1,
            btmViewSchedulerStatus1,
            btmViewSchedulerLog1,
            TaskPaneTool1,
            pmFaxQueue1,
            btcFaxDisplay1,
            btcFaxLog1,
            btcCancel1,
            btcRetry1,
            btcRequeue1,
            btcFaxDetails1,
            btcPrintSelection1,
            buttonNewFax,
            buttonRefresh,
            buttonPhoneBook,
            btmDetailColumns1,
            btmFaxLog1,
            stateButtonTool9,
            mniChangeEnvironment1,
            mniChangeUser1,
            mniChangePassword1,
            mniChangeLanguage1,
            btnUserConfig,
            btnCurrentStatus1,
            btnChangeEnvironment1,
            btnChangeUser1,
            btnChangePassword1,
            btnChangeLanguage1});
            this.tbManager.UseLargeImagesOnToolbar = true;
            this.tbManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.tbManager_ToolClick);
            this.tbManager.BeforeToolDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventHandler(this.tbManager_BeforeToolDropdown);
            // 
            // _FaxAdmin_Toolbars_Dock_Area_Left
            // 
            this._FaxAdmin_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FaxAdmin_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._FaxAdmin_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._FaxAdmin_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FaxAdmin_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 64);
            this._FaxAdmin_Toolbars_Dock_Area_Left.Name = "_FaxAdmin_Toolbars_Dock_Area_Left";
            this._FaxAdmin_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 502);
            this._FaxAdmin_Toolbars_Dock_Area_Left.ToolbarsManager = this.tbManager;
            // 
            // _FaxAdmin_Toolbars_Dock_Area_Bottom
            // 
            this._FaxAdmin_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FaxAdmin_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._FaxAdmin_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._FaxAdmin_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FaxAdmin_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 566);
            this._FaxAdmin_Toolbars_Dock_Area_Bottom.Name = "_FaxAdmin_Toolbars_Dock_Area_Bottom";
            this._FaxAdmin_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(934, 0);
            this._FaxAdmin_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.tbManager;
            // 
            // _FaxAdmin_Toolbars_Dock_Area_Top
            // 
            this._FaxAdmin_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FaxAdmin_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._FaxAdmin_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._FaxAdmin_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FaxAdmin_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._FaxAdmin_Toolbars_Dock_Area_Top.Name = "_FaxAdmin_Toolbars_Dock_Area_Top";
            this._FaxAdmin_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(934, 64);
            this._FaxAdmin_Toolbars_Dock_Area_Top.ToolbarsManager = this.tbManager;
            // 
            // FaxAdminView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(934, 589);
            this.Controls.Add(this.FaxAdmin_Fill_Panel);
            this.Controls.Add(this._FaxAdmin_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._FaxAdmin_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._FaxAdmin_Toolbars_Dock_Area_Top);
            this.Controls.Add(this._FaxAdmin_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this.sbFaxAdmin);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(600, 395);
            this.Name = "FaxAdminView";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "SolviFen Administration";
            this.Shown += new System.EventHandler(this.FaxAdminView_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FaxAdminView_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.tvFaxQueue)).EndInit();
            this.FaxAdmin_Fill_Panel.ResumeLayout(false);
            this.splitContainer.Panel1.ResumeLayout(false);
            this.splitContainer.Panel2.ResumeLayout(false);
            this.splitContainer.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gv_FaxQueue)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.faxBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbManager)).EndInit();
            this.ResumeLayout(false);

        }
    }
}

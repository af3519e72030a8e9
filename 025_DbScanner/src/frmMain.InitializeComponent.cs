#region Using directives

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;
using System.Collections.Generic;

using Infragistics.Win;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Win.UltraWinListBar;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTabs;
using Infragistics.Win.IGControls;
using Infragistics.Win.Misc;
using System.Text.RegularExpressions;

using DBQuery.Common;
using DBQuery.BusinessEntity;
using ZALBEREN.Globalization;
using DBQuery.BusinessLogic;
using ZALBEREN.ProfileUtilities;
using DBQuery;



using DbImageViewer;

using DbAcquire;

using System.IO;
using System.Xml.Serialization;

#endregion  // Using directives

using DbLoginLib;




namespace DbScanner
{
    public partial class frmMain : System.Windows.Forms.Form
    {

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn ultraListViewSubItemColumn1 = new Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SubItemColumn 0");
            Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn ultraListViewSubItemColumn2 = new Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("FieldValue");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Band 1");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name", 0);
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand2 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Band 1", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Band 2");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ProfileID", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ArchiveID", 1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name", 2);
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand3 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Band 2", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Band 3");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("BatchID", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ProfileID", 1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name", 2);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ScanDateTime", 3);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Status", 4);
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand4 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Band 3", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Band 4");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DocumentID", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("BatchID", 1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name", 2);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn17 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Status", 3);
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand5 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Band 4", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn18 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PageID", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn19 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DocumentID", 1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn20 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name", 2);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn21 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Status", 3);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn22 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Icon", 4);
            Infragistics.Win.UltraWinGrid.ColScrollRegion colScrollRegion1 = new Infragistics.Win.UltraWinGrid.ColScrollRegion(791);
            Infragistics.Win.UltraWinGrid.ColScrollRegion colScrollRegion2 = new Infragistics.Win.UltraWinGrid.ColScrollRegion(-7);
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
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.OptionSet optionSet1 = new Infragistics.Win.UltraWinToolbars.OptionSet("ProfileSettings");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mnMainMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool9 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool10 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnProcessingTasks");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool11 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnConfiguration");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool12 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnHelp");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar2 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mainToolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool236 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiServerConfiguration");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool237 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConfigureDocumentSets");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool238 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConfigureScanProfiles");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool239 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConfigureScanSource");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool16 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool(" tbChangeEnv");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar3 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("batchToolbar");
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool3 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("cboGroupBy");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiThumbnailImages", "");
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool4 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("cboThumbnailSize");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool240 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRefreshBatches");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiDocumentTagData", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool3 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiOnlyDisplayFrontPage", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool241 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRenameBatch");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool242 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteBatch");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool243 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiViewBatchReport");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool244 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAppendToBatch");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool245 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSecureCurrentBatch");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool246 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAccessCurrentBatch");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool247 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAddPage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool248 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRenameDocument");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool249 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteDocument");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool250 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAdjustNumberOfPages");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool251 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRelegateToPreviousDocument");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool252 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeletePage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool253 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteSide");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool254 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCutPage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool255 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPastePage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool256 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConvertToDocument");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool257 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConvertToBatchHeader");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool258 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiViewImage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool259 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRescanPage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool260 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiInvalidateImage");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar4 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbmScanWizardToolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool261 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiScanProperties");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool262 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDefaultTagSetting");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool263 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDocumentPageCountEntry");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool264 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiScanImage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool265 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAdjustDocumentPageCount");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool266 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiImageReview");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool267 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiTagValidation");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool268 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiExport");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool269 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiUndo");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar5 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("activeSourceToolbar");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool4 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiActiveScanSource1", "");
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool5 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("cboScanSources1");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool5 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiActiveScanSource2", "");
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool6 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("cboScanSources2");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar6 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbmOneClickToolbar");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool13 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool270 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRefreshBatches");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool271 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSecureBatches");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool272 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool14 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnProcessingTasks");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool273 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSelectScanSourceAndProfile");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool15 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnHelp");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool274 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAbout");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool275 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniHelpContents");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool276 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCurrentStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool277 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool278 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool279 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool280 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool281 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniEnterSupportMode");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool282 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniResetToolbars");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool283 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool284 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAbout");
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool285 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool286 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool287 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeLanguage");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool16 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnConfiguration");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool17 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("mnConfigureDbScanner");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool18 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("mnConfigureScanProfiles");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool19 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("mnConfigureImageSources ");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool20 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("mniConfigureDocumentSets");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool288 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeleteStaleLocks");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool6 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniDisplayTagData", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool289 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiThumbnails");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool17 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("tbiArrangeIconsBy");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool290 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAbortScan");
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool291 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRefreshBatches");
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool292 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSinglePage");
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool293 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiProcessBatch");
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.LabelTool labelTool1 = new Infragistics.Win.UltraWinToolbars.LabelTool("mniAutoValidate");
            Infragistics.Win.UltraWinToolbars.LabelTool labelTool2 = new Infragistics.Win.UltraWinToolbars.LabelTool("mniExport");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool294 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniFileLocations");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool295 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniOptions");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool296 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiImportBatch");
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool297 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiViewBatch");
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool21 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("mniAdjustExpectedDocuments");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool298 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAdjustExpectedDocuments");
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool299 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiMarkChecked");
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool22 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("mnScannerSetUp");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool300 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniScannerPageSetup1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool301 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniBarcode1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool302 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniStorageFormat1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool303 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniLoadScannerSettings1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool304 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSaveScannerSettings1");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool23 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("mniObtainImages");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool7 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniScanDocuments", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool8 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniFileImport ", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool9 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniScanDocuments", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool10 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniFileImport ", "");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool24 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("mnImageOptions ");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool305 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeskew1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool306 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniBlackBorderRemoval1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool307 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeshade1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool308 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDespeckle1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool309 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniEdgeEnhance1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool310 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniLineRemoval1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool311 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniStreakRemoval1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool312 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniEnterSupportMode");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool313 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAddBatch");
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool314 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiViewBatchReport");
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool315 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAppendToBatch");
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool316 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAddPage");
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool317 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiMarkUnchecked");
            Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool318 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiValidateAuto");
            Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool319 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiValidateManual");
            Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool25 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("mnConfigureDbScanner");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool320 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniServerSetUp");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool321 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniFileLocations");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool322 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniOptions");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool323 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDbArchiveServerName");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool324 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniServerSetUp");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool26 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("mnConfigureImageSources ");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool18 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnDefineSources");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool19 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnAssignProfileToSource");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool325 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniManageSource");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool326 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeskew1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool327 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniBlackBorderRemoval1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool328 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeshade1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool329 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDespeckle1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool330 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniEdgeEnhance1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool331 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniLineRemoval1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool332 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniStreakRemoval1");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool27 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("mnConfigureScanProfiles");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool333 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAddEditLocalScanProfile");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool334 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAddEditGlobalScanProfile");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool335 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAddEditLocalScanProfile");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool336 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeleteStaleLocks");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool337 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool338 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSelectInputSources");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool20 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnProcessExistingDocuments");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool339 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCheckImageQuality");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool340 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniValidateTagData");
            Infragistics.Win.UltraWinToolbars.LabelTool labelTool3 = new Infragistics.Win.UltraWinToolbars.LabelTool("mniExport");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool341 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniManageDocumentsAndBatches");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool342 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCheckImageQuality");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool343 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniValidateTagData");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool344 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiScanBatch");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool28 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool(" tbChangeEnv");
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool345 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCurrentStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool346 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool347 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool348 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool349 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool350 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCurrentStatus");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool351 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiChangeEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool352 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiChangeUser");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool353 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiChangePassword");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool354 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiChangeLanguage");
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool7 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("cboScanSources2");
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueList valueList3 = new Infragistics.Win.ValueList(0);
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool8 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("cboScanSources1");
            Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueList valueList4 = new Infragistics.Win.ValueList(0);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool355 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiServerConfiguration");
            Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool356 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConfigureScanProfiles");
            Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool357 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConfigureDocumentSets");
            Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool358 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRenameBatch");
            Infragistics.Win.Appearance appearance41 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool359 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteBatch");
            Infragistics.Win.Appearance appearance42 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool360 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSecureCurrentBatch");
            Infragistics.Win.Appearance appearance43 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool11 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniFileImportSource", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool361 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAddEditGlobalScanProfile");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool362 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniImportGlobalScanProfile");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool363 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniScanProfileDetails");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool12 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiScanDocuments", "");
            Infragistics.Win.Appearance appearance44 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool13 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiFileImport", "");
            Infragistics.Win.Appearance appearance45 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool364 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAccessCurrentBatch");
            Infragistics.Win.Appearance appearance46 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool365 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRenameDocument");
            Infragistics.Win.Appearance appearance47 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool366 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteDocument");
            Infragistics.Win.Appearance appearance48 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool367 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAdjustNumberOfPages");
            Infragistics.Win.Appearance appearance49 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool368 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRelegateToPreviousDocument");
            Infragistics.Win.Appearance appearance50 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool369 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiViewDocumentReport");
            Infragistics.Win.Appearance appearance51 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool370 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeletePage");
            Infragistics.Win.Appearance appearance52 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool371 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCutPage");
            Infragistics.Win.Appearance appearance53 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool372 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPastePage");
            Infragistics.Win.Appearance appearance54 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool373 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConvertToDocument");
            Infragistics.Win.Appearance appearance55 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool374 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiViewImage");
            Infragistics.Win.Appearance appearance56 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool375 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRescanPage");
            Infragistics.Win.Appearance appearance57 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool376 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiInvalidateImage");
            Infragistics.Win.Appearance appearance58 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool377 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSwitchPageSides");
            Infragistics.Win.Appearance appearance59 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool9 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("cboGroupBy");
            Infragistics.Win.Appearance appearance60 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueList valueList5 = new Infragistics.Win.ValueList(0);
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool14 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiThumbnailImages", "");
            Infragistics.Win.Appearance appearance61 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool378 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiOneClickProcessing");
            Infragistics.Win.Appearance appearance62 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool379 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiStartScanWizard");
            Infragistics.Win.Appearance appearance63 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool380 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRefreshBatches");
            Infragistics.Win.Appearance appearance64 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool381 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSecureBatches");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool382 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCurrentStatus");
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool10 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("cboObtainImagesBy");
            Infragistics.Win.Appearance appearance65 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueList valueList6 = new Infragistics.Win.ValueList(0);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool383 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConvertToBatchHeader");
            Infragistics.Win.Appearance appearance66 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool384 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiProfile2");
            Infragistics.Win.Appearance appearance67 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool11 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("cboThumbnailSize");
            Infragistics.Win.Appearance appearance68 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueList valueList7 = new Infragistics.Win.ValueList(0);
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool385 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonTool1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool386 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiConfigureScanSource");
            Infragistics.Win.Appearance appearance69 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool15 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiActiveScanSource1", "");
            Infragistics.Win.Appearance appearance70 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool21 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mniSelectImageSource1 ");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool22 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mniSelectImageSource2");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool23 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnDefineSources");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool387 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDefineSource1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool388 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDefineSource2");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool24 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnAssignProfileToSource");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool389 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAssignProfileToSource1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool390 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAssignProfileToSource2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool391 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDefineSource1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool392 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDefineSource2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool393 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAssignProfileToSource1");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool394 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAssignProfileToSource2");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool25 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnConfigureSource1");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool26 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnConfigureSource2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool395 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniScannerPageSetup2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool396 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniBarcode2");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool27 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnImageEnhancementOptions2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool397 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeskew2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool398 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniBlackBorderRemoval2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool399 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeshade2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool400 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDespeckle2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool401 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniEdgeEnhance2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool402 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniLineRemoval2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool403 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniStreakRemoval2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool404 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniStorageFormat2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool405 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniLoadScannerSettings2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool406 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSaveScannerSettings2");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool16 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniDisplayTagData", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool17 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiDocumentTagData", "");
            Infragistics.Win.Appearance appearance71 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool18 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiActiveScanSource2", "");
            Infragistics.Win.Appearance appearance72 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool407 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeskew2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool408 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniBlackBorderRemoval2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool409 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeshade2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool410 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDespeckle2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool411 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniEdgeEnhance2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool412 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniLineRemoval2");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool413 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniStreakRemoval2");
            Infragistics.Win.UltraWinToolbars.PopupGalleryTool popupGalleryTool29 = new Infragistics.Win.UltraWinToolbars.PopupGalleryTool("mniConfigureDocumentSets");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool414 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniConfigLocalDocumentSet");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool415 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniConfigGlobalDocumentSet");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool416 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniConfigLocalDocumentSet");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool417 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniConfigGlobalDocumentSet");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool418 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSelectScanSourceAndProfile");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool419 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiFirstPageOfNewDocument");
            Infragistics.Win.Appearance appearance73 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool420 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDemoteDocumentHeader");
            Infragistics.Win.Appearance appearance74 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool421 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteSide");
            Infragistics.Win.Appearance appearance75 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool19 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("tbiOnlyDisplayFrontPage", "");
            Infragistics.Win.Appearance appearance76 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool422 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiUndo");
            Infragistics.Win.Appearance appearance77 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance78 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool423 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniManageSource");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool424 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiImageReview");
            Infragistics.Win.Appearance appearance79 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance80 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool425 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiScanImage");
            Infragistics.Win.Appearance appearance81 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance82 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool426 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDocumentPageCountEntry");
            Infragistics.Win.Appearance appearance83 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance84 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool427 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDefaultTagSetting");
            Infragistics.Win.Appearance appearance85 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance86 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool428 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiScanProperties");
            Infragistics.Win.Appearance appearance87 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance88 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool429 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAdjustDocumentPageCount");
            Infragistics.Win.Appearance appearance89 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance90 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool430 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiTagValidation");
            Infragistics.Win.Appearance appearance91 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance92 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool431 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiExport");
            Infragistics.Win.Appearance appearance93 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance94 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool432 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniResetToolbars");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool433 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniHelpContents");
            Infragistics.Win.UltraWinDock.DockAreaPane dockAreaPane1 = new Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedBottom, new System.Guid("eb34937c-797c-4bc9-a385-c21cc50e6b77"));
            Infragistics.Win.UltraWinDock.DockableControlPane dockableControlPane1 = new Infragistics.Win.UltraWinDock.DockableControlPane(new System.Guid("20b9b64f-1a4b-4ace-b663-f2bec59f14f5"), new System.Guid("f7d95f05-4598-4948-a5d7-07d9182daf5f"), 0, new System.Guid("eb34937c-797c-4bc9-a385-c21cc50e6b77"), 0);
            Infragistics.Win.UltraWinDock.DockAreaPane dockAreaPane2 = new Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedRight, new System.Guid("dc38720f-1de1-4f99-a321-81751a9364b1"));
            Infragistics.Win.UltraWinDock.DockableControlPane dockableControlPane2 = new Infragistics.Win.UltraWinDock.DockableControlPane(new System.Guid("a30958c7-9c15-4ae4-bdf4-f89dc58bc027"), new System.Guid("83f7b3a0-2277-4466-9b24-c4fea3ef892c"), 0, new System.Guid("dc38720f-1de1-4f99-a321-81751a9364b1"), 0);
            Infragistics.Win.UltraWinDock.DockAreaPane dockAreaPane3 = new Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedTop, new System.Guid("7e9a7a9a-0409-44db-893b-a3ded51e9114"));
            Infragistics.Win.UltraWinDock.DockableControlPane dockableControlPane7 = new Infragistics.Win.UltraWinDock.DockableControlPane(new System.Guid("cff36c47-3e36-4562-825b-6cb8918df8b1"), new System.Guid("00000000-0000-0000-0000-000000000000"), -1, new System.Guid("7e9a7a9a-0409-44db-893b-a3ded51e9114"), -1);
            Infragistics.Win.UltraWinDock.DockAreaPane dockAreaPane4 = new Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedLeft, new System.Guid("83f7b3a0-2277-4466-9b24-c4fea3ef892c"));
            Infragistics.Win.UltraWinDock.DockAreaPane dockAreaPane5 = new Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedLeft, new System.Guid("f7d95f05-4598-4948-a5d7-07d9182daf5f"));
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
            this.panelThumbnails = new Infragistics.Win.Misc.UltraPanel();
            this.lvwDetail = new Infragistics.Win.UltraWinListView.UltraListView();
            this.panelTagData = new Infragistics.Win.Misc.UltraPanel();
            this.lvTagData = new Infragistics.Win.UltraWinListView.UltraListView();
            this.panelDocuments = new Infragistics.Win.Misc.UltraPanel();
            this.gridMain = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this._DocumentTypeForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.tbmMainToolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._DocumentTypeForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._DocumentTypeForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._DocumentTypeForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.statusBar = new Infragistics.Win.UltraWinStatusBar.UltraStatusBar();
            this.ctxThumbnailImages = new Infragistics.Win.IGControls.IGContextMenu();
            this.ctxGrid = new Infragistics.Win.IGControls.IGContextMenu();
            this.ultraDockManager1 = new Infragistics.Win.UltraWinDock.UltraDockManager(this.components);
            this._frmMainUnpinnedTabAreaLeft = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
            this._frmMainUnpinnedTabAreaRight = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
            this._frmMainUnpinnedTabAreaTop = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
            this._frmMainUnpinnedTabAreaBottom = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
            this._frmMainAutoHideControl = new Infragistics.Win.UltraWinDock.AutoHideControl();
            this.windowDockingArea3 = new Infragistics.Win.UltraWinDock.WindowDockingArea();
            this.dockableWindow3 = new Infragistics.Win.UltraWinDock.DockableWindow();
            this.dockableWindow2 = new Infragistics.Win.UltraWinDock.DockableWindow();
            this.dockableWindow1 = new Infragistics.Win.UltraWinDock.DockableWindow();
            this.windowDockingArea4 = new Infragistics.Win.UltraWinDock.WindowDockingArea();
            this.windowDockingArea2 = new Infragistics.Win.UltraWinDock.WindowDockingArea();
            this.windowDockingArea1 = new Infragistics.Win.UltraWinDock.WindowDockingArea();
            this.windowDockingArea6 = new Infragistics.Win.UltraWinDock.WindowDockingArea();
            this.dbImageAcquire1 = new DbAcquire.DbImageAcquire(this.components);
            this.panelThumbnails.ClientArea.SuspendLayout();
            this.panelThumbnails.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.lvwDetail)).BeginInit();
            this.panelTagData.ClientArea.SuspendLayout();
            this.panelTagData.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.lvTagData)).BeginInit();
            this.panelDocuments.ClientArea.SuspendLayout();
            this.panelDocuments.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridMain)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbmMainToolbar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraDockManager1)).BeginInit();
            this.windowDockingArea3.SuspendLayout();
            this.dockableWindow3.SuspendLayout();
            this.dockableWindow2.SuspendLayout();
            this.dockableWindow1.SuspendLayout();
            this.windowDockingArea4.SuspendLayout();
            this.windowDockingArea2.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelThumbnails
            // 
            // 
            // panelThumbnails.ClientArea
            // 
            this.panelThumbnails.ClientArea.Controls.Add(this.lvwDetail);
            this.panelThumbnails.Location = new System.Drawing.Point(0, 18);
            this.panelThumbnails.Name = "panelThumbnails";
            this.panelThumbnails.Size = new System.Drawing.Size(1184, 199);
            this.panelThumbnails.TabIndex = 34;
            // 
            // lvwDetail
            // 
            this.lvwDetail.AllowDrop = true;
            this.lvwDetail.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvwDetail.Location = new System.Drawing.Point(0, 0);
            this.lvwDetail.Name = "lvwDetail";
            ultraListViewSubItemColumn1.Key = "SubItemColumn 0";
            this.lvwDetail.SubItemColumns.AddRange(new Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn[] {
            ultraListViewSubItemColumn1});
            this.lvwDetail.Size = new System.Drawing.Size(1184, 199);
            this.lvwDetail.TabIndex = 2;
            this.lvwDetail.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details;
            this.lvwDetail.Visible = false;
            this.lvwDetail.DoubleClick += new System.EventHandler(this.lvwDetail_DoubleClick);
            this.lvwDetail.ItemSelectionChanged += new Infragistics.Win.UltraWinListView.ItemSelectionChangedEventHandler(this.lvwDetail_ItemSelectionChanged);
            this.lvwDetail.MouseDown += new System.Windows.Forms.MouseEventHandler(this.lvwDetail_MouseDown);
            // 
            // panelTagData
            // 
            // 
            // panelTagData.ClientArea
            // 
            this.panelTagData.ClientArea.Controls.Add(this.lvTagData);
            this.panelTagData.Location = new System.Drawing.Point(0, 18);
            this.panelTagData.Name = "panelTagData";
            this.panelTagData.Size = new System.Drawing.Size(386, 353);
            this.panelTagData.TabIndex = 30;
            // 
            // lvTagData
            // 
            this.lvTagData.AllowDrop = true;
            this.lvTagData.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvTagData.Location = new System.Drawing.Point(0, 0);
            this.lvTagData.MainColumn.Key = "FieldName";
            this.lvTagData.MainColumn.Text = "Field Name";
            this.lvTagData.Name = "lvTagData";
            ultraListViewSubItemColumn2.Key = "FieldValue";
            ultraListViewSubItemColumn2.Text = "Field Value";
            this.lvTagData.SubItemColumns.AddRange(new Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn[] {
            ultraListViewSubItemColumn2});
            this.lvTagData.Size = new System.Drawing.Size(386, 353);
            this.lvTagData.TabIndex = 3;
            this.lvTagData.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List;
            this.lvTagData.ViewSettingsDetails.AutoFitColumns = Infragistics.Win.UltraWinListView.AutoFitColumns.ResizeAllColumns;
            this.lvTagData.ViewSettingsDetails.FullRowSelect = true;
            this.lvTagData.ViewSettingsDetails.ImageSize = new System.Drawing.Size(0, 0);
            this.lvTagData.Visible = false;
            // 
            // panelDocuments
            // 
            // 
            // panelDocuments.ClientArea
            // 
            this.panelDocuments.ClientArea.Controls.Add(this.gridMain);
            this.panelDocuments.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelDocuments.Location = new System.Drawing.Point(0, 18);
            this.panelDocuments.Name = "panelDocuments";
            this.panelDocuments.Size = new System.Drawing.Size(793, 353);
            this.panelDocuments.TabIndex = 32;
            // 
            // gridMain
            // 
            this.gridMain.AllowDrop = true;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.gridMain.DisplayLayout.Appearance = appearance5;
            this.gridMain.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            ultraGridColumn1.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn1.Header.VisiblePosition = 1;
            ultraGridColumn1.Width = 753;
            ultraGridColumn2.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn2.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn2.Header.Caption = "Table Name";
            ultraGridColumn2.Header.VisiblePosition = 0;
            ultraGridColumn2.Width = 38;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2});
            ultraGridBand2.ColHeadersVisible = false;
            ultraGridColumn3.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn3.Header.VisiblePosition = 3;
            ultraGridColumn3.Width = 330;
            ultraGridColumn4.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn4.Header.VisiblePosition = 0;
            ultraGridColumn4.Hidden = true;
            ultraGridColumn4.Width = 368;
            ultraGridColumn5.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn5.Header.VisiblePosition = 1;
            ultraGridColumn5.Hidden = true;
            ultraGridColumn5.Width = 66;
            ultraGridColumn6.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn6.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn6.Header.Caption = "Profile Name";
            ultraGridColumn6.Header.VisiblePosition = 2;
            ultraGridColumn6.Width = 461;
            ultraGridBand2.Columns.AddRange(new object[] {
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6});
            ultraGridBand2.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            ultraGridColumn7.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn7.Header.VisiblePosition = 5;
            ultraGridColumn7.Width = 113;
            ultraGridColumn8.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn8.Header.VisiblePosition = 0;
            ultraGridColumn8.Hidden = true;
            ultraGridColumn8.Width = 213;
            ultraGridColumn9.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn9.Header.VisiblePosition = 1;
            ultraGridColumn9.Hidden = true;
            ultraGridColumn9.Width = 73;
            ultraGridColumn10.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn10.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn10.Header.Caption = "Batch Name";
            ultraGridColumn10.Header.VisiblePosition = 2;
            ultraGridColumn10.Width = 199;
            ultraGridColumn11.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn11.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn11.Header.Caption = "Scan Date/Time";
            ultraGridColumn11.Header.VisiblePosition = 3;
            ultraGridColumn11.Width = 479;
            ultraGridColumn12.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn12.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn12.Header.VisiblePosition = 4;
            ultraGridColumn12.Hidden = true;
            ultraGridColumn12.Width = 201;
            ultraGridBand3.Columns.AddRange(new object[] {
            ultraGridColumn7,
            ultraGridColumn8,
            ultraGridColumn9,
            ultraGridColumn10,
            ultraGridColumn11,
            ultraGridColumn12});
            ultraGridBand4.ColHeadersVisible = false;
            ultraGridColumn13.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn13.Header.VisiblePosition = 4;
            ultraGridColumn13.Width = 113;
            ultraGridColumn14.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn14.Header.VisiblePosition = 0;
            ultraGridColumn14.Hidden = true;
            ultraGridColumn14.Width = 242;
            ultraGridColumn15.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn15.Header.VisiblePosition = 1;
            ultraGridColumn15.Hidden = true;
            ultraGridColumn15.Width = 97;
            ultraGridColumn16.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn16.Header.Caption = "Document Name";
            ultraGridColumn16.Header.VisiblePosition = 2;
            ultraGridColumn16.Width = 199;
            ultraGridColumn17.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn17.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn17.Header.VisiblePosition = 3;
            ultraGridColumn17.Width = 479;
            ultraGridBand4.Columns.AddRange(new object[] {
            ultraGridColumn13,
            ultraGridColumn14,
            ultraGridColumn15,
            ultraGridColumn16,
            ultraGridColumn17});
            ultraGridColumn18.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn18.Header.VisiblePosition = 0;
            ultraGridColumn18.Hidden = true;
            ultraGridColumn18.Width = 278;
            ultraGridColumn19.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn19.Header.VisiblePosition = 1;
            ultraGridColumn19.Hidden = true;
            ultraGridColumn19.Width = 138;
            ultraGridColumn20.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn20.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn20.Header.Caption = "Page Name";
            ultraGridColumn20.Header.VisiblePosition = 2;
            ultraGridColumn20.Width = 262;
            ultraGridColumn21.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn21.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn21.Header.VisiblePosition = 4;
            ultraGridColumn21.Width = 202;
            ultraGridColumn22.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn22.Header.Caption = "";
            ultraGridColumn22.Header.VisiblePosition = 3;
            ultraGridColumn22.Width = 327;
            ultraGridBand5.Columns.AddRange(new object[] {
            ultraGridColumn18,
            ultraGridColumn19,
            ultraGridColumn20,
            ultraGridColumn21,
            ultraGridColumn22});
            this.gridMain.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.gridMain.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
            this.gridMain.DisplayLayout.BandsSerializer.Add(ultraGridBand3);
            this.gridMain.DisplayLayout.BandsSerializer.Add(ultraGridBand4);
            this.gridMain.DisplayLayout.BandsSerializer.Add(ultraGridBand5);
            this.gridMain.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gridMain.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.gridMain.DisplayLayout.ColScrollRegions.Add(colScrollRegion1);
            this.gridMain.DisplayLayout.ColScrollRegions.Add(colScrollRegion2);
            appearance6.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance6.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance6.BorderColor = System.Drawing.SystemColors.Window;
            this.gridMain.DisplayLayout.GroupByBox.Appearance = appearance6;
            appearance7.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gridMain.DisplayLayout.GroupByBox.BandLabelAppearance = appearance7;
            this.gridMain.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance8.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance8.BackColor2 = System.Drawing.SystemColors.Control;
            appearance8.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance8.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gridMain.DisplayLayout.GroupByBox.PromptAppearance = appearance8;
            this.gridMain.DisplayLayout.MaxColScrollRegions = 1;
            this.gridMain.DisplayLayout.MaxRowScrollRegions = 1;
            appearance9.BackColor = System.Drawing.SystemColors.Window;
            appearance9.ForeColor = System.Drawing.SystemColors.ControlText;
            this.gridMain.DisplayLayout.Override.ActiveCellAppearance = appearance9;
            appearance10.BackColor = System.Drawing.SystemColors.Highlight;
            appearance10.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.gridMain.DisplayLayout.Override.ActiveRowAppearance = appearance10;
            this.gridMain.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.gridMain.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
            this.gridMain.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.gridMain.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            this.gridMain.DisplayLayout.Override.CardAreaAppearance = appearance11;
            appearance12.BorderColor = System.Drawing.Color.Silver;
            appearance12.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.gridMain.DisplayLayout.Override.CellAppearance = appearance12;
            this.gridMain.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            this.gridMain.DisplayLayout.Override.CellPadding = 0;
            this.gridMain.DisplayLayout.Override.FilterClearButtonLocation = Infragistics.Win.UltraWinGrid.FilterClearButtonLocation.Row;
            this.gridMain.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;
            appearance13.BackColor = System.Drawing.SystemColors.Control;
            appearance13.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance13.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance13.BorderColor = System.Drawing.SystemColors.Window;
            this.gridMain.DisplayLayout.Override.GroupByRowAppearance = appearance13;
            appearance14.TextHAlignAsString = "Left";
            this.gridMain.DisplayLayout.Override.HeaderAppearance = appearance14;
            this.gridMain.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.gridMain.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance15.BackColor = System.Drawing.SystemColors.Window;
            appearance15.BorderColor = System.Drawing.Color.Silver;
            this.gridMain.DisplayLayout.Override.RowAppearance = appearance15;
            this.gridMain.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance16.BackColor = System.Drawing.SystemColors.ControlLight;
            this.gridMain.DisplayLayout.Override.TemplateAddRowAppearance = appearance16;
            this.gridMain.DisplayLayout.Override.WrapHeaderText = Infragistics.Win.DefaultableBoolean.True;
            this.gridMain.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.gridMain.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.gridMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridMain.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gridMain.Location = new System.Drawing.Point(0, 0);
            this.gridMain.Name = "gridMain";
            this.gridMain.Size = new System.Drawing.Size(793, 353);
            this.gridMain.TabIndex = 15;
            this.gridMain.Text = "UltraGrid1";
            this.gridMain.Visible = false;
            this.gridMain.MouseDown += new System.Windows.Forms.MouseEventHandler(this.gridMain_MouseDown);
            this.gridMain.ClickCell += new Infragistics.Win.UltraWinGrid.ClickCellEventHandler(this.gridMain_ClickCell);
            this.gridMain.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.gridMain_InitializeRow);
            this.gridMain.BeforeRowExpanded += new Infragistics.Win.UltraWinGrid.CancelableRowEventHandler(this.gridMain_BeforeRowExpanded);
            this.gridMain.SelectionDrag += new System.ComponentModel.CancelEventHandler(this.gridMain_SelectionDrag);
            this.gridMain.DoubleClickCell += new Infragistics.Win.UltraWinGrid.DoubleClickCellEventHandler(this.gridMain_DoubleClickCell);
            this.gridMain.AfterSelectChange += new Infragistics.Win.UltraWinGrid.AfterSelectChangeEventHandler(this.gridMain_AfterSelectChange);
            // 
            // _DocumentTypeForm_Toolbars_Dock_Area_Top
            // 
            this._DocumentTypeForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._DocumentTypeForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._DocumentTypeForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._DocumentTypeForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._DocumentTypeForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._DocumentTypeForm_Toolbars_Dock_Area_Top.Name = "_DocumentTypeForm_Toolbars_Dock_Area_Top";
            this._DocumentTypeForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(1184, 148);
            this._DocumentTypeForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.tbmMainToolbar;
            // 
            // tbmMainToolbar
            // 
            this.tbmMainToolbar.DesignerFlags = 1;
            this.tbmMainToolbar.DockWithinContainer = this;
            this.tbmMainToolbar.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.tbmMainToolbar.OptionSets.AddRange(new Infragistics.Win.UltraWinToolbars.OptionSet[] {
            optionSet1});
            this.tbmMainToolbar.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.Move;
            this.tbmMainToolbar.ShowFullMenusDelay = 500;
            this.tbmMainToolbar.ShowQuickCustomizeButton = false;
            this.tbmMainToolbar.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1,
            ultraToolbar2,
            ultraToolbar3,
            ultraToolbar4,
            ultraToolbar5,
            ultraToolbar6});
            // 
            // mnMainMenu
            // 
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.FloatingSize = new System.Drawing.Size(323, 24);
            ultraToolbar1.IsMainMenuBar = true;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool9,
            popupMenuTool10,
            popupMenuTool11,
            popupMenuTool12});
            ultraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
            ultraToolbar1.ShowInToolbarList = false;
            ultraToolbar1.Text = "mnMainMenu";
            // mainToolbar
            // 
            ultraToolbar2.DockedColumn = 0;
            ultraToolbar2.DockedRow = 1;
            buttonTool236.InstanceProps.IsFirstInGroup = true;
            ultraToolbar2.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool236,
            buttonTool237,
            buttonTool238,
            buttonTool239,
            popupGalleryTool16});
            ultraToolbar2.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar2.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar2.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
            ultraToolbar2.ShowInToolbarList = false;
            ultraToolbar2.Text = "Configuration Settings Toolbar";
            // batchToolbar
            // 
            ultraToolbar3.DockedColumn = 0;
            ultraToolbar3.DockedRow = 3;
            ultraToolbar3.FloatingLocation = new System.Drawing.Point(-127, 801);
            ultraToolbar3.FloatingSize = new System.Drawing.Size(1389, 84);
            comboBoxTool3.InstanceProps.Width = 265;
            comboBoxTool4.InstanceProps.Width = 266;
            buttonTool240.InstanceProps.IsFirstInGroup = true;
            buttonTool241.InstanceProps.IsFirstInGroup = true;
            buttonTool247.InstanceProps.IsFirstInGroup = true;
            buttonTool258.InstanceProps.IsFirstInGroup = true;
            ultraToolbar3.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            comboBoxTool3,
            stateButtonTool1,
            comboBoxTool4,
            buttonTool240,
            stateButtonTool2,
            stateButtonTool3,
            buttonTool241,
            buttonTool242,
            buttonTool243,
            buttonTool244,
            buttonTool245,
            buttonTool246,
            buttonTool247,
            buttonTool248,
            buttonTool249,
            buttonTool250,
            buttonTool251,
            buttonTool252,
            buttonTool253,
            buttonTool254,
            buttonTool255,
            buttonTool256,
            buttonTool257,
            buttonTool258,
            buttonTool259,
            buttonTool260});
            ultraToolbar3.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar3.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
            ultraToolbar3.Text = "Main Toolbar";
            // tbmScanWizardToolbar
            // 
            ultraToolbar4.DockedColumn = 1;
            ultraToolbar4.DockedRow = 1;
            ultraToolbar4.FloatingLocation = new System.Drawing.Point(648, 417);
            ultraToolbar4.FloatingSize = new System.Drawing.Size(378, 64);
            buttonTool261.InstanceProps.IsFirstInGroup = true;
            ultraToolbar4.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool261,
            buttonTool262,
            buttonTool263,
            buttonTool264,
            buttonTool265,
            buttonTool266,
            buttonTool267,
            buttonTool268,
            buttonTool269});
            ultraToolbar4.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar4.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
            ultraToolbar4.Text = "Scan Wizard Toolbar";
            // activeSourceToolbar
            // 
            ultraToolbar5.DockedColumn = 0;
            ultraToolbar5.DockedRow = 2;
            comboBoxTool5.InstanceProps.Width = 450;
            stateButtonTool5.InstanceProps.IsFirstInGroup = true;
            comboBoxTool6.InstanceProps.Width = 450;
            ultraToolbar5.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            stateButtonTool4,
            comboBoxTool5,
            stateButtonTool5,
            comboBoxTool6});
            ultraToolbar5.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar5.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
            ultraToolbar5.Text = "Scan Sources Toolbar";
            // tbmOneClickToolbar
            // 
            ultraToolbar6.DockedColumn = 2;
            ultraToolbar6.DockedRow = 1;
            ultraToolbar6.FloatingLocation = new System.Drawing.Point(189, 345);
            ultraToolbar6.FloatingSize = new System.Drawing.Size(102, 22);
            ultraToolbar6.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar6.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar6.Settings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            ultraToolbar6.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
            ultraToolbar6.Text = "One Click Toolbar";
            // tbmMainToolbar
            // 
            this.tbmMainToolbar.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.tbmMainToolbar.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.True;
            popupMenuTool13.SharedPropsInternal.Caption = "&File";
            buttonTool270.InstanceProps.IsFirstInGroup = true;
            buttonTool271.InstanceProps.IsFirstInGroup = true;
            buttonTool272.InstanceProps.IsFirstInGroup = true;
            popupMenuTool13.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool270,
            buttonTool271,
            buttonTool272});
            popupMenuTool14.SharedPropsInternal.Caption = "&Processing";
            popupMenuTool14.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool14.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool273});
            popupMenuTool15.SharedPropsInternal.Caption = "&Help";
            buttonTool275.InstanceProps.IsFirstInGroup = true;
            buttonTool276.InstanceProps.IsFirstInGroup = true;
            buttonTool281.InstanceProps.IsFirstInGroup = true;
            popupMenuTool15.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool274,
            buttonTool275,
            buttonTool276,
            buttonTool277,
            buttonTool278,
            buttonTool279,
            buttonTool280,
            buttonTool281,
            buttonTool282});
            appearance17.Image = ((object)(resources.GetObject("appearance67.Image")));
            buttonTool283.SharedPropsInternal.AppearancesSmall.Appearance = appearance17;
            buttonTool283.SharedPropsInternal.Caption = "&Exit";
            buttonTool283.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.AltF4;
            appearance18.Image = ((object)(resources.GetObject("appearance69.Image")));
            buttonTool284.SharedPropsInternal.AppearancesSmall.Appearance = appearance18;
            buttonTool284.SharedPropsInternal.Caption = "&About";
            buttonTool285.SharedPropsInternal.Caption = "Change &Password";
            buttonTool286.SharedPropsInternal.Caption = "Change &Environment";
            buttonTool287.SharedPropsInternal.Caption = "Change &Language";
            popupMenuTool16.SharedPropsInternal.Caption = "&Configuration";
            buttonTool288.InstanceProps.IsFirstInGroup = true;
            stateButtonTool6.InstanceProps.IsFirstInGroup = true;
            popupMenuTool16.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupGalleryTool17,
            popupGalleryTool18,
            popupGalleryTool19,
            popupGalleryTool20,
            buttonTool288,
            stateButtonTool6});
            buttonTool289.SharedPropsInternal.Caption = "Thumbnails";
            popupMenuTool17.Checked = true;
            popupMenuTool17.SharedPropsInternal.Caption = "Arrange Icon By";
            appearance19.Image = ((object)(resources.GetObject("appearance15.Image")));
            buttonTool290.SharedPropsInternal.AppearancesLarge.Appearance = appearance19;
            buttonTool290.SharedPropsInternal.Caption = "Abort scan or disk import";
            appearance20.Image = ((object)(resources.GetObject("appearance27.Image")));
            buttonTool291.SharedPropsInternal.AppearancesLarge.Appearance = appearance20;
            buttonTool291.SharedPropsInternal.Caption = "Refresh Batch Scan Status";
            appearance21.Image = ((object)(resources.GetObject("appearance73.Image")));
            buttonTool292.SharedPropsInternal.AppearancesSmall.Appearance = appearance21;
            buttonTool292.SharedPropsInternal.Caption = "Process Single Page";
            appearance22.Image = ((object)(resources.GetObject("appearance74.Image")));
            buttonTool293.SharedPropsInternal.AppearancesSmall.Appearance = appearance22;
            buttonTool293.SharedPropsInternal.Caption = "Process Batch";
            labelTool1.SharedPropsInternal.Caption = "Auto &Validate";
            labelTool2.SharedPropsInternal.Caption = "&Export";
            buttonTool294.SharedPropsInternal.Caption = "File &Locations";
            buttonTool295.SharedPropsInternal.Caption = "&Options";
            appearance23.Image = ((object)(resources.GetObject("appearance75.Image")));
            buttonTool296.SharedPropsInternal.AppearancesSmall.Appearance = appearance23;
            buttonTool296.SharedPropsInternal.Caption = "Import Batch";
            appearance24.Image = ((object)(resources.GetObject("appearance23.Image")));
            buttonTool297.SharedPropsInternal.AppearancesLarge.Appearance = appearance24;
            buttonTool297.SharedPropsInternal.Caption = "View Batch";
            popupGalleryTool21.SharedPropsInternal.Caption = "Adjust Expected Documents";
            appearance25.Image = ((object)(resources.GetObject("appearance12.Image")));
            buttonTool298.SharedPropsInternal.AppearancesLarge.Appearance = appearance25;
            buttonTool298.SharedPropsInternal.Caption = "Adjust Expected Documents";
            appearance26.Image = ((object)(resources.GetObject("appearance11.Image")));
            buttonTool299.SharedPropsInternal.AppearancesLarge.Appearance = appearance26;
            buttonTool299.SharedPropsInternal.Caption = "Mark Checked";
            popupGalleryTool22.SharedPropsInternal.Caption = "Configure Source";
            buttonTool300.SharedPropsInternal.Caption = "Scanner Page Set&up";
            buttonTool300.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyInMenus;
            buttonTool301.SharedPropsInternal.Caption = "Bar&code ";
            buttonTool302.SharedPropsInternal.Caption = "Storage &Format ";
            buttonTool303.SharedPropsInternal.Caption = "Lo&ad Scanner Settings";
            buttonTool304.SharedPropsInternal.Caption = "Save Scanner Se&ttings";
            popupGalleryTool23.SharedPropsInternal.Caption = "Obtain Images";
            stateButtonTool7.Checked = true;
            popupGalleryTool23.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            stateButtonTool7,
            stateButtonTool8});
            stateButtonTool9.Checked = true;
            stateButtonTool9.SharedPropsInternal.Caption = "Scan &Documents";
            stateButtonTool10.SharedPropsInternal.Caption = "File &Import ";
            popupGalleryTool24.SharedPropsInternal.Caption = "Image Enhancement Options (Kofax only)";
            popupGalleryTool24.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool305,
            buttonTool306,
            buttonTool307,
            buttonTool308,
            buttonTool309,
            buttonTool310,
            buttonTool311});
            buttonTool312.SharedPropsInternal.Caption = "Enter Support &Mode";
            buttonTool312.SharedPropsInternal.Visible = false;
            appearance27.Image = ((object)(resources.GetObject("appearance22.Image")));
            buttonTool313.SharedPropsInternal.AppearancesLarge.Appearance = appearance27;
            buttonTool313.SharedPropsInternal.Caption = "Add Batch";
            appearance28.Image = ((object)(resources.GetObject("appearance24.Image")));
            buttonTool314.SharedPropsInternal.AppearancesLarge.Appearance = appearance28;
            buttonTool314.SharedPropsInternal.Caption = "View Batch Report";
            appearance29.Image = ((object)(resources.GetObject("appearance13.Image")));
            buttonTool315.SharedPropsInternal.AppearancesLarge.Appearance = appearance29;
            buttonTool315.SharedPropsInternal.Caption = "Append To Batch";
            appearance30.Image = ((object)(resources.GetObject("appearance29.Image")));
            buttonTool316.SharedPropsInternal.AppearancesLarge.Appearance = appearance30;
            buttonTool316.SharedPropsInternal.Caption = "Add Page";
            appearance31.Image = ((object)(resources.GetObject("appearance91.Image")));
            buttonTool317.SharedPropsInternal.AppearancesSmall.Appearance = appearance31;
            buttonTool317.SharedPropsInternal.Caption = "Mark Unchecked";
            appearance32.Image = ((object)(resources.GetObject("appearance92.Image")));
            buttonTool318.SharedPropsInternal.AppearancesSmall.Appearance = appearance32;
            buttonTool318.SharedPropsInternal.Caption = "Validate Auto";
            appearance33.Image = ((object)(resources.GetObject("appearance93.Image")));
            buttonTool319.SharedPropsInternal.AppearancesSmall.Appearance = appearance33;
            buttonTool319.SharedPropsInternal.Caption = "Validate Manual";
            popupGalleryTool25.SharedPropsInternal.Caption = "Configure DbScanner";
            popupGalleryTool25.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool320,
            buttonTool321,
            buttonTool322});
            buttonTool323.SharedPropsInternal.Caption = "DbArchive Server Name";
            buttonTool324.SharedPropsInternal.Caption = "&Server Settings";
            popupGalleryTool26.SharedPropsInternal.Caption = "Configure Image Sources ";
            popupGalleryTool26.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool18,
            popupMenuTool19,
            buttonTool325});
            buttonTool326.SharedPropsInternal.Caption = "&Deskew";
            buttonTool327.SharedPropsInternal.Caption = "&Black Border Removal";
            buttonTool328.SharedPropsInternal.Caption = "Des&hade";
            buttonTool329.SharedPropsInternal.Caption = "Des&peckle";
            buttonTool330.SharedPropsInternal.Caption = "&Edge Enhance";
            buttonTool331.SharedPropsInternal.Caption = "&Line Removal";
            buttonTool332.SharedPropsInternal.Caption = "&Streak Removal";
            popupGalleryTool27.SharedPropsInternal.Caption = "Configure Scan Profiles";
            popupGalleryTool27.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool333,
            buttonTool334});
            buttonTool335.SharedPropsInternal.Caption = "Add/Edit  &local scan profile(s)";
            buttonTool336.SharedPropsInternal.Caption = "&Delete Stale Locks";
            buttonTool337.SharedPropsInternal.Caption = "Change &User";
            buttonTool338.SharedPropsInternal.Caption = "Select Input &Sources";
            popupMenuTool20.SharedPropsInternal.Caption = "Process Existing Documents";
            popupMenuTool20.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool339,
            buttonTool340,
            labelTool3});
            buttonTool341.SharedPropsInternal.Caption = "&Manage Documents & Batches";
            buttonTool342.SharedPropsInternal.Caption = "&Check Image Quality";
            buttonTool343.SharedPropsInternal.Caption = "&Validate Tag Data (Auto or Manual)";
            buttonTool344.SharedPropsInternal.Caption = "Scan Batch";
            appearance34.Image = ((object)(resources.GetObject("appearance16.Image")));
            appearance35.Image = ((object)(resources.GetObject("appearance17.Image")));
            popupGalleryTool28.SharedPropsInternal.AppearancesLarge.Appearance = appearance34;
            popupGalleryTool28.SharedPropsInternal.AppearancesSmall.Appearance = appearance35;
            popupGalleryTool28.SharedPropsInternal.Caption = " ";
            popupGalleryTool28.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupGalleryTool28.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool345,
            buttonTool346,
            buttonTool347,
            buttonTool348,
            buttonTool349});
            buttonTool350.SharedPropsInternal.Caption = "Current Status";
            buttonTool351.SharedPropsInternal.Caption = "Change Environment";
            buttonTool352.SharedPropsInternal.Caption = "Change User";
            buttonTool353.SharedPropsInternal.Caption = "Change Password";
            buttonTool354.SharedPropsInternal.Caption = "Change Language";
            appearance36.FontData.BoldAsString = "True";
            comboBoxTool7.EditAppearance = appearance36;
            comboBoxTool7.SharedPropsInternal.Caption = "Scan Source 2 (Source Name A):";
            comboBoxTool7.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            comboBoxTool7.ValueList = valueList3;
            appearance37.FontData.BoldAsString = "True";
            comboBoxTool8.EditAppearance = appearance37;
            comboBoxTool8.SharedPropsInternal.Caption = "Scan Source 1 (Not Set):";
            comboBoxTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            comboBoxTool8.ValueList = valueList4;
            appearance38.Image = ((object)(resources.GetObject("appearance18.Image")));
            buttonTool355.SharedPropsInternal.AppearancesLarge.Appearance = appearance38;
            buttonTool355.SharedPropsInternal.Caption = "Server Settings";
            appearance39.Image = ((object)(resources.GetObject("appearance20.Image")));
            buttonTool356.SharedPropsInternal.AppearancesLarge.Appearance = appearance39;
            buttonTool356.SharedPropsInternal.Caption = "Scan Profiles Configuration";
            appearance40.Image = ((object)(resources.GetObject("appearance21.Image")));
            buttonTool357.SharedPropsInternal.AppearancesLarge.Appearance = appearance40;
            buttonTool357.SharedPropsInternal.Caption = "Document Sets Configuration";
            appearance41.Image = ((object)(resources.GetObject("appearance25.Image")));
            buttonTool358.SharedPropsInternal.AppearancesLarge.Appearance = appearance41;
            buttonTool358.SharedPropsInternal.Caption = "Rename Batch";
            appearance42.Image = ((object)(resources.GetObject("appearance26.Image")));
            buttonTool359.SharedPropsInternal.AppearancesLarge.Appearance = appearance42;
            buttonTool359.SharedPropsInternal.Caption = "Delete Batch";
            appearance43.Image = ((object)(resources.GetObject("appearance14.Image")));
            buttonTool360.SharedPropsInternal.AppearancesLarge.Appearance = appearance43;
            buttonTool360.SharedPropsInternal.Caption = "Secure current Batch";
            stateButtonTool11.SharedPropsInternal.Caption = "Select File &Import Source";
            buttonTool361.SharedPropsInternal.Caption = "Add/Edit  &global scan profile(s)";
            buttonTool362.SharedPropsInternal.Caption = "&Import global scan profile(s)";
            buttonTool363.SharedPropsInternal.Caption = "Scan Profile &Details";
            appearance44.Image = ((object)(resources.GetObject("appearance31.Image")));
            stateButtonTool12.SharedPropsInternal.AppearancesLarge.Appearance = appearance44;
            stateButtonTool12.SharedPropsInternal.Caption = "Obtain Images by Scan Documents";
            appearance45.Image = ((object)(resources.GetObject("appearance44.Image")));
            stateButtonTool13.SharedPropsInternal.AppearancesLarge.Appearance = appearance45;
            stateButtonTool13.SharedPropsInternal.Caption = "Obtain Images by File Import";
            appearance46.Image = ((object)(resources.GetObject("appearance19.Image")));
            buttonTool364.SharedPropsInternal.AppearancesLarge.Appearance = appearance46;
            buttonTool364.SharedPropsInternal.Caption = "Access current Batch";
            appearance47.Image = ((object)(resources.GetObject("appearance30.Image")));
            buttonTool365.SharedPropsInternal.AppearancesLarge.Appearance = appearance47;
            buttonTool365.SharedPropsInternal.Caption = "Rename Document";
            appearance48.Image = ((object)(resources.GetObject("appearance45.Image")));
            buttonTool366.SharedPropsInternal.AppearancesLarge.Appearance = appearance48;
            buttonTool366.SharedPropsInternal.Caption = "Delete Document";
            appearance49.Image = ((object)(resources.GetObject("appearance46.Image")));
            buttonTool367.SharedPropsInternal.AppearancesLarge.Appearance = appearance49;
            buttonTool367.SharedPropsInternal.Caption = "Adjust Number of Pages";
            appearance50.Image = ((object)(resources.GetObject("appearance47.Image")));
            buttonTool368.SharedPropsInternal.AppearancesLarge.Appearance = appearance50;
            buttonTool368.SharedPropsInternal.Caption = "Relegate to previous document";
            appearance51.Image = ((object)(resources.GetObject("appearance50.Image")));
            buttonTool369.SharedPropsInternal.AppearancesLarge.Appearance = appearance51;
            buttonTool369.SharedPropsInternal.Caption = "View Document Report";
            appearance52.Image = ((object)(resources.GetObject("appearance49.Image")));
            buttonTool370.SharedPropsInternal.AppearancesLarge.Appearance = appearance52;
            buttonTool370.SharedPropsInternal.Caption = "Delete Page";
            appearance53.Image = ((object)(resources.GetObject("appearance51.Image")));
            buttonTool371.SharedPropsInternal.AppearancesLarge.Appearance = appearance53;
            buttonTool371.SharedPropsInternal.Caption = "Cut Page";
            appearance54.Image = ((object)(resources.GetObject("appearance52.Image")));
            buttonTool372.SharedPropsInternal.AppearancesLarge.Appearance = appearance54;
            buttonTool372.SharedPropsInternal.Caption = "Paste Page";
            appearance55.Image = ((object)(resources.GetObject("appearance53.Image")));
            buttonTool373.SharedPropsInternal.AppearancesLarge.Appearance = appearance55;
            buttonTool373.SharedPropsInternal.Caption = "Convert to New Document";
            appearance56.Image = ((object)(resources.GetObject("appearance54.Image")));
            buttonTool374.SharedPropsInternal.AppearancesLarge.Appearance = appearance56;
            buttonTool374.SharedPropsInternal.Caption = "View Image";
            appearance57.Image = ((object)(resources.GetObject("appearance56.Image")));
            buttonTool375.SharedPropsInternal.AppearancesLarge.Appearance = appearance57;
            buttonTool375.SharedPropsInternal.Caption = "Rescan Page";
            appearance58.Image = ((object)(resources.GetObject("appearance55.Image")));
            buttonTool376.SharedPropsInternal.AppearancesLarge.Appearance = appearance58;
            buttonTool376.SharedPropsInternal.Caption = "Invalidate Image";
            appearance59.Image = ((object)(resources.GetObject("appearance57.Image")));
            buttonTool377.SharedPropsInternal.AppearancesLarge.Appearance = appearance59;
            buttonTool377.SharedPropsInternal.Caption = "Switch Page Sides";
            appearance60.FontData.BoldAsString = "True";
            comboBoxTool9.EditAppearance = appearance60;
            comboBoxTool9.SharedPropsInternal.Caption = "Group By";
            comboBoxTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            comboBoxTool9.ValueList = valueList5;
            appearance61.Image = ((object)(resources.GetObject("appearance80.Image")));
            stateButtonTool14.SharedPropsInternal.AppearancesLarge.Appearance = appearance61;
            stateButtonTool14.SharedPropsInternal.Caption = "Documents will be listed with thumbnail images ";
            appearance62.Image = ((object)(resources.GetObject("appearance82.Image")));
            buttonTool378.SharedPropsInternal.AppearancesLarge.Appearance = appearance62;
            buttonTool378.SharedPropsInternal.Caption = "One Click Processing";
            appearance63.Image = ((object)(resources.GetObject("appearance48.Image")));
            buttonTool379.SharedPropsInternal.AppearancesSmall.Appearance = appearance63;
            buttonTool379.SharedPropsInternal.Caption = "Start Scan Wizard";
            appearance64.Image = ((object)(resources.GetObject("appearance58.Image")));
            buttonTool380.SharedPropsInternal.AppearancesSmall.Appearance = appearance64;
            buttonTool380.SharedPropsInternal.Caption = "Scan Batches &Update";
            buttonTool380.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F5;
            buttonTool381.SharedPropsInternal.Caption = "&Secure Batches";
            buttonTool382.SharedPropsInternal.Caption = "Current &Status";
            appearance65.FontData.BoldAsString = "True";
            comboBoxTool10.EditAppearance = appearance65;
            comboBoxTool10.SharedPropsInternal.Caption = "Obtain Images By";
            comboBoxTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            comboBoxTool10.ValueList = valueList6;
            appearance66.Image = ((object)(resources.GetObject("appearance61.Image")));
            buttonTool383.SharedPropsInternal.AppearancesLarge.Appearance = appearance66;
            buttonTool383.SharedPropsInternal.Caption = "Convert to Batch Header";
            appearance67.Image = ((object)(resources.GetObject("appearance63.Image")));
            buttonTool384.SharedPropsInternal.AppearancesLarge.Appearance = appearance67;
            buttonTool384.SharedPropsInternal.Caption = "Profile 2";
            appearance68.FontData.BoldAsString = "True";
            comboBoxTool11.EditAppearance = appearance68;
            comboBoxTool11.SharedPropsInternal.Caption = "Thumbnail Size:";
            comboBoxTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            comboBoxTool11.ValueList = valueList7;
            comboBoxTool11.VerticalDisplayStyle = Infragistics.Win.UltraWinToolbars.VerticalDisplayStyle.Above;
            buttonTool385.SharedPropsInternal.Caption = "ButtonTool1";
            appearance69.Image = ((object)(resources.GetObject("appearance66.Image")));
            buttonTool386.SharedPropsInternal.AppearancesLarge.Appearance = appearance69;
            buttonTool386.SharedPropsInternal.Caption = "Scan Source Configuration";
            appearance70.Image = ((object)(resources.GetObject("appearance68.Image")));
            stateButtonTool15.SharedPropsInternal.AppearancesLarge.Appearance = appearance70;
            stateButtonTool15.SharedPropsInternal.Caption = "Make this the Active Scan Source";
            popupMenuTool21.SharedPropsInternal.Caption = "Scan Source &1 (Source Name A)";
            popupMenuTool22.SharedPropsInternal.Caption = "Scan Source &2 (Not Set)";
            popupMenuTool23.SharedPropsInternal.Caption = "Define Sources";
            popupMenuTool23.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool387,
            buttonTool388});
            popupMenuTool24.SharedPropsInternal.Caption = "Assign Profile to Source";
            popupMenuTool24.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool389,
            buttonTool390});
            buttonTool391.SharedPropsInternal.Caption = "Source 1";
            buttonTool392.SharedPropsInternal.Caption = "Source 2";
            buttonTool393.SharedPropsInternal.Caption = "Source 1";
            buttonTool394.SharedPropsInternal.Caption = "Source 2";
            popupMenuTool25.SharedPropsInternal.Caption = "Source 1";
            popupMenuTool26.SharedPropsInternal.Caption = "Source 2";
            buttonTool395.SharedPropsInternal.Caption = "Scanner Page Set&up";
            buttonTool396.SharedPropsInternal.Caption = "Bar&code ";
            popupMenuTool27.SharedPropsInternal.Caption = "Image Enhancement Options (Kofax only)";
            popupMenuTool27.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool397,
            buttonTool398,
            buttonTool399,
            buttonTool400,
            buttonTool401,
            buttonTool402,
            buttonTool403});
            buttonTool404.SharedPropsInternal.Caption = "Storage &Format ";
            buttonTool405.SharedPropsInternal.Caption = "Lo&ad Scanner Settings";
            buttonTool406.SharedPropsInternal.Caption = "Save Scanner Se&ttings";
            stateButtonTool16.SharedPropsInternal.Caption = "Display Tag Data";
            appearance71.Image = ((object)(resources.GetObject("appearance70.Image")));
            stateButtonTool17.SharedPropsInternal.AppearancesLarge.Appearance = appearance71;
            stateButtonTool17.SharedPropsInternal.Caption = "Display Tag Data";
            appearance72.Image = ((object)(resources.GetObject("appearance65.Image")));
            stateButtonTool18.SharedPropsInternal.AppearancesLarge.Appearance = appearance72;
            stateButtonTool18.SharedPropsInternal.Caption = "Make this the Active Scan Source";
            buttonTool407.SharedPropsInternal.Caption = "&Deskew";
            buttonTool408.SharedPropsInternal.Caption = "&Black Border Removal";
            buttonTool409.SharedPropsInternal.Caption = "Des&hade";
            buttonTool410.SharedPropsInternal.Caption = "Des&peckle";
            buttonTool411.SharedPropsInternal.Caption = "&Edge Enhance";
            buttonTool412.SharedPropsInternal.Caption = "&Line Removal";
            buttonTool413.SharedPropsInternal.Caption = "&Streak Removal";
            popupGalleryTool29.SharedPropsInternal.Caption = "C&onfigure Document Sets ";
            popupGalleryTool29.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool414,
            buttonTool415});
            buttonTool416.SharedPropsInternal.Caption = "Add/Edit Local Document Set";
            buttonTool416.SharedPropsInternal.CustomizerCaption = "Add/Edit Local Document Set";
            buttonTool417.SharedPropsInternal.Caption = "Add/Edit Global Document Set";
            buttonTool417.SharedPropsInternal.CustomizerCaption = "Add/Edit Global Document Set";
            buttonTool418.SharedPropsInternal.Caption = "Select Scan S&ource and Profile";
            appearance73.Image = ((object)(resources.GetObject("appearance62.Image")));
            buttonTool419.SharedPropsInternal.AppearancesLarge.Appearance = appearance73;
            buttonTool419.SharedPropsInternal.Caption = "Make a page the first page of a new document";
            appearance74.Image = ((object)(resources.GetObject("appearance112.Image")));
            buttonTool420.SharedPropsInternal.AppearancesLarge.Appearance = appearance74;
            buttonTool420.SharedPropsInternal.Caption = "Demote a document header to being part of another document ";
            appearance75.Image = ((object)(resources.GetObject("appearance110.Image")));
            buttonTool421.SharedPropsInternal.AppearancesLarge.Appearance = appearance75;
            buttonTool421.SharedPropsInternal.Caption = "Delete Side";
            appearance76.Image = ((object)(resources.GetObject("appearance113.Image")));
            stateButtonTool19.SharedPropsInternal.AppearancesLarge.Appearance = appearance76;
            stateButtonTool19.SharedPropsInternal.Caption = "Display Front and Back Page of a document";
            appearance77.Image = ((object)(resources.GetObject("appearance111.Image")));
            appearance78.Image = ((object)(resources.GetObject("appearance114.Image")));
            buttonTool422.SharedPropsInternal.AppearancesLarge.Appearance = appearance77;
            buttonTool422.SharedPropsInternal.AppearancesSmall.Appearance = appearance78;
            buttonTool422.SharedPropsInternal.Caption = "Undo";
            buttonTool422.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlZ;
            buttonTool423.SharedPropsInternal.Caption = "Manage Source";
            buttonTool423.SharedPropsInternal.CustomizerCaption = "Manage Source";
            appearance79.Image = ((object)(resources.GetObject("appearance71.Image")));
            appearance80.Image = ((object)(resources.GetObject("appearance72.Image")));
            buttonTool424.SharedPropsInternal.AppearancesLarge.Appearance = appearance79;
            buttonTool424.SharedPropsInternal.AppearancesSmall.Appearance = appearance80;
            buttonTool424.SharedPropsInternal.Caption = "Image Review";
            buttonTool424.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlR;
            appearance81.Image = ((object)(resources.GetObject("appearance76.Image")));
            appearance82.Image = ((object)(resources.GetObject("appearance77.Image")));
            buttonTool425.SharedPropsInternal.AppearancesLarge.Appearance = appearance81;
            buttonTool425.SharedPropsInternal.AppearancesSmall.Appearance = appearance82;
            buttonTool425.SharedPropsInternal.Caption = "Scan/Import the images";
            buttonTool425.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlS;
            appearance83.Image = ((object)(resources.GetObject("appearance78.Image")));
            appearance84.Image = ((object)(resources.GetObject("appearance79.Image")));
            buttonTool426.SharedPropsInternal.AppearancesLarge.Appearance = appearance83;
            buttonTool426.SharedPropsInternal.AppearancesSmall.Appearance = appearance84;
            buttonTool426.SharedPropsInternal.Caption = "Document Page Count Entry";
            appearance85.Image = ((object)(resources.GetObject("appearance94.Image")));
            appearance86.Image = ((object)(resources.GetObject("appearance95.Image")));
            buttonTool427.SharedPropsInternal.AppearancesLarge.Appearance = appearance85;
            buttonTool427.SharedPropsInternal.AppearancesSmall.Appearance = appearance86;
            buttonTool427.SharedPropsInternal.Caption = "Default Tag Setting";
            appearance87.Image = ((object)(resources.GetObject("appearance102.Image")));
            appearance88.Image = ((object)(resources.GetObject("appearance103.Image")));
            buttonTool428.SharedPropsInternal.AppearancesLarge.Appearance = appearance87;
            buttonTool428.SharedPropsInternal.AppearancesSmall.Appearance = appearance88;
            buttonTool428.SharedPropsInternal.Caption = "Scan Properties";
            appearance89.Image = ((object)(resources.GetObject("appearance104.Image")));
            appearance90.Image = ((object)(resources.GetObject("appearance105.Image")));
            buttonTool429.SharedPropsInternal.AppearancesLarge.Appearance = appearance89;
            buttonTool429.SharedPropsInternal.AppearancesSmall.Appearance = appearance90;
            buttonTool429.SharedPropsInternal.Caption = "Adjust Document Page Count";
            buttonTool429.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlP;
            appearance91.Image = ((object)(resources.GetObject("appearance106.Image")));
            appearance92.Image = ((object)(resources.GetObject("appearance107.Image")));
            buttonTool430.SharedPropsInternal.AppearancesLarge.Appearance = appearance91;
            buttonTool430.SharedPropsInternal.AppearancesSmall.Appearance = appearance92;
            buttonTool430.SharedPropsInternal.Caption = "Tag Validation";
            buttonTool430.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlV;
            appearance93.Image = ((object)(resources.GetObject("appearance108.Image")));
            appearance94.Image = ((object)(resources.GetObject("appearance109.Image")));
            buttonTool431.SharedPropsInternal.AppearancesLarge.Appearance = appearance93;
            buttonTool431.SharedPropsInternal.AppearancesSmall.Appearance = appearance94;
            buttonTool431.SharedPropsInternal.Caption = "Export";
            buttonTool431.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlE;
            buttonTool432.SharedPropsInternal.Caption = "Reset Toolbars";
            buttonTool433.SharedPropsInternal.Caption = "Contents";
            buttonTool433.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F1;
            this.tbmMainToolbar.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool13,
            popupMenuTool14,
            popupMenuTool15,
            buttonTool283,
            buttonTool284,
            buttonTool285,
            buttonTool286,
            buttonTool287,
            popupMenuTool16,
            buttonTool289,
            popupMenuTool17,
            buttonTool290,
            buttonTool291,
            buttonTool292,
            buttonTool293,
            labelTool1,
            labelTool2,
            buttonTool294,
            buttonTool295,
            buttonTool296,
            buttonTool297,
            popupGalleryTool21,
            buttonTool298,
            buttonTool299,
            popupGalleryTool22,
            buttonTool300,
            buttonTool301,
            buttonTool302,
            buttonTool303,
            buttonTool304,
            popupGalleryTool23,
            stateButtonTool9,
            stateButtonTool10,
            popupGalleryTool24,
            buttonTool312,
            buttonTool313,
            buttonTool314,
            buttonTool315,
            buttonTool316,
            buttonTool317,
            buttonTool318,
            buttonTool319,
            popupGalleryTool25,
            buttonTool323,
            buttonTool324,
            popupGalleryTool26,
            buttonTool326,
            buttonTool327,
            buttonTool328,
            buttonTool329,
            buttonTool330,
            buttonTool331,
            buttonTool332,
            popupGalleryTool27,
            buttonTool335,
            buttonTool336,
            buttonTool337,
            buttonTool338,
            popupMenuTool20,
            buttonTool341,
            buttonTool342,
            buttonTool343,
            buttonTool344,
            popupGalleryTool28,
            buttonTool350,
            buttonTool351,
            buttonTool352,
            buttonTool353,
            buttonTool354,
            comboBoxTool7,
            comboBoxTool8,
            buttonTool355,
            buttonTool356,
            buttonTool357,
            buttonTool358,
            buttonTool359,
            buttonTool360,
            stateButtonTool11,
            buttonTool361,
            buttonTool362,
            buttonTool363,
            stateButtonTool12,
            stateButtonTool13,
            buttonTool364,
            buttonTool365,
            buttonTool366,
            buttonTool367,
            buttonTool368,
            buttonTool369,
            buttonTool370,
            buttonTool371,
            buttonTool372,
            buttonTool373,
            buttonTool374,
            buttonTool375,
            buttonTool376,
            buttonTool377,
            comboBoxTool9,
            stateButtonTool14,
            buttonTool378,
            buttonTool379,
            buttonTool380,
            buttonTool381,
            buttonTool382,
            comboBoxTool10,
            buttonTool383,
            buttonTool384,
            comboBoxTool11,
            buttonTool385,
            buttonTool386,
            stateButtonTool15,
            popupMenuTool21,
            popupMenuTool22,
            popupMenuTool23,
            popupMenuTool24,
            buttonTool391,
            buttonTool392,
            buttonTool393,
            buttonTool394,
            popupMenuTool25,
            popupMenuTool26,
            buttonTool395,
            buttonTool396,
            popupMenuTool27,
            buttonTool404,
            buttonTool405,
            buttonTool406,
            stateButtonTool16,
            stateButtonTool17,
            stateButtonTool18,
            buttonTool407,
            buttonTool408,
            buttonTool409,
            buttonTool410,
            buttonTool411,
            buttonTool412,
            buttonTool413,
            popupGalleryTool29,
            buttonTool416,
            buttonTool417,
            buttonTool418,
            buttonTool419,
            buttonTool420,
            buttonTool421,
            stateButtonTool19,
            buttonTool422,
            buttonTool423,
            buttonTool424,
            buttonTool425,
            buttonTool426,
            buttonTool427,
            buttonTool428,
            buttonTool429,
            buttonTool430,
            buttonTool431,
            buttonTool432,
            buttonTool433});
            this.tbmMainToolbar.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.tbmMainToolbar.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.tbmMainToolbar_ToolClick);
            this.tbmMainToolbar.ToolValueChanged += new Infragistics.Win.UltraWinToolbars.ToolEventHandler(this.tbmMainToolbar_ToolValueChanged);
            this.tbmMainToolbar.BeforeToolDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventHandler(this.tbmMainToolbar_BeforeToolDropdown);
            // 
            // _DocumentTypeForm_Toolbars_Dock_Area_Bottom
            // 
            this._DocumentTypeForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._DocumentTypeForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._DocumentTypeForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._DocumentTypeForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._DocumentTypeForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 741);
            this._DocumentTypeForm_Toolbars_Dock_Area_Bottom.Name = "_DocumentTypeForm_Toolbars_Dock_Area_Bottom";
            this._DocumentTypeForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(1184, 0);
            this._DocumentTypeForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.tbmMainToolbar;
            // 
            // _DocumentTypeForm_Toolbars_Dock_Area_Left
            // 
            this._DocumentTypeForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._DocumentTypeForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._DocumentTypeForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._DocumentTypeForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._DocumentTypeForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 148);
            this._DocumentTypeForm_Toolbars_Dock_Area_Left.Name = "_DocumentTypeForm_Toolbars_Dock_Area_Left";
            this._DocumentTypeForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 593);
            this._DocumentTypeForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.tbmMainToolbar;
            // 
            // _DocumentTypeForm_Toolbars_Dock_Area_Right
            // 
            this._DocumentTypeForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._DocumentTypeForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._DocumentTypeForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._DocumentTypeForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._DocumentTypeForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(1184, 148);
            this._DocumentTypeForm_Toolbars_Dock_Area_Right.Name = "_DocumentTypeForm_Toolbars_Dock_Area_Right";
            this._DocumentTypeForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 593);
            this._DocumentTypeForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.tbmMainToolbar;
            // 
            // statusBar
            // 
            this.statusBar.Location = new System.Drawing.Point(0, 741);
            this.statusBar.Name = "statusBar";
            this.statusBar.Size = new System.Drawing.Size(1184, 23);
            this.statusBar.TabIndex = 8;
            // 
            // ctxThumbnailImages
            // 
            this.ctxThumbnailImages.ImageList = null;
            this.ctxThumbnailImages.Style = Infragistics.Win.IGControls.MenuStyle.OfficeXP;
            // 
            // ctxGrid
            // 
            this.ctxGrid.ImageList = null;
            this.ctxGrid.Style = Infragistics.Win.IGControls.MenuStyle.OfficeXP;
            // 
            // ultraDockManager1
            // 
            this.ultraDockManager1.CompressUnpinnedTabs = false;
            this.ultraDockManager1.DefaultPaneSettings.AllowClose = Infragistics.Win.DefaultableBoolean.False;
            this.ultraDockManager1.DockAreas.AddRange(new Infragistics.Win.UltraWinDock.DockAreaPane[] {
            dockAreaPane1,
            dockAreaPane2,
            dockAreaPane3,
            dockAreaPane4,
            dockAreaPane5});
            dockAreaPane1.DockedBefore = new System.Guid("dc38720f-1de1-4f99-a321-81751a9364b1");
            dockAreaPane1.FloatingLocation = new System.Drawing.Point(508, 657);
            dockAreaPane1.Maximized = true;
            dockableControlPane1.Control = this.panelThumbnails;
            dockableControlPane1.OriginalControlBounds = new System.Drawing.Rectangle(626, 189, 200, 318);
            dockableControlPane1.Size = new System.Drawing.Size(100, 100);
            dockAreaPane1.Panes.AddRange(new Infragistics.Win.UltraWinDock.DockablePaneBase[] {
            dockableControlPane1});
            dockAreaPane1.Size = new System.Drawing.Size(1184, 217);
            dockAreaPane2.DockedBefore = new System.Guid("7e9a7a9a-0409-44db-893b-a3ded51e9114");
            dockAreaPane2.FloatingLocation = new System.Drawing.Point(272, 416);
            dockAreaPane2.Maximized = true;
            dockAreaPane2.TextTab = "";
            dockableControlPane2.Control = this.panelTagData;
            dockableControlPane2.OriginalControlBounds = new System.Drawing.Rectangle(102, 626, 200, 100);
            dockableControlPane2.Size = new System.Drawing.Size(100, 100);
            dockAreaPane2.Panes.AddRange(new Infragistics.Win.UltraWinDock.DockablePaneBase[] {
            dockableControlPane2});
            dockAreaPane2.Size = new System.Drawing.Size(386, 371);
            dockAreaPane3.DefaultPaneSettings.AllowClose = Infragistics.Win.DefaultableBoolean.False;
            dockAreaPane3.DefaultPaneSettings.ShowCaption = Infragistics.Win.DefaultableBoolean.True;
            dockAreaPane3.DockedBefore = new System.Guid("83f7b3a0-2277-4466-9b24-c4fea3ef892c");
            dockAreaPane3.Key = "pnBatches";
            dockAreaPane3.Maximized = true;
            dockAreaPane3.Settings.AllowClose = Infragistics.Win.DefaultableBoolean.False;
            dockAreaPane3.UnfilledSize = new System.Drawing.Size(606, 511);
            dockableControlPane7.Control = this.panelDocuments;
            dockableControlPane7.OriginalControlBounds = new System.Drawing.Rectangle(43, 224, 461, 271);
            dockableControlPane7.Size = new System.Drawing.Size(100, 100);
            dockAreaPane3.Panes.AddRange(new Infragistics.Win.UltraWinDock.DockablePaneBase[] {
            dockableControlPane7});
            dockAreaPane3.Size = new System.Drawing.Size(793, 371);
            dockAreaPane4.DockedBefore = new System.Guid("f7d95f05-4598-4948-a5d7-07d9182daf5f");
            dockAreaPane4.FloatingLocation = new System.Drawing.Point(272, 416);
            dockAreaPane4.Size = new System.Drawing.Size(1136, 95);
            dockAreaPane4.Maximized = true;
            dockAreaPane4.TextTab = "";
            dockAreaPane5.FloatingLocation = new System.Drawing.Point(508, 657);
            dockAreaPane5.Size = new System.Drawing.Size(260, 511);
            dockAreaPane5.Maximized = true;
            dockAreaPane5.UnfilledSize = new System.Drawing.Size(571, 411);
            this.ultraDockManager1.DragWindowStyle = Infragistics.Win.UltraWinDock.DragWindowStyle.LayeredWindowWithIndicators;
            this.ultraDockManager1.HostControl = this;
            this.ultraDockManager1.LayoutStyle = Infragistics.Win.UltraWinDock.DockAreaLayoutStyle.FillContainer;
            this.ultraDockManager1.ShowCloseButton = false;
            this.ultraDockManager1.ShowMenuButton = Infragistics.Win.DefaultableBoolean.False;
            this.ultraDockManager1.ShowToolTips = false;
            // 
            // _frmMainUnpinnedTabAreaLeft
            // 
            this._frmMainUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this._frmMainUnpinnedTabAreaLeft.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._frmMainUnpinnedTabAreaLeft.Location = new System.Drawing.Point(0, 148);
            this._frmMainUnpinnedTabAreaLeft.Name = "_frmMainUnpinnedTabAreaLeft";
            this._frmMainUnpinnedTabAreaLeft.Owner = this.ultraDockManager1;
            this._frmMainUnpinnedTabAreaLeft.Size = new System.Drawing.Size(0, 593);
            this._frmMainUnpinnedTabAreaLeft.TabIndex = 25;
            // 
            // _frmMainUnpinnedTabAreaRight
            // 
            this._frmMainUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right;
            this._frmMainUnpinnedTabAreaRight.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._frmMainUnpinnedTabAreaRight.Location = new System.Drawing.Point(1184, 148);
            this._frmMainUnpinnedTabAreaRight.Name = "_frmMainUnpinnedTabAreaRight";
            this._frmMainUnpinnedTabAreaRight.Owner = this.ultraDockManager1;
            this._frmMainUnpinnedTabAreaRight.Size = new System.Drawing.Size(0, 593);
            this._frmMainUnpinnedTabAreaRight.TabIndex = 26;
            // 
            // _frmMainUnpinnedTabAreaTop
            // 
            this._frmMainUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top;
            this._frmMainUnpinnedTabAreaTop.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._frmMainUnpinnedTabAreaTop.Location = new System.Drawing.Point(0, 148);
            this._frmMainUnpinnedTabAreaTop.Name = "_frmMainUnpinnedTabAreaTop";
            this._frmMainUnpinnedTabAreaTop.Owner = this.ultraDockManager1;
            this._frmMainUnpinnedTabAreaTop.Size = new System.Drawing.Size(1184, 0);
            this._frmMainUnpinnedTabAreaTop.TabIndex = 27;
            // 
            // _frmMainUnpinnedTabAreaBottom
            // 
            this._frmMainUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this._frmMainUnpinnedTabAreaBottom.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._frmMainUnpinnedTabAreaBottom.Location = new System.Drawing.Point(0, 741);
            this._frmMainUnpinnedTabAreaBottom.Name = "_frmMainUnpinnedTabAreaBottom";
            this._frmMainUnpinnedTabAreaBottom.Owner = this.ultraDockManager1;
            this._frmMainUnpinnedTabAreaBottom.Size = new System.Drawing.Size(1184, 0);
            this._frmMainUnpinnedTabAreaBottom.TabIndex = 28;
            // 
            // _frmMainAutoHideControl
            // 
            this._frmMainAutoHideControl.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._frmMainAutoHideControl.Location = new System.Drawing.Point(0, 0);
            this._frmMainAutoHideControl.Name = "_frmMainAutoHideControl";
            this._frmMainAutoHideControl.Owner = this.ultraDockManager1;
            this._frmMainAutoHideControl.Size = new System.Drawing.Size(0, 0);
            this._frmMainAutoHideControl.TabIndex = 29;
            // 
            // windowDockingArea3
            // 
            this.windowDockingArea3.Controls.Add(this.dockableWindow3);
            this.windowDockingArea3.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.windowDockingArea3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.windowDockingArea3.Location = new System.Drawing.Point(0, 519);
            this.windowDockingArea3.Name = "windowDockingArea3";
            this.windowDockingArea3.Owner = this.ultraDockManager1;
            this.windowDockingArea3.Size = new System.Drawing.Size(1184, 222);
            this.windowDockingArea3.TabIndex = 0;
            // 
            // dockableWindow3
            // 
            this.dockableWindow3.Controls.Add(this.panelThumbnails);
            this.dockableWindow3.Location = new System.Drawing.Point(0, 5);
            this.dockableWindow3.Name = "dockableWindow3";
            this.dockableWindow3.Owner = this.ultraDockManager1;
            this.dockableWindow3.Size = new System.Drawing.Size(1184, 217);
            this.dockableWindow3.TabIndex = 38;
            // 
            // dockableWindow2
            // 
            this.dockableWindow2.Controls.Add(this.panelTagData);
            this.dockableWindow2.Location = new System.Drawing.Point(5, 0);
            this.dockableWindow2.Name = "dockableWindow2";
            this.dockableWindow2.Owner = this.ultraDockManager1;
            this.dockableWindow2.Size = new System.Drawing.Size(386, 371);
            this.dockableWindow2.TabIndex = 39;
            // 
            // dockableWindow1
            // 
            this.dockableWindow1.Controls.Add(this.panelDocuments);
            this.dockableWindow1.Location = new System.Drawing.Point(0, 0);
            this.dockableWindow1.Name = "dockableWindow1";
            this.dockableWindow1.Owner = this.ultraDockManager1;
            this.dockableWindow1.Size = new System.Drawing.Size(793, 371);
            this.dockableWindow1.TabIndex = 40;
            // 
            // windowDockingArea4
            // 
            this.windowDockingArea4.Controls.Add(this.dockableWindow2);
            this.windowDockingArea4.Dock = System.Windows.Forms.DockStyle.Right;
            this.windowDockingArea4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.windowDockingArea4.Location = new System.Drawing.Point(793, 148);
            this.windowDockingArea4.Name = "windowDockingArea4";
            this.windowDockingArea4.Owner = this.ultraDockManager1;
            this.windowDockingArea4.Size = new System.Drawing.Size(391, 371);
            this.windowDockingArea4.TabIndex = 0;
            // 
            // windowDockingArea2
            // 
            this.windowDockingArea2.Controls.Add(this.dockableWindow1);
            this.windowDockingArea2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.windowDockingArea2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.windowDockingArea2.Location = new System.Drawing.Point(0, 148);
            this.windowDockingArea2.Name = "windowDockingArea2";
            this.windowDockingArea2.Owner = this.ultraDockManager1;
            this.windowDockingArea2.Size = new System.Drawing.Size(793, 371);
            this.windowDockingArea2.TabIndex = 33;
            // 
            // windowDockingArea1
            // 
            this.windowDockingArea1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.windowDockingArea1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.windowDockingArea1.Location = new System.Drawing.Point(8, 8);
            this.windowDockingArea1.Name = "windowDockingArea1";
            this.windowDockingArea1.Owner = this.ultraDockManager1;
            this.windowDockingArea1.Size = new System.Drawing.Size(1136, 95);
            this.windowDockingArea1.TabIndex = 0;
            // 
            // windowDockingArea6
            // 
            this.windowDockingArea6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.windowDockingArea6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.windowDockingArea6.Location = new System.Drawing.Point(0, 527);
            this.windowDockingArea6.Name = "windowDockingArea6";
            this.windowDockingArea6.Owner = this.ultraDockManager1;
            this.windowDockingArea6.Size = new System.Drawing.Size(260, 511);
            this.windowDockingArea6.TabIndex = 47;
            // 
            // frmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1184, 764);
            this.Controls.Add(this._frmMainAutoHideControl);
            this.Controls.Add(this.windowDockingArea2);
            this.Controls.Add(this.windowDockingArea4);
            this.Controls.Add(this.windowDockingArea3);
            this.Controls.Add(this._frmMainUnpinnedTabAreaTop);
            this.Controls.Add(this._frmMainUnpinnedTabAreaBottom);
            this.Controls.Add(this._frmMainUnpinnedTabAreaLeft);
            this.Controls.Add(this._frmMainUnpinnedTabAreaRight);
            this.Controls.Add(this._DocumentTypeForm_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._DocumentTypeForm_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._DocumentTypeForm_Toolbars_Dock_Area_Top);
            this.Controls.Add(this._DocumentTypeForm_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this.statusBar);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(900, 36);
            this.Name = "frmMain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "DbScanner";
            this.Shown += new System.EventHandler(this.frmMain_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmMain_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmMain_KeyDown);
            this.panelThumbnails.ClientArea.ResumeLayout(false);
            this.panelThumbnails.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.lvwDetail)).EndInit();
            this.panelTagData.ClientArea.ResumeLayout(false);
            this.panelTagData.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.lvTagData)).EndInit();
            this.panelDocuments.ClientArea.ResumeLayout(false);
            this.panelDocuments.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridMain)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbmMainToolbar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraDockManager1)).EndInit();
            this.windowDockingArea3.ResumeLayout(false);
            this.dockableWindow3.ResumeLayout(false);
            this.dockableWindow2.ResumeLayout(false);
            this.dockableWindow1.ResumeLayout(false);
            this.windowDockingArea4.ResumeLayout(false);
            this.windowDockingArea2.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}

namespace DbScanner
{
    partial class frmConfigScanProfiles
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.gvProfiles = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.lblProfileName = new Infragistics.Win.Misc.UltraLabel();
            this.txtProfileName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblDefaultScanSource = new Infragistics.Win.Misc.UltraLabel();
            this.cboDefaultScanSource = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblDestinationType = new Infragistics.Win.Misc.UltraLabel();
            this.cboDestinationType = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblTable = new Infragistics.Win.Misc.UltraLabel();
            this.cboTable = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblTagValidation = new Infragistics.Win.Misc.UltraLabel();
            this.cboTagValidation = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lblRotation = new Infragistics.Win.Misc.UltraLabel();
            this.cboRotation = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.chkToolbarOneClick = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkDuplexByDefault = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkDuplexSinglePage = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkLookForBarcode = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkDiscardBatchHeader = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkDiscardDocumentHeader = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkDetectUnknowBarcode = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkSeparationBarcodeChange = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkReviewTagBeforeScan = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkPageCountChecking = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkImageReviewRequired = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkOnePagePerDocument = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkAutoExport = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnNew = new Infragistics.Win.Misc.UltraButton();
            this.btnSave = new Infragistics.Win.Misc.UltraButton();
            this.btnDelete = new Infragistics.Win.Misc.UltraButton();
            this.btnClose = new Infragistics.Win.Misc.UltraButton();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.dbImageAcquire1 = new DbAcquire.DbImageAcquire(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.gvProfiles)).BeginInit();
            this.SuspendLayout();
            // 
            // gvProfiles
            // 
            this.gvProfiles.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.gvProfiles.Location = new System.Drawing.Point(12, 12);
            this.gvProfiles.Name = "gvProfiles";
            this.gvProfiles.Size = new System.Drawing.Size(276, 363);
            this.gvProfiles.TabIndex = 0;
            this.gvProfiles.AfterRowActivate += new System.EventHandler(this.gvProfiles_AfterRowActivate);
            // 
            // lblProfileName
            // 
            this.lblProfileName.Location = new System.Drawing.Point(300, 15);
            this.lblProfileName.Name = "lblProfileName";
            this.lblProfileName.Size = new System.Drawing.Size(130, 20);
            this.lblProfileName.Text = "Profile name:";
            // 
            // txtProfileName
            // 
            this.txtProfileName.Location = new System.Drawing.Point(436, 12);
            this.txtProfileName.Name = "txtProfileName";
            this.txtProfileName.Size = new System.Drawing.Size(220, 21);
            this.txtProfileName.TabIndex = 1;
            // 
            // lblDefaultScanSource
            // 
            this.lblDefaultScanSource.Location = new System.Drawing.Point(300, 42);
            this.lblDefaultScanSource.Name = "lblDefaultScanSource";
            this.lblDefaultScanSource.Size = new System.Drawing.Size(130, 20);
            this.lblDefaultScanSource.Text = "Default scan source:";
            // 
            // cboDefaultScanSource
            // 
            this.cboDefaultScanSource.Location = new System.Drawing.Point(436, 39);
            this.cboDefaultScanSource.Name = "cboDefaultScanSource";
            this.cboDefaultScanSource.Size = new System.Drawing.Size(220, 21);
            this.cboDefaultScanSource.TabIndex = 2;
            // 
            // lblDestinationType
            // 
            this.lblDestinationType.Location = new System.Drawing.Point(300, 69);
            this.lblDestinationType.Name = "lblDestinationType";
            this.lblDestinationType.Size = new System.Drawing.Size(130, 20);
            this.lblDestinationType.Text = "Destination type:";
            // 
            // cboDestinationType
            // 
            this.cboDestinationType.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cboDestinationType.Location = new System.Drawing.Point(436, 66);
            this.cboDestinationType.Name = "cboDestinationType";
            this.cboDestinationType.Size = new System.Drawing.Size(220, 21);
            this.cboDestinationType.TabIndex = 3;
            this.cboDestinationType.ValueChanged += new System.EventHandler(this.cboDestinationType_ValueChanged);
            // 
            // lblTable
            // 
            this.lblTable.Location = new System.Drawing.Point(300, 96);
            this.lblTable.Name = "lblTable";
            this.lblTable.Size = new System.Drawing.Size(130, 20);
            this.lblTable.Text = "Destination:";
            // 
            // cboTable
            // 
            this.cboTable.Location = new System.Drawing.Point(436, 93);
            this.cboTable.Name = "cboTable";
            this.cboTable.Size = new System.Drawing.Size(220, 21);
            this.cboTable.TabIndex = 4;
            // 
            // lblTagValidation
            // 
            this.lblTagValidation.Location = new System.Drawing.Point(300, 123);
            this.lblTagValidation.Name = "lblTagValidation";
            this.lblTagValidation.Size = new System.Drawing.Size(130, 20);
            this.lblTagValidation.Text = "Tag validation:";
            // 
            // cboTagValidation
            // 
            this.cboTagValidation.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cboTagValidation.Location = new System.Drawing.Point(436, 120);
            this.cboTagValidation.Name = "cboTagValidation";
            this.cboTagValidation.Size = new System.Drawing.Size(220, 21);
            this.cboTagValidation.TabIndex = 5;
            // 
            // lblRotation
            // 
            this.lblRotation.Location = new System.Drawing.Point(300, 150);
            this.lblRotation.Name = "lblRotation";
            this.lblRotation.Size = new System.Drawing.Size(130, 20);
            this.lblRotation.Text = "Rotation:";
            // 
            // cboRotation
            // 
            this.cboRotation.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cboRotation.Location = new System.Drawing.Point(436, 147);
            this.cboRotation.Name = "cboRotation";
            this.cboRotation.Size = new System.Drawing.Size(220, 21);
            this.cboRotation.TabIndex = 6;
            // 
            // chkToolbarOneClick
            // 
            this.chkToolbarOneClick.Location = new System.Drawing.Point(300, 174);
            this.chkToolbarOneClick.Name = "chkToolbarOneClick";
            this.chkToolbarOneClick.Size = new System.Drawing.Size(176, 20);
            this.chkToolbarOneClick.TabIndex = 7;
            this.chkToolbarOneClick.Text = "One-click toolbar button";
            // 
            // chkDuplexByDefault
            // 
            this.chkDuplexByDefault.Location = new System.Drawing.Point(480, 174);
            this.chkDuplexByDefault.Name = "chkDuplexByDefault";
            this.chkDuplexByDefault.Size = new System.Drawing.Size(176, 20);
            this.chkDuplexByDefault.TabIndex = 8;
            this.chkDuplexByDefault.Text = "Duplex by default";
            // 
            // chkDuplexSinglePage
            // 
            this.chkDuplexSinglePage.Location = new System.Drawing.Point(300, 198);
            this.chkDuplexSinglePage.Name = "chkDuplexSinglePage";
            this.chkDuplexSinglePage.Size = new System.Drawing.Size(176, 20);
            this.chkDuplexSinglePage.TabIndex = 9;
            this.chkDuplexSinglePage.Text = "Duplex single page";
            // 
            // chkLookForBarcode
            // 
            this.chkLookForBarcode.Location = new System.Drawing.Point(480, 198);
            this.chkLookForBarcode.Name = "chkLookForBarcode";
            this.chkLookForBarcode.Size = new System.Drawing.Size(176, 20);
            this.chkLookForBarcode.TabIndex = 10;
            this.chkLookForBarcode.Text = "Look for barcodes";
            // 
            // chkDiscardBatchHeader
            // 
            this.chkDiscardBatchHeader.Location = new System.Drawing.Point(300, 222);
            this.chkDiscardBatchHeader.Name = "chkDiscardBatchHeader";
            this.chkDiscardBatchHeader.Size = new System.Drawing.Size(176, 20);
            this.chkDiscardBatchHeader.TabIndex = 11;
            this.chkDiscardBatchHeader.Text = "Discard batch header";
            // 
            // chkDiscardDocumentHeader
            // 
            this.chkDiscardDocumentHeader.Location = new System.Drawing.Point(480, 222);
            this.chkDiscardDocumentHeader.Name = "chkDiscardDocumentHeader";
            this.chkDiscardDocumentHeader.Size = new System.Drawing.Size(176, 20);
            this.chkDiscardDocumentHeader.TabIndex = 12;
            this.chkDiscardDocumentHeader.Text = "Discard document header";
            // 
            // chkDetectUnknowBarcode
            // 
            this.chkDetectUnknowBarcode.Location = new System.Drawing.Point(300, 246);
            this.chkDetectUnknowBarcode.Name = "chkDetectUnknowBarcode";
            this.chkDetectUnknowBarcode.Size = new System.Drawing.Size(176, 20);
            this.chkDetectUnknowBarcode.TabIndex = 13;
            this.chkDetectUnknowBarcode.Text = "Detect unknown barcodes";
            // 
            // chkSeparationBarcodeChange
            // 
            this.chkSeparationBarcodeChange.Location = new System.Drawing.Point(480, 246);
            this.chkSeparationBarcodeChange.Name = "chkSeparationBarcodeChange";
            this.chkSeparationBarcodeChange.Size = new System.Drawing.Size(176, 20);
            this.chkSeparationBarcodeChange.TabIndex = 14;
            this.chkSeparationBarcodeChange.Text = "Separate on barcode change";
            // 
            // chkReviewTagBeforeScan
            // 
            this.chkReviewTagBeforeScan.Location = new System.Drawing.Point(300, 270);
            this.chkReviewTagBeforeScan.Name = "chkReviewTagBeforeScan";
            this.chkReviewTagBeforeScan.Size = new System.Drawing.Size(176, 20);
            this.chkReviewTagBeforeScan.TabIndex = 15;
            this.chkReviewTagBeforeScan.Text = "Review tags before scan";
            // 
            // chkPageCountChecking
            // 
            this.chkPageCountChecking.Location = new System.Drawing.Point(480, 270);
            this.chkPageCountChecking.Name = "chkPageCountChecking";
            this.chkPageCountChecking.Size = new System.Drawing.Size(176, 20);
            this.chkPageCountChecking.TabIndex = 16;
            this.chkPageCountChecking.Text = "Page count checking";
            // 
            // chkImageReviewRequired
            // 
            this.chkImageReviewRequired.Location = new System.Drawing.Point(300, 294);
            this.chkImageReviewRequired.Name = "chkImageReviewRequired";
            this.chkImageReviewRequired.Size = new System.Drawing.Size(176, 20);
            this.chkImageReviewRequired.TabIndex = 17;
            this.chkImageReviewRequired.Text = "Image review required";
            // 
            // chkOnePagePerDocument
            // 
            this.chkOnePagePerDocument.Location = new System.Drawing.Point(480, 294);
            this.chkOnePagePerDocument.Name = "chkOnePagePerDocument";
            this.chkOnePagePerDocument.Size = new System.Drawing.Size(176, 20);
            this.chkOnePagePerDocument.TabIndex = 18;
            this.chkOnePagePerDocument.Text = "One page per document";
            // 
            // chkAutoExport
            // 
            this.chkAutoExport.Location = new System.Drawing.Point(300, 318);
            this.chkAutoExport.Name = "chkAutoExport";
            this.chkAutoExport.Size = new System.Drawing.Size(176, 20);
            this.chkAutoExport.TabIndex = 19;
            this.chkAutoExport.Text = "Export automatically";
            // 
            // btnNew
            // 
            this.btnNew.Location = new System.Drawing.Point(300, 352);
            this.btnNew.Name = "btnNew";
            this.btnNew.Size = new System.Drawing.Size(75, 23);
            this.btnNew.TabIndex = 20;
            this.btnNew.Text = "New";
            this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
            // 
            // btnSave
            // 
            this.btnSave.Location = new System.Drawing.Point(381, 352);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(75, 23);
            this.btnSave.TabIndex = 21;
            this.btnSave.Text = "Save";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.Location = new System.Drawing.Point(462, 352);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(75, 23);
            this.btnDelete.TabIndex = 22;
            this.btnDelete.Text = "Delete";
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(581, 352);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 23;
            this.btnClose.Text = "Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // frmConfigScanProfiles
            // 
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(668, 387);
            this.Controls.Add(this.gvProfiles);
            this.Controls.Add(this.lblProfileName);
            this.Controls.Add(this.txtProfileName);
            this.Controls.Add(this.lblDefaultScanSource);
            this.Controls.Add(this.cboDefaultScanSource);
            this.Controls.Add(this.lblDestinationType);
            this.Controls.Add(this.cboDestinationType);
            this.Controls.Add(this.lblTable);
            this.Controls.Add(this.cboTable);
            this.Controls.Add(this.lblTagValidation);
            this.Controls.Add(this.cboTagValidation);
            this.Controls.Add(this.lblRotation);
            this.Controls.Add(this.cboRotation);
            this.Controls.Add(this.chkToolbarOneClick);
            this.Controls.Add(this.chkDuplexByDefault);
            this.Controls.Add(this.chkDuplexSinglePage);
            this.Controls.Add(this.chkLookForBarcode);
            this.Controls.Add(this.chkDiscardBatchHeader);
            this.Controls.Add(this.chkDiscardDocumentHeader);
            this.Controls.Add(this.chkDetectUnknowBarcode);
            this.Controls.Add(this.chkSeparationBarcodeChange);
            this.Controls.Add(this.chkReviewTagBeforeScan);
            this.Controls.Add(this.chkPageCountChecking);
            this.Controls.Add(this.chkImageReviewRequired);
            this.Controls.Add(this.chkOnePagePerDocument);
            this.Controls.Add(this.chkAutoExport);
            this.Controls.Add(this.btnNew);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnDelete);
            this.Controls.Add(this.btnClose);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmConfigScanProfiles";
            this.Text = "Scan Profiles";
            this.Load += new System.EventHandler(this.frmConfigScanProfiles_Load);
            ((System.ComponentModel.ISupportInitialize)(this.gvProfiles)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private Infragistics.Win.UltraWinGrid.UltraGrid gvProfiles;
        private Infragistics.Win.Misc.UltraLabel lblProfileName;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtProfileName;
        private Infragistics.Win.Misc.UltraLabel lblDefaultScanSource;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboDefaultScanSource;
        private Infragistics.Win.Misc.UltraLabel lblDestinationType;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboDestinationType;
        private Infragistics.Win.Misc.UltraLabel lblTable;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboTable;
        private Infragistics.Win.Misc.UltraLabel lblTagValidation;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboTagValidation;
        private Infragistics.Win.Misc.UltraLabel lblRotation;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboRotation;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkToolbarOneClick;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkDuplexByDefault;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkDuplexSinglePage;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkLookForBarcode;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkDiscardBatchHeader;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkDiscardDocumentHeader;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkDetectUnknowBarcode;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkSeparationBarcodeChange;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkReviewTagBeforeScan;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkPageCountChecking;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkImageReviewRequired;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkOnePagePerDocument;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkAutoExport;
        private Infragistics.Win.Misc.UltraButton btnNew;
        private Infragistics.Win.Misc.UltraButton btnSave;
        private Infragistics.Win.Misc.UltraButton btnDelete;
        private Infragistics.Win.Misc.UltraButton btnClose;
        private System.Windows.Forms.ErrorProvider errorProvider1;
        private DbAcquire.DbImageAcquire dbImageAcquire1;
    }
}

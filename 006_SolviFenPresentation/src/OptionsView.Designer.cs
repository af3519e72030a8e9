namespace SolviFen.Presentation
{
    partial class OptionsView
    {
        private System.ComponentModel.IContainer components = null;
        private Infragistics.Win.UltraWinTabControl.UltraTabControl tabOptions;
        private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage ultraTabSharedControlsPage1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl2;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl3;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl4;
        private Infragistics.Win.Misc.UltraButton btnCancel;
        private Infragistics.Win.Misc.UltraButton btnApply;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraLabel lbClientNodeNumber;
        private Infragistics.Win.Misc.UltraLabel lbServerExist;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtUserName;
        private Infragistics.Win.Misc.UltraLabel lbClientUsername;
        private Infragistics.Win.Misc.UltraButton btnServerAllocate;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtClientPath;
        private Infragistics.Win.Misc.UltraLabel lbProcessingEnabled;
        private Infragistics.Win.Misc.UltraLabel lbClientHomeDirectory;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkPdrvRaiseAdmin;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtNameRecipFrom;
        private Infragistics.Win.Misc.UltraLabel lbQuality;
        private Infragistics.Win.Misc.UltraLabel lbPopup;
        private Infragistics.Win.Misc.UltraLabel lbPriority;
        private Infragistics.Win.Misc.UltraLabel lbMail;
        private Infragistics.Win.Misc.UltraLabel lbDefaultCoverSheet;
        private Infragistics.Win.Misc.UltraLabel lbDefaultModemName;
        private Infragistics.Win.Misc.UltraLabel lbPhone;
        private Infragistics.Win.Misc.UltraLabel lbFrom;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkServerCopy;
        private Infragistics.Win.Misc.UltraLabel lbDocumenType;
        private Infragistics.Win.Misc.UltraLabel lbPassword;
        private Infragistics.Win.Misc.UltraLabel lbUserName;
        private Infragistics.Win.Misc.UltraLabel lbPort;
        private Infragistics.Win.Misc.UltraLabel lbServer;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkLookups;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtDbAPassword;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtDbAUsername;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtServerPort;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtServerName;
        private Infragistics.Win.Misc.UltraGroupBox gbImageEditor;
        private Infragistics.Win.Misc.UltraButton btnImageEditorBrowse;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtImageEditor;
        private Infragistics.Win.Misc.UltraLabel lbQueueRefreshRate;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cbProcessingEnabled;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboQueueRefresh;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboCover;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboModem;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboDocumentType;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboQualityFaxSend;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboPopupFaxSend;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboPriorityFaxSend;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboMailFaxSend;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtClientNode;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtPhoneRecipFrom;
        private System.Windows.Forms.ErrorProvider errorProvider;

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
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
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
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab3 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab4 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OptionsView));
            this.ultraTabPageControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.txtClientNode = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.cbProcessingEnabled = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.chkPdrvRaiseAdmin = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnServerAllocate = new Infragistics.Win.Misc.UltraButton();
            this.txtClientPath = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbProcessingEnabled = new Infragistics.Win.Misc.UltraLabel();
            this.lbClientHomeDirectory = new Infragistics.Win.Misc.UltraLabel();
            this.lbClientNodeNumber = new Infragistics.Win.Misc.UltraLabel();
            this.lbServerExist = new Infragistics.Win.Misc.UltraLabel();
            this.txtUserName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbClientUsername = new Infragistics.Win.Misc.UltraLabel();
            this.ultraTabPageControl2 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.txtPhoneRecipFrom = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.cboQualityFaxSend = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.cboPopupFaxSend = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.cboPriorityFaxSend = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.cboMailFaxSend = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.cboCover = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.cboModem = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.chkServerCopy = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.txtNameRecipFrom = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbQuality = new Infragistics.Win.Misc.UltraLabel();
            this.lbPopup = new Infragistics.Win.Misc.UltraLabel();
            this.lbPriority = new Infragistics.Win.Misc.UltraLabel();
            this.lbMail = new Infragistics.Win.Misc.UltraLabel();
            this.lbDefaultCoverSheet = new Infragistics.Win.Misc.UltraLabel();
            this.lbDefaultModemName = new Infragistics.Win.Misc.UltraLabel();
            this.lbPhone = new Infragistics.Win.Misc.UltraLabel();
            this.lbFrom = new Infragistics.Win.Misc.UltraLabel();
            this.ultraTabPageControl3 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.cboDocumentType = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.chkLookups = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.txtDbAPassword = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtDbAUsername = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtServerPort = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtServerName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbDocumenType = new Infragistics.Win.Misc.UltraLabel();
            this.lbPassword = new Infragistics.Win.Misc.UltraLabel();
            this.lbUserName = new Infragistics.Win.Misc.UltraLabel();
            this.lbPort = new Infragistics.Win.Misc.UltraLabel();
            this.lbServer = new Infragistics.Win.Misc.UltraLabel();
            this.ultraTabPageControl4 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.cboQueueRefresh = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lbQueueRefreshRate = new Infragistics.Win.Misc.UltraLabel();
            this.gbImageEditor = new Infragistics.Win.Misc.UltraGroupBox();
            this.btnImageEditorBrowse = new Infragistics.Win.Misc.UltraButton();
            this.txtImageEditor = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.tabOptions = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.ultraTabSharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.btnApply = new Infragistics.Win.Misc.UltraButton();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.ultraTabPageControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtClientNode)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbProcessingEnabled)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtClientPath)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtUserName)).BeginInit();
            this.ultraTabPageControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtPhoneRecipFrom)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboQualityFaxSend)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboPopupFaxSend)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboPriorityFaxSend)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboMailFaxSend)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboCover)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboModem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtNameRecipFrom)).BeginInit();
            this.ultraTabPageControl3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cboDocumentType)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDbAPassword)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDbAUsername)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtServerPort)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtServerName)).BeginInit();
            this.ultraTabPageControl4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cboQueueRefresh)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbImageEditor)).BeginInit();
            this.gbImageEditor.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtImageEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabOptions)).BeginInit();
            this.tabOptions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraTabPageControl1
            // 
            this.ultraTabPageControl1.Controls.Add(this.txtClientNode);
            this.ultraTabPageControl1.Controls.Add(this.cbProcessingEnabled);
            this.ultraTabPageControl1.Controls.Add(this.chkPdrvRaiseAdmin);
            this.ultraTabPageControl1.Controls.Add(this.btnServerAllocate);
            this.ultraTabPageControl1.Controls.Add(this.txtClientPath);
            this.ultraTabPageControl1.Controls.Add(this.lbProcessingEnabled);
            this.ultraTabPageControl1.Controls.Add(this.lbClientHomeDirectory);
            this.ultraTabPageControl1.Controls.Add(this.lbClientNodeNumber);
            this.ultraTabPageControl1.Controls.Add(this.lbServerExist);
            this.ultraTabPageControl1.Controls.Add(this.txtUserName);
            this.ultraTabPageControl1.Controls.Add(this.lbClientUsername);
            this.ultraTabPageControl1.Location = new System.Drawing.Point(1, 23);
            this.ultraTabPageControl1.Name = "ultraTabPageControl1";
            this.ultraTabPageControl1.Size = new System.Drawing.Size(445, 314);
            // 
            // txtClientNode
            // 
            this.txtClientNode.Location = new System.Drawing.Point(173, 135);
            this.txtClientNode.MaxLength = 3;
            this.txtClientNode.Name = "txtClientNode";
            this.txtClientNode.Size = new System.Drawing.Size(113, 21);
            this.txtClientNode.TabIndex = 3;
            this.txtClientNode.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtClientNode_KeyPress);
            // 
            // cbProcessingEnabled
            // 
            this.cbProcessingEnabled.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cbProcessingEnabled.Enabled = false;
            this.cbProcessingEnabled.Location = new System.Drawing.Point(173, 216);
            this.cbProcessingEnabled.Name = "cbProcessingEnabled";
            this.cbProcessingEnabled.Size = new System.Drawing.Size(243, 21);
            this.cbProcessingEnabled.TabIndex = 6;
            // 
            // chkPdrvRaiseAdmin
            // 
            appearance1.TextHAlignAsString = "Right";
            this.chkPdrvRaiseAdmin.Appearance = appearance1;
            this.chkPdrvRaiseAdmin.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.chkPdrvRaiseAdmin.Location = new System.Drawing.Point(25, 264);
            this.chkPdrvRaiseAdmin.Name = "chkPdrvRaiseAdmin";
            this.chkPdrvRaiseAdmin.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.chkPdrvRaiseAdmin.Size = new System.Drawing.Size(391, 20);
            this.chkPdrvRaiseAdmin.TabIndex = 7;
            this.chkPdrvRaiseAdmin.Text = "Raise Administration after fax shot";
            // 
            // btnServerAllocate
            // 
            this.btnServerAllocate.Location = new System.Drawing.Point(292, 134);
            this.btnServerAllocate.Name = "btnServerAllocate";
            this.btnServerAllocate.Size = new System.Drawing.Size(124, 23);
            this.btnServerAllocate.TabIndex = 4;
            this.btnServerAllocate.Text = "Server Allocate";
            this.btnServerAllocate.Click += new System.EventHandler(this.btnServerAllocate_Click);
            // 
            // txtClientPath
            // 
            this.txtClientPath.Location = new System.Drawing.Point(173, 175);
            this.txtClientPath.Name = "txtClientPath";
            this.txtClientPath.ReadOnly = true;
            this.txtClientPath.Size = new System.Drawing.Size(243, 21);
            this.txtClientPath.TabIndex = 5;
            // 
            // lbProcessingEnabled
            // 
            appearance2.TextVAlignAsString = "Middle";
            this.lbProcessingEnabled.Appearance = appearance2;
            this.lbProcessingEnabled.Location = new System.Drawing.Point(25, 216);
            this.lbProcessingEnabled.Name = "lbProcessingEnabled";
            this.lbProcessingEnabled.Size = new System.Drawing.Size(142, 23);
            this.lbProcessingEnabled.TabIndex = 5;
            this.lbProcessingEnabled.Text = "Processing Enabled";
            // 
            // lbClientHomeDirectory
            // 
            appearance3.TextVAlignAsString = "Middle";
            this.lbClientHomeDirectory.Appearance = appearance3;
            this.lbClientHomeDirectory.Location = new System.Drawing.Point(25, 174);
            this.lbClientHomeDirectory.Name = "lbClientHomeDirectory";
            this.lbClientHomeDirectory.Size = new System.Drawing.Size(142, 23);
            this.lbClientHomeDirectory.TabIndex = 4;
            this.lbClientHomeDirectory.Text = "Client's Home Directory";
            // 
            // lbClientNodeNumber
            // 
            appearance4.TextVAlignAsString = "Middle";
            this.lbClientNodeNumber.Appearance = appearance4;
            this.lbClientNodeNumber.Location = new System.Drawing.Point(25, 134);
            this.lbClientNodeNumber.Name = "lbClientNodeNumber";
            this.lbClientNodeNumber.Size = new System.Drawing.Size(142, 23);
            this.lbClientNodeNumber.TabIndex = 3;
            this.lbClientNodeNumber.Text = "Client's Node Number";
            // 
            // lbServerExist
            // 
            this.lbServerExist.Location = new System.Drawing.Point(173, 64);
            this.lbServerExist.Name = "lbServerExist";
            this.lbServerExist.Size = new System.Drawing.Size(243, 54);
            this.lbServerExist.TabIndex = 2;
            this.lbServerExist.Text = "If server exists on UNIX platform then the client user name must be an existing user name on the UNIX system.";
            // 
            // txtUserName
            // 
            this.txtUserName.Location = new System.Drawing.Point(173, 34);
            this.txtUserName.MaxLength = 100;
            this.txtUserName.Name = "txtUserName";
            this.txtUserName.Size = new System.Drawing.Size(243, 21);
            this.txtUserName.TabIndex = 1;
            this.txtUserName.KeyUp += new System.Windows.Forms.KeyEventHandler(this.txtUserName_KeyUp);
            // 
            // lbClientUsername
            // 
            appearance5.TextVAlignAsString = "Middle";
            this.lbClientUsername.Appearance = appearance5;
            this.lbClientUsername.Location = new System.Drawing.Point(25, 31);
            this.lbClientUsername.Name = "lbClientUsername";
            this.lbClientUsername.Size = new System.Drawing.Size(142, 23);
            this.lbClientUsername.TabIndex = 0;
            this.lbClientUsername.Text = "Client's User name";
            // 
            // ultraTabPageControl2
            // 
            this.ultraTabPageControl2.Controls.Add(this.txtPhoneRecipFrom);
            this.ultraTabPageControl2.Controls.Add(this.cboQualityFaxSend);
            this.ultraTabPageControl2.Controls.Add(this.cboPopupFaxSend);
            this.ultraTabPageControl2.Controls.Add(this.cboPriorityFaxSend);
            this.ultraTabPageControl2.Controls.Add(this.cboMailFaxSend);
            this.ultraTabPageControl2.Controls.Add(this.cboCover);
            this.ultraTabPageControl2.Controls.Add(this.cboModem);
            this.ultraTabPageControl2.Controls.Add(this.chkServerCopy);
            this.ultraTabPageControl2.Controls.Add(this.txtNameRecipFrom);
            this.ultraTabPageControl2.Controls.Add(this.lbQuality);
            this.ultraTabPageControl2.Controls.Add(this.lbPopup);
            this.ultraTabPageControl2.Controls.Add(this.lbPriority);
            this.ultraTabPageControl2.Controls.Add(this.lbMail);
            this.ultraTabPageControl2.Controls.Add(this.lbDefaultCoverSheet);
            this.ultraTabPageControl2.Controls.Add(this.lbDefaultModemName);
            this.ultraTabPageControl2.Controls.Add(this.lbPhone);
            this.ultraTabPageControl2.Controls.Add(this.lbFrom);
            this.ultraTabPageControl2.Location = new System.Drawing.Point(-10000, -10000);
            this.ultraTabPageControl2.Name = "ultraTabPageControl2";
            this.ultraTabPageControl2.Size = new System.Drawing.Size(445, 314);
            // 
            // txtPhoneRecipFrom
            // 
            this.txtPhoneRecipFrom.Location = new System.Drawing.Point(99, 43);
            this.txtPhoneRecipFrom.MaxLength = 100;
            this.txtPhoneRecipFrom.Name = "txtPhoneRecipFrom";
            this.txtPhoneRecipFrom.Size = new System.Drawing.Size(328, 21);
            this.txtPhoneRecipFrom.TabIndex = 17;
            this.txtPhoneRecipFrom.Validating += new System.ComponentModel.CancelEventHandler(this.txtPhoneRecipFrom_Validating);
            this.txtPhoneRecipFrom.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtPhoneRecipFrom_KeyPress);
            // 
            // cboQualityFaxSend
            // 
            this.cboQualityFaxSend.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cboQualityFaxSend.Location = new System.Drawing.Point(319, 180);
            this.cboQualityFaxSend.Name = "cboQualityFaxSend";
            this.cboQualityFaxSend.Size = new System.Drawing.Size(108, 21);
            this.cboQualityFaxSend.TabIndex = 23;
            // 
            // cboPopupFaxSend
            // 
            this.cboPopupFaxSend.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cboPopupFaxSend.Location = new System.Drawing.Point(319, 148);
            this.cboPopupFaxSend.Name = "cboPopupFaxSend";
            this.cboPopupFaxSend.Size = new System.Drawing.Size(108, 21);
            this.cboPopupFaxSend.TabIndex = 22;
            // 
            // cboPriorityFaxSend
            // 
            this.cboPriorityFaxSend.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cboPriorityFaxSend.Location = new System.Drawing.Point(99, 180);
            this.cboPriorityFaxSend.Name = "cboPriorityFaxSend";
            this.cboPriorityFaxSend.Size = new System.Drawing.Size(112, 21);
            this.cboPriorityFaxSend.TabIndex = 21;
            // 
            // cboMailFaxSend
            // 
            this.cboMailFaxSend.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cboMailFaxSend.Location = new System.Drawing.Point(99, 148);
            this.cboMailFaxSend.Name = "cboMailFaxSend";
            this.cboMailFaxSend.Size = new System.Drawing.Size(112, 21);
            this.cboMailFaxSend.TabIndex = 20;
            // 
            // cboCover
            // 
            this.cboCover.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cboCover.Location = new System.Drawing.Point(173, 112);
            this.cboCover.Name = "cboCover";
            this.cboCover.Size = new System.Drawing.Size(254, 21);
            this.cboCover.TabIndex = 19;
            // 
            // cboModem
            // 
            this.cboModem.Location = new System.Drawing.Point(173, 83);
            this.cboModem.Name = "cboModem";
            this.cboModem.Size = new System.Drawing.Size(254, 21);
            this.cboModem.TabIndex = 18;
            // 
            // chkServerCopy
            // 
            this.chkServerCopy.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.chkServerCopy.Location = new System.Drawing.Point(200, 222);
            this.chkServerCopy.Name = "chkServerCopy";
            this.chkServerCopy.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.chkServerCopy.Size = new System.Drawing.Size(227, 20);
            this.chkServerCopy.TabIndex = 24;
            this.chkServerCopy.Text = "Fax Send Post Processing";
            // 
            // txtNameRecipFrom
            // 
            this.txtNameRecipFrom.Location = new System.Drawing.Point(99, 17);
            this.txtNameRecipFrom.MaxLength = 100;
            this.txtNameRecipFrom.Name = "txtNameRecipFrom";
            this.txtNameRecipFrom.Size = new System.Drawing.Size(328, 21);
            this.txtNameRecipFrom.TabIndex = 16;
            // 
            // lbQuality
            // 
            appearance6.TextVAlignAsString = "Middle";
            this.lbQuality.Appearance = appearance6;
            this.lbQuality.Location = new System.Drawing.Point(248, 180);
            this.lbQuality.Name = "lbQuality";
            this.lbQuality.Size = new System.Drawing.Size(65, 23);
            this.lbQuality.TabIndex = 7;
            this.lbQuality.Text = "Quality";
            // 
            // lbPopup
            // 
            appearance7.TextVAlignAsString = "Middle";
            this.lbPopup.Appearance = appearance7;
            this.lbPopup.Location = new System.Drawing.Point(248, 148);
            this.lbPopup.Name = "lbPopup";
            this.lbPopup.Size = new System.Drawing.Size(65, 23);
            this.lbPopup.TabIndex = 6;
            this.lbPopup.Text = "Popup";
            // 
            // lbPriority
            // 
            appearance8.TextVAlignAsString = "Middle";
            this.lbPriority.Appearance = appearance8;
            this.lbPriority.Location = new System.Drawing.Point(19, 179);
            this.lbPriority.Name = "lbPriority";
            this.lbPriority.Size = new System.Drawing.Size(74, 23);
            this.lbPriority.TabIndex = 5;
            this.lbPriority.Text = "Priority";
            // 
            // lbMail
            // 
            appearance9.TextVAlignAsString = "Middle";
            this.lbMail.Appearance = appearance9;
            this.lbMail.Location = new System.Drawing.Point(19, 147);
            this.lbMail.Name = "lbMail";
            this.lbMail.Size = new System.Drawing.Size(74, 23);
            this.lbMail.TabIndex = 4;
            this.lbMail.Text = "Mail";
            // 
            // lbDefaultCoverSheet
            // 
            appearance10.TextVAlignAsString = "Middle";
            this.lbDefaultCoverSheet.Appearance = appearance10;
            this.lbDefaultCoverSheet.Location = new System.Drawing.Point(19, 110);
            this.lbDefaultCoverSheet.Name = "lbDefaultCoverSheet";
            this.lbDefaultCoverSheet.Size = new System.Drawing.Size(148, 23);
            this.lbDefaultCoverSheet.TabIndex = 3;
            this.lbDefaultCoverSheet.Text = "Default Cover Sheet";
            // 
            // lbDefaultModemName
            // 
            appearance11.TextVAlignAsString = "Middle";
            this.lbDefaultModemName.Appearance = appearance11;
            this.lbDefaultModemName.Location = new System.Drawing.Point(19, 81);
            this.lbDefaultModemName.Name = "lbDefaultModemName";
            this.lbDefaultModemName.Size = new System.Drawing.Size(148, 23);
            this.lbDefaultModemName.TabIndex = 2;
            this.lbDefaultModemName.Text = "Default Modem Name";
            // 
            // lbPhone
            // 
            appearance12.TextVAlignAsString = "Middle";
            this.lbPhone.Appearance = appearance12;
            this.lbPhone.Location = new System.Drawing.Point(19, 42);
            this.lbPhone.Name = "lbPhone";
            this.lbPhone.Size = new System.Drawing.Size(74, 23);
            this.lbPhone.TabIndex = 1;
            this.lbPhone.Text = "Phone";
            // 
            // lbFrom
            // 
            appearance13.TextVAlignAsString = "Middle";
            this.lbFrom.Appearance = appearance13;
            this.lbFrom.Location = new System.Drawing.Point(19, 13);
            this.lbFrom.Name = "lbFrom";
            this.lbFrom.Size = new System.Drawing.Size(74, 23);
            this.lbFrom.TabIndex = 0;
            this.lbFrom.Text = "From";
            // 
            // ultraTabPageControl3
            // 
            this.ultraTabPageControl3.Controls.Add(this.cboDocumentType);
            this.ultraTabPageControl3.Controls.Add(this.chkLookups);
            this.ultraTabPageControl3.Controls.Add(this.txtDbAPassword);
            this.ultraTabPageControl3.Controls.Add(this.txtDbAUsername);
            this.ultraTabPageControl3.Controls.Add(this.txtServerPort);
            this.ultraTabPageControl3.Controls.Add(this.txtServerName);
            this.ultraTabPageControl3.Controls.Add(this.lbDocumenType);
            this.ultraTabPageControl3.Controls.Add(this.lbPassword);
            this.ultraTabPageControl3.Controls.Add(this.lbUserName);
            this.ultraTabPageControl3.Controls.Add(this.lbPort);
            this.ultraTabPageControl3.Controls.Add(this.lbServer);
            this.ultraTabPageControl3.Location = new System.Drawing.Point(-10000, -10000);
            this.ultraTabPageControl3.Name = "ultraTabPageControl3";
            this.ultraTabPageControl3.Size = new System.Drawing.Size(445, 314);
            // 
            // cboDocumentType
            // 
            this.cboDocumentType.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cboDocumentType.Location = new System.Drawing.Point(131, 155);
            this.cboDocumentType.Name = "cboDocumentType";
            this.cboDocumentType.Size = new System.Drawing.Size(298, 21);
            this.cboDocumentType.TabIndex = 18;
            // 
            // chkLookups
            // 
            this.chkLookups.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.chkLookups.Location = new System.Drawing.Point(341, 185);
            this.chkLookups.Name = "chkLookups";
            this.chkLookups.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.chkLookups.Size = new System.Drawing.Size(88, 20);
            this.chkLookups.TabIndex = 17;
            this.chkLookups.Text = "Lookups";
            // 
            // txtDbAPassword
            // 
            this.txtDbAPassword.Location = new System.Drawing.Point(131, 108);
            this.txtDbAPassword.Name = "txtDbAPassword";
            this.txtDbAPassword.Size = new System.Drawing.Size(298, 21);
            this.txtDbAPassword.TabIndex = 12;
            // 
            // txtDbAUsername
            // 
            this.txtDbAUsername.Location = new System.Drawing.Point(131, 79);
            this.txtDbAUsername.Name = "txtDbAUsername";
            this.txtDbAUsername.Size = new System.Drawing.Size(298, 21);
            this.txtDbAUsername.TabIndex = 11;
            // 
            // txtServerPort
            // 
            this.txtServerPort.Location = new System.Drawing.Point(131, 50);
            this.txtServerPort.Name = "txtServerPort";
            this.txtServerPort.Size = new System.Drawing.Size(298, 21);
            this.txtServerPort.TabIndex = 10;
            // 
            // txtServerName
            // 
            this.txtServerName.Location = new System.Drawing.Point(131, 21);
            this.txtServerName.Name = "txtServerName";
            this.txtServerName.Size = new System.Drawing.Size(298, 21);
            this.txtServerName.TabIndex = 9;
            // 
            // lbDocumenType
            // 
            appearance14.TextVAlignAsString = "Middle";
            this.lbDocumenType.Appearance = appearance14;
            this.lbDocumenType.Location = new System.Drawing.Point(21, 155);
            this.lbDocumenType.Name = "lbDocumenType";
            this.lbDocumenType.Size = new System.Drawing.Size(104, 23);
            this.lbDocumenType.TabIndex = 5;
            this.lbDocumenType.Text = "Document type";
            // 
            // lbPassword
            // 
            appearance15.TextVAlignAsString = "Middle";
            this.lbPassword.Appearance = appearance15;
            this.lbPassword.Location = new System.Drawing.Point(21, 108);
            this.lbPassword.Name = "lbPassword";
            this.lbPassword.Size = new System.Drawing.Size(104, 23);
            this.lbPassword.TabIndex = 4;
            this.lbPassword.Text = "Password";
            // 
            // lbUserName
            // 
            appearance16.TextVAlignAsString = "Middle";
            this.lbUserName.Appearance = appearance16;
            this.lbUserName.Location = new System.Drawing.Point(21, 79);
            this.lbUserName.Name = "lbUserName";
            this.lbUserName.Size = new System.Drawing.Size(104, 23);
            this.lbUserName.TabIndex = 3;
            this.lbUserName.Text = "User Name";
            // 
            // lbPort
            // 
            appearance17.TextVAlignAsString = "Middle";
            this.lbPort.Appearance = appearance17;
            this.lbPort.Location = new System.Drawing.Point(21, 50);
            this.lbPort.Name = "lbPort";
            this.lbPort.Size = new System.Drawing.Size(104, 23);
            this.lbPort.TabIndex = 2;
            this.lbPort.Text = "Port";
            // 
            // lbServer
            // 
            appearance18.TextVAlignAsString = "Middle";
            this.lbServer.Appearance = appearance18;
            this.lbServer.Location = new System.Drawing.Point(21, 21);
            this.lbServer.Name = "lbServer";
            this.lbServer.Size = new System.Drawing.Size(104, 23);
            this.lbServer.TabIndex = 1;
            this.lbServer.Text = "Server";
            // 
            // ultraTabPageControl4
            // 
            this.ultraTabPageControl4.Controls.Add(this.cboQueueRefresh);
            this.ultraTabPageControl4.Controls.Add(this.lbQueueRefreshRate);
            this.ultraTabPageControl4.Controls.Add(this.gbImageEditor);
            this.ultraTabPageControl4.Location = new System.Drawing.Point(-10000, -10000);
            this.ultraTabPageControl4.Name = "ultraTabPageControl4";
            this.ultraTabPageControl4.Size = new System.Drawing.Size(445, 314);
            // 
            // cboQueueRefresh
            // 
            this.cboQueueRefresh.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cboQueueRefresh.Location = new System.Drawing.Point(172, 132);
            this.cboQueueRefresh.Name = "cboQueueRefresh";
            this.cboQueueRefresh.Size = new System.Drawing.Size(153, 21);
            this.cboQueueRefresh.TabIndex = 11;
            // 
            // lbQueueRefreshRate
            // 
            appearance19.TextVAlignAsString = "Middle";
            this.lbQueueRefreshRate.Appearance = appearance19;
            this.lbQueueRefreshRate.Location = new System.Drawing.Point(22, 132);
            this.lbQueueRefreshRate.Name = "lbQueueRefreshRate";
            this.lbQueueRefreshRate.Size = new System.Drawing.Size(145, 23);
            this.lbQueueRefreshRate.TabIndex = 1;
            this.lbQueueRefreshRate.Text = "Queue Refresh Rate";
            // 
            // gbImageEditor
            // 
            this.gbImageEditor.Controls.Add(this.btnImageEditorBrowse);
            this.gbImageEditor.Controls.Add(this.txtImageEditor);
            this.gbImageEditor.Location = new System.Drawing.Point(15, 26);
            this.gbImageEditor.Name = "gbImageEditor";
            this.gbImageEditor.Size = new System.Drawing.Size(418, 76);
            this.gbImageEditor.TabIndex = 0;
            this.gbImageEditor.Text = "Image Editing Program";
            // 
            // btnImageEditorBrowse
            // 
            this.btnImageEditorBrowse.Location = new System.Drawing.Point(335, 31);
            this.btnImageEditorBrowse.Name = "btnImageEditorBrowse";
            this.btnImageEditorBrowse.Size = new System.Drawing.Size(75, 23);
            this.btnImageEditorBrowse.TabIndex = 11;
            this.btnImageEditorBrowse.Text = "Browse";
            this.btnImageEditorBrowse.Click += new System.EventHandler(this.btnImageEditorBrowse_Click);
            // 
            // txtImageEditor
            // 
            this.txtImageEditor.Location = new System.Drawing.Point(6, 32);
            this.txtImageEditor.Name = "txtImageEditor";
            this.txtImageEditor.Size = new System.Drawing.Size(304, 21);
            this.txtImageEditor.TabIndex = 10;
            this.txtImageEditor.Validating += new System.ComponentModel.CancelEventHandler(this.txtImageEditor_Validating);
            // 
            // tabOptions
            // 
            this.tabOptions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tabOptions.Controls.Add(this.ultraTabSharedControlsPage1);
            this.tabOptions.Controls.Add(this.ultraTabPageControl1);
            this.tabOptions.Controls.Add(this.ultraTabPageControl2);
            this.tabOptions.Controls.Add(this.ultraTabPageControl3);
            this.tabOptions.Controls.Add(this.ultraTabPageControl4);
            this.tabOptions.Location = new System.Drawing.Point(13, 13);
            this.tabOptions.Name = "tabOptions";
            this.tabOptions.SharedControlsPage = this.ultraTabSharedControlsPage1;
            this.tabOptions.Size = new System.Drawing.Size(449, 340);
            this.tabOptions.TabIndex = 0;
            ultraTab1.Key = "tabClient";
            ultraTab1.TabPage = this.ultraTabPageControl1;
            ultraTab1.Text = "Client";
            ultraTab2.Key = "tabFaxDetails";
            ultraTab2.TabPage = this.ultraTabPageControl2;
            ultraTab2.Text = "Fax Details";
            ultraTab3.Key = "tabArchive Details";
            ultraTab3.TabPage = this.ultraTabPageControl3;
            ultraTab3.Text = "Archive Details";
            ultraTab4.Key = "tabMiscellaneous";
            ultraTab4.TabPage = this.ultraTabPageControl4;
            ultraTab4.Text = "Miscellaneous";
            this.tabOptions.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2,
            ultraTab3,
            ultraTab4});
            // 
            // ultraTabSharedControlsPage1
            // 
            this.ultraTabSharedControlsPage1.Location = new System.Drawing.Point(-10000, -10000);
            this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
            this.ultraTabSharedControlsPage1.Size = new System.Drawing.Size(445, 314);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(387, 359);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 10;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnApply
            // 
            this.btnApply.Location = new System.Drawing.Point(306, 359);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(75, 23);
            this.btnApply.TabIndex = 9;
            this.btnApply.Text = "Apply";
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(225, 359);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 8;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // errorProvider
            // 
            this.errorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errorProvider.ContainerControl = this;
            // 
            // OptionsView
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(474, 394);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.tabOptions);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "OptionsView";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Options";
            this.Load += new System.EventHandler(this.OptionsView_Load);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.OptionsView_KeyUp);
            this.ultraTabPageControl1.ResumeLayout(false);
            this.ultraTabPageControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtClientNode)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbProcessingEnabled)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtClientPath)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtUserName)).EndInit();
            this.ultraTabPageControl2.ResumeLayout(false);
            this.ultraTabPageControl2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtPhoneRecipFrom)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboQualityFaxSend)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboPopupFaxSend)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboPriorityFaxSend)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboMailFaxSend)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboCover)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboModem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtNameRecipFrom)).EndInit();
            this.ultraTabPageControl3.ResumeLayout(false);
            this.ultraTabPageControl3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cboDocumentType)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDbAPassword)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDbAUsername)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtServerPort)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtServerName)).EndInit();
            this.ultraTabPageControl4.ResumeLayout(false);
            this.ultraTabPageControl4.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cboQueueRefresh)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbImageEditor)).EndInit();
            this.gbImageEditor.ResumeLayout(false);
            this.gbImageEditor.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtImageEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabOptions)).EndInit();
            this.tabOptions.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}

/*
 * Edits a DbMail INI file in a five-tab dialog: General, Reporting, SMTP, MAPI and Notify. The
 * constructor used sets the mode: a plain local path, a Windows server reached through a UNC path,
 * or a Unix server reached through Common.DownloadFile and Common.UploadFile with a temporary
 * local copy. On load the file is parsed through DbMailIniManager and its values copied into the
 * controls, or new-file defaults are applied. Every edit handler enables Apply. Ok and Apply both
 * run CheckValidateForm and then UpdateDbMailIni, which rebuilds the four info objects from the
 * controls, serialises them and writes or uploads the result.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Text.RegularExpressions;

#endregion Using Directives

namespace DbMailAdmin.Forms
{
    /// <summary>
    /// Properties dialog for one DbMail INI file; the fields set by the chosen constructor decide
    /// where that file is read from and written to.
    /// </summary>
    public class DBMailPropertiesForm : BaseForm
    {
        /// <summary>
        /// Container created in InitializeComponent; tabMain and err are constructed with it, so
        /// they are disposed when Dispose releases it.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager tabMain;
        private Infragistics.Win.UltraWinTabControl.UltraTabControl tabProperties;
        private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage ultraTabSharedControlsPage1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl tpGeneral;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl tpReporting;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl tpSmtp;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl tpMapi;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl tpNotify;
        /// <summary>
        /// Item 0 is SMTP and item 1 is MAPI; LoadINIFile and UpdateDbMailIni both map the delivery
        /// setting through these indexes, so reordering the items changes what is saved.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraOptionSet opsDeliveryMethod;

        //*************
        // General Tab
        //*************
        private Infragistics.Win.Misc.UltraLabel lbMailFrom;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtAddressBook;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtReplyTo;
        private Infragistics.Win.Misc.UltraLabel lbReplyTo;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtMailFrom;
        //*****************
        // Reporting Tab
        //*****************
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtLogFile;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtSendCopyTo;
        private Infragistics.Win.Misc.UltraLabel lbSendCopy;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbRecord;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbSendCopy;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtConfirmationScript;
        //*************
        // SMTP Tab
        //*************
        private Infragistics.Win.Misc.UltraLabel lbPostNumber;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtHostname;
        private Infragistics.Win.Misc.UltraLabel lbHostname;
        //*************
        // MAPI Tab
        //*************
        private Infragistics.Win.Misc.UltraLabel lbProfileName;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtProfileName;
        //*************
        // Notify Tab
        //*************
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbRequestDelivery;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbRequestRead;

        #region User Components

        private Infragistics.Win.Misc.UltraButton btnApply;
        private Infragistics.Win.Misc.UltraButton btnCancel;
        private Infragistics.Win.Misc.UltraButton btnOk;
        private Infragistics.Win.Misc.UltraLabel lbNote;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtDefaultMime;
        private Infragistics.Win.Misc.UltraLabel lbDefaultMimeType;
        private Infragistics.Win.Misc.UltraLabel lbBase64Lines;
        private Infragistics.Win.Misc.UltraLabel lbRetryCount;
        private Infragistics.Win.Misc.UltraLabel lbRetrySleep;
        private Infragistics.Win.Misc.UltraLabel lbTimeout;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor cbStore;
        private Infragistics.Win.Misc.UltraLabel lbPassword;
        private Infragistics.Win.Misc.UltraLabel lbUsername;
        /// <summary>
        /// Holds "NONE" and "LOGIN", added at run time by LoadINIFile or ApplyNewFileDefaults;
        /// choosing LOGIN is what enables the user name, password and Base64 store controls.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cboAuthorisation;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtPassword;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtUsername;
        private Infragistics.Win.Misc.UltraLabel lbAuthorisation;
        private Infragistics.Win.Misc.UltraButton btnBrowseLogFile;
        private OpenFileDialog ofOpenFile;
        private Infragistics.Win.Misc.UltraButton btnBrowseAddressFile;
        private OpenFileDialog ofOpenAddressFile;
        private Infragistics.Win.Misc.UltraButton btnBrowseConfirmFile;
        private OpenFileDialog ofOpenConfirmFile;
        private Infragistics.Win.Misc.UltraGroupBox gbxMailDelivery;
        private Infragistics.Win.Misc.UltraGroupBox gbxAdminMailAddress;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtMailAddress;
        private Infragistics.Win.Misc.UltraGroupBox gbxAddressBookLocation;
        private Infragistics.Win.Misc.UltraGroupBox gbxDefaultSetting;
        private Infragistics.Win.Misc.UltraGroupBox gbxLogFile;
        private Infragistics.Win.Misc.UltraGroupBox gbxConfirmScript;
        private Infragistics.Win.Misc.UltraGroupBox gbxSetting;
        private Infragistics.Win.Misc.UltraGroupBox gbxLoggingOptions;
        private Infragistics.Win.Misc.UltraGroupBox gbxMapiClientDetails;
        private Infragistics.Win.Misc.UltraGroupBox gbxNotification;
        private Infragistics.Win.Misc.UltraLabel lbRequestRead;
        private Infragistics.Win.Misc.UltraLabel lbRequestDelivery;
        private Infragistics.Win.Misc.UltraGroupBox gbxMailHostDetail;
        private Infragistics.Win.Misc.UltraGroupBox gbxConnectionSetting;
        private Infragistics.Win.Misc.UltraGroupBox gbxSMTPAuthor;
        /// <summary>
        /// Accepts 0 to 65535 and starts at 25, but CheckValidateForm rejects 0, so the usable
        /// range is 1 to 65535.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor udnPortNumber;
        private Infragistics.Win.Misc.UltraGroupBox gbxAttachmentSetting;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor txtTimeout;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor txtRetryCount;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor txtRetrySleep;
        /// <summary>
        /// Shows a per-control error icon for each field that fails CheckValidateForm; the icons
        /// are cleared at the start of every validation pass.
        /// </summary>
        private System.Windows.Forms.ErrorProvider err;
        
        #endregion User Components
        //***********
        // SMTP Tab
        //***********
        public Infragistics.Win.UltraWinEditors.UltraNumericEditor txtBase64;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is released here, together with the components
            // registered with it, before the base form disposes its controls.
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DBMailPropertiesForm));
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab3 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab4 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab5 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            this.tpGeneral = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.gbxAddressBookLocation = new Infragistics.Win.Misc.UltraGroupBox();
            this.btnBrowseAddressFile = new Infragistics.Win.Misc.UltraButton();
            this.txtAddressBook = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.gbxDefaultSetting = new Infragistics.Win.Misc.UltraGroupBox();
            this.txtReplyTo = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbMailFrom = new Infragistics.Win.Misc.UltraLabel();
            this.lbReplyTo = new Infragistics.Win.Misc.UltraLabel();
            this.txtMailFrom = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.gbxAdminMailAddress = new Infragistics.Win.Misc.UltraGroupBox();
            this.txtMailAddress = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.gbxMailDelivery = new Infragistics.Win.Misc.UltraGroupBox();
            this.opsDeliveryMethod = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.tabMain = new Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager(this.components);
            this.tabProperties = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.ultraTabSharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.tpReporting = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.gbxConfirmScript = new Infragistics.Win.Misc.UltraGroupBox();
            this.btnBrowseConfirmFile = new Infragistics.Win.Misc.UltraButton();
            this.txtConfirmationScript = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.gbxSetting = new Infragistics.Win.Misc.UltraGroupBox();
            this.txtSendCopyTo = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbSendCopy = new Infragistics.Win.Misc.UltraLabel();
            this.gbxLoggingOptions = new Infragistics.Win.Misc.UltraGroupBox();
            this.cbRecord = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cbSendCopy = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.gbxLogFile = new Infragistics.Win.Misc.UltraGroupBox();
            this.btnBrowseLogFile = new Infragistics.Win.Misc.UltraButton();
            this.txtLogFile = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.tpSmtp = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.gbxAttachmentSetting = new Infragistics.Win.Misc.UltraGroupBox();
            this.txtBase64 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.txtDefaultMime = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbBase64Lines = new Infragistics.Win.Misc.UltraLabel();
            this.lbDefaultMimeType = new Infragistics.Win.Misc.UltraLabel();
            this.gbxConnectionSetting = new Infragistics.Win.Misc.UltraGroupBox();
            this.txtRetryCount = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.txtRetrySleep = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.txtTimeout = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lbTimeout = new Infragistics.Win.Misc.UltraLabel();
            this.lbRetryCount = new Infragistics.Win.Misc.UltraLabel();
            this.lbRetrySleep = new Infragistics.Win.Misc.UltraLabel();
            this.gbxSMTPAuthor = new Infragistics.Win.Misc.UltraGroupBox();
            this.cbStore = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cboAuthorisation = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.lbPassword = new Infragistics.Win.Misc.UltraLabel();
            this.lbAuthorisation = new Infragistics.Win.Misc.UltraLabel();
            this.lbUsername = new Infragistics.Win.Misc.UltraLabel();
            this.txtUsername = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtPassword = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.gbxMailHostDetail = new Infragistics.Win.Misc.UltraGroupBox();
            this.udnPortNumber = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lbHostname = new Infragistics.Win.Misc.UltraLabel();
            this.lbPostNumber = new Infragistics.Win.Misc.UltraLabel();
            this.txtHostname = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.tpMapi = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.gbxMapiClientDetails = new Infragistics.Win.Misc.UltraGroupBox();
            this.txtProfileName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lbProfileName = new Infragistics.Win.Misc.UltraLabel();
            this.tpNotify = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.gbxNotification = new Infragistics.Win.Misc.UltraGroupBox();
            this.lbRequestRead = new Infragistics.Win.Misc.UltraLabel();
            this.cbRequestDelivery = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lbRequestDelivery = new Infragistics.Win.Misc.UltraLabel();
            this.cbRequestRead = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.lbNote = new Infragistics.Win.Misc.UltraLabel();
            this.btnOk = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.btnApply = new Infragistics.Win.Misc.UltraButton();
            this.ofOpenFile = new System.Windows.Forms.OpenFileDialog();
            this.ofOpenAddressFile = new System.Windows.Forms.OpenFileDialog();
            this.ofOpenConfirmFile = new System.Windows.Forms.OpenFileDialog();
            this.err = new System.Windows.Forms.ErrorProvider(this.components);
            this.tpGeneral.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbxAddressBookLocation)).BeginInit();
            this.gbxAddressBookLocation.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtAddressBook)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxDefaultSetting)).BeginInit();
            this.gbxDefaultSetting.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtReplyTo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtMailFrom)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxAdminMailAddress)).BeginInit();
            this.gbxAdminMailAddress.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtMailAddress)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxMailDelivery)).BeginInit();
            this.gbxMailDelivery.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.opsDeliveryMethod)).BeginInit();
            this.tpReporting.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbxConfirmScript)).BeginInit();
            this.gbxConfirmScript.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtConfirmationScript)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxSetting)).BeginInit();
            this.gbxSetting.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtSendCopyTo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxLoggingOptions)).BeginInit();
            this.gbxLoggingOptions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbxLogFile)).BeginInit();
            this.gbxLogFile.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtLogFile)).BeginInit();
            this.tpSmtp.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbxAttachmentSetting)).BeginInit();
            this.gbxAttachmentSetting.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtBase64)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDefaultMime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxConnectionSetting)).BeginInit();
            this.gbxConnectionSetting.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtRetryCount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtRetrySleep)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTimeout)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxSMTPAuthor)).BeginInit();
            this.gbxSMTPAuthor.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cboAuthorisation)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtUsername)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPassword)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxMailHostDetail)).BeginInit();
            this.gbxMailHostDetail.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udnPortNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtHostname)).BeginInit();
            this.tpMapi.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbxMapiClientDetails)).BeginInit();
            this.gbxMapiClientDetails.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtProfileName)).BeginInit();
            this.tpNotify.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbxNotification)).BeginInit();
            this.gbxNotification.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tabMain)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabProperties)).BeginInit();
            this.tabProperties.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.err)).BeginInit();
            this.SuspendLayout();
            // 
            // tpGeneral
            // 
            this.tpGeneral.Controls.Add(this.gbxAddressBookLocation);
            this.tpGeneral.Controls.Add(this.gbxDefaultSetting);
            this.tpGeneral.Controls.Add(this.gbxAdminMailAddress);
            this.tpGeneral.Controls.Add(this.gbxMailDelivery);
            this.tpGeneral.Location = new System.Drawing.Point(1, 23);
            this.tpGeneral.Name = "tpGeneral";
            this.tpGeneral.Padding = new System.Windows.Forms.Padding(3, 5, 3, 3);
            this.tpGeneral.Size = new System.Drawing.Size(410, 360);
            // 
            // gbxAddressBookLocation
            // 
            this.gbxAddressBookLocation.Controls.Add(this.btnBrowseAddressFile);
            this.gbxAddressBookLocation.Controls.Add(this.txtAddressBook);
            this.gbxAddressBookLocation.Location = new System.Drawing.Point(-2, 191);
            this.gbxAddressBookLocation.Name = "gbxAddressBookLocation";
            this.gbxAddressBookLocation.Size = new System.Drawing.Size(415, 46);
            this.gbxAddressBookLocation.TabIndex = 1;
            this.gbxAddressBookLocation.Text = "Address Book Location";
            // 
            // btnBrowseAddressFile
            // 
            this.btnBrowseAddressFile.Location = new System.Drawing.Point(375, 17);
            this.btnBrowseAddressFile.Name = "btnBrowseAddressFile";
            this.btnBrowseAddressFile.Size = new System.Drawing.Size(33, 23);
            this.btnBrowseAddressFile.TabIndex = 0;
            this.btnBrowseAddressFile.Text = "...";
            this.btnBrowseAddressFile.Click += new System.EventHandler(this.btnBrowseAddressFile_Click);
            // 
            // txtAddressBook
            // 
            this.txtAddressBook.Location = new System.Drawing.Point(6, 19);
            this.txtAddressBook.Name = "txtAddressBook";
            this.txtAddressBook.Size = new System.Drawing.Size(361, 21);
            this.txtAddressBook.TabIndex = 0;
            this.txtAddressBook.TextChanged += new System.EventHandler(this.txtAddressBook_TextChanged);
            // 
            // gbxDefaultSetting
            // 
            this.gbxDefaultSetting.Controls.Add(this.txtReplyTo);
            this.gbxDefaultSetting.Controls.Add(this.lbMailFrom);
            this.gbxDefaultSetting.Controls.Add(this.lbReplyTo);
            this.gbxDefaultSetting.Controls.Add(this.txtMailFrom);
            this.gbxDefaultSetting.Location = new System.Drawing.Point(-2, 122);
            this.gbxDefaultSetting.Name = "gbxDefaultSetting";
            this.gbxDefaultSetting.Size = new System.Drawing.Size(415, 70);
            this.gbxDefaultSetting.TabIndex = 1;
            this.gbxDefaultSetting.Text = "Default Setting";
            // 
            // txtReplyTo
            // 
            this.txtReplyTo.Location = new System.Drawing.Point(112, 41);
            this.txtReplyTo.Name = "txtReplyTo";
            this.txtReplyTo.Size = new System.Drawing.Size(279, 21);
            this.txtReplyTo.TabIndex = 1;
            this.txtReplyTo.TextChanged += new System.EventHandler(this.txtReplyTo_TextChanged);
            // 
            // lbMailFrom
            // 
            this.lbMailFrom.Location = new System.Drawing.Point(6, 18);
            this.lbMailFrom.Name = "lbMailFrom";
            this.lbMailFrom.Size = new System.Drawing.Size(98, 17);
            this.lbMailFrom.TabIndex = 0;
            this.lbMailFrom.Text = "Mail From";
            // 
            // lbReplyTo
            // 
            this.lbReplyTo.Location = new System.Drawing.Point(6, 45);
            this.lbReplyTo.Name = "lbReplyTo";
            this.lbReplyTo.Size = new System.Drawing.Size(98, 17);
            this.lbReplyTo.TabIndex = 0;
            this.lbReplyTo.Text = "Reply To";
            // 
            // txtMailFrom
            // 
            this.txtMailFrom.Location = new System.Drawing.Point(112, 14);
            this.txtMailFrom.Name = "txtMailFrom";
            this.txtMailFrom.Size = new System.Drawing.Size(279, 21);
            this.txtMailFrom.TabIndex = 0;
            this.txtMailFrom.TextChanged += new System.EventHandler(this.txtMailFrom_TextChanged);
            // 
            // gbxAdminMailAddress
            // 
            this.gbxAdminMailAddress.Controls.Add(this.txtMailAddress);
            this.gbxAdminMailAddress.Location = new System.Drawing.Point(-2, 67);
            this.gbxAdminMailAddress.Name = "gbxAdminMailAddress";
            this.gbxAdminMailAddress.Size = new System.Drawing.Size(415, 55);
            this.gbxAdminMailAddress.TabIndex = 1;
            this.gbxAdminMailAddress.Text = "Administrator\'s Mail Address";
            // 
            // txtMailAddress
            // 
            this.txtMailAddress.Location = new System.Drawing.Point(8, 19);
            this.txtMailAddress.Name = "txtMailAddress";
            this.txtMailAddress.Size = new System.Drawing.Size(383, 21);
            this.txtMailAddress.TabIndex = 0;
            this.txtMailAddress.TextChanged += new System.EventHandler(this.txtMailAddress_TextChanged);
            // 
            // gbxMailDelivery
            // 
            this.gbxMailDelivery.Controls.Add(this.opsDeliveryMethod);
            this.gbxMailDelivery.Location = new System.Drawing.Point(-2, 0);
            this.gbxMailDelivery.Name = "gbxMailDelivery";
            this.gbxMailDelivery.Size = new System.Drawing.Size(415, 67);
            this.gbxMailDelivery.TabIndex = 1;
            this.gbxMailDelivery.Text = "Mail Delivery Method";
            // 
            // opsDeliveryMethod
            // 
            this.opsDeliveryMethod.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            this.opsDeliveryMethod.CheckedIndex = 0;
            valueListItem1.DataValue = "SMTP";
            valueListItem1.DisplayText = "SMTP (simple mail transfer protocol)";
            valueListItem2.DataValue = "MAPI";
            valueListItem2.DisplayText = "MAPI (Mail Application Programming Interface)";
            this.opsDeliveryMethod.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2});
            this.opsDeliveryMethod.ItemSpacingHorizontal = 8;
            this.opsDeliveryMethod.ItemSpacingVertical = 8;
            this.opsDeliveryMethod.Location = new System.Drawing.Point(8, 16);
            this.opsDeliveryMethod.Name = "opsDeliveryMethod";
            this.opsDeliveryMethod.Size = new System.Drawing.Size(400, 45);
            this.opsDeliveryMethod.TabIndex = 0;
            this.opsDeliveryMethod.Text = "SMTP (simple mail transfer protocol)";
            this.opsDeliveryMethod.TextChanged += new System.EventHandler(this.opsDeliveryMethod_TextChanged);
            // 
            // tabMain
            // 
            this.tabMain.MdiParent = this;
            // 
            // tabProperties
            // 
            this.tabProperties.CloseButtonLocation = Infragistics.Win.UltraWinTabs.TabCloseButtonLocation.None;
            this.tabProperties.Controls.Add(this.ultraTabSharedControlsPage1);
            this.tabProperties.Controls.Add(this.tpGeneral);
            this.tabProperties.Controls.Add(this.tpReporting);
            this.tabProperties.Controls.Add(this.tpSmtp);
            this.tabProperties.Controls.Add(this.tpMapi);
            this.tabProperties.Controls.Add(this.tpNotify);
            this.tabProperties.Dock = System.Windows.Forms.DockStyle.Top;
            this.tabProperties.Location = new System.Drawing.Point(0, 0);
            this.tabProperties.Name = "tabProperties";
            this.tabProperties.SharedControlsPage = this.ultraTabSharedControlsPage1;
            this.tabProperties.Size = new System.Drawing.Size(414, 386);
            this.tabProperties.TabIndex = 3;
            ultraTab1.Key = "tabGeneral";
            ultraTab1.TabPage = this.tpGeneral;
            ultraTab1.Text = "General";
            ultraTab2.Key = "tabReporting";
            ultraTab2.TabPage = this.tpReporting;
            ultraTab2.Text = "Reporting";
            ultraTab3.Key = "tabSmtp";
            ultraTab3.TabPage = this.tpSmtp;
            ultraTab3.Text = "SMTP";
            ultraTab4.Key = "tabMapi";
            ultraTab4.TabPage = this.tpMapi;
            ultraTab4.Text = "MAPI";
            ultraTab5.Key = "tabNotify";
            ultraTab5.TabPage = this.tpNotify;
            ultraTab5.Text = "Notify";
            this.tabProperties.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2,
            ultraTab3,
            ultraTab4,
            ultraTab5});
            // 
            // ultraTabSharedControlsPage1
            // 
            this.ultraTabSharedControlsPage1.Location = new System.Drawing.Point(-10000, -10000);
            this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
            this.ultraTabSharedControlsPage1.Size = new System.Drawing.Size(410, 360);
            // 
            // tpReporting
            // 
            this.tpReporting.Controls.Add(this.gbxConfirmScript);
            this.tpReporting.Controls.Add(this.gbxSetting);
            this.tpReporting.Controls.Add(this.gbxLoggingOptions);
            this.tpReporting.Controls.Add(this.gbxLogFile);
            this.tpReporting.Location = new System.Drawing.Point(-10000, -10000);
            this.tpReporting.Name = "tpReporting";
            this.tpReporting.Padding = new System.Windows.Forms.Padding(3, 5, 3, 3);
            this.tpReporting.Size = new System.Drawing.Size(410, 360);
            // 
            // gbxConfirmScript
            // 
            this.gbxConfirmScript.Controls.Add(this.btnBrowseConfirmFile);
            this.gbxConfirmScript.Controls.Add(this.txtConfirmationScript);
            this.gbxConfirmScript.Location = new System.Drawing.Point(-1, 168);
            this.gbxConfirmScript.Name = "gbxConfirmScript";
            this.gbxConfirmScript.Size = new System.Drawing.Size(414, 52);
            this.gbxConfirmScript.TabIndex = 6;
            this.gbxConfirmScript.Text = "Confirmation Script";
            // 
            // btnBrowseConfirmFile
            // 
            this.btnBrowseConfirmFile.Location = new System.Drawing.Point(373, 19);
            this.btnBrowseConfirmFile.Name = "btnBrowseConfirmFile";
            this.btnBrowseConfirmFile.Size = new System.Drawing.Size(33, 23);
            this.btnBrowseConfirmFile.TabIndex = 0;
            this.btnBrowseConfirmFile.Text = "...";
            this.btnBrowseConfirmFile.Click += new System.EventHandler(this.btnBrowseConfirmFile_Click);
            // 
            // txtConfirmationScript
            // 
            this.txtConfirmationScript.Location = new System.Drawing.Point(8, 20);
            this.txtConfirmationScript.Name = "txtConfirmationScript";
            this.txtConfirmationScript.Size = new System.Drawing.Size(357, 21);
            this.txtConfirmationScript.TabIndex = 0;
            this.txtConfirmationScript.TextChanged += new System.EventHandler(this.txtConfirmationScript_TextChanged);
            // 
            // gbxSetting
            // 
            this.gbxSetting.Controls.Add(this.txtSendCopyTo);
            this.gbxSetting.Controls.Add(this.lbSendCopy);
            this.gbxSetting.Location = new System.Drawing.Point(-1, 119);
            this.gbxSetting.Name = "gbxSetting";
            this.gbxSetting.Size = new System.Drawing.Size(414, 49);
            this.gbxSetting.TabIndex = 5;
            this.gbxSetting.Text = "Default Setting";
            // 
            // txtSendCopyTo
            // 
            this.txtSendCopyTo.Location = new System.Drawing.Point(120, 15);
            this.txtSendCopyTo.Name = "txtSendCopyTo";
            this.txtSendCopyTo.Size = new System.Drawing.Size(271, 21);
            this.txtSendCopyTo.TabIndex = 0;
            this.txtSendCopyTo.TextChanged += new System.EventHandler(this.txtSendCopyTo_TextChanged);
            // 
            // lbSendCopy
            // 
            this.lbSendCopy.Location = new System.Drawing.Point(8, 19);
            this.lbSendCopy.Name = "lbSendCopy";
            this.lbSendCopy.Size = new System.Drawing.Size(106, 17);
            this.lbSendCopy.TabIndex = 0;
            this.lbSendCopy.Text = "Send Copy To";
            // 
            // gbxLoggingOptions
            // 
            this.gbxLoggingOptions.Controls.Add(this.cbRecord);
            this.gbxLoggingOptions.Controls.Add(this.cbSendCopy);
            this.gbxLoggingOptions.Location = new System.Drawing.Point(-1, 47);
            this.gbxLoggingOptions.Name = "gbxLoggingOptions";
            this.gbxLoggingOptions.Size = new System.Drawing.Size(414, 71);
            this.gbxLoggingOptions.TabIndex = 4;
            this.gbxLoggingOptions.Text = "Logging Options";
            // 
            // cbRecord
            // 
            this.cbRecord.Location = new System.Drawing.Point(8, 46);
            this.cbRecord.Name = "cbRecord";
            this.cbRecord.Size = new System.Drawing.Size(398, 20);
            this.cbRecord.TabIndex = 1;
            this.cbRecord.Text = "Record successful deliveries in the DbMail log file";
            this.cbRecord.CheckedChanged += new System.EventHandler(this.cbRecord_CheckedChanged);
            // 
            // cbSendCopy
            // 
            this.cbSendCopy.Location = new System.Drawing.Point(8, 19);
            this.cbSendCopy.Name = "cbSendCopy";
            this.cbSendCopy.Size = new System.Drawing.Size(398, 20);
            this.cbSendCopy.TabIndex = 0;
            this.cbSendCopy.Text = "Send copies of successful emails to the administrator";
            this.cbSendCopy.CheckedChanged += new System.EventHandler(this.cbSendCopy_CheckedChanged);
            // 
            // gbxLogFile
            // 
            this.gbxLogFile.Controls.Add(this.btnBrowseLogFile);
            this.gbxLogFile.Controls.Add(this.txtLogFile);
            this.gbxLogFile.Location = new System.Drawing.Point(-1, 1);
            this.gbxLogFile.Name = "gbxLogFile";
            this.gbxLogFile.Size = new System.Drawing.Size(414, 46);
            this.gbxLogFile.TabIndex = 0;
            this.gbxLogFile.Text = "Log File Location";
            // 
            // btnBrowseLogFile
            // 
            this.btnBrowseLogFile.Location = new System.Drawing.Point(373, 15);
            this.btnBrowseLogFile.Name = "btnBrowseLogFile";
            this.btnBrowseLogFile.Size = new System.Drawing.Size(33, 23);
            this.btnBrowseLogFile.TabIndex = 1;
            this.btnBrowseLogFile.Text = "...";
            this.btnBrowseLogFile.Click += new System.EventHandler(this.btnBrowseLogFile_Click);
            // 
            // txtLogFile
            // 
            this.txtLogFile.Location = new System.Drawing.Point(8, 16);
            this.txtLogFile.Name = "txtLogFile";
            this.txtLogFile.Size = new System.Drawing.Size(357, 21);
            this.txtLogFile.TabIndex = 0;
            this.txtLogFile.TextChanged += new System.EventHandler(this.txtLogFile_TextChanged);
            // 
            // tpSmtp
            // 
            this.tpSmtp.Controls.Add(this.gbxAttachmentSetting);
            this.tpSmtp.Controls.Add(this.gbxConnectionSetting);
            this.tpSmtp.Controls.Add(this.gbxSMTPAuthor);
            this.tpSmtp.Controls.Add(this.gbxMailHostDetail);
            this.tpSmtp.Location = new System.Drawing.Point(-10000, -10000);
            this.tpSmtp.Name = "tpSmtp";
            this.tpSmtp.Padding = new System.Windows.Forms.Padding(3, 5, 3, 3);
            this.tpSmtp.Size = new System.Drawing.Size(410, 360);
            // 
            // gbxAttachmentSetting
            // 
            this.gbxAttachmentSetting.Controls.Add(this.txtBase64);
            this.gbxAttachmentSetting.Controls.Add(this.txtDefaultMime);
            this.gbxAttachmentSetting.Controls.Add(this.lbBase64Lines);
            this.gbxAttachmentSetting.Controls.Add(this.lbDefaultMimeType);
            this.gbxAttachmentSetting.Location = new System.Drawing.Point(-1, 278);
            this.gbxAttachmentSetting.Name = "gbxAttachmentSetting";
            this.gbxAttachmentSetting.Size = new System.Drawing.Size(414, 85);
            this.gbxAttachmentSetting.TabIndex = 5;
            this.gbxAttachmentSetting.Text = "Attachment Setting";
            // 
            // txtBase64
            // 
            this.txtBase64.Location = new System.Drawing.Point(325, 15);
            this.txtBase64.MaxValue = 24;
            this.txtBase64.MinValue = 0;
            this.txtBase64.Name = "txtBase64";
            this.txtBase64.Nullable = true;
            this.txtBase64.PromptChar = ' ';
            this.txtBase64.Size = new System.Drawing.Size(63, 21);
            this.txtBase64.TabIndex = 6;
            this.txtBase64.Value = 20;
            this.txtBase64.ValueChanged += new System.EventHandler(this.txtBase64_ValueChanged);
            // 
            // txtDefaultMime
            // 
            this.txtDefaultMime.Location = new System.Drawing.Point(159, 44);
            this.txtDefaultMime.Name = "txtDefaultMime";
            this.txtDefaultMime.Size = new System.Drawing.Size(229, 21);
            this.txtDefaultMime.TabIndex = 1;
            this.txtDefaultMime.TextChanged += new System.EventHandler(this.txtDefaultMime_TextChanged);
            // 
            // lbBase64Lines
            // 
            this.lbBase64Lines.Location = new System.Drawing.Point(4, 18);
            this.lbBase64Lines.Name = "lbBase64Lines";
            this.lbBase64Lines.Size = new System.Drawing.Size(305, 17);
            this.lbBase64Lines.TabIndex = 0;
            this.lbBase64Lines.Text = "Base64 line-chunking";
            // 
            // lbDefaultMimeType
            // 
            this.lbDefaultMimeType.Location = new System.Drawing.Point(4, 48);
            this.lbDefaultMimeType.Name = "lbDefaultMimeType";
            this.lbDefaultMimeType.Size = new System.Drawing.Size(149, 17);
            this.lbDefaultMimeType.TabIndex = 0;
            this.lbDefaultMimeType.Text = "Default Mime-Type";
            // 
            // gbxConnectionSetting
            // 
            this.gbxConnectionSetting.Controls.Add(this.txtRetryCount);
            this.gbxConnectionSetting.Controls.Add(this.txtRetrySleep);
            this.gbxConnectionSetting.Controls.Add(this.txtTimeout);
            this.gbxConnectionSetting.Controls.Add(this.lbTimeout);
            this.gbxConnectionSetting.Controls.Add(this.lbRetryCount);
            this.gbxConnectionSetting.Controls.Add(this.lbRetrySleep);
            this.gbxConnectionSetting.Location = new System.Drawing.Point(-1, 173);
            this.gbxConnectionSetting.Name = "gbxConnectionSetting";
            this.gbxConnectionSetting.Size = new System.Drawing.Size(414, 105);
            this.gbxConnectionSetting.TabIndex = 2;
            this.gbxConnectionSetting.Text = "Connection Setting";
            // 
            // txtRetryCount
            // 
            this.txtRetryCount.Location = new System.Drawing.Point(325, 73);
            this.txtRetryCount.MinValue = 0;
            this.txtRetryCount.Name = "txtRetryCount";
            this.txtRetryCount.Nullable = true;
            this.txtRetryCount.PromptChar = ' ';
            this.txtRetryCount.Size = new System.Drawing.Size(63, 21);
            this.txtRetryCount.TabIndex = 5;
            this.txtRetryCount.Value = 5;
            this.txtRetryCount.ValueChanged += new System.EventHandler(this.txtRetryCount_ValueChanged);
            // 
            // txtRetrySleep
            // 
            this.txtRetrySleep.Location = new System.Drawing.Point(325, 46);
            this.txtRetrySleep.MinValue = 0;
            this.txtRetrySleep.Name = "txtRetrySleep";
            this.txtRetrySleep.Nullable = true;
            this.txtRetrySleep.PromptChar = ' ';
            this.txtRetrySleep.Size = new System.Drawing.Size(63, 21);
            this.txtRetrySleep.TabIndex = 4;
            this.txtRetrySleep.Value = 5;
            this.txtRetrySleep.ValueChanged += new System.EventHandler(this.txtRetrySleep_ValueChanged);
            // 
            // txtTimeout
            // 
            this.txtTimeout.Location = new System.Drawing.Point(325, 19);
            this.txtTimeout.MinValue = 0;
            this.txtTimeout.Name = "txtTimeout";
            this.txtTimeout.Nullable = true;
            this.txtTimeout.PromptChar = ' ';
            this.txtTimeout.Size = new System.Drawing.Size(63, 21);
            this.txtTimeout.TabIndex = 3;
            this.txtTimeout.Value = 30;
            this.txtTimeout.ValueChanged += new System.EventHandler(this.txtTimeout_ValueChanged);
            // 
            // lbTimeout
            // 
            this.lbTimeout.Location = new System.Drawing.Point(4, 23);
            this.lbTimeout.Name = "lbTimeout";
            this.lbTimeout.Size = new System.Drawing.Size(305, 17);
            this.lbTimeout.TabIndex = 0;
            this.lbTimeout.Text = "HELO\\EHLO Response Timeout (seconds)";
            // 
            // lbRetryCount
            // 
            this.lbRetryCount.Location = new System.Drawing.Point(4, 77);
            this.lbRetryCount.Name = "lbRetryCount";
            this.lbRetryCount.Size = new System.Drawing.Size(305, 17);
            this.lbRetryCount.TabIndex = 0;
            this.lbRetryCount.Text = "Failed Response Retry Count";
            // 
            // lbRetrySleep
            // 
            this.lbRetrySleep.Location = new System.Drawing.Point(4, 50);
            this.lbRetrySleep.Name = "lbRetrySleep";
            this.lbRetrySleep.Size = new System.Drawing.Size(305, 17);
            this.lbRetrySleep.TabIndex = 0;
            this.lbRetrySleep.Text = "Failed Response Retry Sleep Time (seconds)";
            // 
            // gbxSMTPAuthor
            // 
            this.gbxSMTPAuthor.Controls.Add(this.cbStore);
            this.gbxSMTPAuthor.Controls.Add(this.cboAuthorisation);
            this.gbxSMTPAuthor.Controls.Add(this.lbPassword);
            this.gbxSMTPAuthor.Controls.Add(this.lbAuthorisation);
            this.gbxSMTPAuthor.Controls.Add(this.lbUsername);
            this.gbxSMTPAuthor.Controls.Add(this.txtUsername);
            this.gbxSMTPAuthor.Controls.Add(this.txtPassword);
            this.gbxSMTPAuthor.Location = new System.Drawing.Point(-1, 69);
            this.gbxSMTPAuthor.Name = "gbxSMTPAuthor";
            this.gbxSMTPAuthor.Size = new System.Drawing.Size(414, 104);
            this.gbxSMTPAuthor.TabIndex = 2;
            this.gbxSMTPAuthor.Text = "SMTP Authorisation";
            // 
            // cbStore
            // 
            this.cbStore.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.cbStore.Location = new System.Drawing.Point(325, 16);
            this.cbStore.Name = "cbStore";
            this.cbStore.Size = new System.Drawing.Size(80, 75);
            this.cbStore.TabIndex = 3;
            this.cbStore.Text = "Store as Base64";
            this.cbStore.CheckedChanged += new System.EventHandler(this.cbStore_CheckedChanged);
            // 
            // cboAuthorisation
            // 
            this.cboAuthorisation.Location = new System.Drawing.Point(159, 16);
            this.cboAuthorisation.Name = "cboAuthorisation";
            this.cboAuthorisation.Size = new System.Drawing.Size(150, 21);
            this.cboAuthorisation.TabIndex = 0;
            this.cboAuthorisation.ValueChanged += new System.EventHandler(this.cboAuthorisation_ValueChanged);
            // 
            // lbPassword
            // 
            this.lbPassword.Location = new System.Drawing.Point(4, 73);
            this.lbPassword.Name = "lbPassword";
            this.lbPassword.Size = new System.Drawing.Size(149, 18);
            this.lbPassword.TabIndex = 3;
            this.lbPassword.Text = "Password";
            // 
            // lbAuthorisation
            // 
            this.lbAuthorisation.Location = new System.Drawing.Point(5, 20);
            this.lbAuthorisation.Name = "lbAuthorisation";
            this.lbAuthorisation.Size = new System.Drawing.Size(148, 17);
            this.lbAuthorisation.TabIndex = 0;
            this.lbAuthorisation.Text = "Authorisation";
            // 
            // lbUsername
            // 
            this.lbUsername.Location = new System.Drawing.Point(4, 46);
            this.lbUsername.Name = "lbUsername";
            this.lbUsername.Size = new System.Drawing.Size(149, 18);
            this.lbUsername.TabIndex = 3;
            this.lbUsername.Text = "User Name";
            // 
            // txtUsername
            // 
            this.txtUsername.Location = new System.Drawing.Point(159, 43);
            this.txtUsername.Name = "txtUsername";
            this.txtUsername.Size = new System.Drawing.Size(150, 21);
            this.txtUsername.TabIndex = 1;
            this.txtUsername.TextChanged += new System.EventHandler(this.txtUsername_TextChanged);
            // 
            // txtPassword
            // 
            this.txtPassword.Location = new System.Drawing.Point(159, 70);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.Size = new System.Drawing.Size(150, 21);
            this.txtPassword.TabIndex = 2;
            this.txtPassword.TextChanged += new System.EventHandler(this.txtPassword_TextChanged);
            // 
            // gbxMailHostDetail
            // 
            this.gbxMailHostDetail.Controls.Add(this.udnPortNumber);
            this.gbxMailHostDetail.Controls.Add(this.lbHostname);
            this.gbxMailHostDetail.Controls.Add(this.lbPostNumber);
            this.gbxMailHostDetail.Controls.Add(this.txtHostname);
            this.gbxMailHostDetail.Location = new System.Drawing.Point(-1, 0);
            this.gbxMailHostDetail.Name = "gbxMailHostDetail";
            this.gbxMailHostDetail.Size = new System.Drawing.Size(414, 69);
            this.gbxMailHostDetail.TabIndex = 5;
            this.gbxMailHostDetail.Text = "Mail Host Detail";
            // 
            // udnPortNumber
            // 
            this.udnPortNumber.Location = new System.Drawing.Point(325, 42);
            this.udnPortNumber.MaxValue = 65535;
            this.udnPortNumber.MinValue = 0;
            this.udnPortNumber.Name = "udnPortNumber";
            this.udnPortNumber.Nullable = true;
            this.udnPortNumber.PromptChar = ' ';
            this.udnPortNumber.Size = new System.Drawing.Size(63, 21);
            this.udnPortNumber.TabIndex = 1;
            this.udnPortNumber.TabNavigation = Infragistics.Win.UltraWinMaskedEdit.MaskedEditTabNavigation.NextControl;
            this.udnPortNumber.Value = 25;
            this.udnPortNumber.ValueChanged += new System.EventHandler(this.udnPortNumber_ValueChanged);
            // 
            // lbHostname
            // 
            this.lbHostname.Location = new System.Drawing.Point(4, 19);
            this.lbHostname.Name = "lbHostname";
            this.lbHostname.Size = new System.Drawing.Size(149, 17);
            this.lbHostname.TabIndex = 0;
            this.lbHostname.Text = "Host Name";
            // 
            // lbPostNumber
            // 
            this.lbPostNumber.Location = new System.Drawing.Point(5, 44);
            this.lbPostNumber.Name = "lbPostNumber";
            this.lbPostNumber.Size = new System.Drawing.Size(304, 19);
            this.lbPostNumber.TabIndex = 2;
            this.lbPostNumber.Text = "Port Number (Will almost always be 25)";
            // 
            // txtHostname
            // 
            this.txtHostname.Location = new System.Drawing.Point(159, 15);
            this.txtHostname.Name = "txtHostname";
            this.txtHostname.Size = new System.Drawing.Size(229, 21);
            this.txtHostname.TabIndex = 0;
            this.txtHostname.TextChanged += new System.EventHandler(this.txtHostname_TextChanged);
            // 
            // tpMapi
            // 
            this.tpMapi.Controls.Add(this.gbxMapiClientDetails);
            this.tpMapi.Location = new System.Drawing.Point(-10000, -10000);
            this.tpMapi.Name = "tpMapi";
            this.tpMapi.Padding = new System.Windows.Forms.Padding(3, 5, 3, 3);
            this.tpMapi.Size = new System.Drawing.Size(410, 360);
            // 
            // gbxMapiClientDetails
            // 
            this.gbxMapiClientDetails.Controls.Add(this.txtProfileName);
            this.gbxMapiClientDetails.Controls.Add(this.lbProfileName);
            this.gbxMapiClientDetails.Location = new System.Drawing.Point(-1, 0);
            this.gbxMapiClientDetails.Name = "gbxMapiClientDetails";
            this.gbxMapiClientDetails.Size = new System.Drawing.Size(414, 62);
            this.gbxMapiClientDetails.TabIndex = 1;
            this.gbxMapiClientDetails.Text = "MAPI Client Details";
            // 
            // txtProfileName
            // 
            this.txtProfileName.Location = new System.Drawing.Point(121, 21);
            this.txtProfileName.Name = "txtProfileName";
            this.txtProfileName.Size = new System.Drawing.Size(284, 21);
            this.txtProfileName.TabIndex = 0;
            this.txtProfileName.TextChanged += new System.EventHandler(this.txtProfileName_TextChanged);
            // 
            // lbProfileName
            // 
            this.lbProfileName.Location = new System.Drawing.Point(6, 21);
            this.lbProfileName.Name = "lbProfileName";
            this.lbProfileName.Size = new System.Drawing.Size(109, 21);
            this.lbProfileName.TabIndex = 0;
            this.lbProfileName.Text = "Profile Name";
            // 
            // tpNotify
            // 
            this.tpNotify.Controls.Add(this.gbxNotification);
            this.tpNotify.Controls.Add(this.lbNote);
            this.tpNotify.Location = new System.Drawing.Point(-10000, -10000);
            this.tpNotify.Name = "tpNotify";
            this.tpNotify.Padding = new System.Windows.Forms.Padding(3, 5, 3, 3);
            this.tpNotify.Size = new System.Drawing.Size(410, 360);
            // 
            // gbxNotification
            // 
            this.gbxNotification.Controls.Add(this.lbRequestRead);
            this.gbxNotification.Controls.Add(this.cbRequestDelivery);
            this.gbxNotification.Controls.Add(this.lbRequestDelivery);
            this.gbxNotification.Controls.Add(this.cbRequestRead);
            this.gbxNotification.Location = new System.Drawing.Point(-1, 0);
            this.gbxNotification.Name = "gbxNotification";
            this.gbxNotification.Size = new System.Drawing.Size(414, 200);
            this.gbxNotification.TabIndex = 2;
            this.gbxNotification.Text = "Default Delivery Notification Requests";
            // 
            // lbRequestRead
            // 
            this.lbRequestRead.Location = new System.Drawing.Point(4, 137);
            this.lbRequestRead.Name = "lbRequestRead";
            this.lbRequestRead.Size = new System.Drawing.Size(405, 57);
            this.lbRequestRead.TabIndex = 2;
            this.lbRequestRead.Text = "Asks that a recipient’s mail reader sends a notification message when the origina" +
                "l message has been read by that recipient.\r\n\r\nAvailable when using SMTP or MAPI" +
                " dehvery.";
            // 
            // cbRequestDelivery
            // 
            this.cbRequestDelivery.Location = new System.Drawing.Point(9, 19);
            this.cbRequestDelivery.Name = "cbRequestDelivery";
            this.cbRequestDelivery.Size = new System.Drawing.Size(400, 20);
            this.cbRequestDelivery.TabIndex = 0;
            this.cbRequestDelivery.Text = "Request Notification of Delivery";
            this.cbRequestDelivery.CheckStateChanged += new System.EventHandler(this.cbRequestDelivery_CheckStateChanged);
            // 
            // lbRequestDelivery
            // 
            this.lbRequestDelivery.Location = new System.Drawing.Point(3, 45);
            this.lbRequestDelivery.Name = "lbRequestDelivery";
            this.lbRequestDelivery.Size = new System.Drawing.Size(406, 60);
            this.lbRequestDelivery.TabIndex = 2;
            this.lbRequestDelivery.Text = "Asks that a recipient’s mail server sends a notification message when the origi" +
                "nal message has been successfully delivered to that recipient. \r\n\r\nOnly availa" +
                "ble when using SMTP delivery.";
            // 
            // cbRequestRead
            // 
            this.cbRequestRead.Location = new System.Drawing.Point(9, 111);
            this.cbRequestRead.Name = "cbRequestRead";
            this.cbRequestRead.Size = new System.Drawing.Size(400, 20);
            this.cbRequestRead.TabIndex = 1;
            this.cbRequestRead.Text = "Request Notification when Read";
            this.cbRequestRead.CheckStateChanged += new System.EventHandler(this.cbRequestRead_CheckStateChanged);
            // 
            // lbNote
            // 
            this.lbNote.Location = new System.Drawing.Point(-1, 200);
            this.lbNote.Name = "lbNote";
            this.lbNote.Size = new System.Drawing.Size(414, 97);
            this.lbNote.TabIndex = 1;
            this.lbNote.Text = resources.GetString("lbNote.Text");
            // 
            // btnOk
            // 
            this.btnOk.Location = new System.Drawing.Point(175, 392);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.TabIndex = 0;
            this.btnOk.Text = "&Ok";
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(257, 392);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "Ca&ncel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnApply
            // 
            this.btnApply.Location = new System.Drawing.Point(338, 392);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(75, 23);
            this.btnApply.TabIndex = 2;
            this.btnApply.Text = "&Apply";
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // ofOpenFile
            // 
            this.ofOpenFile.DefaultExt = "log";
            this.ofOpenFile.Filter = "Log files (*.log)|*.log";
            this.ofOpenFile.Title = "DbMail Log File Selection";
            // 
            // ofOpenAddressFile
            // 
            this.ofOpenAddressFile.DefaultExt = "addr";
            this.ofOpenAddressFile.Filter = "Address files (*.addr)|*.addr";
            this.ofOpenAddressFile.Title = "DbMail Address Book Selection";
            // 
            // ofOpenConfirmFile
            // 
            this.ofOpenConfirmFile.DefaultExt = "bat";
            this.ofOpenConfirmFile.Filter = "ConfirmScript files (*.bat)|*.bat";
            this.ofOpenConfirmFile.Title = "DbMail Confirm Script Selection";
            // 
            // err
            // 
            this.err.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.err.ContainerControl = this;
            // 
            // DBMailPropertiesForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(414, 420);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.tabProperties);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DBMailPropertiesForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "DbMail Properties";
            this.Load += new System.EventHandler(this.DBMailPropertiesForm_Load);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.DBMailPropertiesForm_KeyUp);
            this.tpGeneral.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gbxAddressBookLocation)).EndInit();
            this.gbxAddressBookLocation.ResumeLayout(false);
            this.gbxAddressBookLocation.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtAddressBook)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxDefaultSetting)).EndInit();
            this.gbxDefaultSetting.ResumeLayout(false);
            this.gbxDefaultSetting.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtReplyTo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtMailFrom)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxAdminMailAddress)).EndInit();
            this.gbxAdminMailAddress.ResumeLayout(false);
            this.gbxAdminMailAddress.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtMailAddress)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxMailDelivery)).EndInit();
            this.gbxMailDelivery.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.opsDeliveryMethod)).EndInit();
            this.tpReporting.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gbxConfirmScript)).EndInit();
            this.gbxConfirmScript.ResumeLayout(false);
            this.gbxConfirmScript.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtConfirmationScript)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxSetting)).EndInit();
            this.gbxSetting.ResumeLayout(false);
            this.gbxSetting.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtSendCopyTo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxLoggingOptions)).EndInit();
            this.gbxLoggingOptions.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gbxLogFile)).EndInit();
            this.gbxLogFile.ResumeLayout(false);
            this.gbxLogFile.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtLogFile)).EndInit();
            this.tpSmtp.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gbxAttachmentSetting)).EndInit();
            this.gbxAttachmentSetting.ResumeLayout(false);
            this.gbxAttachmentSetting.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtBase64)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDefaultMime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxConnectionSetting)).EndInit();
            this.gbxConnectionSetting.ResumeLayout(false);
            this.gbxConnectionSetting.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtRetryCount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtRetrySleep)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTimeout)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxSMTPAuthor)).EndInit();
            this.gbxSMTPAuthor.ResumeLayout(false);
            this.gbxSMTPAuthor.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cboAuthorisation)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtUsername)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPassword)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbxMailHostDetail)).EndInit();
            this.gbxMailHostDetail.ResumeLayout(false);
            this.gbxMailHostDetail.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udnPortNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtHostname)).EndInit();
            this.tpMapi.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gbxMapiClientDetails)).EndInit();
            this.gbxMapiClientDetails.ResumeLayout(false);
            this.gbxMapiClientDetails.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtProfileName)).EndInit();
            this.tpNotify.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gbxNotification)).EndInit();
            this.gbxNotification.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.tabMain)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabProperties)).EndInit();
            this.tabProperties.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.err)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

        /// <summary>
        /// Target of every load and save: a local path, a UNC path built by the Windows-server
        /// constructor, or the remote path handed to the Unix download and upload calls.
        /// </summary>
        private string pathDbMailINI = string.Empty;
        private bool firstRun = false;
        /// <summary>
        /// Non-empty only after the Windows-server constructor; the Ok and Apply failure branches
        /// use it to pick the Windows error message.
        /// </summary>
        private string serverWin = string.Empty;
        /// <summary>
        /// Server, user name and password for the Unix transfer calls; they are set only by the
        /// Unix constructor and also steer the failure messages in Ok and Apply.
        /// </summary>
        private string serverUnix = string.Empty;
        private string username = string.Empty;
        private string password = string.Empty;
        /// <summary>
        /// True only after the Unix constructor; it switches loading to a download and saving to an
        /// upload.
        /// </summary>
        private bool connectUnix = false;
        /// <summary>
        /// Unix mode only: when false, no download is attempted and the new-file defaults are used.
        /// </summary>
        private bool existsINIFile = false;
        /// <summary>
        /// Local mode: the path is used as given, and no server or credentials are stored.
        /// </summary>
        public DBMailPropertiesForm(string _pathDbMailINI, bool _firstRun)
        {
            this.InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);

            firstRun = _firstRun;
            pathDbMailINI = _pathDbMailINI;
        }
        /// <summary>
        /// Windows-server mode: the path becomes a UNC path unless it already contains two
        /// backslashes followed by the server name. Example: server "SRV01" and path
        /// "\share\dbmail.ini" give "\\SRV01\share\dbmail.ini". The given path must start with a
        /// backslash, because the format puts nothing between the server name and the path.
        /// </summary>
        public DBMailPropertiesForm(string _pathDbMailIni, string _serverWin, bool _firstRun)
        {
            this.InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);

            firstRun = _firstRun;
            if (_pathDbMailIni.Contains("\\\\" + _serverWin))
                pathDbMailINI = _pathDbMailIni;
            else
                pathDbMailINI = string.Format("\\\\{0}{1}", _serverWin, _pathDbMailIni);
            serverWin = _serverWin;
        }
        /// <summary>
        /// Unix mode: the path is the remote location used by Common.DownloadFile and
        /// Common.UploadFile, and the credentials are kept for both calls.
        /// </summary>
        public DBMailPropertiesForm(string _pathDbMailIni, string _serverUnix, string _username, string _password, bool _firstRun, bool _existsINIFile)
        {
            this.InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);

            firstRun = _firstRun;
            pathDbMailINI = _pathDbMailIni;
            serverUnix = _serverUnix;
            username = _username;
            password = _password;
            connectUnix = true;
            existsINIFile = _existsINIFile;
        }
        #region Event

        #region General

        #region Button
        /// <summary>
        /// Closes without writing anything; values already saved by Apply stay in the file.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }
        /// <summary>
        /// Validation runs first, so invalid fields keep the dialog open with their error icons. A
        /// successful save closes the dialog. A failed save shows a message chosen by mode and then
        /// closes.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            if (!CheckValidateForm())
                return;
            if (UpdateDbMailIni())
                this.Close();
            else
            {
                // All four connection strings empty means local mode, so the generic create error
                // is shown.
                if (string.IsNullOrEmpty(serverWin)
                    && string.IsNullOrEmpty(serverUnix)
                    && string.IsNullOrEmpty(username)
                    && string.IsNullOrEmpty(password))
                {
                    MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("ErrorCreateINIFile"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.Close();
                }
                else if (!string.IsNullOrEmpty(serverWin))
                {
                    MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("ErrorCreateINIFileWin1") + "\r\n" + ZALBEREN.Globalization.MessageFactory.GetString("ErrorCreateINIFileWin2"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.Close();
                }
                else if (!string.IsNullOrEmpty(serverUnix) && !string.IsNullOrEmpty(username) && !string.IsNullOrEmpty(password))
                {
                    MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("ErrorCreateINIFile"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.Close();
                }
            }
        }
        /// <summary>
        /// Same save path as Ok, but on success the dialog stays open and Apply is disabled until
        /// the next edit re-enables it through ChangeStateButtionApply. A failed save still shows
        /// the mode message and closes the dialog.
        /// </summary>
        private void btnApply_Click(object sender, EventArgs e)
        {
            if (!CheckValidateForm())
                return;
            if (UpdateDbMailIni())
            {
                // Disabling Apply after a save keeps the button as an "unsaved changes" indicator.
                if (btnApply.Enabled.Equals(true))
                    btnApply.Enabled = false;
            }
            else
            {
                if (string.IsNullOrEmpty(serverWin)
                    && string.IsNullOrEmpty(serverUnix)
                    && string.IsNullOrEmpty(username)
                    && string.IsNullOrEmpty(password))
                {
                    MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("ErrorCreateINIFile"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.Close();
                }
                else if (!string.IsNullOrEmpty(serverWin))
                {
                    MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("ErrorCreateINIFileWin1") + "\r\n" + ZALBEREN.Globalization.MessageFactory.GetString("ErrorCreateINIFileWin2"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.Close();
                }
                else if (!string.IsNullOrEmpty(serverUnix) && !string.IsNullOrEmpty(username) && !string.IsNullOrEmpty(password))
                {
                    MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("ErrorCreateINIFile"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.Close();
                }
            }
        }
        /// <summary>
        /// When a path is already entered, the dialog starts in its folder. RestoreDirectory puts
        /// the process working directory back after the dialog closes, and a chosen file replaces
        /// the text, which re-enables Apply.
        /// </summary>
        private void btnBrowseLogFile_Click(object sender, EventArgs e)
        {
            if (!string.IsNullOrEmpty(txtLogFile.Text.Trim()))
            {
                this.ofOpenFile.InitialDirectory = GetDicLog(txtLogFile.Text.Trim());
            }
            this.ofOpenFile.RestoreDirectory = true;
            if (this.ofOpenFile.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
            {
                this.txtLogFile.Text = this.ofOpenFile.FileName;
            }
        }
        /// <summary>
        /// Same pattern as the log file browser; GetDicLog is reused here only to strip the file
        /// name from the address book path.
        /// </summary>
        private void btnBrowseAddressFile_Click(object sender, EventArgs e)
        {
            if (!string.IsNullOrEmpty(txtAddressBook.Text.Trim()))
            {
                this.ofOpenAddressFile.InitialDirectory = GetDicLog(txtAddressBook.Text.Trim());
            }
            this.ofOpenAddressFile.RestoreDirectory = true;
            if (this.ofOpenAddressFile.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
            {
                this.txtAddressBook.Text = this.ofOpenAddressFile.FileName;
            }
        }
        /// <summary>
        /// Same pattern again for the confirmation script, filtered to .bat files by
        /// ofOpenConfirmFile.
        /// </summary>
        private void btnBrowseConfirmFile_Click(object sender, EventArgs e)
        {
            if (!string.IsNullOrEmpty(txtConfirmationScript.Text.Trim()))
            {
                this.ofOpenConfirmFile.InitialDirectory = GetDicLog(txtConfirmationScript.Text.Trim());
            }
            this.ofOpenConfirmFile.RestoreDirectory = true;
            if (this.ofOpenConfirmFile.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
            {
                this.txtConfirmationScript.Text = this.ofOpenConfirmFile.FileName;
            }
        }
        #endregion Button

        #region ChangeValue
        //******** General tab
        private void opsDeliveryMethod_TextChanged(object sender, EventArgs e)
        {
            // Changing the checked delivery option changes the option set's text, so this event
            // marks the form as modified.
            ChangeStateButtionApply();
        }
        private void txtMailAddress_TextChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void txtReplyTo_TextChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void txtAddressBook_TextChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void txtLogFile_TextChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void cbSendCopy_CheckedChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void cbRecord_CheckedChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void txtSendCopyTo_TextChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void txtConfirmationScript_TextChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        //******** Smtp tab
        private void txtHostname_TextChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void udnPortNumber_ValueChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        /// <summary>
        /// Apply is enabled first. Then only the exact, case-sensitive value "LOGIN" enables the
        /// credential controls. Any other value unchecks Base64 storage, clears both credential
        /// boxes and disables all three, so non-LOGIN settings never carry leftover credentials
        /// into UpdateDbMailIni.
        /// </summary>
        private void cboAuthorisation_ValueChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
            if (cboAuthorisation.Value.ToString().Equals("LOGIN"))
            {
                txtUsername.Enabled = true;
                txtPassword.Enabled = true;
                cbStore.Enabled = true;
            }
            else
            {
                // Each reset is guarded so that a change event only fires when something actually
                // changes; each of those events just re-enables Apply.
                if (cbStore.Checked)
                    cbStore.Checked = false;
                if (!string.IsNullOrEmpty(txtUsername.Text.Trim()))
                    txtUsername.Text = string.Empty;
                if (!string.IsNullOrEmpty(txtPassword.Text.Trim()))
                    txtPassword.Text = string.Empty;
                txtUsername.Enabled = false;
                txtPassword.Enabled = false;
                cbStore.Enabled = false;
            }
        }
        private void txtUsername_TextChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void txtPassword_TextChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void cbStore_CheckedChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void txtDefaultMime_TextChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        //******** Mapi tab
        private void txtProfileName_TextChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        //******** Notify tab
        private void cbRequestDelivery_CheckStateChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void cbRequestRead_CheckStateChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void txtMailFrom_TextChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void txtTimeout_ValueChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void txtRetrySleep_ValueChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void txtRetryCount_ValueChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        private void txtBase64_ValueChanged(object sender, EventArgs e)
        {
            ChangeStateButtionApply();
        }
        #endregion ChangeValue
        #endregion General

        /// <summary>
        /// Nothing is loaded when the path is empty. In local and Windows-server mode an existing
        /// file is parsed and a missing one gets defaults. In Unix mode the file is downloaded only
        /// when the caller said it exists.
        /// </summary>
        private void DBMailPropertiesForm_Load(object sender, EventArgs e)
        {
            if (!string.IsNullOrEmpty(pathDbMailINI))
            {
                if (!connectUnix)
                {
                    if (File.Exists(pathDbMailINI))
                    {
                        LoadINIFile(pathDbMailINI);
                    }
                    else
                    {
                        ApplyNewFileDefaults();
                    }
                }
                else
                {
                    if (existsINIFile)
                    {
                        // The download is loaded only when exitCode is still -1 and some bytes
                        // came back. Otherwise the defaults for a new file are applied, after a
                        // warning when the download failed.
                        int exitCode = -1;
                        // exitCode is passed by reference and starts at -1; only an unchanged -1
                        // with a non-empty byte array counts as a usable download.
                        byte[] arrTemp = Common.DownloadFile(serverUnix, pathDbMailINI, username, password, ref exitCode);
                        if (exitCode == -1 && arrTemp != null && arrTemp.Length > 0)
                        {
                            // LoadINIFile reads from a path, so the downloaded bytes are first
                            // written to dbmail.ini in the temp folder, overwriting any earlier
                            // copy.
                            FileStream fileDbMail = new FileStream(string.Format("{0}\\dbmail.ini", Path.GetTempPath()), FileMode.Create);
                            fileDbMail.Write(arrTemp, 0, arrTemp.Length);
                            fileDbMail.Close();
                            LoadINIFile(string.Format("{0}\\dbmail.ini", Path.GetTempPath()));
                        }
                        else
                        {
                            // The warning appears only when no array came back at all; an empty
                            // array or a changed exit code falls through to the defaults silently.
                            if (arrTemp == null)
                                MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("WarningAccessINIFile"), "DbMailAdmin", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            ApplyNewFileDefaults();
                        }

                        // This cleanup runs after both branches. Attributes are reset to Normal
                        // first so a read-only temp copy can still be deleted.
                        FileInfo fIfileDbMail = new FileInfo(string.Format("{0}\\dbmail.ini", Path.GetTempPath()));
                        if (fIfileDbMail.Exists)
                        {
                            fIfileDbMail.Attributes = FileAttributes.Normal;
                            File.Delete(string.Format("{0}\\dbmail.ini", Path.GetTempPath()));
                        }
                    }
                    else
                    {
                        ApplyNewFileDefaults();
                    }
                }
            }
        }
        /// <summary>
        /// The defaults for a new file. The authorisation items are added here because LoadINIFile,
        /// which adds them otherwise, is not called.
        /// </summary>
        private void ApplyNewFileDefaults()
        {
            txtLogFile.Text = "c:\\dbmail.log";
            // Load calls either this method or LoadINIFile, never both, so the two authorisation
            // items are added exactly once.
            cboAuthorisation.Items.Add("NONE");
            cboAuthorisation.Items.Add("LOGIN");
            // Setting NONE raises ValueChanged, which disables and empties the credential controls
            // and enables Apply, so a new file opens with Apply already active.
            cboAuthorisation.Value = "NONE";
            txtDefaultMime.Text = "application/octet-stream";
        }
        #region Function
        private bool CheckEmailAddress(string emailAddress)
        {
            if (string.IsNullOrEmpty(emailAddress))
                return true;
            else
            {
                Regex regexTool = new Regex(@"^([a-zA-Z0-9_\-\.]+)@[a-zA-Z0-9-]+(\.[a-zA-Z0-9-]+)*(\.[a-zA-Z0-9]{1,9999})$");
                if (regexTool.IsMatch(emailAddress))
                    return true;
                else
                    return false;
            }
        }
        /// <summary>
        /// Copies every section of the parsed INI into the controls. Each assignment raises a
        /// change event that enables Apply. The reader is closed only at the end, after all
        /// controls are filled.
        /// </summary>
        private void LoadINIFile(string path)
        {
            DbMailIniManager dbMailIni = new DbMailIniManager();
            StreamReader readStream = new StreamReader(path);
            dbMailIni.GetDbMailIni(readStream);
            //*****************
            // General
            txtMailAddress.Text = dbMailIni.GeneralInfo.Administrator;
            txtMailFrom.Text = dbMailIni.GeneralInfo.DefaultFrom;
            txtReplyTo.Text = dbMailIni.GeneralInfo.DefaultReplyTo;
            txtAddressBook.Text = dbMailIni.GeneralInfo.AddressBook;
            // Only "MAPI" or "mapi" selects the MAPI option; any other value, including "Mapi" or
            // an empty string, selects SMTP.
            opsDeliveryMethod.CheckedIndex = (dbMailIni.GeneralInfo.Delivery == "MAPI" ||
                dbMailIni.GeneralInfo.Delivery == "MAPI".ToLower()) ? 1 : 0;
            // DefaultNotify is decoded as a two-flag code: 0 means none, 1 delivery only, 2 read
            // only, and 3 both. Any other value leaves both check boxes as they were.
            if (dbMailIni.GeneralInfo.DefaultNotify.Equals(0))
            {
                cbRequestDelivery.Checked = false;
                cbRequestRead.Checked = false;
            }
            else if (dbMailIni.GeneralInfo.DefaultNotify.Equals(1))
            {
                cbRequestDelivery.Checked = true;
                cbRequestRead.Checked = false;
            }
            else if (dbMailIni.GeneralInfo.DefaultNotify.Equals(2))
            {
                cbRequestDelivery.Checked = false;
                cbRequestRead.Checked = true;
            }
            else if (dbMailIni.GeneralInfo.DefaultNotify.Equals(3))
            {
                cbRequestDelivery.Checked = true;
                cbRequestRead.Checked = true;
            }
            //*****************
            // Reporting
            txtLogFile.Text = dbMailIni.ReportingInfo.LogFile;
            // Any non-zero value checks the box, but UpdateDbMailIni always writes it back as 0 or
            // 1.
            cbSendCopy.Checked = dbMailIni.ReportingInfo.MailAdminSuccesses.Equals(0) ? false : true;
            cbRecord.Checked = dbMailIni.ReportingInfo.LogSuccesses.Equals(0) ? false : true;
            txtSendCopyTo.Text = dbMailIni.ReportingInfo.DefaultReportTo;
            txtConfirmationScript.Text = dbMailIni.ReportingInfo.ConfirmScript;
            //*****************
            // SMTP
            txtHostname.Text = dbMailIni.SmtpInfo.MailHost;
            // The port and the other numeric settings go through ToString and int.Parse, so a
            // value that is not an integer throws here and aborts the load.
            udnPortNumber.Value = int.Parse(dbMailIni.SmtpInfo.MailPort.ToString());
            cboAuthorisation.Items.Add("NONE");
            cboAuthorisation.Items.Add("LOGIN");
            // The combo value is set before the credentials are filled. When the result is NONE,
            // the ValueChanged handler clears and disables the credential boxes, and the block
            // below leaves them empty.
            cboAuthorisation.Value = (dbMailIni.SmtpInfo.AuthMethod.Equals("LOGIN") ? "LOGIN" : "NONE");
            // Base64 storage is shown as on only when both the user name and the password carry
            // the "B64:" marker; if just one has it, both values are shown as they are stored.
            cbStore.Checked = (dbMailIni.SmtpInfo.AuthUsername.Contains("B64:") && dbMailIni.SmtpInfo.AuthPassword.Contains("B64:")) ? true : false;
            int positionB64 = 0;
            if (dbMailIni.SmtpInfo.AuthMethod.Equals("LOGIN"))
            {
                if (cbStore.Checked)
                {
                    if (dbMailIni.SmtpInfo.AuthUsername.Contains("B64:"))
                    {
                        // The marker and anything before it are removed. Example: "B64:XXXX" has
                        // length 8 and the marker is at index 0; 0+3 < 8, so Substring(4) gives
                        // "XXXX". The value "B64:" alone becomes an empty string.
                        positionB64 = dbMailIni.SmtpInfo.AuthUsername.IndexOf("B64:");
                        if (positionB64 != -1 && positionB64 + 3 < dbMailIni.SmtpInfo.AuthUsername.Length)
                            dbMailIni.SmtpInfo.AuthUsername = dbMailIni.SmtpInfo.AuthUsername.Substring(positionB64 + "B64:".Length);
                    }

                    if (dbMailIni.SmtpInfo.AuthPassword.Contains("B64:"))
                    {
                        positionB64 = dbMailIni.SmtpInfo.AuthPassword.IndexOf("B64:");
                        if (positionB64 != -1 && positionB64 + 3 < dbMailIni.SmtpInfo.AuthPassword.Length)
                            dbMailIni.SmtpInfo.AuthPassword = dbMailIni.SmtpInfo.AuthPassword.Substring(positionB64 + "B64:".Length);
                    }

                    // After the marker is removed, the remaining text goes through
                    // Common.DecodeFrom64 before it is shown.
                    txtUsername.Text = Common.DecodeFrom64(dbMailIni.SmtpInfo.AuthUsername);
                    txtPassword.Text = Common.DecodeFrom64(dbMailIni.SmtpInfo.AuthPassword);
                }
                else
                {
                    // Without the marker, the stored values are shown verbatim.
                    txtUsername.Text = dbMailIni.SmtpInfo.AuthUsername;
                    txtPassword.Text = dbMailIni.SmtpInfo.AuthPassword;
                }
            }
            txtTimeout.Value = int.Parse(dbMailIni.SmtpInfo.Timeout.ToString());
            txtRetrySleep.Value = int.Parse(dbMailIni.SmtpInfo.RetrySleep.ToString());
            txtRetryCount.Value = int.Parse(dbMailIni.SmtpInfo.RetryCount.ToString());
            txtBase64.Value = int.Parse(dbMailIni.SmtpInfo.Base64Lines.ToString());
            // An empty MIME type is replaced by application/octet-stream; this matches the
            // new-file default and keeps CheckValidateForm's empty-MIME rule from failing on load.
            txtDefaultMime.Text = string.IsNullOrEmpty(dbMailIni.SmtpInfo.DefaultMimeType) ? "application/octet-stream" : dbMailIni.SmtpInfo.DefaultMimeType;
            //*****************
            // Mapi
            txtProfileName.Text = dbMailIni.MapiInfo.Profile;

            readStream.Close();
        }
        /// <summary>
        /// Returns the folder part of a Windows path including the final backslash. Example:
        /// "C:\logs\dbmail.log" has its last backslash at index 7, so the result is "C:\logs\". A
        /// path without a backslash gives an empty string, which leaves the file dialog's start
        /// folder unset.
        /// </summary>
        private string GetDicLog(string LogFilePath)
        {
            int position = LogFilePath.LastIndexOf("\\");
            if (position != -1 && position + 1 <= LogFilePath.Length)
                return LogFilePath.Substring(0, position + 1);
            else
                return string.Empty;
        }
        /// <summary>
        /// Returns true when the file was written or uploaded. Any exception, including a failed
        /// int.Parse of an empty numeric editor, is swallowed and reported as false, and the caller
        /// then shows the mode-specific message.
        /// </summary>
        private bool UpdateDbMailIni()
        {
            try
            {
                DbMailIniManager dbMailInis = new DbMailIniManager();
                GeneralInfo generalInfo = new GeneralInfo();
                ReportingInfo reportingInfo = new ReportingInfo();
                SmtpInfo smtpInfo = new SmtpInfo();
                MapiInfo mapiInfo = new MapiInfo();

                // General
                generalInfo.Administrator = txtMailAddress.Text.Trim();
                generalInfo.DefaultFrom = txtMailFrom.Text.Trim();
                generalInfo.DefaultReplyTo = txtReplyTo.Text.Trim();
                generalInfo.AddressBook = txtAddressBook.Text.Trim();
                // Index 0 is written as "SMTP"; every other index, in practice 1, is written as
                // "MAPI".
                generalInfo.Delivery = opsDeliveryMethod.CheckedIndex.Equals(0) ? "SMTP" : "MAPI";
                // This is the reverse of LoadINIFile's decoding. Example: both boxes checked gives
                // 3, read only gives 2.
                if (!cbRequestDelivery.Checked && !cbRequestRead.Checked)
                    generalInfo.DefaultNotify = 0;
                else if (cbRequestDelivery.Checked && !cbRequestRead.Checked)
                    generalInfo.DefaultNotify = 1;
                else if (!cbRequestDelivery.Checked && cbRequestRead.Checked)
                    generalInfo.DefaultNotify = 2;
                else if (cbRequestDelivery.Checked && cbRequestRead.Checked)
                    generalInfo.DefaultNotify = 3;

                // Reporting
                reportingInfo.LogFile = txtLogFile.Text.Trim();
                reportingInfo.MailAdminSuccesses = cbSendCopy.Checked.Equals(false) ? 0 : 1;
                reportingInfo.LogSuccesses = cbRecord.Checked.Equals(false) ? 0 : 1;
                reportingInfo.DefaultReportTo = txtSendCopyTo.Text.Trim();
                reportingInfo.ConfirmScript = txtConfirmationScript.Text.Trim();

                // SMTP
                smtpInfo.MailHost = txtHostname.Text.Trim();
                smtpInfo.MailPort = int.Parse(udnPortNumber.Value.ToString());
                smtpInfo.AuthMethod = cboAuthorisation.Value.ToString();
                // Credentials are assigned only for LOGIN; for any other method the new SmtpInfo's
                // user name and password are never set here.
                if (smtpInfo.AuthMethod.Equals("LOGIN"))
                {
                    if (!cbStore.Checked)
                    {
                        smtpInfo.AuthUsername = txtUsername.Text.Trim();
                        smtpInfo.AuthPassword = txtPassword.Text.Trim();
                    }
                    else
                    {
                        // The "B64:" prefix is the marker LoadINIFile looks for on both values to
                        // turn Base64 storage back on.
                        smtpInfo.AuthUsername = "B64:" + Common.EncodeTo64(txtUsername.Text.Trim());
                        smtpInfo.AuthPassword = "B64:" + Common.EncodeTo64(txtPassword.Text.Trim());
                    }
                }
                smtpInfo.Timeout = int.Parse(txtTimeout.Value.ToString());
                smtpInfo.RetrySleep = int.Parse(txtRetrySleep.Value.ToString());
                smtpInfo.RetryCount = int.Parse(txtRetryCount.Value.ToString());
                smtpInfo.Base64Lines = int.Parse(txtBase64.Value.ToString());
                smtpInfo.DefaultMimeType = txtDefaultMime.Text.Trim();

                // Mapi
                mapiInfo.Profile = txtProfileName.Text.Trim();

                // Update Dbmail.ini
                dbMailInis.SetDbMailIni(generalInfo, reportingInfo, smtpInfo, mapiInfo);

                // Create File
                if (connectUnix)
                {
                    // The upload reads from a local file, so the INI text goes to the temp
                    // dbmail.ini first. That copy is deleted whether or not the upload succeeded,
                    // and the upload result is checked only afterwards.
                    File.WriteAllText(string.Format("{0}\\dbmail.ini", Path.GetTempPath()), dbMailInis.ToString());
                    int exitCode = -1;
                    bool uploaded = Common.UploadFile(serverUnix, string.Format("{0}\\dbmail.ini", Path.GetTempPath()), username, password, pathDbMailINI, ref exitCode);

                    FileInfo fIfileDbMail = new FileInfo(string.Format("{0}\\dbmail.ini", Path.GetTempPath()));
                    if (fIfileDbMail.IsReadOnly)
                        fIfileDbMail.Attributes = FileAttributes.Normal;
                    File.Delete(string.Format("{0}\\dbmail.ini", Path.GetTempPath()));                                     
                    if (!uploaded)
                        return false;
                }
                else
                {
                    // Both branches write the same text. For an existing file, the read-only flag
                    // is cleared first so File.WriteAllText can overwrite it.
                    if (!File.Exists(pathDbMailINI))
                    {
                        File.WriteAllText(pathDbMailINI, dbMailInis.ToString());
                    }
                    else
                    {
                        FileInfo fi = new FileInfo(pathDbMailINI);
                        if (fi.IsReadOnly)
                            fi.Attributes = FileAttributes.Normal;

                        File.WriteAllText(pathDbMailINI, dbMailInis.ToString());
                    }
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Each change handler ends here, so Apply is enabled by any edit, including edits made by
        /// code while loading.
        /// </summary>
        private void ChangeStateButtionApply()
        {
            if (!btnApply.Enabled)
                btnApply.Enabled = true;
        }
        /// <summary>
        /// Every failing field gets its error icon, but only the first failure switches tabs,
        /// because retVal is still true just once. Example: an invalid Reply To address and a zero
        /// port flag both fields but leave the General tab selected. Checks run General, then
        /// Reporting, then SMTP.
        /// </summary>
        private bool CheckValidateForm()
        {
            bool retVal = true;

            err.Clear();

            // The format string has a placeholder that each address check fills with that field's
            // own localized name.
            string strErrFormat = ZALBEREN.Globalization.MessageFactory.GetString("ErrorFormatEmail");

            if (!CheckEmailAddress(txtMailAddress.Text.Trim()))
            {
                err.SetError(txtMailAddress, string.Format(strErrFormat, ZALBEREN.Globalization.MessageFactory.GetString("ErrorAdministratorEmailAddress")));
                if (retVal)
                {
                    tabProperties.SelectedTab = tpGeneral.Tab;
                }
                retVal = false;
            }
            if (!CheckEmailAddress(txtReplyTo.Text.Trim()))
            {
                err.SetError(txtReplyTo, string.Format(strErrFormat, ZALBEREN.Globalization.MessageFactory.GetString("ErrorReplyTo")));
                if (retVal)
                {
                    tabProperties.SelectedTab = tpGeneral.Tab;
                }
                retVal = false;
            }
            if (!CheckEmailAddress(txtMailFrom.Text.Trim()))
            {
                err.SetError(txtMailFrom, string.Format(strErrFormat, ZALBEREN.Globalization.MessageFactory.GetString("ErrorMailFrom")));
                if (retVal)
                {
                    tabProperties.SelectedTab = tpGeneral.Tab;
                }
                retVal = false;
            }
            if (!CheckEmailAddress(txtSendCopyTo.Text.Trim()))
            {
                err.SetError(txtSendCopyTo, string.Format(strErrFormat, ZALBEREN.Globalization.MessageFactory.GetString("ErrorSendCopyTo")));
                if (retVal)
                {
                    tabProperties.SelectedTab = tpReporting.Tab;
                }
                retVal = false;
            }
            if (!CheckEmpty(txtDefaultMime.Text.Trim()))
            {
                err.SetError(txtDefaultMime, ZALBEREN.Globalization.MessageFactory.GetString("ErrorEmptyDefaultMime"));
                if (retVal)
                {
                    tabProperties.SelectedTab = tpSmtp.Tab;
                }
                retVal = false;
            }
            // The numeric editors are nullable, so this check catches an empty Value through its
            // string form before UpdateDbMailIni tries int.Parse.
            if (!CheckEmpty(txtBase64.Value.ToString()))
            {
                err.SetError(txtBase64, ZALBEREN.Globalization.MessageFactory.GetString("ErrorBase64line-chunking"));
                if (retVal)
                {
                    tabProperties.SelectedTab = tpSmtp.Tab;
                }
                retVal = false;
            }
            if (!CheckEmpty(txtRetryCount.Value.ToString()))
            {
                err.SetError(txtRetryCount, ZALBEREN.Globalization.MessageFactory.GetString("ErrorEmptyRetryCount"));
                if (retVal)
                {
                    tabProperties.SelectedTab = tpSmtp.Tab;
                }
                retVal = false;
            }
            if (!CheckEmpty(txtRetrySleep.Value.ToString()))
            {
                err.SetError(txtRetrySleep, ZALBEREN.Globalization.MessageFactory.GetString("ErrorEmptyRetrySleep"));
                if (retVal)
                {
                    tabProperties.SelectedTab = tpSmtp.Tab;
                }
                retVal = false;
            }
            if (!CheckEmpty(txtTimeout.Value.ToString()))
            {
                err.SetError(txtTimeout, ZALBEREN.Globalization.MessageFactory.GetString("ErrorEmptyTimeout"));
                if (retVal)
                {
                    tabProperties.SelectedTab = tpSmtp.Tab;
                }
                retVal = false;
            }
            if (!CheckEmpty(udnPortNumber.Value.ToString()))
            {
                err.SetError(udnPortNumber, ZALBEREN.Globalization.MessageFactory.GetString("ErrorEmptyPortNumber"));
                if (retVal)
                {
                    tabProperties.SelectedTab = tpSmtp.Tab;
                }
                retVal = false;
            }
            // A port may be 0 in the editor's range, but it is rejected here. If the port is also
            // empty, the empty-port message is replaced by this check's message on the same
            // control.
            if (!CheckZero(udnPortNumber.Value))
            {
                err.SetError(udnPortNumber, ZALBEREN.Globalization.MessageFactory.GetString("ErrorZeroPortNumber"));
                if (retVal)
                {
                    tabProperties.SelectedTab = tpSmtp.Tab;
                }
                retVal = false;
            }
            // Base64 line-chunking must be 1 to 24: the editor caps it at 24 and this check
            // removes 0.
            if (!CheckZero(txtBase64.Value))
            {
                err.SetError(txtBase64, ZALBEREN.Globalization.MessageFactory.GetString("ErrorZeroBase64"));
                if (retVal)
                {
                    tabProperties.SelectedTab = tpSmtp.Tab;
                }
                retVal = false;
            }
            return retVal;
        }
        /// <summary>
        /// Returns false only when the value equals a boxed integer 0; a value of any other type
        /// never equals 0, so it passes.
        /// </summary>
        private bool CheckZero(object text)
        {
            return (text.Equals(0)) ? false : true;
        }
        /// <summary>
        /// Returns true when the text is non-empty, meaning the check passed.
        /// </summary>
        private bool CheckEmpty(string text)
        {
            return (string.IsNullOrEmpty(text)) ? false : true;
        }
        #endregion
        /// <summary>
        /// Every key released on the form passes its key name, with the fixed arguments "15" and an
        /// empty string, to HelpFile.GetHelp, and then marks the key as handled.
        /// </summary>
        private void DBMailPropertiesForm_KeyUp(object sender, KeyEventArgs e)
        {
            string nameKey = e.KeyCode.ToString();
            SyriRia.HelpFile.GetHelp(this, "15", "", nameKey);
            e.Handled = true;
        }
        #endregion Event
    }

}

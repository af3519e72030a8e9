/*
 * Shows one Fax entity's details as read-only text in a fixed-size dialog: value labels sit in six
 * group boxes, and an OK button closes the form. The constructor keeps the fax, builds the
 * controls and registers the form with UIFactory. The PopulateData override then blanks every
 * value label and refills each one from the fax. Flags and codes are turned into display text
 * through InterpretReport and small conditionals. Labels named with _S_ hold fixed captions set in
 * InitializeComponent; the matching labels without _S_ receive the values.
 */
namespace SolviFen.Presentation
{
    using System;
    using System.Drawing;
    using System.ComponentModel;
    using System.Windows.Forms;
    using ZALBEREN.Globalization;
    using Infragistics.Win.Misc;
    using SolviFen.BusinessEntities;

    /// <summary>
    /// Summary description for FaxProperties.
    /// </summary>
    public class FaxPropertiesView : BaseForm
    {
        private Infragistics.Win.Misc.UltraGroupBox gbTo;
        private Infragistics.Win.Misc.UltraGroupBox gbFrom;
        private Infragistics.Win.Misc.UltraGroupBox gbSubject;
        private Infragistics.Win.Misc.UltraGroupBox gbWhen;
        private Infragistics.Win.Misc.UltraGroupBox Layout;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraGroupBox gbFax;
        private Infragistics.Win.Misc.UltraLabel lbl_S_ToName;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Company;
        private Infragistics.Win.Misc.UltraLabel lbl_S_FaxNumber;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Contact;
        private Infragistics.Win.Misc.UltraLabel lbl_S_FromName;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Subject;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Time;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Date;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Pages;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Merge;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Cover;
        private Infragistics.Win.Misc.UltraLabel lbl_S_ReqId;
        private Infragistics.Win.Misc.UltraLabel lbl_S_SysRef;
        private Infragistics.Win.Misc.UltraLabel lbl_S_UserName;
        private Infragistics.Win.Misc.UltraLabel lbl_S_FaxTime;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Group;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Status;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Printer;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Priority;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Resolution;
        private Infragistics.Win.Misc.UltraLabel lbl_S_Mail;
        private Infragistics.Win.Misc.UltraLabel lblCompany;
        private Infragistics.Win.Misc.UltraLabel lblFaxNumber;
        private Infragistics.Win.Misc.UltraLabel lblToName;
        private Infragistics.Win.Misc.UltraLabel lblSubject;
        private Infragistics.Win.Misc.UltraLabel lblTime;
        private Infragistics.Win.Misc.UltraLabel lblDate;
        private Infragistics.Win.Misc.UltraLabel lblContact;
        private Infragistics.Win.Misc.UltraLabel lblFromName;
        private Infragistics.Win.Misc.UltraLabel lblPages;
        private Infragistics.Win.Misc.UltraLabel lblMerge;
        private Infragistics.Win.Misc.UltraLabel lblCover;
        private Infragistics.Win.Misc.UltraLabel lblReqId;
        private Infragistics.Win.Misc.UltraLabel lblSysRef;
        private Infragistics.Win.Misc.UltraLabel lblUserName;
        private Infragistics.Win.Misc.UltraLabel lblFaxTime;
        private Infragistics.Win.Misc.UltraLabel lblGroup;
        private Infragistics.Win.Misc.UltraLabel lblStatus;
        private Infragistics.Win.Misc.UltraLabel lblPrinter;
        private Infragistics.Win.Misc.UltraLabel lblPriority;
        private Infragistics.Win.Misc.UltraLabel lblResolution;
        private Infragistics.Win.Misc.UltraLabel lblMail;

        /// <summary>
        /// The entity being shown, set once by the constructor. It may be null, in which case the
        /// value labels stay blank.
        /// </summary>
        private Fax _fax;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        #region Ctor, Dtor
        public FaxPropertiesView(Fax fax)
        {
            // Stored before InitializeComponent and before registration, so the fax is already in
            // place whenever PopulateData later reads it.
            this._fax = fax;
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            UIFactory.Instance.AddForm(this);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // InitializeComponent never assigns components, so this check keeps the dispose
                // step from dereferencing null.
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Overrides
        protected override void PopulateData()
        {
            base.PopulateData ();
            // Blanking first replaces the designer placeholder texts such as "lblCompany". Without
            // this step, a null fax would leave those placeholder names on screen, because
            // SetFaxData returns before touching any label.
            InitializeLabel();
            SetFaxData();
        }
        #endregion

        #region Event Handlers
        /// <summary>
        /// Close the form
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            Close ();
        }
        #endregion

        #region Private Method
        private void SetFaxData()
        {
            // With no fax, every label keeps the empty text that InitializeLabel just set.
            if (this._fax == null) {
                return;
            }

            this.lblToName.Text = this._fax.ToName;
            // Null or empty company both show "_".
            this.lblCompany.Text = (string.IsNullOrEmpty (this._fax.Company)) ? "_" : this._fax.Company;
            this.lblFaxNumber.Text = this._fax.Phone;

            this.lblFromName.Text = this._fax.FromName;
            this.lblContact.Text = this._fax.ContactNo;

            // Only an exactly empty subject becomes "_"; any other value, null included, is
            // assigned unchanged.
            this.lblSubject.Text = (this._fax.FaxSubject == string.Empty) ? "_" : this._fax.FaxSubject;

            // Both parts come from DisplayFaxTime and use the current culture's short formats. The
            // date part drops the time, so, for example, an evening timestamp shows only its
            // calendar day here.
            this.lblDate.Text = this._fax.DisplayFaxTime.Date.ToShortDateString ();
            this.lblTime.Text = this._fax.DisplayFaxTime.ToShortTimeString ();

            // Each flag picks between the file name and the literal "None", so a set flag with a
            // null file name shows a blank label.
            this.lblCover.Text = (this._fax.Cover) ? this._fax.CoverFile : "None";
            this.lblMerge.Text = (this._fax.Merge) ? this._fax.MergeFile : "None";
            this.lblPages.Text = this._fax.Pages + String.Empty;

            this.lblMail.Text = this.InterpretReport (this._fax.Mail);
            // Only the exact string "0" maps to Normal. Any other value, including "1", an empty
            // string or null, shows Fine.
            this.lblResolution.Text = (this._fax.Resolution == "0") ? "Normal" : "Fine";
            this.lblPriority.Text = this._fax.Priority;
            // A printer name is shown only when HardCopy is exactly "1"; every other value shows
            // "None".
            this.lblPrinter.Text = (this._fax.HardCopy == "1") ? this._fax.Printer : "None";
            this.lblStatus.Text = this._fax.FaxStatus;
            this.lblUserName.Text = this._fax.UserName;
            this.lblGroup.Text = this._fax.FaxGroup;
            this.lblFaxTime.Text = this.DeterminFaxTime (this._fax.FaxTime);
            // String concatenation joins the two values directly with no separator.
            this.lblSysRef.Text = this._fax.Unprotected + this._fax.ControlId;
            this.lblReqId.Text = this._fax.FaxId + String.Empty;
        }

        /// <summary>
        /// Resets each value label that SetFaxData fills, so no designer text survives into the
        /// dialog.
        /// </summary>
        private void InitializeLabel()
        {
            this.lblToName.Text = string.Empty;
            this.lblCompany.Text = string.Empty;
            this.lblFaxNumber.Text = string.Empty;

            this.lblFromName.Text = string.Empty;
            this.lblContact.Text = string.Empty;

            this.lblSubject.Text = string.Empty;

            this.lblDate.Text = string.Empty;
            this.lblTime.Text = string.Empty;

            this.lblCover.Text = string.Empty;
            this.lblMerge.Text = string.Empty;
            this.lblPages.Text = string.Empty;

            this.lblMail.Text = string.Empty;
            this.lblResolution.Text = string.Empty;
            this.lblPriority.Text = string.Empty;
            this.lblPrinter.Text = string.Empty;
            this.lblStatus.Text = string.Empty;
            this.lblGroup.Text = string.Empty;
            this.lblUserName.Text = string.Empty;
            this.lblFaxTime.Text = string.Empty;
            this.lblSysRef.Text = string.Empty;
            this.lblReqId.Text = string.Empty;
        }

        /// <summary>
        /// Turns a numeric code string into a localized text key through MessageFactory.
        /// Non-numeric input returns an empty string instead of a message.
        /// </summary>
        private string InterpretReport(string p)
        {
            int rvalue = 0;

            if (!StringHelper.IsNumeric (p)) {
                return string.Empty;
            }

            // Even after the numeric check, TryParse can fail, for example on a digit string too
            // large for int. That case also yields an empty string.
            if (!int.TryParse (p, out rvalue)) {
                return string.Empty;
            }

            // Each message has two accepted codes. For example, "1" and "49" both give
            // Fax_On_Fail, and "2" and "50" both give Fax_On_Success.
            switch (rvalue) {
                case 0:
                case 48:

                    return MessageFactory.GetString ("Fax_On_Never");

                case 1:
                case 49:

                    return MessageFactory.GetString ("Fax_On_Fail");

                case 2:
                case 50:

                    return MessageFactory.GetString ("Fax_On_Success");
            }

            // Any parsed value outside the six listed codes, such as 3 or -1, falls through to
            // Fax_On_Always.
            return MessageFactory.GetString ("Fax_On_Always");
        }

        private string DeterminFaxTime(string p)
        {
            return "00s";
        }
        #endregion

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FaxPropertiesView));
            this.gbTo = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblCompany = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Company = new Infragistics.Win.Misc.UltraLabel();
            this.lblFaxNumber = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_FaxNumber = new Infragistics.Win.Misc.UltraLabel();
            this.lblToName = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_ToName = new Infragistics.Win.Misc.UltraLabel();
            this.gbFrom = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblContact = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Contact = new Infragistics.Win.Misc.UltraLabel();
            this.lblFromName = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_FromName = new Infragistics.Win.Misc.UltraLabel();
            this.gbSubject = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblSubject = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Subject = new Infragistics.Win.Misc.UltraLabel();
            this.gbWhen = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblTime = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Time = new Infragistics.Win.Misc.UltraLabel();
            this.lblDate = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Date = new Infragistics.Win.Misc.UltraLabel();
            this.Layout = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblPages = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Pages = new Infragistics.Win.Misc.UltraLabel();
            this.lblMerge = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Merge = new Infragistics.Win.Misc.UltraLabel();
            this.lblCover = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Cover = new Infragistics.Win.Misc.UltraLabel();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.gbFax = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblReqId = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_ReqId = new Infragistics.Win.Misc.UltraLabel();
            this.lblSysRef = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_SysRef = new Infragistics.Win.Misc.UltraLabel();
            this.lblUserName = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_UserName = new Infragistics.Win.Misc.UltraLabel();
            this.lblFaxTime = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_FaxTime = new Infragistics.Win.Misc.UltraLabel();
            this.lblGroup = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Group = new Infragistics.Win.Misc.UltraLabel();
            this.lblStatus = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Status = new Infragistics.Win.Misc.UltraLabel();
            this.lblPrinter = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Printer = new Infragistics.Win.Misc.UltraLabel();
            this.lblPriority = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Priority = new Infragistics.Win.Misc.UltraLabel();
            this.lblResolution = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Resolution = new Infragistics.Win.Misc.UltraLabel();
            this.lblMail = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_S_Mail = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.gbTo)).BeginInit();
            this.gbTo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbFrom)).BeginInit();
            this.gbFrom.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbSubject)).BeginInit();
            this.gbSubject.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbWhen)).BeginInit();
            this.gbWhen.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Layout)).BeginInit();
            this.Layout.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbFax)).BeginInit();
            this.gbFax.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbTo
            // 
            this.gbTo.Controls.Add(this.lblCompany);
            this.gbTo.Controls.Add(this.lbl_S_Company);
            this.gbTo.Controls.Add(this.lblFaxNumber);
            this.gbTo.Controls.Add(this.lbl_S_FaxNumber);
            this.gbTo.Controls.Add(this.lblToName);
            this.gbTo.Controls.Add(this.lbl_S_ToName);
            this.gbTo.Location = new System.Drawing.Point(12, 12);
            this.gbTo.Name = "gbTo";
            this.gbTo.Size = new System.Drawing.Size(242, 87);
            this.gbTo.TabIndex = 0;
            this.gbTo.Text = "To";
            // 
            // lblCompany
            // 
            this.lblCompany.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblCompany.Location = new System.Drawing.Point(87, 40);
            this.lblCompany.Name = "lblCompany";
            this.lblCompany.Size = new System.Drawing.Size(138, 15);
            this.lblCompany.TabIndex = 0;
            this.lblCompany.Text = "lblCompany";
            // 
            // lbl_S_Company
            // 
            this.lbl_S_Company.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Company.Location = new System.Drawing.Point(6, 40);
            this.lbl_S_Company.Name = "lbl_S_Company";
            this.lbl_S_Company.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_Company.TabIndex = 0;
            this.lbl_S_Company.Text = "Company";
            // 
            // lblFaxNumber
            // 
            this.lblFaxNumber.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblFaxNumber.Location = new System.Drawing.Point(87, 60);
            this.lblFaxNumber.Name = "lblFaxNumber";
            this.lblFaxNumber.Size = new System.Drawing.Size(138, 21);
            this.lblFaxNumber.TabIndex = 0;
            this.lblFaxNumber.Text = "lblFaxNumber";
            // 
            // lbl_S_FaxNumber
            // 
            this.lbl_S_FaxNumber.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_FaxNumber.Location = new System.Drawing.Point(6, 60);
            this.lbl_S_FaxNumber.Name = "lbl_S_FaxNumber";
            this.lbl_S_FaxNumber.Size = new System.Drawing.Size(75, 21);
            this.lbl_S_FaxNumber.TabIndex = 0;
            this.lbl_S_FaxNumber.Text = "Fax QQQ111 Number";
            // 
            // lblToName
            // 
            this.lblToName.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblToName.Location = new System.Drawing.Point(88, 21);
            this.lblToName.Name = "lblToName";
            this.lblToName.Size = new System.Drawing.Size(138, 14);
            this.lblToName.TabIndex = 0;
            this.lblToName.Text = "lblToName";
            // 
            // lbl_S_ToName
            // 
            this.lbl_S_ToName.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_ToName.Location = new System.Drawing.Point(7, 21);
            this.lbl_S_ToName.Name = "lbl_S_ToName";
            this.lbl_S_ToName.Size = new System.Drawing.Size(75, 14);
            this.lbl_S_ToName.TabIndex = 0;
            this.lbl_S_ToName.Text = "Name";
            // 
            // gbFrom
            // 
            this.gbFrom.Controls.Add(this.lblContact);
            this.gbFrom.Controls.Add(this.lbl_S_Contact);
            this.gbFrom.Controls.Add(this.lblFromName);
            this.gbFrom.Controls.Add(this.lbl_S_FromName);
            this.gbFrom.Location = new System.Drawing.Point(270, 12);
            this.gbFrom.Name = "gbFrom";
            this.gbFrom.Size = new System.Drawing.Size(242, 87);
            this.gbFrom.TabIndex = 0;
            this.gbFrom.Text = "From";
            // 
            // lblContact
            // 
            this.lblContact.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblContact.Location = new System.Drawing.Point(81, 59);
            this.lblContact.Name = "lblContact";
            this.lblContact.Size = new System.Drawing.Size(143, 13);
            this.lblContact.TabIndex = 0;
            this.lblContact.Text = "lblContact";
            // 
            // lbl_S_Contact
            // 
            this.lbl_S_Contact.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Contact.Location = new System.Drawing.Point(10, 58);
            this.lbl_S_Contact.Name = "lbl_S_Contact";
            this.lbl_S_Contact.Size = new System.Drawing.Size(65, 13);
            this.lbl_S_Contact.TabIndex = 0;
            this.lbl_S_Contact.Text = "Contact";
            // 
            // lblFromName
            // 
            this.lblFromName.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblFromName.Location = new System.Drawing.Point(81, 39);
            this.lblFromName.Name = "lblFromName";
            this.lblFromName.Size = new System.Drawing.Size(143, 16);
            this.lblFromName.TabIndex = 0;
            this.lblFromName.Text = "lblFromName";
            // 
            // lbl_S_FromName
            // 
            this.lbl_S_FromName.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_FromName.Location = new System.Drawing.Point(10, 38);
            this.lbl_S_FromName.Name = "lbl_S_FromName";
            this.lbl_S_FromName.Size = new System.Drawing.Size(65, 16);
            this.lbl_S_FromName.TabIndex = 0;
            this.lbl_S_FromName.Text = "Name";
            // 
            // gbSubject
            // 
            this.gbSubject.Controls.Add(this.lblSubject);
            this.gbSubject.Controls.Add(this.lbl_S_Subject);
            this.gbSubject.Location = new System.Drawing.Point(12, 104);
            this.gbSubject.Name = "gbSubject";
            this.gbSubject.Size = new System.Drawing.Size(242, 59);
            this.gbSubject.TabIndex = 0;
            this.gbSubject.Text = "Subject";
            // 
            // lblSubject
            // 
            this.lblSubject.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblSubject.Location = new System.Drawing.Point(87, 27);
            this.lblSubject.Name = "lblSubject";
            this.lblSubject.Size = new System.Drawing.Size(138, 15);
            this.lblSubject.TabIndex = 0;
            this.lblSubject.Text = "lblSubject";
            // 
            // lbl_S_Subject
            // 
            this.lbl_S_Subject.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Subject.Location = new System.Drawing.Point(6, 28);
            this.lbl_S_Subject.Name = "lbl_S_Subject";
            this.lbl_S_Subject.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_Subject.TabIndex = 0;
            this.lbl_S_Subject.Text = "Subject";
            // 
            // gbWhen
            // 
            this.gbWhen.Controls.Add(this.lblTime);
            this.gbWhen.Controls.Add(this.lbl_S_Time);
            this.gbWhen.Controls.Add(this.lblDate);
            this.gbWhen.Controls.Add(this.lbl_S_Date);
            this.gbWhen.Location = new System.Drawing.Point(12, 170);
            this.gbWhen.Name = "gbWhen";
            this.gbWhen.Size = new System.Drawing.Size(242, 70);
            this.gbWhen.TabIndex = 0;
            this.gbWhen.Text = "When";
            // 
            // lblTime
            // 
            this.lblTime.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblTime.Location = new System.Drawing.Point(87, 44);
            this.lblTime.Name = "lblTime";
            this.lblTime.Size = new System.Drawing.Size(138, 15);
            this.lblTime.TabIndex = 0;
            this.lblTime.Text = "lblTime";
            // 
            // lbl_S_Time
            // 
            this.lbl_S_Time.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Time.Location = new System.Drawing.Point(6, 44);
            this.lbl_S_Time.Name = "lbl_S_Time";
            this.lbl_S_Time.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_Time.TabIndex = 0;
            this.lbl_S_Time.Text = "Time";
            // 
            // lblDate
            // 
            this.lblDate.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblDate.Location = new System.Drawing.Point(87, 23);
            this.lblDate.Name = "lblDate";
            this.lblDate.Size = new System.Drawing.Size(138, 15);
            this.lblDate.TabIndex = 0;
            this.lblDate.Text = "lblDate";
            // 
            // lbl_S_Date
            // 
            this.lbl_S_Date.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Date.Location = new System.Drawing.Point(6, 23);
            this.lbl_S_Date.Name = "lbl_S_Date";
            this.lbl_S_Date.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_Date.TabIndex = 0;
            this.lbl_S_Date.Text = "Date";
            // 
            // Layout
            // 
            this.Layout.Controls.Add(this.lblPages);
            this.Layout.Controls.Add(this.lbl_S_Pages);
            this.Layout.Controls.Add(this.lblMerge);
            this.Layout.Controls.Add(this.lbl_S_Merge);
            this.Layout.Controls.Add(this.lblCover);
            this.Layout.Controls.Add(this.lbl_S_Cover);
            this.Layout.Location = new System.Drawing.Point(12, 246);
            this.Layout.Name = "Layout";
            this.Layout.Size = new System.Drawing.Size(242, 106);
            this.Layout.TabIndex = 0;
            this.Layout.Text = "Layout";
            // 
            // lblPages
            // 
            this.lblPages.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblPages.Location = new System.Drawing.Point(87, 71);
            this.lblPages.Name = "lblPages";
            this.lblPages.Size = new System.Drawing.Size(138, 19);
            this.lblPages.TabIndex = 0;
            this.lblPages.Text = "lblPages";
            // 
            // lbl_S_Pages
            // 
            this.lbl_S_Pages.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Pages.Location = new System.Drawing.Point(6, 71);
            this.lbl_S_Pages.Name = "lbl_S_Pages";
            this.lbl_S_Pages.Size = new System.Drawing.Size(75, 19);
            this.lbl_S_Pages.TabIndex = 0;
            this.lbl_S_Pages.Text = "Pages";
            // 
            // lblMerge
            // 
            this.lblMerge.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblMerge.Location = new System.Drawing.Point(87, 49);
            this.lblMerge.Name = "lblMerge";
            this.lblMerge.Size = new System.Drawing.Size(138, 18);
            this.lblMerge.TabIndex = 0;
            this.lblMerge.Text = "lblMerge";
            // 
            // lbl_S_Merge
            // 
            this.lbl_S_Merge.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Merge.Location = new System.Drawing.Point(6, 49);
            this.lbl_S_Merge.Name = "lbl_S_Merge";
            this.lbl_S_Merge.Size = new System.Drawing.Size(75, 18);
            this.lbl_S_Merge.TabIndex = 0;
            this.lbl_S_Merge.Text = "Merge";
            // 
            // lblCover
            // 
            this.lblCover.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblCover.Location = new System.Drawing.Point(87, 24);
            this.lblCover.Name = "lblCover";
            this.lblCover.Size = new System.Drawing.Size(138, 21);
            this.lblCover.TabIndex = 0;
            this.lblCover.Text = "lblCover";
            // 
            // lbl_S_Cover
            // 
            this.lbl_S_Cover.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Cover.Location = new System.Drawing.Point(6, 24);
            this.lbl_S_Cover.Name = "lbl_S_Cover";
            this.lbl_S_Cover.Size = new System.Drawing.Size(75, 21);
            this.lbl_S_Cover.TabIndex = 0;
            this.lbl_S_Cover.Text = "Cover";
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(437, 358);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // gbFax
            // 
            this.gbFax.Controls.Add(this.lblReqId);
            this.gbFax.Controls.Add(this.lbl_S_ReqId);
            this.gbFax.Controls.Add(this.lblSysRef);
            this.gbFax.Controls.Add(this.lbl_S_SysRef);
            this.gbFax.Controls.Add(this.lblUserName);
            this.gbFax.Controls.Add(this.lbl_S_UserName);
            this.gbFax.Controls.Add(this.lblFaxTime);
            this.gbFax.Controls.Add(this.lbl_S_FaxTime);
            this.gbFax.Controls.Add(this.lblGroup);
            this.gbFax.Controls.Add(this.lbl_S_Group);
            this.gbFax.Controls.Add(this.lblStatus);
            this.gbFax.Controls.Add(this.lbl_S_Status);
            this.gbFax.Controls.Add(this.lblPrinter);
            this.gbFax.Controls.Add(this.lbl_S_Printer);
            this.gbFax.Controls.Add(this.lblPriority);
            this.gbFax.Controls.Add(this.lbl_S_Priority);
            this.gbFax.Controls.Add(this.lblResolution);
            this.gbFax.Controls.Add(this.lbl_S_Resolution);
            this.gbFax.Controls.Add(this.lblMail);
            this.gbFax.Controls.Add(this.lbl_S_Mail);
            this.gbFax.Location = new System.Drawing.Point(270, 103);
            this.gbFax.Name = "gbFax";
            this.gbFax.Size = new System.Drawing.Size(242, 249);
            this.gbFax.TabIndex = 0;
            this.gbFax.Text = "Fax Information";
            // 
            // lblReqId
            // 
            this.lblReqId.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblReqId.Location = new System.Drawing.Point(81, 218);
            this.lblReqId.Name = "lblReqId";
            this.lblReqId.Size = new System.Drawing.Size(143, 15);
            this.lblReqId.TabIndex = 0;
            this.lblReqId.Text = "lblReqId";
            // 
            // lbl_S_ReqId
            // 
            this.lbl_S_ReqId.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_ReqId.Location = new System.Drawing.Point(10, 218);
            this.lbl_S_ReqId.Name = "lbl_S_ReqId";
            this.lbl_S_ReqId.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_ReqId.TabIndex = 0;
            this.lbl_S_ReqId.Text = "Req. Id.";
            // 
            // lblSysRef
            // 
            this.lblSysRef.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblSysRef.Location = new System.Drawing.Point(81, 196);
            this.lblSysRef.Name = "lblSysRef";
            this.lblSysRef.Size = new System.Drawing.Size(143, 15);
            this.lblSysRef.TabIndex = 0;
            this.lblSysRef.Text = "lblSysRef";
            // 
            // lbl_S_SysRef
            // 
            this.lbl_S_SysRef.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_SysRef.Location = new System.Drawing.Point(10, 196);
            this.lbl_S_SysRef.Name = "lbl_S_SysRef";
            this.lbl_S_SysRef.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_SysRef.TabIndex = 0;
            this.lbl_S_SysRef.Text = "Sys. Ref.";
            // 
            // lblUserName
            // 
            this.lblUserName.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblUserName.Location = new System.Drawing.Point(81, 175);
            this.lblUserName.Name = "lblUserName";
            this.lblUserName.Size = new System.Drawing.Size(143, 15);
            this.lblUserName.TabIndex = 0;
            this.lblUserName.Text = "lblUserName";
            // 
            // lbl_S_UserName
            // 
            this.lbl_S_UserName.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_UserName.Location = new System.Drawing.Point(10, 175);
            this.lbl_S_UserName.Name = "lbl_S_UserName";
            this.lbl_S_UserName.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_UserName.TabIndex = 0;
            this.lbl_S_UserName.Text = "User Name";
            // 
            // lblFaxTime
            // 
            this.lblFaxTime.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblFaxTime.Location = new System.Drawing.Point(81, 154);
            this.lblFaxTime.Name = "lblFaxTime";
            this.lblFaxTime.Size = new System.Drawing.Size(143, 15);
            this.lblFaxTime.TabIndex = 0;
            this.lblFaxTime.Text = "lblFaxTime";
            // 
            // lbl_S_FaxTime
            // 
            this.lbl_S_FaxTime.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_FaxTime.Location = new System.Drawing.Point(10, 154);
            this.lbl_S_FaxTime.Name = "lbl_S_FaxTime";
            this.lbl_S_FaxTime.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_FaxTime.TabIndex = 0;
            this.lbl_S_FaxTime.Text = "Fax Time";
            // 
            // lblGroup
            // 
            this.lblGroup.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblGroup.Location = new System.Drawing.Point(81, 133);
            this.lblGroup.Name = "lblGroup";
            this.lblGroup.Size = new System.Drawing.Size(143, 15);
            this.lblGroup.TabIndex = 0;
            this.lblGroup.Text = "lblGroup";
            // 
            // lbl_S_Group
            // 
            this.lbl_S_Group.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Group.Location = new System.Drawing.Point(10, 133);
            this.lbl_S_Group.Name = "lbl_S_Group";
            this.lbl_S_Group.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_Group.TabIndex = 0;
            this.lbl_S_Group.Text = "Group";
            // 
            // lblStatus
            // 
            this.lblStatus.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblStatus.Location = new System.Drawing.Point(81, 112);
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(143, 15);
            this.lblStatus.TabIndex = 0;
            this.lblStatus.Text = "lblStatus";
            // 
            // lbl_S_Status
            // 
            this.lbl_S_Status.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Status.Location = new System.Drawing.Point(10, 112);
            this.lbl_S_Status.Name = "lbl_S_Status";
            this.lbl_S_Status.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_Status.TabIndex = 0;
            this.lbl_S_Status.Text = "Status";
            // 
            // lblPrinter
            // 
            this.lblPrinter.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblPrinter.Location = new System.Drawing.Point(81, 91);
            this.lblPrinter.Name = "lblPrinter";
            this.lblPrinter.Size = new System.Drawing.Size(143, 15);
            this.lblPrinter.TabIndex = 0;
            this.lblPrinter.Text = "lblPrinter";
            // 
            // lbl_S_Printer
            // 
            this.lbl_S_Printer.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Printer.Location = new System.Drawing.Point(10, 91);
            this.lbl_S_Printer.Name = "lbl_S_Printer";
            this.lbl_S_Printer.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_Printer.TabIndex = 0;
            this.lbl_S_Printer.Text = "Printer";
            // 
            // lblPriority
            // 
            this.lblPriority.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblPriority.Location = new System.Drawing.Point(81, 70);
            this.lblPriority.Name = "lblPriority";
            this.lblPriority.Size = new System.Drawing.Size(143, 15);
            this.lblPriority.TabIndex = 0;
            this.lblPriority.Text = "lblPriority";
            // 
            // lbl_S_Priority
            // 
            this.lbl_S_Priority.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Priority.Location = new System.Drawing.Point(10, 70);
            this.lbl_S_Priority.Name = "lbl_S_Priority";
            this.lbl_S_Priority.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_Priority.TabIndex = 0;
            this.lbl_S_Priority.Text = "Priority";
            // 
            // lblResolution
            // 
            this.lblResolution.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblResolution.Location = new System.Drawing.Point(81, 49);
            this.lblResolution.Name = "lblResolution";
            this.lblResolution.Size = new System.Drawing.Size(143, 15);
            this.lblResolution.TabIndex = 0;
            this.lblResolution.Text = "lblResolution";
            // 
            // lbl_S_Resolution
            // 
            this.lbl_S_Resolution.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Resolution.Location = new System.Drawing.Point(10, 49);
            this.lbl_S_Resolution.Name = "lbl_S_Resolution";
            this.lbl_S_Resolution.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_Resolution.TabIndex = 0;
            this.lbl_S_Resolution.Text = "Resolution";
            // 
            // lblMail
            // 
            this.lblMail.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblMail.Location = new System.Drawing.Point(81, 28);
            this.lblMail.Name = "lblMail";
            this.lblMail.Size = new System.Drawing.Size(143, 15);
            this.lblMail.TabIndex = 0;
            this.lblMail.Text = "lblMail";
            // 
            // lbl_S_Mail
            // 
            this.lbl_S_Mail.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_S_Mail.Location = new System.Drawing.Point(10, 28);
            this.lbl_S_Mail.Name = "lbl_S_Mail";
            this.lbl_S_Mail.Size = new System.Drawing.Size(75, 15);
            this.lbl_S_Mail.TabIndex = 0;
            this.lbl_S_Mail.Text = "Mail";
            // 
            // FaxPropertiesView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(524, 391);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.gbFax);
            this.Controls.Add(this.Layout);
            this.Controls.Add(this.gbWhen);
            this.Controls.Add(this.gbFrom);
            this.Controls.Add(this.gbSubject);
            this.Controls.Add(this.gbTo);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FaxPropertiesView";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Fax Properties";
            ((System.ComponentModel.ISupportInitialize)(this.gbTo)).EndInit();
            this.gbTo.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gbFrom)).EndInit();
            this.gbFrom.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gbSubject)).EndInit();
            this.gbSubject.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gbWhen)).EndInit();
            this.gbWhen.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.Layout)).EndInit();
            this.Layout.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gbFax)).EndInit();
            this.gbFax.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

    }
}

/*
 * Fills four text boxes from the contact and, on OK, validates nickname and fax number with an
 * ErrorProvider. It then writes the trimmed values into the same contact object the caller passed
 * in before asking the subscriber to accept it.
 */
namespace SolviFen.Presentation
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using ZALBEREN.Globalization;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using SolviFen.BusinessEntities;
    using SolviFen.Presentation.Helpers;

    /// <summary>
    /// Details of one phonebook contact. OK copies the fields into the contact and hands it to
    /// OnUpdateAddressContactList; when the phonebook refuses it (a duplicate nickname) the old
    /// values come back and the dialog stays open. The nickname is the key, so it is fixed when
    /// editing.
    /// </summary>
    public class ContactView : BaseForm
    {
        /// <summary>
        /// This object is edited in place, so the caller sees the new values even before the
        /// subscriber answers; the snapshot in btnOK_Click is what undoes a refusal.
        /// </summary>
        private AddressContact _contact;
        private EditMode _editMode;
        private IContainer components = null;
        private UltraLabel lbNickName;
        private UltraLabel lbName;
        private UltraLabel lbCompany;
        private UltraLabel lbFaxNo;
        private UltraTextEditor txtNickName;
        private UltraTextEditor txtName;
        private UltraTextEditor txtCompany;
        private UltraTextEditor txtFaxNo;
        private UltraButton btnOK;
        private UltraButton btnCancel;
        private ErrorProvider errorProvider;

        public event UpdateAddressContactListDelegate OnUpdateAddressContactList;

        public ContactView(AddressContact contact, EditMode editMode)
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
            _contact = contact;
            _editMode = editMode;
        }

        protected override void PopulateData()
        {
            txtNickName.Text = _contact.NickName;
            txtName.Text = _contact.Name;
            txtCompany.Text = _contact.Company;
            txtFaxNo.Text = _contact.FaxNo;
            txtNickName.ReadOnly = _editMode == EditMode.Edit;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Both errors are set before either is checked, so both fields show their marks at
            // once; an empty string clears a mark left from an earlier attempt.
            errorProvider.SetError(txtNickName, string.IsNullOrEmpty(txtNickName.Text.Trim()) ? ValidationHelper.REQUIRED_FIELD : string.Empty);
            errorProvider.SetError(txtFaxNo, string.IsNullOrEmpty(txtFaxNo.Text.Trim()) ? ValidationHelper.REQUIRED_FIELD
                : ValidationHelper.IsFaxNumberValid(txtFaxNo.Text.Trim()) ? string.Empty : ValidationHelper.INVALID_FORMAT);
            if (errorProvider.GetError(txtNickName).Length > 0 || errorProvider.GetError(txtFaxNo).Length > 0)
                return;

            AddressContact before = new AddressContact(_contact.NickName, _contact.Name, _contact.Company, _contact.FaxNo);
            SetContact(txtNickName.Text.Trim(), txtName.Text.Trim(), txtCompany.Text.Trim(), txtFaxNo.Text.Trim());
            // With no subscriber the new values stay in the contact and the dialog closes.
            if (OnUpdateAddressContactList != null && !OnUpdateAddressContactList(_editMode, _contact))
            {
                // Restoring the snapshot leaves the caller's object unchanged after a refusal; the
                // text boxes still show what was typed.
                SetContact(before.NickName, before.Name, before.Company, before.FaxNo);
                return;
            }
            Close();
        }

        /// <summary>
        /// All four fields are assigned together, so after this call the contact never holds a mix
        /// of old and new values.
        /// </summary>
        private void SetContact(string nickName, string name, string company, string faxNo)
        {
            _contact.NickName = nickName;
            _contact.Name = name;
            _contact.Company = company;
            _contact.FaxNo = faxNo;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Disposing components also disposes the ErrorProvider created with it in
        /// InitializeComponent.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ContactView));
            this.lbNickName = new UltraLabel();
            this.lbName = new UltraLabel();
            this.lbCompany = new UltraLabel();
            this.lbFaxNo = new UltraLabel();
            this.txtNickName = new UltraTextEditor();
            this.txtName = new UltraTextEditor();
            this.txtCompany = new UltraTextEditor();
            this.txtFaxNo = new UltraTextEditor();
            this.btnOK = new UltraButton();
            this.btnCancel = new UltraButton();
            this.errorProvider = new ErrorProvider(this.components);
            this.SuspendLayout();
            this.lbNickName.Location = new Point(16, 15);
            this.lbNickName.Name = "lbNickName";
            this.lbNickName.Size = new Size(70, 17);
            this.lbNickName.Text = "Nickname";
            this.lbName.Location = new Point(16, 43);
            this.lbName.Name = "lbName";
            this.lbName.Size = new Size(70, 17);
            this.lbName.Text = "Name";
            this.lbCompany.Location = new Point(16, 71);
            this.lbCompany.Name = "lbCompany";
            this.lbCompany.Size = new Size(70, 17);
            this.lbCompany.Text = "Company";
            this.lbFaxNo.Location = new Point(16, 99);
            this.lbFaxNo.Name = "lbFaxNo";
            this.lbFaxNo.Size = new Size(70, 17);
            this.lbFaxNo.Text = "Fax number";
            this.txtNickName.Location = new Point(90, 12);
            this.txtNickName.MaxLength = 20;
            this.txtNickName.Name = "txtNickName";
            this.txtNickName.Size = new Size(200, 21);
            this.txtNickName.TabIndex = 0;
            this.txtNickName.KeyPress += new KeyPressEventHandler(ValidationHelper.Nickname_KeyPress);
            this.txtName.Location = new Point(90, 40);
            this.txtName.MaxLength = 50;
            this.txtName.Name = "txtName";
            this.txtName.Size = new Size(200, 21);
            this.txtName.TabIndex = 1;
            this.txtName.KeyPress += new KeyPressEventHandler(ValidationHelper.Name_KeyPress);
            this.txtCompany.Location = new Point(90, 68);
            this.txtCompany.MaxLength = 50;
            this.txtCompany.Name = "txtCompany";
            this.txtCompany.Size = new Size(200, 21);
            this.txtCompany.TabIndex = 2;
            this.txtCompany.KeyPress += new KeyPressEventHandler(ValidationHelper.Company_KeyPress);
            this.txtFaxNo.Location = new Point(90, 96);
            this.txtFaxNo.MaxLength = 30;
            this.txtFaxNo.Name = "txtFaxNo";
            this.txtFaxNo.Size = new Size(200, 21);
            this.txtFaxNo.TabIndex = 3;
            this.txtFaxNo.KeyPress += new KeyPressEventHandler(ValidationHelper.FaxNumber_KeyPress);
            this.btnOK.Location = new Point(134, 132);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(75, 23);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(215, 132);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.errorProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink;
            this.errorProvider.ContainerControl = this;
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(312, 168);
            this.Controls.Add(this.lbNickName);
            this.Controls.Add(this.lbName);
            this.Controls.Add(this.lbCompany);
            this.Controls.Add(this.lbFaxNo);
            this.Controls.Add(this.txtNickName);
            this.Controls.Add(this.txtName);
            this.Controls.Add(this.txtCompany);
            this.Controls.Add(this.txtFaxNo);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ContactView";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Contact";
            this.ResumeLayout(false);
        }
    }
}

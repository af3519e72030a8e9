/*
 * Collects recipients, sender, subject, message, cover, overlay, modem, schedule and attachments
 * in a dialog. It then writes them as one text request file in the work folder and asks the fax
 * server to send that file by its id. Recipients live in _recipients, and every change to them
 * goes through DisplayRecipients, which rebuilds the list view, and UpdateControls, which enables
 * buttons from the current counts. LoadData fills the combos before it selects saved values or
 * loads requeued faxes or a request file, because selection matches against the combo items. Send
 * runs NextRequestId, BuildRequest, the write and rename, and the server call; only after the
 * server accepts does it store reporting and the last cover and modem.
 */
namespace SolviFen.Presentation
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.IO;
    using System.Text;
    using System.Windows.Forms;
    using ZALBEREN.Globalization;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using Infragistics.Win.UltraWinListView;
    using SolviFen.BusinessEntities;
    using SolviFen.BusinessEntities.Enum;
    using SolviFen.BusinessLogic;
    using SolviFen.Presentation.Helpers;

    /// <summary>
    /// The send screen. Recipients are typed or resolved from the local and system phonebooks;
    /// one request file (REQ:1.1, one record a recipient, "-" between records) goes to the work
    /// folder and the server is asked to send it by its id.
    /// </summary>
    public class FaxSendView : BaseForm
    {
        /// <summary>
        /// Set when the send view hands over to the admin window (Admin button, or a send from
        /// the print driver with PDRV_Raise_Admin on). SolviFenAppContext reads it on close.
        /// </summary>
        public static bool IsPdrvRaiseAdmin { get; set; }

        /// <summary>
        /// True once the server accepted the request. The admin window refreshes its queue on it.
        /// </summary>
        public bool FaxOK { get; private set; }

        /// <summary>
        /// Chooses the behaviour: REQUEUE switches the file extensions and loads _requeueFaxes,
        /// Service may reuse the print driver's request id, and Service or OperatorConsole show the
        /// Admin button and may raise the admin window after a send.
        /// </summary>
        public FaxSendMode FaxSendMode { get; set; }

        /// <summary>
        /// Order matters: a recipient's position is its list view key and, plus one, the record
        /// index used for reporting.
        /// </summary>
        private List<AddressContact> _recipients = new List<AddressContact>();
        private List<Fax> _requeueFaxes;
        private FaxBC _faxBC = new FaxBC();
        private FaxSettingBC _faxSettingBC = new FaxSettingBC();
        private PhoneBookGroupBC _phoneBookGroupBC = new PhoneBookGroupBC();
        /// <summary>
        /// Read in LoadData; BuildRequest and btnSend_Click read its phone, priority, resolution,
        /// mail, copy and PdrvRaiseAdmin values.
        /// </summary>
        private FaxSetting _faxSetting;
        private string _requestFileInput;

        public FaxSendView()
        {
            InitializeComponent();
            // Registers the form with the shared UI factory before any data is loaded.
            UIFactory.Instance.AddForm(this);
            FaxSendMode = FaxSendMode.NEW;
        }

        /// <summary>
        /// Requeue: the failed faxes' recipients and contents are sent again as a new request.
        /// </summary>
        public FaxSendView(List<Fax> faxes) : this()
        {
            // The mode stays NEW here; LoadData only uses these faxes when the caller has also set
            // FaxSendMode to REQUEUE.
            _requeueFaxes = faxes;
        }

        /// <summary>
        /// A request file (RQ:) to start from. Its records become the recipients; the first
        /// record gives subject, sender, message, cover and attachments.
        /// </summary>
        public string RequestFileInput
        {
            get { return _requestFileInput; }
            set { _requestFileInput = value; }
        }

        #region Load

        /// <summary>
        /// Resets IsPdrvRaiseAdmin on every load, so a value left by an earlier send view does not
        /// carry over to this one.
        /// </summary>
        protected override void LoadData()
        {
            IsPdrvRaiseAdmin = false;
            _faxSetting = _faxSettingBC.Get();
            // A configured title wins over the localized one; this window text is also written as
            // the request file's second line.
            Text = string.IsNullOrEmpty(SolviFenConstants.FaxSendTitle) ? MessageFactory.GetString("FaxSendView_Title") : SolviFenConstants.FaxSendTitle;

            // The empty first entry makes index 0 mean no cover; later code tests SelectedIndex >
            // 0 for that reason, and cbOverlay uses the same rule.
            cbCover.Items.Add(string.Empty);
            List<string> covers = _faxSettingBC.GetAvailableCoversNames();
            if (covers != null)
                foreach (string cover in covers) cbCover.Items.Add(cover);
            cbOverlay.Items.Add(string.Empty);
            // Overlays are fetched only when there is a server handle; with hServer 0 the combo
            // holds just the empty entry.
            Overlay[] overlays = SolviFenConstants.hServer == 0 ? null : new OverlayBC().GetAll();
            if (overlays != null)
                foreach (Overlay overlay in overlays) cbOverlay.Items.Add(overlay.ServerFileName);
            // The default modem entry sits at index 0, so SelectText falls back to it when a saved
            // name is no longer offered.
            cbModem.Items.Add(SolviFenConstants.MODEM_DEFAULT);
            List<string> modems = _faxSettingBC.GetAvailableModemNames();
            if (modems != null)
                foreach (string modem in modems) cbModem.Items.Add(modem);

            // The last used cover wins over the default cover; an empty last value means the
            // default is used.
            SelectText(cbCover, string.IsNullOrEmpty(_faxSetting.LastFaxedCover) ? _faxSetting.DefaultCover : _faxSetting.LastFaxedCover);
            SelectText(cbModem, string.IsNullOrEmpty(_faxSetting.LastFaxedModem) ? _faxSetting.DefaultModem : _faxSetting.LastFaxedModem);
            // The box is ticked only when a real cover name was found, because index 0 is the
            // empty entry.
            chkCover.Checked = cbCover.SelectedIndex > 0;
            txtFrom.Text = _faxSetting.FaxFrom;
            // Index 0 is None, so nothing is reported unless the user picks another option.
            cbReport.SelectedIndex = 0;

            // Requeue takes priority; a request file is only read when there are no requeue faxes
            // or the mode is not REQUEUE.
            if (FaxSendMode == FaxSendMode.REQUEUE && _requeueFaxes != null)
            {
                LoadFaxes(_requeueFaxes);
            }
            else if (!string.IsNullOrEmpty(_requestFileInput))
            {
                // The loaded records pass through the same LoadFaxes path as requeued faxes.
                LoadFaxes(new List<Fax>(_faxBC.LoadRequestFile(_requestFileInput)));
            }

            // Only the print driver and console modes can hand over to the admin window.
            btnAdmin.Visible = FaxSendMode == FaxSendMode.Service || FaxSendMode == FaxSendMode.OperatorConsole;
            // Runs last so the buttons reflect any recipients and attachments loaded above.
            UpdateControls();
        }

        /// <summary>
        /// Matches item DisplayText ignoring case and selects the first hit. When nothing matches,
        /// including a null or empty text on the cover combo, it selects index 0, e.g. a saved
        /// modem name that no longer exists selects the default modem.
        /// </summary>
        private static void SelectText(UltraComboEditor combo, string text)
        {
            for (int i = 0; i < combo.Items.Count; i++)
            {
                if (string.Equals(combo.Items[i].DisplayText, text, StringComparison.OrdinalIgnoreCase))
                {
                    combo.SelectedIndex = i;
                    return;
                }
            }
            combo.SelectedIndex = 0;
        }

        /// <summary>
        /// Records without a fax number (an empty trailing record) add no recipient.
        /// </summary>
        private void LoadFaxes(List<Fax> faxes)
        {
            Fax first = null;
            foreach (Fax fax in faxes)
            {
                if (string.IsNullOrEmpty(fax.Phone)) continue;
                // Subject, sender, message, cover and attachments come from the first record that
                // has a phone, not necessarily the file's first record.
                if (first == null) first = fax;
                _recipients.Add(new AddressContact(fax.NickName, fax.ToName, fax.Company, fax.Phone));
            }
            // When no record has a phone, the form fields keep what LoadData put there.
            if (first == null) return;

            txtSubject.Text = first.FaxSubject;
            // An empty sender in the record keeps the FaxFrom setting already shown.
            if (!string.IsNullOrEmpty(first.FromName)) txtFrom.Text = first.FromName;
            txtMessage.Text = first.Message;
            chkCover.Checked = first.Cover;
            // If CoverFile is not in the list, SelectText picks the empty entry while the box
            // stays ticked, and BuildRequest then writes the no-cover line.
            if (first.Cover) SelectText(cbCover, first.CoverFile);
            // Each attachment path is used as both key and text, and BuildRequest sends the text.
            foreach (string attachment in first.Attachments) lvAttachments.Items.Add(attachment, attachment);
            DisplayRecipients();
        }

        #endregion

        #region Recipients

        private void btnAdd_Click(object sender, EventArgs e)
        {
            // The trimmed text is validated, but the message choice tests the raw text, so input
            // of only spaces is reported as a bad format, not as missing.
            if (!ValidationHelper.IsFaxNumberValid(txtFaxNo.Text.Trim()))
            {
                errorProvider.SetError(txtFaxNo, string.IsNullOrEmpty(txtFaxNo.Text) ? ValidationHelper.REQUIRED_FIELD : ValidationHelper.INVALID_FORMAT);
                return;
            }
            errorProvider.SetError(txtFaxNo, string.Empty);
            // Values are stored trimmed, and the entry fields are cleared only after a valid add.
            _recipients.Add(new AddressContact(txtNickName.Text.Trim(), txtName.Text.Trim(), txtCompany.Text.Trim(), txtFaxNo.Text.Trim()));
            txtNickName.Text = txtName.Text = txtCompany.Text = txtFaxNo.Text = string.Empty;
            DisplayRecipients();
        }

        /// <summary>
        /// Looks up what is typed (nickname first, then name, then company) in the phonebook the
        /// resolve view offers.
        /// </summary>
        private void btnResolve_Click(object sender, EventArgs e)
        {
            // The typed values are handed to the resolve dialog as search input.
            PhoneBookResolveView resolveView = new PhoneBookResolveView(txtNickName.Text.Trim(), txtName.Text.Trim(), txtCompany.Text.Trim());
            // Subscribed before ShowDialog, which blocks until the dialog closes; any recipients
            // it reports are appended through the handler below.
            resolveView.OnUpdateRecipients += new UpdateRecipientsDelegate(resolveView_OnUpdateRecipients);
            resolveView.ShowDialog();
        }

        private void resolveView_OnUpdateRecipients(List<AddressContact> recipients)
        {
            // Appends without checking for duplicates, so resolving the same contact twice lists
            // it twice.
            _recipients.AddRange(recipients);
            DisplayRecipients();
        }

        private void btnAddToPhoneBook_Click(object sender, EventArgs e)
        {
            // The dialog gets the current recipient list to offer for saving to the phonebook.
            PhoneBookAddView addView = new PhoneBookAddView(_recipients);
            addView.ShowDialog();
        }

        private void btnRemove_Click(object sender, EventArgs e)
        {
            List<int> indexes = new List<int>();
            // Keys are the indexes DisplayRecipients assigned, which match _recipients because the
            // list view is rebuilt after every change.
            foreach (UltraListViewItem item in lvRecipients.SelectedItems) indexes.Add(Convert.ToInt32(item.Key));
            indexes.Sort();
            // Removes from the highest index down, so earlier removals do not shift later ones;
            // e.g. selected keys 3 and 1 remove index 3 and then index 1.
            for (int i = indexes.Count - 1; i >= 0; i--) _recipients.RemoveAt(indexes[i]);
            DisplayRecipients();
        }

        /// <summary>
        /// The item key is the recipient's index in _recipients.
        /// </summary>
        private void DisplayRecipients()
        {
            lvRecipients.Items.Clear();
            for (int i = 0; i < _recipients.Count; i++)
                lvRecipients.Items.Add(i.ToString(), _phoneBookGroupBC.BuildQueryResultString(PhonebookSearchType.NickName, _recipients[i]));
            // Called here so every change to the recipient list also updates the buttons.
            UpdateControls();
        }

        #endregion

        #region Attachments

        private void btnAttach_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog dialog = new OpenFileDialog())
            {
                dialog.Multiselect = true;
                if (dialog.ShowDialog(this) != DialogResult.OK) return;
                // Full paths are added as both key and text; BuildRequest writes the text as an
                // attachment line.
                foreach (string file in dialog.FileNames) lvAttachments.Items.Add(file, file);
            }
            UpdateControls();
        }

        private void btnDetach_Click(object sender, EventArgs e)
        {
            // The selected items are copied first, so the loop does not walk a collection it is
            // changing.
            List<UltraListViewItem> items = new List<UltraListViewItem>(lvAttachments.SelectedItems.All);
            foreach (UltraListViewItem item in items) lvAttachments.Items.Remove(item);
            UpdateControls();
        }

        #endregion

        #region Send

        private void btnSend_Click(object sender, EventArgs e)
        {
            if (_recipients.Count == 0)
            {
                MessageBoxEx.ShowWarningMessage(MessageFactory.GetString("FaxSendView_NoRecipients"));
                return;
            }

            // FaxOK is stored even on failure, so the owner sees false if the window is closed
            // afterwards.
            FaxOK = SendRequest();
            if (!FaxOK) return;

            if (FaxSendMode == FaxSendMode.Service || FaxSendMode == FaxSendMode.OperatorConsole)
                IsPdrvRaiseAdmin = _faxSetting.PdrvRaiseAdmin;
            // The form closes only after the server accepted the request; on failure it stays open
            // with its data.
            Close();
        }

        /// <summary>
        /// The print driver's job keeps its own id (FE:); every other send takes the next number
        /// of this node from FILEIDS, so the id is the node plus four digits plus "F".
        /// </summary>
        private string NextRequestId()
        {
            if (FaxSendMode == FaxSendMode.Service && !string.IsNullOrEmpty(SolviFenConstants.FaxRequestId))
                return SolviFenConstants.FaxRequestId;

            // Wraps at four digits: a stored 9999 gives 0. The new value is saved before it is
            // used, e.g. stored 41 on node N1 saves 42 and returns N10042F.
            int fileId = (_faxSettingBC.GetFileIds(SolviFenConstants.NodeIdentify) + 1) % 10000;
            _faxSettingBC.UpdateFieldIds(SolviFenConstants.NodeIdentify, fileId);
            // The id is the node text, four zero-padded digits and F.
            return string.Format("{0}{1:0000}F", SolviFenConstants.NodeIdentify, fileId);
        }

        /// <summary>
        /// The file is written as .R_F (.RSF for a requeue) and renamed to .REQ (.RSB) only when
        /// complete, so a half-written request is never picked up; CleanUpFailedFaxes resubmits
        /// what the server refused.
        /// </summary>
        private bool SendRequest()
        {
            // Taken before the file is written because the id is both the file name and what the
            // server is asked to send.
            string requestId = NextRequestId();
            bool requeue = FaxSendMode == FaxSendMode.REQUEUE;
            string partFile = Path.Combine(SolviFenConstants.WorkDir, requestId + (requeue ? ".RSF" : ".R_F"));
            // Written in the system default ANSI code page.
            File.WriteAllText(partFile, BuildRequest(), Encoding.Default);
            string requestFile = Path.Combine(SolviFenConstants.WorkDir, requestId + (requeue ? ".RSB" : SolviFenConstants.FILE_EXTENSION_REQ));
            // An existing file of the same name is deleted first, since File.Move does not
            // overwrite a destination.
            if (File.Exists(requestFile)) File.Delete(requestFile);
            File.Move(partFile, requestFile);

            // The server answers with the number of faxes queued, or 0 or less.
            if (_faxBC.FaxSendRequest(SolviFenConstants.hServer, SolviFenConstants.WorkDir, requestId) <= 0)
            {
                MessageBoxEx.ShowErrorMessage(string.Format(MessageFactory.GetString("FaxSendView_SendFailed"), requestId));
                return false;
            }

            // Each record is reported by its control id: the request id plus its 1-based index.
            if (cbReport.SelectedIndex > 0)
                for (int i = 1; i <= _recipients.Count; i++)
                    _faxBC.UpdateFaxReporting(requestId, i, cbReport.SelectedIndex.ToString());

            // The cover is remembered only when the box is ticked; the modem is always remembered.
            if (chkCover.Checked) _faxSettingBC.UpdateLastFaxedCover(cbCover.Text);
            _faxSettingBC.UpdateLastFaxedModem(cbModem.Text);
            return true;
        }

        /// <summary>
        /// Field codes as FaxDAC.LoadRequestFile reads them; 'o' (overlay) and 'm' (modem) are
        /// for the server only.
        /// </summary>
        private string BuildRequest()
        {
            // First line is the format tag and the second is a colon followed by the window title.
            // Records follow, with a "-" line between records but none before the first.
            StringBuilder request = new StringBuilder("REQ:1.1\r\n");
            request.Append(":" + Text + "\r\n");
            for (int i = 0; i < _recipients.Count; i++)
            {
                AddressContact recipient = _recipients[i];
                if (i > 0) request.Append("-\r\n");
                // Each record repeats every shared field, so two recipients produce two full sets
                // of sender, subject, options, message and attachment lines.
                AppendField(request, 'c', recipient.Name);
                AppendField(request, 'n', recipient.FaxNo);
                AppendField(request, 'b', recipient.Company);
                AppendField(request, 'f', txtFrom.Text);
                AppendField(request, 'k', _faxSetting.FaxPhone);
                AppendField(request, 'a', txtSubject.Text);
                AppendField(request, 'p', _faxSetting.FaxPriority.ToString());
                AppendField(request, 'q', _faxSetting.FaxResolution.ToString());
                AppendField(request, 'r', _faxSetting.FaxMail.ToString());
                if (chkSendLater.Checked)
                {
                    // Invariant culture keeps the separators fixed: day/month/two-digit year and
                    // 24-hour time, e.g. five past nine in the morning gives t09:05. Date and time
                    // are written only when Send at is ticked.
                    AppendField(request, 'd', dtSendAt.Value.ToString("dd/MM/yy", System.Globalization.CultureInfo.InvariantCulture));
                    AppendField(request, 't', dtSendAt.Value.ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture));
                }
                // A real cover gives an h line with its name; otherwise a bare x line is written,
                // including when the box is ticked but the empty entry is chosen.
                if (chkCover.Checked && cbCover.SelectedIndex > 0)
                    AppendField(request, 'h', cbCover.Text);
                else
                    request.Append("x\r\n");
                // Index 0 is the empty entry, so no o line is written unless an overlay is chosen.
                if (cbOverlay.SelectedIndex > 0) AppendField(request, 'o', cbOverlay.Text);
                AppendField(request, 'm', cbModem.Text);
                // Each message line becomes its own e line; blank lines are dropped by
                // AppendField.
                foreach (string line in txtMessage.Lines) AppendField(request, 'e', line);
                if (_faxSetting.FaxCopy) AppendField(request, 'C', "1");
                foreach (UltraListViewItem attachment in lvAttachments.Items) AppendField(request, '+', attachment.Text);
            }
            return request.ToString();
        }

        /// <summary>
        /// Writes the code character, the value and CRLF, and skips the field entirely when the
        /// value is null or empty.
        /// </summary>
        private static void AppendField(StringBuilder request, char code, string value)
        {
            if (!string.IsNullOrEmpty(value)) request.Append(code).Append(value).Append("\r\n");
        }

        private void btnAdmin_Click(object sender, EventArgs e)
        {
            // Closing with the flag set hands over to the admin window, and no request is sent.
            IsPdrvRaiseAdmin = true;
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        #endregion

        private void UpdateControls()
        {
            // Send, Remove and Phonebook need at least one recipient, and Detach needs an
            // attachment.
            btnSend.Enabled = _recipients.Count > 0;
            btnRemove.Enabled = btnAddToPhoneBook.Enabled = _recipients.Count > 0;
            btnDetach.Enabled = lvAttachments.Items.Count > 0;
            // The cover combo and the date picker follow their check boxes.
            cbCover.Enabled = chkCover.Checked;
            dtSendAt.Enabled = chkSendLater.Checked;
        }

        private void Option_CheckedChanged(object sender, EventArgs e)
        {
            UpdateControls();
        }

        private void FaxSendView_KeyUp(object sender, KeyEventArgs e)
        {
            // F1 and F2 both open help topic 14, with the key name passed along; KeyPreview lets
            // the form see the keys before the focused control.
            if (e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
            {
                SyriRia.HelpFile.GetHelp(this, "14", "", e.KeyCode.ToString());
                e.Handled = true;
            }
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Owns the error provider, and Dispose releases it.
        /// </summary>
        private IContainer components = null;
        private UltraLabel lbNickName, lbName, lbCompany, lbFaxNo, lbSubject, lbFrom, lbOverlay, lbModem, lbReport;
        private UltraTextEditor txtNickName, txtName, txtCompany, txtFaxNo, txtSubject, txtFrom;
        private TextBox txtMessage;
        private UltraButton btnAdd, btnResolve, btnAddToPhoneBook, btnRemove, btnAttach, btnDetach, btnSend, btnAdmin, btnCancel;
        private UltraListView lvRecipients, lvAttachments;
        private UltraCheckEditor chkCover, chkSendLater;
        private UltraComboEditor cbCover, cbOverlay, cbModem, cbReport;
        private DateTimePicker dtSendAt;
        private ErrorProvider errorProvider;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays out the controls top to bottom with a running row value, starting at 12 and ending
        /// at 490, so the client area is 578 by 526. cbReport's items are added in report-code
        /// order because SendRequest uses their index as the code. The fax number box takes the
        /// shared key filter, and Esc triggers Cancel.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(FaxSendView));
            this.errorProvider = new ErrorProvider(this.components);
            this.SuspendLayout();
            int row = 12;
            this.lbNickName = AddLabel("lbNickName", "Nickname", 12, row);
            this.txtNickName = AddText("txtNickName", 90, row, 150);
            this.lbName = AddLabel("lbName", "Name", 250, row);
            this.txtName = AddText("txtName", 310, row, 170);
            this.btnResolve = AddButton("btnResolve", "Resolve...", 490, row, this.btnResolve_Click);
            row += 28;
            this.lbCompany = AddLabel("lbCompany", "Company", 12, row);
            this.txtCompany = AddText("txtCompany", 90, row, 150);
            this.lbFaxNo = AddLabel("lbFaxNo", "Fax number", 250, row);
            this.txtFaxNo = AddText("txtFaxNo", 310, row, 170);
            this.txtFaxNo.KeyPress += new KeyPressEventHandler(ValidationHelper.FaxNumber_KeyPress);
            this.btnAdd = AddButton("btnAdd", "Add", 490, row, this.btnAdd_Click);
            row += 30;
            this.lvRecipients = AddList("lvRecipients", 12, row, 468, 96);
            this.btnRemove = AddButton("btnRemove", "Remove", 490, row, this.btnRemove_Click);
            this.btnAddToPhoneBook = AddButton("btnAddToPhoneBook", "Phonebook...", 490, row + 30, this.btnAddToPhoneBook_Click);
            row += 106;
            this.lbSubject = AddLabel("lbSubject", "Subject", 12, row);
            this.txtSubject = AddText("txtSubject", 90, row, 390);
            row += 28;
            this.lbFrom = AddLabel("lbFrom", "From", 12, row);
            this.txtFrom = AddText("txtFrom", 90, row, 390);
            row += 28;
            this.txtMessage = new TextBox();
            this.txtMessage.Name = "txtMessage";
            this.txtMessage.Multiline = true;
            this.txtMessage.ScrollBars = ScrollBars.Vertical;
            this.txtMessage.Location = new Point(12, row);
            this.txtMessage.Size = new Size(468, 90);
            this.Controls.Add(this.txtMessage);
            row += 100;
            this.chkCover = AddCheck("chkCover", "Cover", 12, row);
            this.cbCover = AddCombo("cbCover", 90, row);
            this.lbOverlay = AddLabel("lbOverlay", "Overlay", 250, row);
            this.cbOverlay = AddCombo("cbOverlay", 310, row);
            row += 28;
            this.lbModem = AddLabel("lbModem", "Modem", 12, row);
            this.cbModem = AddCombo("cbModem", 90, row);
            this.lbReport = AddLabel("lbReport", "Report", 250, row);
            this.cbReport = AddCombo("cbReport", 310, row);
            this.cbReport.Items.Add("0", "None");
            this.cbReport.Items.Add("1", "Failure");
            this.cbReport.Items.Add("2", "Success");
            this.cbReport.Items.Add("3", "Failure and success");
            row += 28;
            this.chkSendLater = AddCheck("chkSendLater", "Send at", 12, row);
            this.dtSendAt = new DateTimePicker();
            this.dtSendAt.Name = "dtSendAt";
            this.dtSendAt.Format = DateTimePickerFormat.Custom;
            this.dtSendAt.CustomFormat = "dd/MM/yy HH:mm";
            this.dtSendAt.Location = new Point(90, row);
            this.dtSendAt.Size = new Size(150, 21);
            this.Controls.Add(this.dtSendAt);
            row += 30;
            this.lvAttachments = AddList("lvAttachments", 12, row, 468, 60);
            this.btnAttach = AddButton("btnAttach", "Attach...", 490, row, this.btnAttach_Click);
            this.btnDetach = AddButton("btnDetach", "Detach", 490, row + 30, this.btnDetach_Click);
            row += 72;
            this.btnSend = AddButton("btnSend", "Send", 250, row, this.btnSend_Click);
            this.btnAdmin = AddButton("btnAdmin", "Admin", 330, row, this.btnAdmin_Click);
            this.btnCancel = AddButton("btnCancel", "Cancel", 410, row, this.btnCancel_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.chkCover.CheckedChanged += new EventHandler(this.Option_CheckedChanged);
            this.chkSendLater.CheckedChanged += new EventHandler(this.Option_CheckedChanged);
            this.errorProvider.ContainerControl = this;
            this.CancelButton = this.btnCancel;
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(578, row + 36);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "FaxSendView";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Send Fax";
            this.KeyUp += new KeyEventHandler(this.FaxSendView_KeyUp);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private UltraLabel AddLabel(string name, string text, int x, int y)
        {
            UltraLabel label = new UltraLabel();
            label.Name = name;
            label.Text = text;
            // The 3-pixel drop lines a 17-pixel label up with the 21-pixel editors on the same
            // row.
            label.Location = new Point(x, y + 3);
            label.Size = new Size(75, 17);
            this.Controls.Add(label);
            return label;
        }

        private UltraTextEditor AddText(string name, int x, int y, int width)
        {
            UltraTextEditor text = new UltraTextEditor();
            text.Name = name;
            text.Location = new Point(x, y);
            text.Size = new Size(width, 21);
            this.Controls.Add(text);
            return text;
        }

        private UltraButton AddButton(string name, string text, int x, int y, EventHandler click)
        {
            UltraButton button = new UltraButton();
            button.Name = name;
            button.Text = text;
            button.Location = new Point(x, y);
            button.Size = new Size(75, 23);
            // The click handler is attached here, so callers pass it in rather than wiring it
            // later.
            button.Click += click;
            this.Controls.Add(button);
            return button;
        }

        private UltraListView AddList(string name, int x, int y, int width, int height)
        {
            UltraListView list = new UltraListView();
            list.Name = name;
            list.View = UltraListViewStyle.List;
            list.Location = new Point(x, y);
            list.Size = new Size(width, height);
            this.Controls.Add(list);
            return list;
        }

        private UltraCheckEditor AddCheck(string name, string text, int x, int y)
        {
            UltraCheckEditor check = new UltraCheckEditor();
            check.Name = name;
            check.Text = text;
            check.Location = new Point(x, y);
            check.Size = new Size(75, 21);
            this.Controls.Add(check);
            return check;
        }

        private UltraComboEditor AddCombo(string name, int x, int y)
        {
            UltraComboEditor combo = new UltraComboEditor();
            combo.Name = name;
            // DropDownList allows only listed items, so Text is always one of the names added in
            // LoadData.
            combo.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            combo.Location = new Point(x, y);
            combo.Size = new Size(150, 21);
            this.Controls.Add(combo);
            return combo;
        }

        #endregion
    }
}

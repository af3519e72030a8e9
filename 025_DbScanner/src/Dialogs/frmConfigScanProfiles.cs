/*
 * Lets the user browse, create, change and delete scan profiles for the scope chosen by IsGlobal.
 * On load the option lists are filled, then LoadProfiles rebuilds the grid from the stored
 * profiles and ShowProfile puts one into the editors, recording it in m_current. Save validates
 * the editors, copies them back into m_current, resolves its destination tables through
 * SelectTable and ServerFields, and then updates or adds it depending on whether its id is already
 * listed. After a successful save or delete, Edited reloads the grid and raises
 * OnReloadScanScanWizard with the profiles loaded for false; closing returns OK if anything was
 * edited.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using DBQuery.BusinessEntity;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;

namespace DbScanner
{
    /// <summary>
    /// Adds, edits and deletes the user's own (local) or the environment's (global) scan
    /// profiles. Each save goes to DbLogin through DbScannerHelper and the main window's scan
    /// wizard is rebuilt from the new list.
    /// </summary>
    public partial class frmConfigScanProfiles : BaseForm
    {
        public delegate void ReloadScanScanWizard(ScanProfiles profiles);
        /// <summary>
        /// Raised after each successful save or delete, always with the list from
        /// LoadScanProfiles(false), whatever IsGlobal is.
        /// </summary>
        public event ReloadScanScanWizard OnReloadScanScanWizard;

        /// <summary>Global (environment) profiles instead of the user's own.</summary>
        public bool IsGlobal;
        /// <summary>Set once a profile was saved or deleted.</summary>
        public bool IsEdited;
        /// <summary>The user's settings level; global profiles are changed at level 2 only.</summary>
        public int m_adminLevel;

        /// <summary>
        /// Replaced on every LoadProfiles; used for the duplicate-name check and to choose between
        /// update and add.
        /// </summary>
        private ScanProfiles m_profiles = new ScanProfiles();
        /// <summary>
        /// The profile shown in the editors; a new one from NewProfile is not in m_profiles until
        /// it is saved.
        /// </summary>
        private ScanProfile m_current;

        public frmConfigScanProfiles()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        private void frmConfigScanProfiles_Load(object sender, EventArgs e)
        {
            this.Text = this.Text + (IsGlobal ? " (Global)" : " (Local)");
            foreach (string source in dbImageAcquire1.GetSources(DbScannerHelper.SourceFolder))
                cboDefaultScanSource.Items.Add(source, source);
            // Each item's data value is the enum value itself, so the combo's Value reads back as
            // the enum that DestinationTypeChosen and btnSave_Click test with "is".
            foreach (object value in Enum.GetValues(typeof(DestinationType)))
                cboDestinationType.Items.Add(value, value.ToString());
            foreach (object value in Enum.GetValues(typeof(TagValidationType)))
                cboTagValidation.Items.Add(value, value.ToString());
            foreach (object value in Enum.GetValues(typeof(ScanRotation)))
                cboRotation.Items.Add(value, value.ToString());
            // Local profiles can always be changed; global ones only at level 2 or higher. Only
            // the three buttons are disabled, not the editors.
            bool canChange = !IsGlobal || m_adminLevel >= 2;
            btnNew.Enabled = btnSave.Enabled = btnDelete.Enabled = canChange;
            LoadProfiles(null);
        }

        private void LoadProfiles(string selectId)
        {
            // A null result is treated as an empty list.
            m_profiles = DbScannerHelper.LoadScanProfiles(IsGlobal) ?? new ScanProfiles();
            // The hidden ProfileId column is what gvProfiles_AfterRowActivate uses to find the
            // profile behind a row; the Destination column shows SelectedTable.
            DataTable table = new DataTable("Profiles");
            table.Columns.Add("ProfileId", typeof(string));
            table.Columns.Add("Name", typeof(string));
            table.Columns.Add("Destination", typeof(string));
            foreach (ScanProfile profile in m_profiles)
                table.Rows.Add(profile.ProfileId, profile.ProfileName, profile.SelectedTable);
            gvProfiles.DataSource = table;
            gvProfiles.DisplayLayout.Bands[0].Columns["ProfileId"].Hidden = true;
            // After a save the saved id is passed and that profile is shown again; after a delete
            // or on load null is passed and the first profile is shown; with no profiles at all a
            // blank new profile appears, unsaved until Save.
            ScanProfile select = selectId == null ? null : m_profiles.GetProfileById(selectId);
            ShowProfile(select ?? (m_profiles.Count > 0 ? m_profiles[0] : NewProfile()));
        }

        private ScanProfile NewProfile()
        {
            ScanProfile profile = new ScanProfile();
            // A fresh id is never in m_profiles, so btnSave_Click adds this profile instead of
            // updating one.
            profile.ProfileId = Guid.NewGuid().ToString();
            profile.IsGlobal = IsGlobal;
            profile.ProfileName = "";
            profile.DefaultScanSource = "";
            profile.Destination = DestinationType.DbArchive;
            profile.TagValidation = TagValidationType.Manual;
            profile.SelectedTable = "";
            profile.Tables = new List<DestinationTable>();
            return profile;
        }

        private void ShowProfile(ScanProfile profile)
        {
            m_current = profile;
            txtProfileName.Text = profile.ProfileName;
            cboDefaultScanSource.Text = profile.DefaultScanSource;
            cboDestinationType.Value = profile.Destination;
            cboTagValidation.Value = profile.TagValidation;
            cboRotation.Value = profile.Rotation;
            // FillTables reads cboDestinationType, so it must run after the destination is set
            // above, or the table list would belong to the previous profile.
            FillTables();
            cboTable.Value = profile.SelectedTable;
            // When the stored table is not among the offered items, its raw name is shown as text
            // so btnSave_Click can still read it from cboTable.Text.
            if (cboTable.SelectedIndex < 0) cboTable.Text = profile.SelectedTable;
            chkToolbarOneClick.Checked = profile.ToolbarOneClick;
            chkDuplexByDefault.Checked = profile.DuplexByDefault;
            chkDuplexSinglePage.Checked = profile.DuplexSinglePage;
            chkLookForBarcode.Checked = profile.LookForBarcode;
            chkDiscardBatchHeader.Checked = profile.DiscardBatchHeader;
            chkDiscardDocumentHeader.Checked = profile.DiscardDocumentHeader;
            chkDetectUnknowBarcode.Checked = profile.DetectUnknowBarcode;
            chkSeparationBarcodeChange.Checked = profile.SeparationBarcodeChange;
            chkReviewTagBeforeScan.Checked = profile.ReviewTagBeforeScan;
            chkPageCountChecking.Checked = profile.PageCountChecking;
            chkImageReviewRequired.Checked = profile.ImageReviewRequired;
            chkOnePagePerDocument.Checked = profile.OnePagePerDocument;
            chkAutoExport.Checked = profile.AutoExport;
            // Clears marks left by an earlier failed save.
            errorProvider1.Clear();
        }

        /// <summary>The destinations the connected server offers for the chosen destination type.</summary>
        private void FillTables()
        {
            // Each item's data value becomes SelectedTable on save: a document type name, a
            // DbCapture profile name or a document set id. Any other destination type leaves the
            // list empty.
            cboTable.Items.Clear();
            if (DestinationTypeChosen() == DestinationType.DbArchive)
            {
                if (DbScannerHelper._session != null && DbScannerHelper._session.DocumentTypes != null)
                    foreach (DocumentType docType in DbScannerHelper._session.DocumentTypes.DocumentTypeList)
                        cboTable.Items.Add(docType.DocumentTypeName, docType.DocumentTypeDisplay);
            }
            else if (DestinationTypeChosen() == DestinationType.DbCapture)
            {
                for (int i = 0; i < DbScannerHelper.m_profiles.Count; i++)
                    cboTable.Items.Add(DbScannerHelper.m_profiles.GetProfileName(i), DbScannerHelper.m_profiles.GetProfileDisplayName(i));
            }
            else if (DestinationTypeChosen() == DestinationType.DocumentSet)
            {
                foreach (DocumentSet docSet in DbScannerHelper.LoadDocumentSets(false) ?? new DocumentSets())
                    cboTable.Items.Add(docSet.DocumentSetId, docSet.Name);
            }
        }

        private DestinationType DestinationTypeChosen()
        {
            // Falls back to DbArchive while no enum value is selected.
            return cboDestinationType.Value is DestinationType ? (DestinationType)cboDestinationType.Value : DestinationType.DbArchive;
        }

        private void cboDestinationType_ValueChanged(object sender, EventArgs e)
        {
            FillTables();
        }

        private void gvProfiles_AfterRowActivate(object sender, EventArgs e)
        {
            // Activating a different row replaces the editor contents, so unsaved changes to the
            // current profile are dropped; the same profile is not reshown.
            if (gvProfiles.ActiveRow == null) return;
            ScanProfile profile = m_profiles.GetProfileById(gvProfiles.ActiveRow.Cells["ProfileId"].Value.ToString());
            if (profile != null && profile != m_current) ShowProfile(profile);
        }

        private void btnNew_Click(object sender, EventArgs e)
        {
            ShowProfile(NewProfile());
            txtProfileName.Focus();
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            errorProvider1.Clear();
            string name = txtProfileName.Text.Trim();
            // The name is trimmed, so a name of only spaces counts as empty.
            if (name == "")
            {
                errorProvider1.SetError(txtProfileName, MessageFactory.GetString("Msg_Required_Field"));
                return;
            }
            ScanProfile sameName = m_profiles.GetProfileByName(name);
            // A match on the current profile's own id is allowed, so saving without renaming
            // passes; another profile with the same name blocks the save.
            if (sameName != null && sameName.ProfileId != m_current.ProfileId)
            {
                errorProvider1.SetError(txtProfileName, MessageFactory.GetString("Msg_Value_Duplicated"));
                return;
            }
            // Prefers the selected item's data value and falls back to the typed text.
            string tableName = cboTable.SelectedItem != null ? cboTable.SelectedItem.DataValue.ToString() : cboTable.Text.Trim();
            if (tableName == "")
            {
                errorProvider1.SetError(cboTable, MessageFactory.GetString("Msg_Required_Field"));
                return;
            }

            ScanProfile profile = m_current;
            profile.ProfileName = name;
            profile.IsGlobal = IsGlobal;
            profile.DefaultScanSource = cboDefaultScanSource.Text;
            profile.Destination = DestinationTypeChosen();
            // With no enum value selected, Manual validation and Rotation_0 are stored.
            profile.TagValidation = cboTagValidation.Value is TagValidationType ? (TagValidationType)cboTagValidation.Value : TagValidationType.Manual;
            profile.Rotation = cboRotation.Value is ScanRotation ? (ScanRotation)cboRotation.Value : ScanRotation.Rotation_0;
            profile.ToolbarOneClick = chkToolbarOneClick.Checked;
            profile.DuplexByDefault = chkDuplexByDefault.Checked;
            profile.DuplexSinglePage = chkDuplexSinglePage.Checked;
            profile.LookForBarcode = chkLookForBarcode.Checked;
            profile.DiscardBatchHeader = chkDiscardBatchHeader.Checked;
            profile.DiscardDocumentHeader = chkDiscardDocumentHeader.Checked;
            profile.DetectUnknowBarcode = chkDetectUnknowBarcode.Checked;
            profile.SeparationBarcodeChange = chkSeparationBarcodeChange.Checked;
            profile.ReviewTagBeforeScan = chkReviewTagBeforeScan.Checked;
            profile.PageCountChecking = chkPageCountChecking.Checked;
            profile.ImageReviewRequired = chkImageReviewRequired.Checked;
            profile.OnePagePerDocument = chkOnePagePerDocument.Checked;
            profile.AutoExport = chkAutoExport.Checked;
            // Must follow the assignment of Destination, since SelectTable branches on it.
            SelectTable(profile, tableName);

            // An id already in m_profiles means update, otherwise add. A null result means the
            // call failed: the editors keep their values and nothing is reloaded.
            ScanProfiles saved = m_profiles.GetProfileIndex(profile.ProfileId) > -1
                ? DbScannerHelper.UpdateScanProfile(profile)
                : DbScannerHelper.AddScanProfile(profile);
            if (saved == null) return;
            Edited(profile.ProfileId);
        }

        /// <summary>
        /// Makes tableName the profile's destination, first in its list of tables (the scan
        /// takes its default tags from the first table). A table new to the profile gets its
        /// fields from the server. A document set gives one table per document of the set,
        /// named by the document's id, with the fields of its DbArchive destination.
        /// </summary>
        private static void SelectTable(ScanProfile profile, string tableName)
        {
            // For a document set, the table list is rebuilt in the set's order, so tables of the
            // profile that are not documents of the set are dropped. An unknown set id leaves the
            // profile with no tables.
            if (profile.Tables == null) profile.Tables = new List<DestinationTable>();
            if (profile.Destination == DestinationType.DocumentSet)
            {
                DocumentSet docSet = (DbScannerHelper.LoadDocumentSets(false) ?? new DocumentSets()).GetByID(tableName);
                List<DestinationTable> tables = new List<DestinationTable>();
                foreach (DocumentSetDetail detail in docSet == null ? new List<DocumentSetDetail>() : docSet.Documents)
                {
                    // A table already in the profile under the document's id keeps its fields;
                    // only a table not found there has its fields fetched from the server.
                    DestinationTable setTable = profile.Tables.Find(t => t.TableName == detail.Id) ?? new DestinationTable();
                    if (setTable.TableName != detail.Id)
                        setTable.Fields = ServerFields(DestinationType.DbArchive, detail.Destination, ref setTable);
                    setTable.TableName = detail.Id;
                    // DisplayName is set after ServerFields, so the document's name wins over the
                    // server's display name.
                    setTable.DisplayName = detail.Name;
                    tables.Add(setTable);
                }
                profile.Tables = tables;
                profile.SelectedTable = tableName;
                return;
            }
            // Other destinations keep all existing tables; a known table keeps its fields.
            DestinationTable table = profile.Tables.Find(t => t.TableName == tableName);
            if (table == null)
            {
                table = new DestinationTable();
                table.TableName = tableName;
                table.DisplayName = tableName;
                table.Fields = ServerFields(profile.Destination, tableName, ref table);
            }
            // Moves the chosen table to the front, e.g. tables [A, B] with B chosen become [B, A].
            profile.Tables.Remove(table);
            profile.Tables.Insert(0, table);
            profile.SelectedTable = tableName;
        }

        /// <summary>
        /// Takes the table by ref so it can set its DisplayName from the server. It returns an
        /// empty list when there is no session or remote client, when the type is neither DbArchive
        /// nor DbCapture, or when the server does not know tableName; in those cases DisplayName
        /// stays as the caller set it.
        /// </summary>
        private static List<DestinationField> ServerFields(DestinationType type, string tableName, ref DestinationTable table)
        {
            List<DestinationField> fields = new List<DestinationField>();
            if (type == DestinationType.DbArchive && DbScannerHelper._session != null && DbScannerHelper._session.DocumentTypes != null)
            {
                DocumentType docType = DbScannerHelper.BuildDocumentTypeField(tableName);
                if (docType == null) return fields;
                table.DisplayName = docType.DocumentTypeDisplay;
                foreach (Field f in docType.Fields)
                {
                    DestinationField field = new DestinationField();
                    field.FieldName = f.FieldName;
                    field.DisplayName = f.FieldDisplayName;
                    field.Hide = f.IsHidden;
                    // Fields of type 10 get date input; all others get text input.
                    field.InputType = f.FieldType == 10 ? FieldInputType.Date : FieldInputType.Text;
                    fields.Add(field);
                }
            }
            else if (type == DestinationType.DbCapture && DbScannerHelper.m_remoteClient != null)
            {
                DbCapAdmin.ProfileData data = DbScannerHelper.SelectProfileByName(tableName);
                if (data == null) return fields;
                table.DisplayName = data.DisplayName;
                foreach (DbCapAdmin.FieldData f in data.Fields)
                {
                    DestinationField field = new DestinationField();
                    field.FieldName = f.Name;
                    field.DisplayName = f.DisplayName;
                    // Any nonzero Hidden value hides the field. DbCapture fields get no InputType
                    // here.
                    field.Hide = f.Hidden != 0;
                    fields.Add(field);
                }
            }
            return fields;
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            // A new profile that was never saved is not in m_profiles, so there is nothing to
            // delete.
            if (m_current == null || m_profiles.GetProfileIndex(m_current.ProfileId) < 0) return;
            if (MessageBoxEx.ShowYesNoConfirmation(MessageFactory.GetString("DeleteOfConfirmation_Message_One")) != DialogResult.Yes)
                return;
            // A null result means the delete failed, and the grid is left as it is.
            if (DbScannerHelper.DeleteScanProfile(m_current) == null) return;
            // With no id to select, LoadProfiles shows the first remaining profile, or a blank new
            // one.
            Edited(null);
        }

        private void Edited(string selectId)
        {
            IsEdited = true;
            LoadProfiles(selectId);
            if (OnReloadScanScanWizard != null) OnReloadScanScanWizard(DbScannerHelper.LoadScanProfiles(false));
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            // OK if anything was saved or deleted while the dialog was open, even when later
            // changes undid it.
            this.DialogResult = IsEdited ? DialogResult.OK : DialogResult.Cancel;
            this.Close();
        }
    }
}

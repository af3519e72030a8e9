/*
 * Dialog that either adds a new environment or rewrites the description of an existing one,
 * depending on Mode, which the caller sets along with SelectedEnvironment before showing it.
 * OnLoad fills and locks the name in Modify mode. OK runs ValidateInput, then writes either
 * through ServerBC or through the SyriRia description call. On success it stores the trimmed name
 * in UpdatedEnvironmentName and closes with OK. Any failure leaves the dialog open.
 */
using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.Exceptions;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Creates an environment (name and description) or edits the description of one.
    /// </summary>
    public partial class UpdateEnvironment : FormBase
    {
        #region Properties
        /// <summary>
        /// Set before the dialog is shown: Modify fills the fields in OnLoad, Create adds the
        /// format and existence checks, and any mode other than Create only saves the description
        /// on OK.
        /// </summary>
        public ActionMode Mode { get; set; }
        /// <summary>
        /// The environment edited in Modify mode.
        /// </summary>
        public EnvironmentInfo SelectedEnvironment { get; set; }
        /// <summary>
        /// The name of the environment created or edited, set when the dialog closes with OK.
        /// </summary>
        public string UpdatedEnvironmentName { get; set; }
        #endregion

        private ServerBC _serverBC = new ServerBC();
        /// <summary>
        /// Instance whose members supply the error and message texts shown by this dialog.
        /// </summary>
        private DbLogin.CommonUtils.Constants Constants = new DbLogin.CommonUtils.Constants();

        public UpdateEnvironment()
        {
            InitializeComponent();
        }

        protected override void OnLoad(EventArgs e)
        {
            UIFactory.Instance.AddForm(this);
            // The name of an existing environment cannot change; only its description can.
            if (Mode == ActionMode.Modify && SelectedEnvironment != null)
            {
                txtName.Text = SelectedEnvironment.Name;
                txtName.ReadOnly = true;
                txtDescription.Text = SelectedEnvironment.Description;
            }
            base.OnLoad(e);
        }

        /// <summary>
        /// Returns false on the first failing check and marks txtName with the reason. Clearing
        /// first removes marks left by an earlier attempt. A name of only spaces trims to empty and
        /// counts as missing.
        /// </summary>
        private bool ValidateInput()
        {
            errorProvider1.Clear();
            string name = txtName.Text.Trim();
            if (name.Length == 0)
            {
                errorProvider1.SetError(txtName, Constants.FIELD_REQUIRED);
                return false;
            }
            // Edited names are read-only and already exist, so only new names are checked. The
            // server lookup runs only for names that pass the format check.
            if (Mode == ActionMode.Create)
            {
                if (!CommonViewHelper.ValidXmlTag(name))
                {
                    errorProvider1.SetError(txtName, Constants.FIELD_INVALID);
                    return false;
                }
                if (_serverBC.CheckEnvironmentExisted(name))
                {
                    errorProvider1.SetError(txtName, Constants.ENVIRONMENT_EXISTED);
                    return false;
                }
            }
            return true;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (!ValidateInput())
            {
                return;
            }
            string name = txtName.Text.Trim();
            try
            {
                // The description is saved as typed, without trimming. A nonzero return from the
                // description call counts as failure and keeps the dialog open.
                if (Mode == ActionMode.Create)
                {
                    _serverBC.AddEnvironment(name, txtDescription.Text);
                }
                else if (SyriRia.DbLoginIf.DbCSSetEnvDescription(name, txtDescription.Text) != 0)
                {
                    MessageBoxEx.ShowErrorMessage(Constants.SAVEDATA_ERROR);
                    return;
                }
                UpdatedEnvironmentName = name;
                // Setting DialogResult closes the modal dialog with OK, after
                // UpdatedEnvironmentName has been stored.
                DialogResult = DialogResult.OK;
            }
            catch (Exception ex)
            {
                // The exception is logged and reported, and the dialog stays open so the entry can
                // be corrected or cancelled.
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.SAVEDATA_ERROR);
            }
        }

        private void UpdateEnvironment_KeyUp(object sender, KeyEventArgs e)
        {
            // F1 opens help for this dialog, and marking the key handled stops further processing
            // of it.
            if (e.KeyCode == Keys.F1)
            {
                SyriRia.HelpFile.GetHelp(this, "18", "", e.KeyCode.ToString());
                e.Handled = true;
            }
        }
    }
}

/*
 * Lets the user pick an environment that holds a given application and switch it to another pooled
 * schema version. The caller sets SelectedApplication, and optionally CurrentEnvironment, before
 * showing the form. OnLoad fills the environment list, and LoadVersions, which also runs on each
 * environment change, shows that environment's current version and offers the other pooled
 * versions of the same application. OK resolves the application name from the chosen schema, asks
 * the server to apply it, removes the stored version entry and writes the chosen environment and
 * version back for the caller.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;
using DbLogin.CommonUtils;
using SyriRia;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.Exceptions;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Moves an application of an environment to another schema version from the pool.
    /// </summary>
    public partial class UpdateApplicationFromSchema : FormBase
    {
        private Constants Constants = new Constants();
        private ServerBC _serverBC = new ServerBC();

        public string CurrentEnvironment { get; set; }
        /// <summary>
        /// Must be set before the form loads. OK changes its Version in place, so the caller's
        /// object shows the new version.
        /// </summary>
        public ApplicationInfo SelectedApplication { get; set; }

        public UpdateApplicationFromSchema()
        {
            InitializeComponent();
        }

        protected override void OnLoad(EventArgs e)
        {
            try
            {
                txtApplication.Text = SelectedApplication.Name;
                // Every environment that holds the application can be updated; the one chosen in
                // the tree comes first.
                uceEnvironments.DataSource = _serverBC.GetEnvironmentByApplicationInfo(SelectedApplication);
                uceEnvironments.ValueMember = "Name";
                uceEnvironments.DisplayMember = "Name";
                CommonViewHelper.SetComboSelectedByText(uceEnvironments, CurrentEnvironment);
                // When no item matches CurrentEnvironment, the first environment is taken so that
                // versions can still be listed.
                if (uceEnvironments.SelectedItem == null && uceEnvironments.Items.Count > 0)
                    uceEnvironments.SelectedIndex = 0;
                LoadVersions();
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.DATALOADING_ERROR);
            }
            UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }

        /// <summary>
        /// Lists the pool's versions of the application other than the one the environment has.
        /// </summary>
        private void LoadVersions()
        {
            uceVersions.Items.Clear();
            txtCurrentVersion.Text = string.Empty;
            if (uceEnvironments.SelectedItem == null)
                return;
            string current = _serverBC.GetApplicationVersion(uceEnvironments.SelectedItem.DisplayText, SelectedApplication.Name);
            txtCurrentVersion.Text = current;
            foreach (ApplicationInfo schema in _serverBC.DbCSGetSchemaList())
            {
                // Pool entries match on name ignoring case and skip the current version, compared
                // trimmed and ignoring case. current + string.Empty turns a null version into an
                // empty string, so in that case every pooled version is listed. With current "2.0
                // " and pool versions 2.0 and 2.1, only 2.1 is offered.
                if (schema.Name.ToLower() == SelectedApplication.Name.ToLower()
                    && schema.Version.Trim().ToLower() != (current + string.Empty).Trim().ToLower())
                {
                    uceVersions.Items.Add(schema.Version, schema.Version);
                }
            }
            if (uceVersions.Items.Count > 0)
                uceVersions.SelectedIndex = 0;
        }

        private void uceEnvironments_SelectionChanged(object sender, EventArgs e)
        {
            LoadVersions();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            error.Clear();
            if (uceEnvironments.SelectedItem == null)
            {
                error.SetError(uceEnvironments, Constants.FIELD_REQUIRED);
                return;
            }
            if (uceVersions.SelectedItem == null)
            {
                error.SetError(uceVersions, Constants.SELECT_ONE_VERSION);
                return;
            }
            try
            {
                string envName = uceEnvironments.SelectedItem.DisplayText;
                string version = uceVersions.SelectedItem.DisplayText;
                // The chosen version's schema supplies the application name for the server call
                // and the entry key below; an empty result stops here.
                string appName = _serverBC.GetApplicationNameFromSchema(SelectedApplication.Name, version);
                if (string.IsNullOrEmpty(appName))
                {
                    MessageBoxEx.ShowErrorMessage(Constants.SCHEMA_FORMAT_INVALID);
                    return;
                }
                // A nonzero return code means failure and is turned into text for the message.
                int ret = DbLoginIf.SetApplicationSchema(envName, appName, version);
                if (ret != 0)
                {
                    MessageBoxEx.ShowErrorMessage(Constants.SAVEDATA_ERROR + Environment.NewLine + _serverBC.ConvertErrorCodeToString(ret));
                    return;
                }
                // Removes the AppVersions entry for this pair, keyed as environment, underscore
                // and application name, so Test and Billing give Test_Billing.
                _serverBC.AppVersions.Remove(envName + "_" + appName);
                // The caller restores its tree selection from this environment and application.
                CurrentEnvironment = envName;
                SelectedApplication.Version = version;
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "Presentation");
                // An exception before the dialog result is set leaves the form open, so the user
                // can retry or cancel.
                MessageBoxEx.ShowErrorMessage(Constants.SAVEDATA_ERROR);
            }
        }

        private void UpdateApplicationFromSchema_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1)
            {
                // F1 opens help topic "18", the same topic the import form uses.
                HelpFile.GetHelp(this, "18", "", e.KeyCode.ToString());
                e.Handled = true;
            }
        }
    }
}

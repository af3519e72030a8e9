/*
 * Copies an existing environment into a new one. OnLoad fills the source combo from Environments
 * and preselects SelectedEnvironment, also prefilling its description, or else the first item;
 * both properties take effect only if set before the form is shown. On OK, the input is validated,
 * the source's application versions are read, and ServerBC.CopyEnvironment creates the target.
 * CopiedEnvironmentName then gives the caller the new name. Any failure is logged and reported,
 * and the dialog stays open.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;
using DbLogin.CommonUtils;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.Exceptions;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Copies an environment, with the schema versions of its applications, to a new environment.
    /// </summary>
    public partial class CopyEnvironment : FormBase
    {
        private Constants Constants = new Constants();
        private ServerBC _serverBC = new ServerBC();

        public EnvironmentInfo SelectedEnvironment { get; set; }
        public List<EnvironmentInfo> Environments { get; set; }
        public string CopiedEnvironmentName { get; private set; }

        public CopyEnvironment()
        {
            InitializeComponent();
        }

        protected override void OnLoad(EventArgs e)
        {
            // A null Environments gives an empty combo, so validation later stops at the required
            // source field.
            uceSourceEnvironment.DataSource = Environments ?? new List<EnvironmentInfo>();
            uceSourceEnvironment.ValueMember = "Name";
            uceSourceEnvironment.DisplayMember = "Name";
            if (SelectedEnvironment != null)
            {
                CommonViewHelper.SetComboSelectedByText(uceSourceEnvironment, SelectedEnvironment.Name);
                txtDescription.Text = SelectedEnvironment.Description;
            }
            else if (uceSourceEnvironment.Items.Count > 0)
            {
                uceSourceEnvironment.SelectedIndex = 0;
            }
            UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }

        /// <summary>
        /// The checks stop at the first failure, so only one error shows at a time; the existence
        /// check, which asks the server, runs only after the cheaper local checks pass.
        /// </summary>
        private bool ValidateInput()
        {
            error.Clear();
            // Trimming makes " Test " and "Test" the same name here and in btnOK_Click, which
            // trims again when it builds the target.
            string name = txtName.Text.Trim();
            if (uceSourceEnvironment.SelectedItem == null)
            {
                error.SetError(uceSourceEnvironment, Constants.FIELD_REQUIRED);
                return false;
            }
            if (name == string.Empty)
            {
                error.SetError(txtName, Constants.FIELD_REQUIRED);
                return false;
            }
            // Environment names become element names in the users' and the master XML.
            if (!CommonViewHelper.ValidXmlTag(name))
            {
                error.SetError(txtName, Constants.FIELD_INVALID);
                return false;
            }
            if (_serverBC.CheckEnvironmentExisted(name))
            {
                error.SetError(txtName, Constants.ENVIRONMENT_EXISTED);
                return false;
            }
            return true;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            try
            {
                if (!ValidateInput())
                    return;
                EnvironmentInfo source = uceSourceEnvironment.SelectedItem.ListObject as EnvironmentInfo;
                // The environment list carries no versions, so they are read before the copy.
                _serverBC.RefreshApplicationVersion(source);
                EnvironmentInfo target = new EnvironmentInfo();
                target.Name = txtName.Text.Trim();
                target.Description = txtDescription.Text;
                _serverBC.CopyEnvironment(source, target);
                // This is reached only after the copy returns, so if CopyEnvironment throws, the
                // name stays unset and DialogResult is not OK.
                CopiedEnvironmentName = target.Name;
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                // The form is not closed here, so the user can change the name and try again.
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.COPYDATA_ERROR);
            }
        }

        private void CopyEnvironment_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1)
            {
                SyriRia.HelpFile.GetHelp(this, "18", "", e.KeyCode.ToString());
                // Marking the key handled stops F1 from being processed further once help is
                // shown.
                e.Handled = true;
            }
        }
    }
}

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Chooses the environment into which the applications of the focused environment are
    /// copied for the users being edited.
    /// </summary>
    public partial class CopyEnvironmentOptions : FormBase
    {
        #region Properties
        public List<string> UserNames { get; set; }
        public UserDataInfo SelectUserInfo { get; set; }
        public string FocusedEnvName { get; set; }
        /// <summary>
        /// The target environment's name, set when the dialog closes with OK.
        /// </summary>
        public string SelectedEnvironment { get; set; }
        /// <summary>
        /// True only when the check box is enabled (several users) and checked.
        /// </summary>
        public bool IsLeaveExisting
        {
            get { return chkLeaveExisting.Enabled && chkLeaveExisting.Checked; }
        }
        #endregion

        public CopyEnvironmentOptions()
        {
            InitializeComponent();
        }

        protected override void OnLoad(EventArgs e)
        {
            // Every master environment but the one copied from can be the target.
            foreach (string name in new ServerBC().GetEnvironmentNames())
            {
                if (name != FocusedEnvName)
                {
                    uceEnvironment.Items.Add(name, name);
                }
            }
            if (uceEnvironment.Items.Count > 0)
            {
                uceEnvironment.SelectedIndex = 0;
            }
            lblSource.Text = FocusedEnvName;
            chkLeaveExisting.Enabled = UserNames != null && UserNames.Count > 1;
            UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (uceEnvironment.SelectedItem == null)
            {
                return;
            }
            SelectedEnvironment = uceEnvironment.SelectedItem.DataValue + string.Empty;
            DialogResult = DialogResult.OK;
        }
    }
}

/*
 * Picks the environment to copy an application into. The caller sets `AvailableEnvironments`
 * before showing the dialog. `OnLoad` lists each environment by name and keeps the object as the
 * item's value. OK stores the chosen item in `CopyToEnvironment`, while `IsLeaveExisting` reads
 * the check box at the moment it is asked.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbLogin.BusinessEntities;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Chooses the environment into which the selected application is copied.
    /// </summary>
    public partial class CopyApplicationOptions : FormBase
    {
        #region Properties
        public List<EnvironmentInfo> AvailableEnvironments { get; set; }
        /// <summary>
        /// The target environment, set when the dialog closes with OK.
        /// </summary>
        public EnvironmentInfo CopyToEnvironment { get; set; }
        public bool IsLeaveExisting
        {
            get { return chkLeaveExisting.Checked; }
        }
        #endregion

        public CopyApplicationOptions()
        {
            InitializeComponent();
        }

        protected override void OnLoad(EventArgs e)
        {
            // `AvailableEnvironments` must be set and non-null before the form loads, or this loop
            // throws.
            foreach (EnvironmentInfo env in AvailableEnvironments)
            {
                uceEnvironment.Items.Add(env, env.Name);
            }
            if (uceEnvironment.Items.Count > 0)
            {
                // The first entry is preselected so OK works without a choice; an empty list
                // leaves nothing selected.
                uceEnvironment.SelectedIndex = 0;
            }
            UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (uceEnvironment.SelectedItem == null)
            {
                // With nothing selected, OK does nothing and only Cancel closes the dialog.
                return;
            }
            CopyToEnvironment = uceEnvironment.SelectedItem.DataValue as EnvironmentInfo;
            DialogResult = DialogResult.OK;
        }
    }
}

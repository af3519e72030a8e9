/*
 * Lets the user pick one application schema from a list. The caller sets Schemas before the dialog
 * is shown, and OnLoad fills the drop-down from it. OK stores the chosen entry in Selected and
 * closes with DialogResult.OK.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DbLogin.BusinessEntities;
using ZALBEREN.Globalization;

namespace DbLogin.AdminConsole
{
    public partial class ChooseSchema : FormBase
    {
        public ChooseSchema()
        {
            InitializeComponent();
        }

        public List<ApplicationInfo> Schemas
        {
            set;get;
        }
        public ApplicationInfo Selected
        {
            set; get;
        }

        protected override void OnLoad(EventArgs e)
        {
            Infragistics.Win.ValueListItem tmp;
            foreach (ApplicationInfo app in Schemas)
            {
                // Each item shows the name and version separated by a space, and its Tag carries
                // the ApplicationInfo so that OK can read it back.
                tmp = uceSchema.Items.Add(app, app.Name + " " + app.Version);
                tmp.Tag = app;
            }
            if (uceSchema.Items.Count > 0)
            {
                uceSchema.SelectedIndex = 0;
            }
            
            UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // With an empty list nothing is selected, so OK leaves the dialog open.
            if (null != uceSchema.SelectedItem)
            {
                Selected = uceSchema.SelectedItem.Tag as ApplicationInfo;
                DialogResult = DialogResult.OK;
                Close();
            }
        }
    }
}

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Infragistics.Win.UltraWinListView;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Edits the members of one group: users move between the user list and the member list.
    /// The caller fills userList and memberUsers and, after OK, reads memberUsers in list order.
    /// </summary>
    public partial class EditGroupUsers : Form
    {
        public List<string> userList = new List<string>();
        public List<string> memberUsers = new List<string>();

        public EditGroupUsers()
        {
            InitializeComponent();

            // Add the form to the UIFactory so it can be globalized if need be
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
        }

        private void EditGroupUsers_Load(object sender, EventArgs e)
        {
            if (Owner != null)
                Icon = Owner.Icon;
            foreach (string user in memberUsers)
            {
                if (!lvMembers.Items.Exists(user))
                    lvMembers.Items.Add(user, user);
            }
            foreach (string user in userList)
            {
                if (!lvMembers.Items.Exists(user) && !lvUsers.Items.Exists(user))
                    lvUsers.Items.Add(user, user);
            }
        }

        private static void MoveSelected(UltraListView from, UltraListView to)
        {
            foreach (UltraListViewItem item in from.SelectedItems.All)
            {
                from.Items.Remove(item);
                to.Items.Add(item.Key, item.Key);
            }
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            MoveSelected(lvUsers, lvMembers);
        }

        private void btnRemove_Click(object sender, EventArgs e)
        {
            MoveSelected(lvMembers, lvUsers);
        }

        private void lvUsers_ItemDoubleClick(object sender, ItemDoubleClickEventArgs e)
        {
            MoveSelected(lvUsers, lvMembers);
        }

        private void lvMembers_ItemDoubleClick(object sender, ItemDoubleClickEventArgs e)
        {
            MoveSelected(lvMembers, lvUsers);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            memberUsers.Clear();
            foreach (UltraListViewItem item in lvMembers.Items)
            {
                memberUsers.Add(item.Key);
            }
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}

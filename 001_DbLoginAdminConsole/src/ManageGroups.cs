/*
 * Edits user groups held as one XML string. When the form is shown, it fetches the users XML and
 * the groups XML through DbLoginIf, builds a list of usernames and fills the group list view. Add,
 * copy, delete and member edits each parse groupXML into a fresh XmlDocument, change it, write
 * OuterXml back to groupXML and mark the form dirty; add, copy and delete also rebuild the list
 * view from the string. The selected group's members are kept in curGroupUsers and shown one per
 * line in the read-only text box. Save and OK send groupXML back through SetGroupsXML, and window
 * bounds are restored from and saved to registry settings.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win.UltraWinDock;
using System.Xml;
using SyriRia;

namespace DbLogin.AdminConsole
{
    public partial class ManageGroups : Form
    {
        /// <summary>
        /// Usernames parsed from the users XML, handed to the member editor as the names it can
        /// offer.
        /// </summary>
        private List<string> userList = new List<string>();
        /// <summary>
        /// Written only by SetDirty, which also mirrors it in the caption.
        /// </summary>
        private bool dirty;
        private string userXML = "";
        /// <summary>
        /// Working copy of every group and its members; the list view and curGroupUsers are rebuilt
        /// from this string, never the other way round.
        /// </summary>
        private string groupXML = "";
        /// <summary>
        /// Caption captured in ManageGroups_Shown; SetDirty builds the window text from it.
        /// </summary>
        private string title;

        public ManageGroups()
        {
            InitializeComponent();

            // Add the form to the UIFactory so it can be globalized if need be
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
        }

        /// <summary>
        /// For example, a title of "Manage Groups" becomes "Manage Groups (*)" while dirty and
        /// returns to "Manage Groups" when cleared.
        /// </summary>
        private void SetDirty(bool value)
        {
            dirty = value;
            if (dirty)
                this.Text = title + " (*)";
            else
                this.Text = title;
        }

        /// <summary>
        /// Member names of the single selected group; emptied whenever the selection changes or the
        /// list is rebuilt.
        /// </summary>
        private List<string> curGroupUsers = new List<string>();

        /// <summary>
        /// Tries a buffer of 1,000,000 characters first. If the call reports
        /// ERR_NOT_ENOUGH_BFR_SPACE, it retries once with a buffer sized from whatever MaxLen holds
        /// after the first call. Any other non-success code yields an empty string, which callers
        /// treat as failure.
        /// </summary>
        private string GetUsersXML(bool showError)
        {
            int MaxLen = 1000000;
            int RetCode;
            StringBuilder xmlUsers = new StringBuilder(MaxLen);

            RetCode = DbLoginIf.DbCSGetUsersXML(xmlUsers, ref MaxLen);
            if (RetCode == DbErrCodes.ERR_NOT_ENOUGH_BFR_SPACE)
            {
                xmlUsers = new StringBuilder(MaxLen);
                RetCode = DbLoginIf.DbCSGetUsersXML(xmlUsers, ref MaxLen);
            }

            if (RetCode != DbErrCodes.ERR_SUCCESS)
            {
                if (showError)
                    MessageBox.Show(String.Format(ZALBEREN.Globalization.MessageFactory.GetString("ERR_GETTING_XML"), RetCode));
                return "";
            }

            return xmlUsers.ToString();
        }

        /// <summary>
        /// Scans /GROUPS/GROUP in document order and returns the first whose NAME text matches
        /// exactly, case included; returns null if no group matches, and skips any GROUP without a
        /// NAME.
        /// </summary>
        private static XmlNode FindGroupNode(XmlDocument groupDoc, string groupName)
        {
            foreach (XmlNode node in groupDoc.SelectNodes("/GROUPS/GROUP"))
            {
                XmlNode nameNode = node.SelectSingleNode("NAME");
                if (nameNode != null && nameNode.InnerText == groupName)
                    return node;
            }
            return null;
        }

        void btnSave_Click(object sender, EventArgs e)
        {
            // Only a return of 0 clears the dirty mark; any other code leaves the caption marked
            // and shows no message.
            int RetCode = DbLoginIf.SetGroupsXML(groupXML);
            if (RetCode == 0)
                SetDirty(false);
        }

        void ConvertUserXMLToUserList()
        {
            XmlNode userNode;
            XmlDocument userDoc;

            // Cleared first so a reload never appends to an earlier list; LoadXml is not guarded
            // here, so malformed XML throws to the caller.
            userList.Clear();

            userDoc = new XmlDocument();
            userDoc.LoadXml(userXML);
            XmlNodeList nodes = userDoc.SelectNodes("/USERS/USER");

            foreach (XmlNode node in nodes)
            {
                userNode = node.SelectSingleNode("USERNAME");
                // USER elements without a USERNAME child are skipped rather than added as blanks.
                if (userNode != null)
                    userList.Add(userNode.InnerText);
            }
        }

        void ConvertGroupXMLToGroupList()
        {
            XmlNode versionNode;
            XmlDocument groupDoc;

            // Both lists are emptied before parsing, so on any early return the view shows no
            // groups.
            curGroupUsers.Clear();
            lvGroups.Items.Clear();

            groupDoc = new XmlDocument();
            try
            {
                groupDoc.LoadXml(groupXML);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
                // Replacing unparsable XML with a minimal GROUPS document keeps the later LoadXml
                // calls in the button handlers from failing.
                groupXML = "<GROUPS><VERSION>2</VERSION></GROUPS>";
                return;
            }

            versionNode = groupDoc.SelectSingleNode("/GROUPS/VERSION");
            if (versionNode == null)
            {
                // A document with no VERSION node is also replaced, which discards any GROUP
                // elements it held.
                groupXML = "<GROUPS><VERSION>2</VERSION></GROUPS>";
                return;
            }

            // Matches GROUP at any depth, while FindGroupNode looks only under /GROUPS; each match
            // is expected to have a NAME child.
            XmlNodeList nodes = groupDoc.SelectNodes("//GROUP");

            foreach (XmlNode node in nodes)
            {
                string Name = node.SelectSingleNode("NAME").InnerText;
                // The name is both key and text, which the Items.Exists and Items[name] lookups
                // elsewhere rely on.
                lvGroups.Items.Add(Name, Name);
            }
        }

        private void ManageGroups_Shown(object sender, EventArgs e)
        {
            // Takes the owner's icon, so the form must be shown with an owner.
            Icon = this.Owner.Icon;

            // Each bound falls back to the given default (300, 100, 840, 637) when no saved value
            // exists.
            Left = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\MGForm", "Left", 300);
            Top = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\MGForm", "Top", 100);
            Width = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\MGForm", "Width", 840);
            Height = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\MGForm", "Height", 637);
            this.WindowState = (FormWindowState)RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\MGForm", "State", (int)FormWindowState.Normal);

            title = this.Text;

            // Set the image size
            lvGroups.ViewSettingsDetails.ImageSize = Size.Empty;

            // If the users cannot be read, the form closes before the groups are loaded.
            userXML = GetUsersXML(true);
            if (string.IsNullOrEmpty(userXML))
            {
                Close();
                return;
            }

            ConvertUserXMLToUserList();

            groupXML = SyriRia.DbLoginIf.GetGroupsXML();
            ConvertGroupXMLToGroupList();

            // Selecting the first group raises ItemSelectionChanged, which fills the member text
            // box.
            if (lvGroups.Items.Count > 0)
                lvGroups.SelectedItems.Add(lvGroups.Items[0]);
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            string newGroup = "";

            InputForm Form = new InputForm(Application.ProductName, ZALBEREN.Globalization.MessageFactory.GetString("ENTER_GROUP_NAME"));
            if (Form.ShowDialog() != DialogResult.OK)
                return;

            newGroup = Form.ReturnValue;

            // Group names act as unique keys; the check uses the list view keys set in
            // ConvertGroupXMLToGroupList.
            if (lvGroups.Items.Exists(newGroup))
            {
                MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("ERR_GROUP_EXISTS"));
                return;
            }

            XmlDocument groupDoc = new XmlDocument();
            groupDoc.LoadXml(groupXML);
            // A new group starts with only a NAME child and is appended after the existing groups.
            XmlElement groupElement = groupDoc.CreateElement("GROUP");
            XmlElement nameElement = groupDoc.CreateElement("NAME");
            nameElement.InnerText = newGroup;
            groupElement.AppendChild(nameElement);
            groupDoc.DocumentElement.AppendChild(groupElement);
            groupXML = groupDoc.OuterXml;

            SetDirty(true);

            ConvertGroupXMLToGroupList();

            lvGroups.SelectedItems.Clear();
            lvGroups.SelectedItems.Add(lvGroups.Items[newGroup]);

            // Opens the member editor straight away for the newly selected group.
            btnEdit_Click(sender, e);
        }

        void FillUserTextFromList()
        {
            // Wrapping the appends in BeginUpdate/EndUpdate lets the box redraw once instead of
            // once per name.
            txtUsers.BeginUpdate();
            txtUsers.Clear();
            foreach (string User in curGroupUsers)
                txtUsers.AppendText(User + Environment.NewLine);
            txtUsers.EndUpdate();
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {
            // Works on a fresh parse, so a cancelled dialog changes nothing: the document is just
            // dropped.
            XmlDocument groupDoc = new XmlDocument();
            groupDoc.LoadXml(groupXML);
            try
            {
                XmlNode GroupNode = FindGroupNode(groupDoc, lvGroups.SelectedItems[0].Value.ToString());
                if (GroupNode == null)
                    return;

                EditGroupUsers Form = new EditGroupUsers();
                Form.Text = lvGroups.SelectedItems[0].Value.ToString();
                Form.userList = userList;

                // Members are stored as U child elements of the GROUP.
                XmlNodeList userNodes = GroupNode.SelectNodes("./U");
                if (userNodes != null)
                {
                    foreach (XmlNode node in userNodes)
                    {
                        Form.memberUsers.Add(node.InnerText);
                    }
                }

                DialogResult result = Form.ShowDialog(this);
                Form.Dispose();
                if (result == DialogResult.OK)
                {
                    SetDirty(true);

                    // On OK the old U elements are removed and new ones are appended in the
                    // editor's order, while curGroupUsers is rebuilt to match.
                    curGroupUsers.Clear();
                    foreach (XmlNode node in userNodes)
                    {
                        GroupNode.RemoveChild(node);
                    }

                    foreach (string user in Form.memberUsers)
                    {
                        XmlNode uNode = groupDoc.CreateElement("U");
                        uNode.InnerText = user;

                        GroupNode.AppendChild(uNode);
                        curGroupUsers.Add(user);
                    }

                    // The list view is not rebuilt here because member edits never change group
                    // names.
                    groupXML = groupDoc.OuterXml;
                    FillUserTextFromList();
                }
            }
            catch (Exception ex)
            {
                // Any exception, including one raised with no group selected, is shown as a
                // message and leaves groupXML unchanged.
                MessageBox.Show(ex.ToString());
            }
        }

        private void lvGroups_ItemSelectionChanged(object sender, Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs e)
        {
            curGroupUsers.Clear();

            // Only allow the group to be edited we have a single selection
            btnCopy.Enabled = (e.SelectedItems.Count == 1);
            // Copy, Delete and Edit are enabled only when exactly one group is selected.
            btnDelete.Enabled = btnCopy.Enabled;
            btnEdit.Enabled = btnCopy.Enabled;

            // With no selection curGroupUsers stays empty, so the text box is cleared.
            if (e.SelectedItems.Count == 1)
            {
                XmlDocument groupDoc = new XmlDocument();
                groupDoc.LoadXml(groupXML);
                try
                {
                    XmlNode GroupNode = FindGroupNode(groupDoc, lvGroups.SelectedItems[0].Value.ToString());
                    if (GroupNode != null)
                    {
                        XmlNodeList userNodes = GroupNode.SelectNodes("./U");
                        if (userNodes != null)
                        {
                            foreach (XmlNode node in userNodes)
                            {
                                curGroupUsers.Add(node.InnerText);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.ToString());
                    // After an error the text box is not refreshed.
                    return;
                }
            }

            FillUserTextFromList();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            int RetCode = DbLoginIf.SetGroupsXML(groupXML);
            // Closes only after a successful write; on failure the form stays open with its
            // changes and shows the return code.
            if (RetCode == 0)
            {
                SetDirty(false);
                this.DialogResult = DialogResult.OK;
                Close();
            }
            else
                MessageBox.Show(String.Format(ZALBEREN.Globalization.MessageFactory.GetString("ERR_SETTING_XML"), RetCode));

        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            // Discards unsaved edits: groupXML is never written back.
            SetDirty(false);
            Close();
        }

        private void btnCopy_Click(object sender, EventArgs e)
        {
            string newGroup = "";
            // The source name is read before the input dialog opens.
            string group = lvGroups.SelectedItems[0].Value.ToString();

            InputForm Form = new InputForm(Application.ProductName, ZALBEREN.Globalization.MessageFactory.GetString("ENTER_GROUP_NAME"));
            if (Form.ShowDialog() != DialogResult.OK)
                return;

            newGroup = Form.ReturnValue;

            if (lvGroups.Items.Exists(newGroup))
            {
                MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("ERR_GROUP_EXISTS"));
                return;
            }

            XmlDocument groupDoc = new XmlDocument();
            groupDoc.LoadXml(groupXML);
            XmlNode nameNode = FindGroupNode(groupDoc, group);
            if (nameNode == null)
                return;

            XmlElement groupElement = groupDoc.CreateElement("GROUP");
            // Copies NAME and all U members, then swaps in the new NAME at the end. For example,
            // copying <GROUP><NAME>A</NAME><U>x</U></GROUP> as B gives
            // <GROUP><U>x</U><NAME>B</NAME></GROUP>, which FindGroupNode still finds because it
            // does not depend on NAME's position.
            groupElement.InnerXml = nameNode.InnerXml;
            groupElement.RemoveChild(groupElement.SelectSingleNode("./NAME"));
            XmlElement nameElement = groupDoc.CreateElement("NAME");
            nameElement.InnerText = newGroup;
            groupElement.AppendChild(nameElement);
            groupDoc.DocumentElement.AppendChild(groupElement);
            groupXML = groupDoc.OuterXml;

            SetDirty(true);

            ConvertGroupXMLToGroupList();

            lvGroups.SelectedItems.Clear();
            lvGroups.SelectedItems.Add(lvGroups.Items[newGroup]);
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            string group = lvGroups.SelectedItems[0].Value.ToString();

            XmlDocument groupDoc = new XmlDocument();
            groupDoc.LoadXml(groupXML);
            XmlNode nameNode = FindGroupNode(groupDoc, group);
            // Only the first group with that name is removed; the XML is rewritten and marked
            // dirty even if none matched.
            if (nameNode != null)
                nameNode.ParentNode.RemoveChild(nameNode);
            groupXML = groupDoc.OuterXml;

            SetDirty(true);

            ConvertGroupXMLToGroupList();

            // Leaves no group selected after the list is rebuilt.
            lvGroups.SelectedItems.Clear();
        }

        private void lvGroups_ItemDoubleClick(object sender, Infragistics.Win.UltraWinListView.ItemDoubleClickEventArgs e)
        {
            // Double-clicking a group does the same as pressing Edit.
            btnEdit_Click(sender, e);
        }

        private void ManageGroups_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Bounds are saved only in the Normal state, so a maximized or minimized size never
            // replaces the restored bounds.
            if (WindowState == FormWindowState.Normal)
            {
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\MGForm", "Left", this.Left);
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\MGForm", "Top", this.Top);
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\MGForm", "Width", this.Width);
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\MGForm", "Height", this.Height);
            }
            // A minimized state is never saved, so the form does not reopen minimized.
            if (WindowState != FormWindowState.Minimized)
                RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\MGForm", "State", (int)WindowState);
        }
    }
}

/*
 * Maintains a folder of phone book group files (.pbg) in a Windows Forms window. A drive and
 * directory picker choose the folder, a tree lists that folder's groups under one root node, and a
 * grid shows the contacts of the selected group. Tree selection drives most of the work:
 * LeftClickNode reads the selected node's key, sets _workingPBGroup, rebinds the grid and
 * refreshes the menus. Each contact edit writes the group back through PhoneBookGroupBC and then
 * calls LeftClickNode again to reload. Contacts move between groups through a form-level clipboard
 * list. When a caller sets CurrentPBGroup, a select button raises
 * OnPhoneBookGroup_SelectionChanged and closes the window.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using SolviFen.BusinessLogic;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinGrid;
using SolviFen.BusinessEntities;
using Infragistics.Win.UltraWinToolbars;
using SolviFen.Presentation.Helpers;
using Infragistics.Win.UltraWinToolTip;
using System.Drawing;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win;

namespace SolviFen.Presentation
{
  /// <summary>
  /// A single shared instance is handed out through CreateInst. Tools are looked up by string key,
  /// so any key used here must exist in InitializeComponent.
  /// </summary>
  public class LocalPhoneBookView : BaseForm
  {
    /// <summary>
    /// Key of the root node, and also the fallback key when no tree node is selected. Its first two
    /// characters differ from GROUP_TYPE, so an empty selection is always treated like the root.
    /// </summary>
    private const string GROUP_NODE_KEY = "BK0";
    /// <summary>
    /// Prefix of every group node key. Code compares only the first two characters of a key against
    /// it: for "GRClients", Substring(0, 2) gives "GR", so the node is a group.
    /// </summary>
    private const string GROUP_TYPE = "GR";
    /// <summary>
    /// The nickname, name and company constants are used as grid column keys when
    /// InitializeComponent builds the band.
    /// </summary>
    private const string ADDRBK_NICKNAME = "NickName";
    private const string ADDRBK_NAME = "Name";
    private const string ADDRBK_FAX_NO = "FaxNumber";
    private const string ADDRBK_COMPANY = "Company";
    /// <summary>
    /// Registry path under which SaveFormState and LoadFormState keep the window's position, size
    /// and state.
    /// </summary>
    private const string KEY = "HKEY_CURRENT_USER\\Software\\Sample Vendor\\SolviFen\\LocalPhoneBookView";

    /// <summary>
    /// Holds references to the AddressContact objects from the last copy or cut. It survives
    /// switching groups, so contacts can be pasted into another group. Its count decides whether
    /// paste tools are enabled.
    /// </summary>
    private List<AddressContact> _contactsClipboard;
    /// <summary>
    /// Groups of the current folder, replaced by each BuildPhoneBook call. Tree nodes are mapped
    /// back to entries here by display text in GetPhoneBookGroupFromList.
    /// </summary>
    private List<PhoneBookGroup> _phoneBookGroups;
    private PhoneBookGroupBC _phoneBookGroupBC;
    private UltraTreeNode _rootNode;
    /// <summary>
    /// Row that EditAddressContact opens. It is set by a right-click on a row, by a double-click,
    /// or from ActiveRow by the Edit menu item.
    /// </summary>
    private UltraGridRow mousedownRow;
    private string _currentPBGFolder;
    /// <summary>
    /// Compared by full name, ignoring case, to choose tree icons and to block deletion. The
    /// tooltip compares by group name instead.
    /// </summary>
    private PhoneBookGroup _defaultPBGroup;
    /// <summary>
    /// Group whose contacts the grid shows. It is null while the root node is selected, and every
    /// contact edit acts on it.
    /// </summary>
    private PhoneBookGroup _workingPBGroup;
    /// <summary>
    /// True while LeftClickNode rebinds the grid, so column moves caused by the rebinding do not
    /// save the grid layout.
    /// </summary>
    private bool m_loadingData;

    public event PhoneBookGroup_SelectionChanged OnPhoneBookGroup_SelectionChanged;

    public LocalPhoneBookView()
    {
      InitializeComponent();
      // The form is handed to ZALBEREN.Globalization.UIFactory once its controls exist.
      ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
    }

    #region Properties

    /// <summary>
    /// Backing field for the shared window; OnClosed resets it to null.
    /// </summary>
    private static LocalPhoneBookView _mInst = null;
    /// <summary>
    /// Returns the current window, or null, without creating one.
    /// </summary>
    public static LocalPhoneBookView CheckInst
    {
      get { return _mInst; }
    }
    /// <summary>
    /// Returns the same window on every call until it is closed, then builds a fresh one on the
    /// next call.
    /// </summary>
    public static LocalPhoneBookView CreateInst
    {
      get
      {
        //Create new instance if CheckInst is null
        if (_mInst == null) _mInst = new LocalPhoneBookView();
        return _mInst;
      }
    }

    /// <summary>
    /// Set by a caller before the window loads. When non-null, Load shows the select button and
    /// focuses that group, and DeletePhoneBookGroup refuses to delete it.
    /// </summary>
    public PhoneBookGroup CurrentPBGroup
    {
      get;
      set;
    }
    #endregion

    #region Override methods

    /// <summary>
    /// Clearing the shared field here makes the next CreateInst build a new window instead of
    /// returning the closed one.
    /// </summary>
    protected override void OnClosed(EventArgs e)
    {
      _mInst = null;
      base.OnClosed(e);
    }

    #endregion

    #region Private methods
    /// <summary>
    /// Order matters here. The business object must exist before any lookup, and _defaultPBGroup
    /// must be read before BuildPhoneBook, because that method reads its full name to pick each
    /// node's icon.
    /// </summary>
    private void LocalPhoneBookView_Load(object sender, EventArgs e)
    {
      _phoneBookGroupBC = new PhoneBookGroupBC();
      _phoneBookGroups = new List<PhoneBookGroup>();
      _contactsClipboard = new List<AddressContact>();

      _defaultPBGroup = _phoneBookGroupBC.GetDefaultPhoneBookGroup();
      _currentPBGFolder = _phoneBookGroupBC.GetCurrentPhoneBookGroupFolder();
      drvPBGFolders.Drive = _currentPBGFolder;
      dirPBGFolders.Path = _currentPBGFolder;

      UpdateStatusBarText();
      BuildPhoneBook(_currentPBGFolder);

      // The select button is hidden by default and shown only when a caller supplied
      // CurrentPBGroup.
      toolbarsManager.Tools["tbiSelectFolder"].SharedProps.Visible = false;
      if (CurrentPBGroup != null)
      {
        toolbarsManager.Tools["tbiSelectFolder"].SharedProps.Visible = true;
        SetFocusToPhoneBookGroup(CurrentPBGroup);
      }

      UpdateMenuEdit();
    }

    /// <summary>
    /// Main menu (mni), context menu (cmi) and toolbar (tbi) keys for the same action share one
    /// case. The menu's Contact Details copies ActiveRow into mousedownRow because it does not pass
    /// through the grid's mouse handler. The context menu entry relies on the row the right-click
    /// already stored.
    /// </summary>
    private void toolbarsManager_ToolClick(object sender, ToolClickEventArgs e)
    {
      switch (e.Tool.Key)
      {
        case "mniNewPhonebookGroup":
        case "cmiNewPhonebookGroup":
          NewPhoneBookGroup();
          break;
        case "mniExit":
          this.Close();
          break;
        case "mniNewContact":
        case "cmiNewContact":
        case "tbiNewContact":
        case "cmiNewContactPBGroup":
          NewAddressContact();
          break;
        case "mniContactDetails":
          mousedownRow = gvAddresses.ActiveRow;
          EditAddressContact();
          break;
        case "cmiContactDetails":
          EditAddressContact();
          break;
        case "mniSetAsDefaultPhonebookGroup":
        case "cmiSetAsDefaultPhonebookGroup":
          SetAsDefaultPhoneGroup();
          break;
        case "mniCutContact":
        case "cmiCutContact":
        case "tbiCutContact":
          CutAddressContact();
          break;
        case "mniCopyContact":
        case "cmiCopyContact":
        case "tbiCopyContact":
          CopyAddressContact();
          break;
        case "mniPasteContact":
        case "cmiPasteContact":
        case "tbiPasteContact":
        case "cmiPasteContactPBGroup":
          PasteAddressContact();
          break;
        case "mniDeleteContact":
        case "cmiDeleteContact":
        case "tbiDeleteContact":
          DeleteAddressContact();
          break;
        case "mniDeletePhonebookGroup":
        case "cmiDeletePBGroup":
          DeletePhoneBookGroup();
          break;
        case "mniSelectAllContacts":
        case "tbiSelectAllContacts":
          SelectAllContacts();
          break;
        case "tbiUnselectAllContacts":
          UnselectAllContacts();
          break;
        case "mniStatusBar":
          UpdateStatusBar(e);
          break;
        case "tbiSelectFolder":
          SelectPhoneBookGroup();
          break;
      }
    }

    /// <summary>
    /// Refreshes the Edit menu's enabled items just before it drops down, so they match the current
    /// selection and clipboard.
    /// </summary>
    private void toolbarsManager_BeforeToolDropdown(object sender, BeforeToolDropdownEventArgs e)
    {
      //Update Popup Menu before showing
      switch (e.Tool.Key)
      {
        case "mnEdit":
          UpdateMenuEdit();
          break;
      }
    }

    #region Change Device / Folder

    /// <summary>
    /// Points the directory list at the chosen drive, then at its root "\\". If the device cannot
    /// be read, an error is shown and the previous path is restored.
    /// </summary>
    private void drvPBGFolders_SelectedIndexChanged(object sender, EventArgs e)
    {
      string prevFolder = dirPBGFolders.Path;
      try
      {
        dirPBGFolders.Path = drvPBGFolders.Drive;
        dirPBGFolders.Path = "\\";
      }
      catch
      {
        //Error, Try to select the previous dir
        MessageBoxEx.ShowErrorMessage("Device unavailable");
        drvPBGFolders.Drive = prevFolder;
        dirPBGFolders.Path = prevFolder;
      }
    }

    /// <summary>
    /// Adds a trailing backslash when missing: "C:\Books" becomes "C:\Books\", while "C:\" stays as
    /// it is. IsNewGroupFolderInActiveFolder compares against this exact string. After saving and
    /// rebuilding, the root is selected so the grid is cleared.
    /// </summary>
    private void dirPBGFolders_Change(object sender, System.EventArgs e)
    {
      _currentPBGFolder = dirPBGFolders.Path;
      _currentPBGFolder = _currentPBGFolder.EndsWith("\\") ? _currentPBGFolder : _currentPBGFolder + "\\";
      //Save value to AppSettingLocal.config
      _phoneBookGroupBC.UpdateCurrentPhoneBookGroupFolder(_currentPBGFolder);
      //Update status bar
      UpdateStatusBarText();
      //Build phonebook with new values
      BuildPhoneBook(_currentPBGFolder);
      tvAddressFolders.Nodes[0].Selected = true;
      LeftClickNode();
    }
    #endregion

    #region Manage PBGroup
    /// <summary>
    /// A right-click on a node selects only that node and shows the group context menu only if
    /// LeftClickNode could load it. Any other mouse-up, including a right-click on empty space,
    /// just reloads the current selection.
    /// </summary>
    private void tvAddressFolders_MouseUp(object sender, MouseEventArgs e)
    {
      UltraTreeNode node = tvAddressFolders.GetNodeFromPoint(new Point(e.X, e.Y));

      if (e.Button == MouseButtons.Right && node != null)
      {
        tvAddressFolders.SelectedNodes.Clear();
        node.Selected = true;
        if (LeftClickNode())
        {
          //Update context menu before showing
          SetContextMenuForPBGroup();
          toolbarsManager.ShowPopup("cmPBGroup");
        }
      }
      else
      {
        LeftClickNode();
      }
    }

    /// <summary>
    /// Arrow keys have already moved the tree selection by key-up, so the grid is reloaded for the
    /// new node.
    /// </summary>
    private void tvAddressFolders_KeyUp(object sender, KeyEventArgs e)
    {
      if (e.KeyCode == Keys.Delete && tvAddressFolders.SelectedNodes.Count > 0)
      {
        DeletePhoneBookGroup();
      }

      if (e.KeyCode == Keys.Up || e.KeyCode == Keys.Down)
      {
        LeftClickNode();
      }
    }

    /// <summary>
    /// Finds the node under the text element's top-left corner. The default-group tooltip is shown
    /// only when that node's text matches the default group name, ignoring case. Every other case
    /// hides and clears the tooltip so it does not linger on other nodes.
    /// </summary>
    private void tvAddressFolders_MouseEnterElement(object sender, UIElementEventArgs e)
    {
      if (e.Element is NodeTextUIElement)
      {
        Rectangle nodeBounds = e.Element.Rect;

        Point pt = new Point(nodeBounds.X, e.Element.Rect.Y);

        UltraTreeNode pbGroupNode = tvAddressFolders.GetNodeFromPoint(pt);
        if (pbGroupNode != null && _defaultPBGroup.PBGName != null)
        {
          if (pbGroupNode.Text.ToUpper() == _defaultPBGroup.PBGName.ToUpper())
          {
            //Default PBGroup
            string tooltiptext = ZALBEREN.Globalization.MessageFactory.GetString("PhoneBookGroup_Default_Caption");
            UltraToolTipInfo ti = new UltraToolTipInfo(tooltiptext, ToolTipImage.Default, string.Empty, DefaultableBoolean.True);
            ultraToolTipManager.SetUltraToolTip(tvAddressFolders, ti);
            ultraToolTipManager.ShowToolTip(tvAddressFolders);

            UltraToolTipInfo ti1 = ultraToolTipManager.GetUltraToolTip(tvAddressFolders);
          }
          else
          {
            ultraToolTipManager.HideToolTip();

            UltraToolTipInfo ti = null;
            ultraToolTipManager.SetUltraToolTip(tvAddressFolders, ti);
          }
        }
      }
      else
      {
        ultraToolTipManager.HideToolTip();

        UltraToolTipInfo ti = null;
        ultraToolTipManager.SetUltraToolTip(tvAddressFolders, ti);
      }
    }
    /// <summary>
    /// Acts on _workingPBGroup, the group loaded by the last LeftClickNode. On the root node it is
    /// null and nothing changes.
    /// </summary>
    private void tvAddressFolders_DoubleClick(object sender, EventArgs e)
    {
      //Double Click PBGroup ==> Set as default
      SetAsDefaultPhoneGroup();
    }
    #endregion

    #region Manage AddressContact
    private void gvAddresses_KeyUp(object sender, KeyEventArgs e)
    {
      if (e.KeyCode == Keys.Delete)
      {
        DeleteAddressContact();
      }
    }
    /// <summary>
    /// Only right-clicks look up the element under the pointer. With one row selected, or a click
    /// outside the selection, the clicked row becomes the only selected row. A click inside a
    /// multi-row selection keeps it: with A and B selected, right-clicking B keeps both;
    /// right-clicking C selects only C.
    /// </summary>
    private void gvAddresses_MouseUp(object sender, MouseEventArgs e)
    {
      UIElement elem = null;

      if (e.Button == MouseButtons.Right)
      {
        elem = gvAddresses.DisplayLayout.UIElement.ElementFromPoint(new Point(e.X, e.Y));
      }

      if (elem != null)
      {
        mousedownRow = elem.GetContext(typeof(UltraGridRow)) as UltraGridRow;
        if (mousedownRow != null && mousedownRow.IsDataRow)
        {
          if (gvAddresses.Selected.Rows.Count == 1 || !gvAddresses.Selected.Rows.Contains(mousedownRow))
          {
            gvAddresses.Selected.Rows.Clear();
            mousedownRow.Selected = true;
            mousedownRow.Activate();
          }

          toolbarsManager.ShowPopup("cmAddressContact"); //Shows the popupMenu
        }
      }
    }

    /// <summary>
    /// Uses the grid's active row, which the double-click has just activated, as the row to edit.
    /// </summary>
    private void gvAddresses_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
    {
      mousedownRow = (sender as UltraGrid).ActiveRow;
      EditAddressContact();
    }

    private void gvAddresses_AfterRowActivate(object sender, EventArgs e)
    {
      EnableAddressContact(true);
    }

    /// <summary>
    /// A row without a bound object, such as a click on an empty area, disables the contact tools.
    /// Any bound row enables them.
    /// </summary>
    private void gvAddresses_ClickCell(object sender, ClickCellEventArgs e)
    {
      //Select the empty area in the Address Book data or grid Row == null
      if (e.Cell.Row.ListObject == null)
      {
        EnableAddressContact(false);
      }
      else
      {
        EnableAddressContact(true);
      }
    }
    #endregion

    #region methods for toolbar - menubar
    /// <summary>
    /// Raises the selection event with the loaded group, then closes. The button is enabled only
    /// while a readable group is loaded.
    /// </summary>
    private void SelectPhoneBookGroup()
    {
      //Raise event selected
      if (OnPhoneBookGroup_SelectionChanged != null)
      {
        OnPhoneBookGroup_SelectionChanged(_workingPBGroup);
      }

      //Close
      this.Close();
    }
    /// <summary>
    /// The dialog's create and overwrite prompts are off, so an existing name is rejected here
    /// instead. A new file is made only when its extension is .pbg (any case) and it lies in the
    /// current folder; otherwise nothing is created. The empty file is closed at once, then a node
    /// keyed GROUP_TYPE + name is added and loaded.
    /// </summary>
    private void NewPhoneBookGroup()
    {
      SaveFileDialog sfd = new SaveFileDialog();
      sfd.InitialDirectory = _currentPBGFolder;
      sfd.Filter = "Personal Address Book (*.pbg) | *.pbg";
      sfd.CreatePrompt = false;
      sfd.OverwritePrompt = false;

      if (sfd.ShowDialog() == DialogResult.OK)
      {
        string pbGroupName = sfd.FileName;
        if (!string.IsNullOrEmpty(pbGroupName))
        {
          if (File.Exists(pbGroupName))
          {
            MessageBoxEx.ShowErrorMessage(ZALBEREN.Globalization.MessageFactory.GetString("FileName_Existed"));
            return;
          }
          try
          {
            FileInfo newFileInfo = new FileInfo(pbGroupName);

            if (newFileInfo != null)
            {
              if (newFileInfo.Extension.ToUpper() == ".PBG" && IsNewGroupFolderInActiveFolder(newFileInfo))
              {
                FileStream fs = newFileInfo.Create();
                fs.Close();
                //create new pbGroup node
                PhoneBookGroup pbg = new PhoneBookGroup(_phoneBookGroups.Count, newFileInfo.DirectoryName, newFileInfo.Name);
                if (!_phoneBookGroupBC.IsPhoneBookGroupExisted(_phoneBookGroups, pbg))
                {
                  _phoneBookGroups.Add(pbg);
                  UltraTreeNode newTreeNode = new UltraTreeNode(GROUP_TYPE + pbg.PBGName, pbg.PBGName);
                  newTreeNode.Override.NodeAppearance.Image = imageList.Images[1];

                  _rootNode.Nodes.Add(newTreeNode);
                  tvAddressFolders.Refresh();
                  newTreeNode.Selected = true;

                  //Active the new PBGroup
                  LeftClickNode();
                }
              }
            }
          }
          catch (Exception)
          {
            // Any exception while creating the file or node is reported with the chosen path.
            string strErrorMsg = ZALBEREN.Globalization.MessageFactory.GetString("FileName_CannotCreated") + " " + pbGroupName;
            MessageBoxEx.ShowErrorMessage(strErrorMsg);
          }
        }
      }
    }
    /// <summary>
    /// Only group nodes can be deleted; the root and an empty selection fall through. The default
    /// group and CurrentPBGroup are refused before confirmation. The node's index is read before
    /// removal so a neighbour can be selected afterwards.
    /// </summary>
    private void DeletePhoneBookGroup()
    {
      SelectedNodesCollection selNode = tvAddressFolders.SelectedNodes;
      string key = (selNode != null && selNode.Count > 0) ? selNode[0].Key : GROUP_NODE_KEY;

      string type = key.Substring(0, 2);
      //Only group can't be deleted... root folder can't be deleted
      if (type.ToUpper() == GROUP_TYPE)
      {
        PhoneBookGroup selPBG = GetPhoneBookGroupFromList(selNode[0]);
        if (selPBG != null)
        {
          //Can't delete default
          if (selPBG.PBGFullName.ToUpper() == _defaultPBGroup.PBGFullName.ToUpper())
          {
            MessageBoxEx.ShowErrorMessage(ZALBEREN.Globalization.MessageFactory.GetString("PhoneBookGroup_CannotDeleteDefault"));
            return;
          }

          //Can't delete PBGroup used in FileHistoryDetails
          if (CurrentPBGroup != null && CurrentPBGroup.PBGFullName.ToUpper() == selPBG.PBGFullName.ToUpper())
          {
            MessageBoxEx.ShowErrorMessage(ZALBEREN.Globalization.MessageFactory.GetString("PhoneBookGroup_CannotDeleteInUsed"));
            return;
          }

          DialogResult rs = MessageBoxEx.ShowOKCancelConfirmation(ZALBEREN.Globalization.MessageFactory.GetString("DeleteOfConfirmation_Message_One"));
          if (rs == DialogResult.OK)
          {
            // Captured before removal. Deleting the node at index 2 selects index 1; deleting
            // index 0 selects the root.
            int nodeIdx = tvAddressFolders.Nodes[0].Nodes.IndexOf(selNode[0]);

            // The backing store is updated first, then the in-memory list and the tree, so all
            // three stay in step.
            _phoneBookGroupBC.Delete(selPBG);

            _phoneBookGroups.Remove(selPBG);
            tvAddressFolders.Nodes[0].Nodes.Remove(selNode[0]);

            if (nodeIdx > 0)
            {
              tvAddressFolders.Nodes[0].Nodes[nodeIdx - 1].Selected = true;
            }
            else
            {
              tvAddressFolders.Nodes[0].Selected = true;
            }
            //Active the new PBGroup
            LeftClickNode();
          }
        }
      }
    }
    /// <summary>
    /// Persists the loaded group as the new default and repaints every group icon. Without a loaded
    /// group it does nothing.
    /// </summary>
    private void SetAsDefaultPhoneGroup()
    {
      if (_workingPBGroup != null)
      {
        _defaultPBGroup = _workingPBGroup;
        _phoneBookGroupBC.UpdateDefaultPhoneBookGroup(_defaultPBGroup);
        UpdateDefaultPhoneBookImage();
      }
    }

    /// <summary>
    /// The contact dialog reports back through UpdateAddressContactList in AddNew mode, which
    /// checks duplicates and saves.
    /// </summary>
    private void NewAddressContact()
    {
      AddressContact newContact = new AddressContact();
      ContactView contactView = new ContactView(newContact, EditMode.AddNew);
      contactView.OnUpdateAddressContactList += new UpdateAddressContactListDelegate(UpdateAddressContactList);
      contactView.ShowDialog();
    }
    /// <summary>
    /// Needs both a grid selection and a stored row. Rows that are not bound to an AddressContact
    /// are ignored.
    /// </summary>
    private void EditAddressContact()
    {
      if (gvAddresses.Selected.Rows.Count > 0 && mousedownRow != null)
      {
        AddressContact editContact = mousedownRow.ListObject as AddressContact;
        if (editContact != null)
        {
          ContactView contactView = new ContactView(editContact, EditMode.Edit);
          contactView.OnUpdateAddressContactList += new UpdateAddressContactListDelegate(UpdateAddressContactList);
          contactView.ShowDialog();
        }
      }
    }
    /// <summary>
    /// Copies first, then removes each clipboard contact from the loaded group. The inner break
    /// stops after the first match, which also keeps the list from being modified while it is
    /// enumerated. The group is saved once and reloaded.
    /// </summary>
    private void CutAddressContact()
    {
      CopyAddressContact();

      //Remove Contacts from current list
      foreach (AddressContact toRemove in _contactsClipboard)
      {
        foreach (AddressContact current in _workingPBGroup.AddressContacts)
        {
          if (toRemove.Equals(current))
          {
            _workingPBGroup.AddressContacts.Remove(current);
            break;
          }
        }
      }

      //Update to PhoneBookGroup xml file
      _phoneBookGroupBC.Update(_workingPBGroup);
      //Active the new PBGroup
      LeftClickNode();
    }
    /// <summary>
    /// Replaces the clipboard with references to the selected rows' contact objects, so a later
    /// paste adds those same objects to the target group.
    /// </summary>
    private void CopyAddressContact()
    {
      _contactsClipboard.Clear();
      foreach (UltraGridRow gridRow in gvAddresses.Selected.Rows)
      {
        _contactsClipboard.Add((gridRow.ListObject as AddressContact));
      }
    }
    /// <summary>
    /// Each clipboard contact is added unless the business object reports a duplicate in this
    /// group. In that case an error naming its nickname is shown and the rest continue. The group
    /// is saved once after the loop.
    /// </summary>
    private void PasteAddressContact()
    {
      if (_workingPBGroup != null)
      {
        foreach (AddressContact pasteContact in _contactsClipboard)
        {
          //Check for duplicate
          if (_phoneBookGroupBC.IsDuplicateAddressContacts(pasteContact, _workingPBGroup))
          {
            MessageBoxEx.ShowErrorMessage(string.Format(ZALBEREN.Globalization.MessageFactory.GetString("AddressContact_IsExisted"), pasteContact.NickName));
          }
          else
          {
            _workingPBGroup.AddressContacts.Add(pasteContact);
          }
        }

        //Update to PhoneBookGroup xml file
        _phoneBookGroupBC.Update(_workingPBGroup);
        //Active the new PBGroup
        LeftClickNode();
      }
    }
    /// <summary>
    /// The selected contacts are gathered into a separate list before any deletion. Each
    /// UpdateAddressContactList call reloads the grid, which resets the selection. Every contact
    /// triggers its own save and reload, so deleting three rows writes the group three times.
    /// </summary>
    private void DeleteAddressContact()
    {
      if (gvAddresses.Selected.Rows.Count > 0)
      {
        string confirmMsg = (gvAddresses.Selected.Rows.Count > 1) ? ZALBEREN.Globalization.MessageFactory.GetString("DeleteOfConfirmation_Message_Multi")
          : ZALBEREN.Globalization.MessageFactory.GetString("DeleteOfConfirmation_Message_One");

        DialogResult rs = MessageBoxEx.ShowOKCancelConfirmation(confirmMsg);
        if (rs == DialogResult.OK)
        {
          AddressContact selAddressContact;
          List<AddressContact> selAddressContacts = new List<AddressContact>();
          foreach (UltraGridRow gridRow in gvAddresses.Selected.Rows)
          {
            selAddressContact = gridRow.ListObject as AddressContact;
            if (selAddressContact != null)
            {
              selAddressContacts.Add(selAddressContact);
            }
          }
          foreach (AddressContact deleteContact in selAddressContacts)
          {
            UpdateAddressContactList(EditMode.Delete, deleteContact);
          }
        }
      }
    }

    /// <summary>
    /// Toggles details, copy, cut and delete together. New and paste are left to UpdateMenuEdit.
    /// </summary>
    private void EnableAddressContact(bool canEdit)
    {
      toolbarsManager.Tools["mniContactDetails"].SharedProps.Enabled = canEdit;
      toolbarsManager.Tools["mniCopyContact"].SharedProps.Enabled = canEdit;
      toolbarsManager.Tools["mniCutContact"].SharedProps.Enabled = canEdit;
      toolbarsManager.Tools["mniDeleteContact"].SharedProps.Enabled = canEdit;

      toolbarsManager.Tools["tbiCopyContact"].SharedProps.Enabled = canEdit;
      toolbarsManager.Tools["tbiCutContact"].SharedProps.Enabled = canEdit;
      toolbarsManager.Tools["tbiDeleteContact"].SharedProps.Enabled = canEdit;
    }
    /// <summary>
    /// Selects every row in the grid and enables the same tools that EnableAddressContact controls.
    /// </summary>
    private void SelectAllContacts()
    {
      gvAddresses.Selected.Rows.AddRange((UltraGridRow[])gvAddresses.Rows.All);

      toolbarsManager.Tools["mniContactDetails"].SharedProps.Enabled = true;
      toolbarsManager.Tools["mniCopyContact"].SharedProps.Enabled = true;
      toolbarsManager.Tools["mniCutContact"].SharedProps.Enabled = true;
      toolbarsManager.Tools["mniDeleteContact"].SharedProps.Enabled = true;

      toolbarsManager.Tools["tbiCopyContact"].SharedProps.Enabled = true;
      toolbarsManager.Tools["tbiCutContact"].SharedProps.Enabled = true;
      toolbarsManager.Tools["tbiDeleteContact"].SharedProps.Enabled = true;
    }
    /// <summary>
    /// Also clears the active row, so no row is left as an implicit target for editing.
    /// </summary>
    private void UnselectAllContacts()
    {
      gvAddresses.Selected.Rows.Clear();
      gvAddresses.ActiveRow = null;

      toolbarsManager.Tools["mniContactDetails"].SharedProps.Enabled = false;
      toolbarsManager.Tools["mniCopyContact"].SharedProps.Enabled = false;
      toolbarsManager.Tools["mniCutContact"].SharedProps.Enabled = false;
      toolbarsManager.Tools["mniDeleteContact"].SharedProps.Enabled = false;

      toolbarsManager.Tools["tbiCopyContact"].SharedProps.Enabled = false;
      toolbarsManager.Tools["tbiCutContact"].SharedProps.Enabled = false;
      toolbarsManager.Tools["tbiDeleteContact"].SharedProps.Enabled = false;
    }

    /// <summary>
    /// Follows the View item's check state after the click has toggled it.
    /// </summary>
    private void UpdateStatusBar(ToolClickEventArgs e)
    {
      StateButtonTool stateButtonTool = e.Tool as StateButtonTool;

      if (stateButtonTool.Checked)
      {
        sbStatusBar.Visible = true;
      }
      else
      {
        sbStatusBar.Visible = false;
      }
    }
    #endregion

    /// <summary>
    /// The root node and an empty selection disable every contact tool. On a group, the tools
    /// follow the grid selection, and select-all and unselect-all need at least one row. Paste is
    /// decided last by the clipboard, overriding the earlier settings: with no row selected but two
    /// contacts copied, paste ends up enabled.
    /// </summary>
    private void UpdateMenuEdit()
    {
      SelectedNodesCollection selNode = tvAddressFolders.SelectedNodes;
      string key = (selNode != null && selNode.Count > 0) ? selNode[0].Key : GROUP_NODE_KEY;
      string type = key.Substring(0, 2);

      if (type.ToUpper() == GROUP_TYPE)
      {
        toolbarsManager.Tools["mniNewContact"].SharedProps.Enabled = true;
        toolbarsManager.Tools["tbiNewContact"].SharedProps.Enabled = true;
        toolbarsManager.Tools["mniSetAsDefaultPhonebookGroup"].SharedProps.Enabled = true;
        toolbarsManager.Tools["mniDeletePhonebookGroup"].SharedProps.Enabled = true;

        //Datagrid
        if (gvAddresses.Selected.Rows.Count > 0)
        {
          toolbarsManager.Tools["mniContactDetails"].SharedProps.Enabled = true;
          toolbarsManager.Tools["mniSelectAllContacts"].SharedProps.Enabled = true;
          toolbarsManager.Tools["mniCopyContact"].SharedProps.Enabled = true;
          toolbarsManager.Tools["mniCutContact"].SharedProps.Enabled = true;
          toolbarsManager.Tools["mniDeleteContact"].SharedProps.Enabled = true;
          toolbarsManager.Tools["mniPasteContact"].SharedProps.Enabled = true;

          //tbb
          toolbarsManager.Tools["tbiSelectAllContacts"].SharedProps.Enabled = true;
          toolbarsManager.Tools["tbiUnselectAllContacts"].SharedProps.Enabled = true;
          toolbarsManager.Tools["tbiCopyContact"].SharedProps.Enabled = true;
          toolbarsManager.Tools["tbiCutContact"].SharedProps.Enabled = true;
          toolbarsManager.Tools["tbiDeleteContact"].SharedProps.Enabled = true;
          toolbarsManager.Tools["tbiPasteContact"].SharedProps.Enabled = true;
        }
        else
        {
          toolbarsManager.Tools["mniSelectAllContacts"].SharedProps.Enabled = (gvAddresses.Rows.Count > 0);
          //tbb
          toolbarsManager.Tools["tbiSelectAllContacts"].SharedProps.Enabled = (gvAddresses.Rows.Count > 0);
          toolbarsManager.Tools["tbiUnselectAllContacts"].SharedProps.Enabled = (gvAddresses.Rows.Count > 0);

          toolbarsManager.Tools["mniContactDetails"].SharedProps.Enabled = false;
          toolbarsManager.Tools["mniCopyContact"].SharedProps.Enabled = false;
          toolbarsManager.Tools["mniCutContact"].SharedProps.Enabled = false;
          toolbarsManager.Tools["mniDeleteContact"].SharedProps.Enabled = false;
          toolbarsManager.Tools["mniPasteContact"].SharedProps.Enabled = false;

          //tbb
          toolbarsManager.Tools["tbiCopyContact"].SharedProps.Enabled = false;
          toolbarsManager.Tools["tbiCutContact"].SharedProps.Enabled = false;
          toolbarsManager.Tools["tbiDeleteContact"].SharedProps.Enabled = false;
          toolbarsManager.Tools["tbiPasteContact"].SharedProps.Enabled = false;
        }

        if (_contactsClipboard.Count == 0)
        {
          toolbarsManager.Tools["mniPasteContact"].SharedProps.Enabled = false;
          toolbarsManager.Tools["tbiPasteContact"].SharedProps.Enabled = false;
        }
        else
        {
          toolbarsManager.Tools["mniPasteContact"].SharedProps.Enabled = true;
          toolbarsManager.Tools["tbiPasteContact"].SharedProps.Enabled = true;
        }
      }
      else //Root Folder
      {
        toolbarsManager.Tools["mniNewContact"].SharedProps.Enabled = false;
        toolbarsManager.Tools["mniContactDetails"].SharedProps.Enabled = false;
        toolbarsManager.Tools["mniSetAsDefaultPhonebookGroup"].SharedProps.Enabled = false;
        toolbarsManager.Tools["mniDeletePhonebookGroup"].SharedProps.Enabled = false;

        toolbarsManager.Tools["mniSelectAllContacts"].SharedProps.Enabled = false;
        toolbarsManager.Tools["mniCopyContact"].SharedProps.Enabled = false;
        toolbarsManager.Tools["mniCutContact"].SharedProps.Enabled = false;
        toolbarsManager.Tools["mniDeleteContact"].SharedProps.Enabled = false;
        toolbarsManager.Tools["mniPasteContact"].SharedProps.Enabled = false;

        //tbb
        toolbarsManager.Tools["tbiNewContact"].SharedProps.Enabled = false;
        toolbarsManager.Tools["tbiSelectAllContacts"].SharedProps.Enabled = false;
        toolbarsManager.Tools["tbiUnselectAllContacts"].SharedProps.Enabled = false;
        toolbarsManager.Tools["tbiCopyContact"].SharedProps.Enabled = false;
        toolbarsManager.Tools["tbiCutContact"].SharedProps.Enabled = false;
        toolbarsManager.Tools["tbiDeleteContact"].SharedProps.Enabled = false;
        toolbarsManager.Tools["tbiPasteContact"].SharedProps.Enabled = false;
      }
    }

    /// <summary>
    /// The root node shows a localized prefix followed by the current folder and uses image 0. It
    /// stays expanded so groups are visible at once.
    /// </summary>
    private void BuildRootNode()
    {
      _rootNode = new UltraTreeNode(GROUP_NODE_KEY, ZALBEREN.Globalization.MessageFactory.GetString("PBGroup_Root_Prefix") + " " + _currentPBGFolder);
      _rootNode.Override.NodeAppearance.Image = imageList.Images[0];
      _rootNode.Expanded = true;
      tvAddressFolders.Nodes.Add(_rootNode);
    }
    /// <summary>
    /// Clearing the tree drops any previous selection. Groups come from the business object for the
    /// directory, and each gets image 2 when its full name matches the default (ignoring case),
    /// otherwise image 1. If no groups are found, only the root remains.
    /// </summary>
    private void BuildPhoneBook(string sourceDir)
    {
      //Create Address Folders/Contacts
      tvAddressFolders.Nodes.Clear();
      BuildRootNode();

      _phoneBookGroups = _phoneBookGroupBC.GetByDirectory(sourceDir);
      if (_phoneBookGroups != null && _phoneBookGroups.Count > 0)
      {
        UltraTreeNode addressGroupNode;
        foreach (PhoneBookGroup pbg in _phoneBookGroups)
        {
          addressGroupNode = new UltraTreeNode(GROUP_TYPE + pbg.PBGName, pbg.PBGName);
          if (pbg.PBGFullName.ToUpper() == _defaultPBGroup.PBGFullName.ToUpper())
          {
            addressGroupNode.Override.NodeAppearance.Image = imageList.Images[2];
          }
          else
          {
            addressGroupNode.Override.NodeAppearance.Image = imageList.Images[1];
          }

          _rootNode.Nodes.Add(addressGroupNode);
        }
      }

      tvAddressFolders.Refresh();
    }

    #region Common methodes
    /// <summary>
    /// Normalizes the file's directory the same way dirPBGFolders_Change does, then compares it to
    /// the current folder case-sensitively. A file in "C:\Books" yields "C:\Books\", which matches
    /// a current folder of "C:\Books\".
    /// </summary>
    bool IsNewGroupFolderInActiveFolder(FileInfo newGroupFolder)
    {
      string tmpCurrentGroup = newGroupFolder.DirectoryName;
      tmpCurrentGroup = tmpCurrentGroup.EndsWith("\\") ? tmpCurrentGroup : tmpCurrentGroup + "\\";

      if (tmpCurrentGroup == _currentPBGFolder)
      {
        return true;
      }
      return false;
    }

    /// <summary>
    /// Returns false only when the selected group's file no longer exists; callers use this to skip
    /// the context menu. For the root, the grid is bound to an empty array and group-only tools are
    /// disabled. Column captions are re-applied after every rebind, using band indices in AddRange
    /// order (nickname, name, company, fax), not visible order.
    /// </summary>
    private bool LeftClickNode()
    {
      SelectedNodesCollection selNode = tvAddressFolders.SelectedNodes;
      string key = (selNode != null && selNode.Count > 0) ? selNode[0].Key : GROUP_NODE_KEY;

      string type = key.Substring(0, 2);
      m_loadingData = true;

      if (type.ToUpper() == GROUP_TYPE)
      {
        _workingPBGroup = GetPhoneBookGroupFromList(selNode[0]);
        // The group is looked up by node text, then its file must still exist on disk before
        // searching. Otherwise an error is shown and the grid keeps its previous contents.
        if (File.Exists(_workingPBGroup.PBGFullName))
        {
          this.gvAddresses.DataSource = _phoneBookGroupBC.Search(SolviFen.BusinessEntities.Enum.PhonebookSearchType.SelectAll, string.Empty, _workingPBGroup);
          //default active the first row
          if (gvAddresses.Rows.Count > 0)
          {
            gvAddresses.ActiveRow = gvAddresses.Rows[0];
            gvAddresses.Selected.Rows.Add(gvAddresses.ActiveRow);
          }

          sbStatusBar.Panels[1].Text = ZALBEREN.Globalization.MessageFactory.GetString("Active_PBG_Path") + " " + selNode[0].Text;
          sbStatusBar.Panels[1].ToolTipText = ZALBEREN.Globalization.MessageFactory.GetString("Active_PBG_Path") + " " + selNode[0].Text;
          toolbarsManager.Tools["tbiSelectFolder"].SharedProps.Enabled = true;
        }
        else
        {
          //display an error
          MessageBoxEx.ShowErrorMessage(string.Format(ZALBEREN.Globalization.MessageFactory.GetString("PhoneBookGroup_FileCannotRead"), _workingPBGroup.PBGFullName));
          return false;
        }
      }
      else
      {
        //Root Folder Click
        _workingPBGroup = null;
        // Binding an empty array clears the rows and leaves the grid with no group's contacts.
        this.gvAddresses.DataSource = new AddressContact[0];
        sbStatusBar.Panels[1].Text = string.Empty;
        sbStatusBar.Panels[1].ToolTipText = string.Empty;

        toolbarsManager.Tools["tbiSelectFolder"].SharedProps.Enabled = false;
      }

      UpdateMenuEdit();

      gvAddresses.DisplayLayout.Bands[0].Columns[0].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("Nickname_Caption");
      gvAddresses.DisplayLayout.Bands[0].Columns[1].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("Name_Caption");
      gvAddresses.DisplayLayout.Bands[0].Columns[3].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("FaxNumber_Caption");
      gvAddresses.DisplayLayout.Bands[0].Columns[2].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("Company_Caption");
      m_loadingData = false;

      return true;
    }

    /// <summary>
    /// The group-only context items are hidden on the root node. On a group node, paste is enabled
    /// only when the clipboard holds contacts.
    /// </summary>
    private void SetContextMenuForPBGroup()
    {
      SelectedNodesCollection selNode = tvAddressFolders.SelectedNodes;
      string key = (selNode != null && selNode.Count > 0) ? selNode[0].Key : GROUP_NODE_KEY;
      string type = key.Substring(0, 2);

      if (type.ToUpper() == GROUP_TYPE)
      {
        toolbarsManager.Tools["cmiSetAsDefaultPhonebookGroup"].SharedProps.Visible = true;
        toolbarsManager.Tools["cmiDeletePBGroup"].SharedProps.Visible = true;
        toolbarsManager.Tools["cmiPasteContactPBGroup"].SharedProps.Visible = true;
        toolbarsManager.Tools["cmiNewContactPBGroup"].SharedProps.Visible = true;

        if (_contactsClipboard.Count == 0)
        {
          toolbarsManager.Tools["cmiPasteContactPBGroup"].SharedProps.Enabled = false;
        }
        else
        {
          toolbarsManager.Tools["cmiPasteContactPBGroup"].SharedProps.Enabled = true;
        }
      }
      else
      {
        toolbarsManager.Tools["cmiSetAsDefaultPhonebookGroup"].SharedProps.Visible = false;
        toolbarsManager.Tools["cmiDeletePBGroup"].SharedProps.Visible = false;
        toolbarsManager.Tools["cmiPasteContactPBGroup"].SharedProps.Visible = false;
        toolbarsManager.Tools["cmiNewContactPBGroup"].SharedProps.Visible = false;
      }
    }
    /// <summary>
    /// Enables both paste tools only while the clipboard holds contacts.
    /// </summary>
    private void SetContextMenuForAddressContact()
    {
      if (_contactsClipboard.Count == 0)
      {
        toolbarsManager.Tools["cmiPasteContact"].SharedProps.Enabled = false;
        toolbarsManager.Tools["tbiPasteContact"].SharedProps.Enabled = false;
      }
      else
      {
        toolbarsManager.Tools["cmiPasteContact"].SharedProps.Enabled = true;
        toolbarsManager.Tools["tbiPasteContact"].SharedProps.Enabled = true;
      }
    }

    /// <summary>
    /// Matches a node by exact, case-sensitive text against the group name and loads the first
    /// match. A null group just selects the root without loading it.
    /// </summary>
    private void SetFocusToPhoneBookGroup(PhoneBookGroup pbGroup)
    {
      if (pbGroup != null)
      {
        foreach (UltraTreeNode node in tvAddressFolders.Nodes[0].Nodes)
        {
          if (node.Text == pbGroup.PBGName)
          {
            node.Selected = true;
            LeftClickNode();
            break;
          }
        }
      }
      else
      {
        tvAddressFolders.Nodes[0].Selected = true;
      }
    }
    /// <summary>
    /// Panel 0 shows the active folder; panel 1 is filled by LeftClickNode with the active group.
    /// </summary>
    private void UpdateStatusBarText()
    {
      sbStatusBar.Panels[0].Text = ZALBEREN.Globalization.MessageFactory.GetString("Active_Folder_Path") + " " + _currentPBGFolder;
      sbStatusBar.Panels[0].ToolTipText = ZALBEREN.Globalization.MessageFactory.GetString("Active_Folder_Path") + " " + _currentPBGFolder;
    }

    #endregion

    #region Update Methods
    /// <summary>
    /// Called back by the contact dialog and by DeleteAddressContact. AddNew rejects a duplicate
    /// with a message and returns false without saving. Delete removes the contact; any other mode
    /// leaves the list unchanged and only saves and reloads. After the reload, the row with the
    /// same nickname is reselected. Without a loaded group it returns true and does nothing.
    /// </summary>
    private bool UpdateAddressContactList(EditMode editMode, AddressContact workingContact)
    {
      if (_workingPBGroup != null)
      {
        if (editMode == EditMode.AddNew)
        {
          //Add
          if (_phoneBookGroupBC.IsDuplicateAddressContacts(workingContact, _workingPBGroup))
          {
            MessageBoxEx.ShowErrorMessage(string.Format(ZALBEREN.Globalization.MessageFactory.GetString("AddressContact_IsExisted"), workingContact.NickName));
            return false;
          }

          _workingPBGroup.AddressContacts.Add(workingContact);
        }
        else if (editMode == EditMode.Delete)
        {
          //Delete 
          _workingPBGroup.AddressContacts.Remove(workingContact);
        }

        _phoneBookGroupBC.Update(_workingPBGroup);
        //Active the new PBGroup
        LeftClickNode();

        // LeftClickNode has just selected the first row, so the worked contact is found again by
        // nickname and made the only selection.
        foreach (UltraGridRow row in gvAddresses.Rows)
        {
          if ((row.ListObject as AddressContact).NickName == workingContact.NickName)
          {
            gvAddresses.Selected.Rows.Clear();
            gvAddresses.ActiveRow = row;
            gvAddresses.Selected.Rows.Add(gvAddresses.ActiveRow);
            break;
          }
        }
      }

      return true;
    }

    /// <summary>
    /// Each group node gets image 2 when its text matches the default group name ignoring case,
    /// otherwise image 1. A previous default therefore loses its icon.
    /// </summary>
    private void UpdateDefaultPhoneBookImage()
    {
      foreach (UltraTreeNode node in tvAddressFolders.Nodes[0].Nodes)
      {
        if (node.Text.ToUpper() == _defaultPBGroup.PBGName.ToUpper())
        {
          node.Override.NodeAppearance.Image = imageList.Images[2];
        }
        else
        {
          node.Override.NodeAppearance.Image = imageList.Images[1];
        }
      }
      tvAddressFolders.Refresh();
    }
    #endregion

    /// <summary>
    /// Returns the first group whose name equals the node text exactly, or null when there is none.
    /// </summary>
    private PhoneBookGroup GetPhoneBookGroupFromList(UltraTreeNode node)
    {
      foreach (PhoneBookGroup pbg in _phoneBookGroups)
      {
        if (pbg.PBGName == node.Text)
        {
          return pbg;
        }
      }

      return null;
    }
    #endregion

    #region "Save and reload the form's position, size and state"
    /// <summary>
    /// The grid layout is always saved. Bounds are written only in the normal state, so a maximized
    /// or minimized window does not overwrite the restored size. The state is stored as its integer
    /// value.
    /// </summary>
    protected override void SaveFormState()
    {
      gvAddresses.SaveLayout();
      //Save the form's position, size, and state
      if (WindowState == FormWindowState.Normal)
      {
        SyriRia.RegEdit.SaveSetting(KEY, "Left", this.Left);
        SyriRia.RegEdit.SaveSetting(KEY, "Top", this.Top);
        SyriRia.RegEdit.SaveSetting(KEY, "Width", this.Width);
        SyriRia.RegEdit.SaveSetting(KEY, "Height", this.Height);
      }
      SyriRia.RegEdit.SaveSetting(KEY, "State", (int)WindowState);
    }
    /// <summary>
    /// Without saved values, the window opens at 200,150 with size 958×517 in the normal state.
    /// </summary>
    protected override void LoadFormState()
    {
      // Retrieve the form's last position, size, and state
      Left = SyriRia.RegEdit.GetSetting(KEY, "Left", 200);
      Top = SyriRia.RegEdit.GetSetting(KEY, "Top", 150);
      Width = SyriRia.RegEdit.GetSetting(KEY, "Width", 958);
      Height = SyriRia.RegEdit.GetSetting(KEY, "Height", 517);
      WindowState = (FormWindowState)SyriRia.RegEdit.GetSetting(KEY, "State", (int)FormWindowState.Normal);
    }
    #endregion
    /// <summary>
    /// Saves the column layout when the user moves a column, but not while LeftClickNode is
    /// rebinding.
    /// </summary>
    private void gvAddresses_AfterColPosChanged(object sender, AfterColPosChangedEventArgs e)
    {
      if (!m_loadingData)
        gvAddresses.SaveLayout();
    }
    /// <summary>
    /// KeyPreview is on, so F1 and F2 reach this handler from any child control. The key name, "F1"
    /// or "F2", is passed to the help call and the key is marked handled.
    /// </summary>
    private void LocalPhoneBookView_KeyUp(object sender, KeyEventArgs e)
    {
      if (e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
      {
        string strKey = e.KeyCode.ToString();
        SyriRia.HelpFile.GetHelp(this, "14", "", strKey);
        e.Handled = true;
      }
    }

    #region Windows Form Designer generated code

    /// <summary>
    /// Holds the components created with it, such as the grid, image list and managers, so Dispose
    /// can release them together.
    /// </summary>
    private System.ComponentModel.IContainer components = null;
    private Infragistics.Win.UltraWinTree.UltraTree tvAddressFolders;
    private Infragistics.Win.Misc.UltraGroupBox gbPhonebookGroups;
    private Infragistics.Win.UltraWinStatusBar.UltraStatusBar sbStatusBar;
    private Microsoft.VisualBasic.Compatibility.VB6.DriveListBox drvPBGFolders;
    private Microsoft.VisualBasic.Compatibility.VB6.DirListBox dirPBGFolders;
    private ZALBEREN.CustomControls.UltraGridCustom gvAddresses;
    private System.Windows.Forms.ImageList imageList;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
    private System.Windows.Forms.Panel LocalPhoneBookView_Fill_Panel;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _LocalPhoneBookView_Toolbars_Dock_Area_Left;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _LocalPhoneBookView_Toolbars_Dock_Area_Right;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _LocalPhoneBookView_Toolbars_Dock_Area_Top;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _LocalPhoneBookView_Toolbars_Dock_Area_Bottom;
    private Infragistics.Win.Misc.UltraGroupBox gbDrive;
    private Infragistics.Win.UltraWinToolTip.UltraToolTipManager ultraToolTipManager;
    private Infragistics.Win.UltraWinDock.AutoHideControl _LocalPhoneBookViewAutoHideControl;
    private Infragistics.Win.UltraWinDock.UltraDockManager ultraDockManager;
    private Infragistics.Win.UltraWinDock.WindowDockingArea windowDockingArea1;
    private Infragistics.Win.UltraWinDock.DockableWindow dockableWindow1;
    private Infragistics.Win.UltraWinDock.DockableWindow dockableWindow2;
    private Infragistics.Win.UltraWinDock.UnpinnedTabArea _LocalPhoneBookViewUnpinnedTabAreaBottom;
    private Infragistics.Win.UltraWinDock.UnpinnedTabArea _LocalPhoneBookViewUnpinnedTabAreaTop;
    private Infragistics.Win.UltraWinDock.UnpinnedTabArea _LocalPhoneBookViewUnpinnedTabAreaRight;
    private Infragistics.Win.UltraWinDock.UnpinnedTabArea _LocalPhoneBookViewUnpinnedTabAreaLeft;

    /// <summary>
    /// Releases the contained components only on an explicit dispose, then lets the base form
    /// finish.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Builds all controls: the grid band with six columns (tag and id hidden), four toolbars, and
    /// the docked drive picker and group tree on the left. Each tool appears twice, as an instance
    /// placed on a toolbar or menu and as a shared definition in toolbarsManager.Tools with
    /// caption, image and shortcut. Lookups by key reach the shared definition, so SharedProps
    /// changes affect every placement. The image list indices used elsewhere are 0 for root, 1 for
    /// group and 2 for default.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel1 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
      Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel2 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
      Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("AddressContact", -1);
      Infragistics.Win.UltraWinGrid.UltraGridColumn colNickName = new Infragistics.Win.UltraWinGrid.UltraGridColumn(ADDRBK_NICKNAME);
      Infragistics.Win.UltraWinGrid.UltraGridColumn colName = new Infragistics.Win.UltraWinGrid.UltraGridColumn(ADDRBK_NAME);
      Infragistics.Win.UltraWinGrid.UltraGridColumn colCompany = new Infragistics.Win.UltraWinGrid.UltraGridColumn(ADDRBK_COMPANY);
      Infragistics.Win.UltraWinGrid.UltraGridColumn colFaxNo = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FaxNo");
      Infragistics.Win.UltraWinGrid.UltraGridColumn colTag = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Tag");
      Infragistics.Win.UltraWinGrid.UltraGridColumn colId = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Id", 0);
      Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LocalPhoneBookView));
      Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mnLocalPhonebook");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnEdit");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnView");
      Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar2 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("contextMenuPBGroup");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("cmPBGroup");
      Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar3 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("contextMenuAddressContact");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("cmAddressContact");
      Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar4 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbLocalPhoneBook");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiNewContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCutContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCopyContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPasteContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSelectAllContacts");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiUnselectAllContacts");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSelectFolder");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniNewPhonebookGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnEdit");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniNewContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniContactDetails");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSetAsDefaultPhonebookGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCutContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCopyContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPasteContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeleteContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeletePhonebookGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSelectAllContacts");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnView");
      Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniStatusBar", "");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniNewPhonebookGroup");
      Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
      Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniNewContact");
      Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniContactDetails");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSetAsDefaultPhonebookGroup");
      Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCutContact");
      Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCopyContact");
      Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPasteContact");
      Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeleteContact");
      Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool29 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDeletePhonebookGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool30 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSelectAllContacts");
      Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniStatusBar", "");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool9 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("cmPBGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool31 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiSetAsDefaultPhonebookGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool32 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiNewContactPBGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool33 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiNewPhonebookGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool34 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiPasteContactPBGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool35 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiDeletePBGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool36 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiSetAsDefaultPhonebookGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool37 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiNewContactPBGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool38 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiNewPhonebookGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool39 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiDeletePBGroup");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool40 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiPasteContactPBGroup");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool10 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("cmAddressContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool41 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiContactDetails");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool42 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiNewContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool43 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiCutContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool44 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiCopyContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool45 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiPasteContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool46 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiDeleteContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool47 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiContactDetails");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool48 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiNewContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool49 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiCutContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool50 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiCopyContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool51 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiPasteContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool52 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiDeleteContact");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool53 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiNewContact");
      Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool54 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCutContact");
      Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool55 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCopyContact");
      Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool56 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPasteContact");
      Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool57 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteContact");
      Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool58 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSelectAllContacts");
      Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool59 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiUnselectAllContacts");
      Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool60 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSelectFolder");
      Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinDock.DockAreaPane dockAreaPane1 = new Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedLeft, new System.Guid("29849687-a26a-450a-b168-78fb59eb8a5a"));
      Infragistics.Win.UltraWinDock.DockableControlPane dockableControlPane1 = new Infragistics.Win.UltraWinDock.DockableControlPane(new System.Guid("4d94380e-cda8-42cc-a0be-ccbd7b38a614"), new System.Guid("00000000-0000-0000-0000-000000000000"), -1, new System.Guid("29849687-a26a-450a-b168-78fb59eb8a5a"), -1);
      Infragistics.Win.UltraWinDock.DockableControlPane dockableControlPane2 = new Infragistics.Win.UltraWinDock.DockableControlPane(new System.Guid("0cfb96bd-1ef0-4fd9-8e42-f713066e50af"), new System.Guid("00000000-0000-0000-0000-000000000000"), -1, new System.Guid("29849687-a26a-450a-b168-78fb59eb8a5a"), -1);
      this.gbDrive = new Infragistics.Win.Misc.UltraGroupBox();
      this.drvPBGFolders = new Microsoft.VisualBasic.Compatibility.VB6.DriveListBox();
      this.dirPBGFolders = new Microsoft.VisualBasic.Compatibility.VB6.DirListBox();
      this.gbPhonebookGroups = new Infragistics.Win.Misc.UltraGroupBox();
      this.tvAddressFolders = new Infragistics.Win.UltraWinTree.UltraTree();
      this.sbStatusBar = new Infragistics.Win.UltraWinStatusBar.UltraStatusBar();
      this.gvAddresses = new ZALBEREN.CustomControls.UltraGridCustom(this.components);
      this.imageList = new System.Windows.Forms.ImageList(this.components);
      this.LocalPhoneBookView_Fill_Panel = new System.Windows.Forms.Panel();
      this._LocalPhoneBookView_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
      this._LocalPhoneBookView_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this._LocalPhoneBookView_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this._LocalPhoneBookView_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this.ultraToolTipManager = new Infragistics.Win.UltraWinToolTip.UltraToolTipManager(this.components);
      this.ultraDockManager = new Infragistics.Win.UltraWinDock.UltraDockManager(this.components);
      this._LocalPhoneBookViewUnpinnedTabAreaLeft = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
      this._LocalPhoneBookViewUnpinnedTabAreaRight = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
      this._LocalPhoneBookViewUnpinnedTabAreaTop = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
      this._LocalPhoneBookViewUnpinnedTabAreaBottom = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
      this._LocalPhoneBookViewAutoHideControl = new Infragistics.Win.UltraWinDock.AutoHideControl();
      this.windowDockingArea1 = new Infragistics.Win.UltraWinDock.WindowDockingArea();
      this.dockableWindow1 = new Infragistics.Win.UltraWinDock.DockableWindow();
      this.dockableWindow2 = new Infragistics.Win.UltraWinDock.DockableWindow();
      ((System.ComponentModel.ISupportInitialize)(this.gbDrive)).BeginInit();
      this.gbDrive.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.gbPhonebookGroups)).BeginInit();
      this.gbPhonebookGroups.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.tvAddressFolders)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.gvAddresses)).BeginInit();
      this.LocalPhoneBookView_Fill_Panel.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraDockManager)).BeginInit();
      this.windowDockingArea1.SuspendLayout();
      this.dockableWindow1.SuspendLayout();
      this.dockableWindow2.SuspendLayout();
      this.SuspendLayout();
      // 
      // gbDrive
      // 
      this.gbDrive.Controls.Add(this.drvPBGFolders);
      this.gbDrive.Controls.Add(this.dirPBGFolders);
      this.gbDrive.Location = new System.Drawing.Point(0, 0);
      this.gbDrive.Name = "gbDrive";
      this.gbDrive.Size = new System.Drawing.Size(208, 208);
      this.gbDrive.TabIndex = 18;
      // 
      // drvPBGFolders
      // 
      this.drvPBGFolders.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
      this.drvPBGFolders.FormattingEnabled = true;
      this.drvPBGFolders.Location = new System.Drawing.Point(3, 6);
      this.drvPBGFolders.Name = "drvPBGFolders";
      this.drvPBGFolders.Size = new System.Drawing.Size(202, 21);
      this.drvPBGFolders.TabIndex = 13;
      this.drvPBGFolders.SelectedIndexChanged += new System.EventHandler(this.drvPBGFolders_SelectedIndexChanged);
      // 
      // dirPBGFolders
      // 
      this.dirPBGFolders.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
      this.dirPBGFolders.FormattingEnabled = true;
      this.dirPBGFolders.IntegralHeight = false;
      this.dirPBGFolders.Location = new System.Drawing.Point(3, 31);
      this.dirPBGFolders.Name = "dirPBGFolders";
      this.dirPBGFolders.Size = new System.Drawing.Size(202, 159);
      this.dirPBGFolders.TabIndex = 14;
      this.dirPBGFolders.Change += new System.EventHandler(this.dirPBGFolders_Change);
      // 
      // gbPhonebookGroups
      // 
      this.gbPhonebookGroups.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
      this.gbPhonebookGroups.Controls.Add(this.tvAddressFolders);
      this.gbPhonebookGroups.Location = new System.Drawing.Point(0, 0);
      this.gbPhonebookGroups.Name = "gbPhonebookGroups";
      this.gbPhonebookGroups.Size = new System.Drawing.Size(208, 317);
      this.gbPhonebookGroups.TabIndex = 5;
      this.gbPhonebookGroups.Text = "Phonebook Groups";
      // 
      // tvAddressFolders
      // 
      this.tvAddressFolders.BorderStyle = Infragistics.Win.UIElementBorderStyle.Inset;
      this.tvAddressFolders.DisplayStyle = Infragistics.Win.UltraWinTree.UltraTreeDisplayStyle.WindowsVista;
      this.tvAddressFolders.Dock = System.Windows.Forms.DockStyle.Fill;
      this.tvAddressFolders.HideSelection = false;
      this.tvAddressFolders.Location = new System.Drawing.Point(3, 16);
      this.tvAddressFolders.Margin = new System.Windows.Forms.Padding(3, 10, 3, 3);
      this.tvAddressFolders.Name = "tvAddressFolders";
      this.tvAddressFolders.Size = new System.Drawing.Size(202, 298);
      this.tvAddressFolders.TabIndex = 4;
      this.tvAddressFolders.KeyUp += new System.Windows.Forms.KeyEventHandler(this.tvAddressFolders_KeyUp);
      this.tvAddressFolders.MouseUp += new System.Windows.Forms.MouseEventHandler(this.tvAddressFolders_MouseUp);
      this.tvAddressFolders.DoubleClick += new System.EventHandler(this.tvAddressFolders_DoubleClick);
      this.tvAddressFolders.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.tvAddressFolders_MouseEnterElement);
      // 
      // sbStatusBar
      // 
      this.sbStatusBar.BorderStyle = Infragistics.Win.UIElementBorderStyle.Raised;
      this.sbStatusBar.BorderStylePanel = Infragistics.Win.UIElementBorderStyle.Raised;
      this.sbStatusBar.Location = new System.Drawing.Point(0, 594);
      this.sbStatusBar.Name = "sbStatusBar";
      ultraStatusPanel1.BorderStyle = Infragistics.Win.UIElementBorderStyle.Inset;
      ultraStatusPanel1.Width = 500;
      ultraStatusPanel2.BorderStyle = Infragistics.Win.UIElementBorderStyle.Inset;
      ultraStatusPanel2.Width = 300;
      this.sbStatusBar.Panels.AddRange(new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel[] {
            ultraStatusPanel1,
            ultraStatusPanel2});
      this.sbStatusBar.Size = new System.Drawing.Size(784, 23);
      this.sbStatusBar.TabIndex = 12;
      this.sbStatusBar.Text = "Path";
      // 
      // gvAddresses
      // 
      appearance1.BackColor = System.Drawing.SystemColors.Window;
      appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
      this.gvAddresses.DisplayLayout.Appearance = appearance1;
      this.gvAddresses.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
      colNickName.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
      colNickName.Header.Caption = "Nickname";
      colNickName.Header.VisiblePosition = 0;
      colNickName.MinWidth = 25;
      colNickName.Width = 76;
      colName.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
      colName.Header.VisiblePosition = 1;
      colName.Width = 220;
      colCompany.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
      colCompany.Header.VisiblePosition = 3;
      colCompany.Width = 154;
      colFaxNo.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
      colFaxNo.Header.Caption = "Fax QQQ444 Number";
      colFaxNo.Header.VisiblePosition = 2;
      colFaxNo.Width = 100;
      colTag.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
      colTag.Header.VisiblePosition = 4;
      colTag.Hidden = true;
      colId.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
      colId.Header.VisiblePosition = 5;
      colId.Hidden = true;
      colId.Width = 96;
      ultraGridBand1.Columns.AddRange(new object[] {
            colNickName,
            colName,
            colCompany,
            colFaxNo,
            colTag,
            colId});
      this.gvAddresses.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
      this.gvAddresses.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
      this.gvAddresses.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
      appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
      appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
      appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
      appearance2.BorderColor = System.Drawing.SystemColors.Window;
      this.gvAddresses.DisplayLayout.GroupByBox.Appearance = appearance2;
      appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
      this.gvAddresses.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
      this.gvAddresses.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
      appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
      appearance4.BackColor2 = System.Drawing.SystemColors.Control;
      appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
      appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
      this.gvAddresses.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
      appearance5.BackColor = System.Drawing.SystemColors.Window;
      appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
      this.gvAddresses.DisplayLayout.Override.ActiveCellAppearance = appearance5;
      this.gvAddresses.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
      this.gvAddresses.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
      this.gvAddresses.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
      appearance6.BackColor = System.Drawing.SystemColors.Window;
      this.gvAddresses.DisplayLayout.Override.CardAreaAppearance = appearance6;
      appearance7.BorderColor = System.Drawing.Color.Silver;
      appearance7.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
      this.gvAddresses.DisplayLayout.Override.CellAppearance = appearance7;
      this.gvAddresses.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
      this.gvAddresses.DisplayLayout.Override.CellPadding = 0;
      this.gvAddresses.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand;
      this.gvAddresses.DisplayLayout.Override.FilterOperandStyle = Infragistics.Win.UltraWinGrid.FilterOperandStyle.DropDownList;
      this.gvAddresses.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;
      appearance8.BackColor = System.Drawing.SystemColors.Control;
      appearance8.BackColor2 = System.Drawing.SystemColors.ControlDark;
      appearance8.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
      appearance8.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
      appearance8.BorderColor = System.Drawing.SystemColors.Window;
      this.gvAddresses.DisplayLayout.Override.GroupByRowAppearance = appearance8;
      appearance9.TextHAlignAsString = "Left";
      this.gvAddresses.DisplayLayout.Override.HeaderAppearance = appearance9;
      this.gvAddresses.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
      this.gvAddresses.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
      appearance10.BackColor = System.Drawing.SystemColors.Window;
      appearance10.BorderColor = System.Drawing.Color.Silver;
      this.gvAddresses.DisplayLayout.Override.RowAppearance = appearance10;
      this.gvAddresses.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButton;
      this.gvAddresses.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
      this.gvAddresses.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
      this.gvAddresses.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
      this.gvAddresses.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended;
      appearance11.BackColor = System.Drawing.SystemColors.ControlLight;
      this.gvAddresses.DisplayLayout.Override.TemplateAddRowAppearance = appearance11;
      this.gvAddresses.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
      this.gvAddresses.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
      this.gvAddresses.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControl;
      this.gvAddresses.Dock = System.Windows.Forms.DockStyle.Fill;
      this.gvAddresses.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.gvAddresses.HideGroupPanel = false;
      this.gvAddresses.LayoutFile = "LocalPhoneBookView.gvAddress.xml";
      this.gvAddresses.Location = new System.Drawing.Point(0, 0);
      this.gvAddresses.Name = "gvAddresses";
      this.gvAddresses.Size = new System.Drawing.Size(571, 530);
      this.gvAddresses.TabIndex = 17;
      this.gvAddresses.AfterColPosChanged += new Infragistics.Win.UltraWinGrid.AfterColPosChangedEventHandler(this.gvAddresses_AfterColPosChanged);
      this.gvAddresses.DoubleClickRow += new Infragistics.Win.UltraWinGrid.DoubleClickRowEventHandler(this.gvAddresses_DoubleClickRow);
      this.gvAddresses.ClickCell += new Infragistics.Win.UltraWinGrid.ClickCellEventHandler(this.gvAddresses_ClickCell);
      this.gvAddresses.MouseUp += new System.Windows.Forms.MouseEventHandler(this.gvAddresses_MouseUp);
      this.gvAddresses.AfterRowActivate += new System.EventHandler(this.gvAddresses_AfterRowActivate);
      this.gvAddresses.KeyUp += new System.Windows.Forms.KeyEventHandler(this.gvAddresses_KeyUp);
      // 
      // imageList
      // 
      this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
      this.imageList.TransparentColor = System.Drawing.Color.Transparent;
      this.imageList.Images.SetKeyName(0, "Folder (Adorner Inside) Books16.png");
      this.imageList.Images.SetKeyName(1, "TelephoneSearch24.png");
      this.imageList.Images.SetKeyName(2, "tbbtnSave.png");
      // 
      // LocalPhoneBookView_Fill_Panel
      // 
      this.LocalPhoneBookView_Fill_Panel.Controls.Add(this.gvAddresses);
      this.LocalPhoneBookView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
      this.LocalPhoneBookView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
      this.LocalPhoneBookView_Fill_Panel.Location = new System.Drawing.Point(213, 64);
      this.LocalPhoneBookView_Fill_Panel.Name = "LocalPhoneBookView_Fill_Panel";
      this.LocalPhoneBookView_Fill_Panel.Size = new System.Drawing.Size(571, 530);
      this.LocalPhoneBookView_Fill_Panel.TabIndex = 13;
      // 
      // _LocalPhoneBookView_Toolbars_Dock_Area_Left
      // 
      this._LocalPhoneBookView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 64);
      this._LocalPhoneBookView_Toolbars_Dock_Area_Left.Name = "_LocalPhoneBookView_Toolbars_Dock_Area_Left";
      this._LocalPhoneBookView_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 530);
      this._LocalPhoneBookView_Toolbars_Dock_Area_Left.ToolbarsManager = this.toolbarsManager;
      // 
      // toolbarsManager
      // 
      this.toolbarsManager.DesignerFlags = 1;
      this.toolbarsManager.DockWithinContainer = this;
      this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
      this.toolbarsManager.LockToolbars = true;
      this.toolbarsManager.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
      this.toolbarsManager.ShowFullMenusDelay = 500;
      this.toolbarsManager.ShowQuickCustomizeButton = false;
      ultraToolbar1.DockedColumn = 0;
      ultraToolbar1.DockedRow = 0;
      ultraToolbar1.FloatingSize = new System.Drawing.Size(107, 44);
      ultraToolbar1.IsMainMenuBar = true;
      ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1,
            popupMenuTool2,
            popupMenuTool3});
      ultraToolbar1.Text = "mnLocalPhonebook";
      ultraToolbar2.DockedColumn = 0;
      ultraToolbar2.DockedRow = 1;
      ultraToolbar2.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool4});
      ultraToolbar2.ShowInToolbarList = false;
      ultraToolbar2.Text = "contextMenuPBGroup";
      ultraToolbar2.Visible = false;
      ultraToolbar3.DockedColumn = 0;
      ultraToolbar3.DockedRow = 1;
      ultraToolbar3.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool5});
      ultraToolbar3.ShowInToolbarList = false;
      ultraToolbar3.Text = "contextMenuAddressContact";
      ultraToolbar3.Visible = false;
      ultraToolbar4.DockedColumn = 0;
      ultraToolbar4.DockedRow = 1;
      buttonTool6.InstanceProps.IsFirstInGroup = true;
      buttonTool8.InstanceProps.IsFirstInGroup = true;
      ultraToolbar4.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            buttonTool6,
            buttonTool7,
            buttonTool8});
      ultraToolbar4.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
      ultraToolbar4.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
      ultraToolbar4.Settings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.None;
      ultraToolbar4.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
      ultraToolbar4.ShowInToolbarList = false;
      ultraToolbar4.Text = "tbLocalPhoneBook";
      this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1,
            ultraToolbar2,
            ultraToolbar3,
            ultraToolbar4});
      this.toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
      this.toolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
      popupMenuTool6.SharedPropsInternal.Caption = "&File";
      buttonTool10.InstanceProps.IsFirstInGroup = true;
      popupMenuTool6.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool9,
            buttonTool10});
      popupMenuTool7.SharedPropsInternal.Caption = "&Edit";
      buttonTool13.InstanceProps.IsFirstInGroup = true;
      buttonTool14.InstanceProps.IsFirstInGroup = true;
      buttonTool18.InstanceProps.IsFirstInGroup = true;
      buttonTool19.InstanceProps.IsFirstInGroup = true;
      popupMenuTool7.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool11,
            buttonTool12,
            buttonTool13,
            buttonTool14,
            buttonTool15,
            buttonTool16,
            buttonTool17,
            buttonTool18,
            buttonTool19});
      popupMenuTool8.SharedPropsInternal.Caption = "&View";
      stateButtonTool1.Checked = true;
      popupMenuTool8.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            stateButtonTool1});
      appearance12.Image = global::SolviFen.Presentation.Properties.Resources.PhoneBook24;
      buttonTool20.SharedPropsInternal.AppearancesSmall.Appearance = appearance12;
      buttonTool20.SharedPropsInternal.Caption = "New Phonebook Group";
      buttonTool20.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlN;
      appearance13.Image = global::SolviFen.Presentation.Properties.Resources.Exit16;
      buttonTool21.SharedPropsInternal.AppearancesSmall.Appearance = appearance13;
      buttonTool21.SharedPropsInternal.Caption = "Exit";
      appearance14.Image = global::SolviFen.Presentation.Properties.Resources.New16;
      buttonTool22.SharedPropsInternal.AppearancesSmall.Appearance = appearance14;
      buttonTool22.SharedPropsInternal.Caption = "New Contact";
      buttonTool23.SharedPropsInternal.Caption = "Contact Details";
      appearance15.Image = global::SolviFen.Presentation.Properties.Resources.OK16;
      buttonTool24.SharedPropsInternal.AppearancesSmall.Appearance = appearance15;
      buttonTool24.SharedPropsInternal.Caption = "Set As Default Phonebook Group";
      appearance16.Image = global::SolviFen.Presentation.Properties.Resources.Cut16;
      buttonTool25.SharedPropsInternal.AppearancesSmall.Appearance = appearance16;
      buttonTool25.SharedPropsInternal.Caption = "Cut Contact";
      buttonTool25.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlX;
      appearance17.Image = global::SolviFen.Presentation.Properties.Resources.Copy16;
      buttonTool26.SharedPropsInternal.AppearancesSmall.Appearance = appearance17;
      buttonTool26.SharedPropsInternal.Caption = "Copy Contact";
      buttonTool26.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlC;
      appearance18.Image = global::SolviFen.Presentation.Properties.Resources.Paste16;
      buttonTool27.SharedPropsInternal.AppearancesSmall.Appearance = appearance18;
      buttonTool27.SharedPropsInternal.Caption = "Paste Contact";
      buttonTool27.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlV;
      appearance19.Image = global::SolviFen.Presentation.Properties.Resources.Delete16;
      buttonTool28.SharedPropsInternal.AppearancesSmall.Appearance = appearance19;
      buttonTool28.SharedPropsInternal.Caption = "Delete Contact";
      buttonTool29.SharedPropsInternal.Caption = "Delete Phonebook Group";
      appearance20.Image = global::SolviFen.Presentation.Properties.Resources.SelectAllMessagesButton;
      buttonTool30.SharedPropsInternal.AppearancesSmall.Appearance = appearance20;
      buttonTool30.SharedPropsInternal.Caption = "Select All Contacts";
      buttonTool30.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlA;
      stateButtonTool2.Checked = true;
      stateButtonTool2.SharedPropsInternal.Caption = "Status Bar";
      popupMenuTool9.SharedPropsInternal.Caption = "cmPBGroup";
      buttonTool32.InstanceProps.IsFirstInGroup = true;
      buttonTool33.InstanceProps.IsFirstInGroup = true;
      buttonTool34.InstanceProps.IsFirstInGroup = true;
      popupMenuTool9.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool31,
            buttonTool32,
            buttonTool33,
            buttonTool34,
            buttonTool35});
      buttonTool36.SharedPropsInternal.Caption = "Set As Default Phonebook Group";
      buttonTool37.SharedPropsInternal.Caption = "New Contact";
      buttonTool38.SharedPropsInternal.Caption = "New Phonebook Group";
      buttonTool39.SharedPropsInternal.Caption = "Delete";
      buttonTool40.SharedPropsInternal.Caption = "Paste";
      popupMenuTool10.SharedPropsInternal.Caption = "cmAddressContact";
      buttonTool42.InstanceProps.IsFirstInGroup = true;
      buttonTool43.InstanceProps.IsFirstInGroup = true;
      popupMenuTool10.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool41,
            buttonTool42,
            buttonTool43,
            buttonTool44,
            buttonTool45,
            buttonTool46});
      buttonTool47.SharedPropsInternal.Caption = "Edit Contact Details";
      buttonTool48.SharedPropsInternal.Caption = "New Contact";
      buttonTool49.SharedPropsInternal.Caption = "Cut";
      buttonTool50.SharedPropsInternal.Caption = "Copy";
      buttonTool51.SharedPropsInternal.Caption = "Paste";
      buttonTool52.SharedPropsInternal.Caption = "Delete";
      appearance21.Image = global::SolviFen.Presentation.Properties.Resources.New24;
      buttonTool53.SharedPropsInternal.AppearancesLarge.Appearance = appearance21;
      buttonTool53.SharedPropsInternal.Caption = "New Contact";
      appearance22.Image = global::SolviFen.Presentation.Properties.Resources.Cut24;
      buttonTool54.SharedPropsInternal.AppearancesLarge.Appearance = appearance22;
      buttonTool54.SharedPropsInternal.Caption = "Cut Contact";
      appearance23.Image = global::SolviFen.Presentation.Properties.Resources.Copy24;
      buttonTool55.SharedPropsInternal.AppearancesLarge.Appearance = appearance23;
      buttonTool55.SharedPropsInternal.Caption = "Copy Contact";
      appearance24.Image = global::SolviFen.Presentation.Properties.Resources.Paste24;
      buttonTool56.SharedPropsInternal.AppearancesLarge.Appearance = appearance24;
      buttonTool56.SharedPropsInternal.Caption = "Paste Contact";
      appearance25.Image = global::SolviFen.Presentation.Properties.Resources.Delete24;
      buttonTool57.SharedPropsInternal.AppearancesLarge.Appearance = appearance25;
      buttonTool57.SharedPropsInternal.Caption = "Delete Contact";
      appearance26.Image = global::SolviFen.Presentation.Properties.Resources.SelectAllMessagesButton;
      buttonTool58.SharedPropsInternal.AppearancesLarge.Appearance = appearance26;
      buttonTool58.SharedPropsInternal.Caption = "Select All Contacts";
      appearance27.Image = global::SolviFen.Presentation.Properties.Resources.UnselectAllMessagesButton;
      buttonTool59.SharedPropsInternal.AppearancesLarge.Appearance = appearance27;
      buttonTool59.SharedPropsInternal.Caption = "Unselect All Contacts";
      appearance28.Image = global::SolviFen.Presentation.Properties.Resources.FolderForward24;
      buttonTool60.SharedPropsInternal.AppearancesLarge.Appearance = appearance28;
      buttonTool60.SharedPropsInternal.Caption = "Select Phonebook Group";
      this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool6,
            popupMenuTool7,
            popupMenuTool8,
            buttonTool20,
            buttonTool21,
            buttonTool22,
            buttonTool23,
            buttonTool24,
            buttonTool25,
            buttonTool26,
            buttonTool27,
            buttonTool28,
            buttonTool29,
            buttonTool30,
            stateButtonTool2,
            popupMenuTool9,
            buttonTool36,
            buttonTool37,
            buttonTool38,
            buttonTool39,
            buttonTool40,
            popupMenuTool10,
            buttonTool47,
            buttonTool48,
            buttonTool49,
            buttonTool50,
            buttonTool51,
            buttonTool52,
            buttonTool53,
            buttonTool54,
            buttonTool55,
            buttonTool56,
            buttonTool57,
            buttonTool58,
            buttonTool59,
            buttonTool60});
      this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
      this.toolbarsManager.BeforeToolDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventHandler(this.toolbarsManager_BeforeToolDropdown);
      // 
      // _LocalPhoneBookView_Toolbars_Dock_Area_Right
      // 
      this._LocalPhoneBookView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(784, 64);
      this._LocalPhoneBookView_Toolbars_Dock_Area_Right.Name = "_LocalPhoneBookView_Toolbars_Dock_Area_Right";
      this._LocalPhoneBookView_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 530);
      this._LocalPhoneBookView_Toolbars_Dock_Area_Right.ToolbarsManager = this.toolbarsManager;
      // 
      // _LocalPhoneBookView_Toolbars_Dock_Area_Top
      // 
      this._LocalPhoneBookView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
      this._LocalPhoneBookView_Toolbars_Dock_Area_Top.Name = "_LocalPhoneBookView_Toolbars_Dock_Area_Top";
      this._LocalPhoneBookView_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(784, 64);
      this._LocalPhoneBookView_Toolbars_Dock_Area_Top.ToolbarsManager = this.toolbarsManager;
      // 
      // _LocalPhoneBookView_Toolbars_Dock_Area_Bottom
      // 
      this._LocalPhoneBookView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
      this._LocalPhoneBookView_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 594);
      this._LocalPhoneBookView_Toolbars_Dock_Area_Bottom.Name = "_LocalPhoneBookView_Toolbars_Dock_Area_Bottom";
      this._LocalPhoneBookView_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(784, 0);
      this._LocalPhoneBookView_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.toolbarsManager;
      // 
      // ultraToolTipManager
      // 
      this.ultraToolTipManager.ContainingControl = this;
      this.ultraToolTipManager.DisplayStyle = Infragistics.Win.ToolTipDisplayStyle.Standard;
      // 
      // ultraDockManager
      // 
      this.ultraDockManager.CaptionButtonAlignment = Infragistics.Win.UltraWinDock.CaptionButtonAlignment.Left;
      this.ultraDockManager.CompressUnpinnedTabs = false;
      dockableControlPane1.Control = this.gbDrive;
      dockableControlPane1.FlyoutSize = new System.Drawing.Size(184, -1);
      dockableControlPane1.OriginalControlBounds = new System.Drawing.Rectangle(13, 13, 200, 179);
      dockableControlPane1.Settings.GrabHandleStyle = Infragistics.Win.UltraWinDock.CaptionGrabHandleStyle.None;
      dockableControlPane1.Settings.ShowCaption = Infragistics.Win.DefaultableBoolean.False;
      dockableControlPane1.Size = new System.Drawing.Size(100, 79);
      dockableControlPane2.Control = this.gbPhonebookGroups;
      dockableControlPane2.OriginalControlBounds = new System.Drawing.Rectangle(13, 198, 200, 300);
      dockableControlPane2.Settings.GrabHandleStyle = Infragistics.Win.UltraWinDock.CaptionGrabHandleStyle.None;
      dockableControlPane2.Settings.ShowCaption = Infragistics.Win.DefaultableBoolean.False;
      dockableControlPane2.Size = new System.Drawing.Size(100, 121);
      dockAreaPane1.Panes.AddRange(new Infragistics.Win.UltraWinDock.DockablePaneBase[] {
            dockableControlPane1,
            dockableControlPane2});
      dockAreaPane1.SelectedTabIndex = 1;
      dockAreaPane1.Size = new System.Drawing.Size(208, 530);
      this.ultraDockManager.DockAreas.AddRange(new Infragistics.Win.UltraWinDock.DockAreaPane[] {
            dockAreaPane1});
      this.ultraDockManager.HideFloatingPanesWhenDeactivated = true;
      this.ultraDockManager.HostControl = this;
      this.ultraDockManager.LayoutStyle = Infragistics.Win.UltraWinDock.DockAreaLayoutStyle.FillContainer;
      this.ultraDockManager.ShowCloseButton = false;
      this.ultraDockManager.ShowDisabledButtons = false;
      this.ultraDockManager.ShowMenuButton = Infragistics.Win.DefaultableBoolean.False;
      this.ultraDockManager.ShowPinButton = false;
      this.ultraDockManager.ShowToolTips = false;
      this.ultraDockManager.ShowUnpinnedTabAreas = Infragistics.Win.DefaultableBoolean.False;
      // 
      // _LocalPhoneBookViewUnpinnedTabAreaLeft
      // 
      this._LocalPhoneBookViewUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left;
      this._LocalPhoneBookViewUnpinnedTabAreaLeft.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this._LocalPhoneBookViewUnpinnedTabAreaLeft.Location = new System.Drawing.Point(0, 68);
      this._LocalPhoneBookViewUnpinnedTabAreaLeft.Name = "_LocalPhoneBookViewUnpinnedTabAreaLeft";
      this._LocalPhoneBookViewUnpinnedTabAreaLeft.Owner = this.ultraDockManager;
      this._LocalPhoneBookViewUnpinnedTabAreaLeft.Size = new System.Drawing.Size(0, 526);
      this._LocalPhoneBookViewUnpinnedTabAreaLeft.TabIndex = 18;
      // 
      // _LocalPhoneBookViewUnpinnedTabAreaRight
      // 
      this._LocalPhoneBookViewUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right;
      this._LocalPhoneBookViewUnpinnedTabAreaRight.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this._LocalPhoneBookViewUnpinnedTabAreaRight.Location = new System.Drawing.Point(784, 68);
      this._LocalPhoneBookViewUnpinnedTabAreaRight.Name = "_LocalPhoneBookViewUnpinnedTabAreaRight";
      this._LocalPhoneBookViewUnpinnedTabAreaRight.Owner = this.ultraDockManager;
      this._LocalPhoneBookViewUnpinnedTabAreaRight.Size = new System.Drawing.Size(0, 526);
      this._LocalPhoneBookViewUnpinnedTabAreaRight.TabIndex = 19;
      // 
      // _LocalPhoneBookViewUnpinnedTabAreaTop
      // 
      this._LocalPhoneBookViewUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top;
      this._LocalPhoneBookViewUnpinnedTabAreaTop.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this._LocalPhoneBookViewUnpinnedTabAreaTop.Location = new System.Drawing.Point(0, 68);
      this._LocalPhoneBookViewUnpinnedTabAreaTop.Name = "_LocalPhoneBookViewUnpinnedTabAreaTop";
      this._LocalPhoneBookViewUnpinnedTabAreaTop.Owner = this.ultraDockManager;
      this._LocalPhoneBookViewUnpinnedTabAreaTop.Size = new System.Drawing.Size(784, 0);
      this._LocalPhoneBookViewUnpinnedTabAreaTop.TabIndex = 20;
      // 
      // _LocalPhoneBookViewUnpinnedTabAreaBottom
      // 
      this._LocalPhoneBookViewUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
      this._LocalPhoneBookViewUnpinnedTabAreaBottom.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this._LocalPhoneBookViewUnpinnedTabAreaBottom.Location = new System.Drawing.Point(0, 594);
      this._LocalPhoneBookViewUnpinnedTabAreaBottom.Name = "_LocalPhoneBookViewUnpinnedTabAreaBottom";
      this._LocalPhoneBookViewUnpinnedTabAreaBottom.Owner = this.ultraDockManager;
      this._LocalPhoneBookViewUnpinnedTabAreaBottom.Size = new System.Drawing.Size(784, 0);
      this._LocalPhoneBookViewUnpinnedTabAreaBottom.TabIndex = 21;
      // 
      // _LocalPhoneBookViewAutoHideControl
      // 
      this._LocalPhoneBookViewAutoHideControl.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this._LocalPhoneBookViewAutoHideControl.Location = new System.Drawing.Point(0, 64);
      this._LocalPhoneBookViewAutoHideControl.Name = "_LocalPhoneBookViewAutoHideControl";
      this._LocalPhoneBookViewAutoHideControl.Owner = this.ultraDockManager;
      this._LocalPhoneBookViewAutoHideControl.Size = new System.Drawing.Size(19, 530);
      this._LocalPhoneBookViewAutoHideControl.TabIndex = 22;
      // 
      // windowDockingArea1
      // 
      this.windowDockingArea1.Controls.Add(this.dockableWindow1);
      this.windowDockingArea1.Controls.Add(this.dockableWindow2);
      this.windowDockingArea1.Dock = System.Windows.Forms.DockStyle.Left;
      this.windowDockingArea1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.windowDockingArea1.Location = new System.Drawing.Point(0, 64);
      this.windowDockingArea1.Name = "windowDockingArea1";
      this.windowDockingArea1.Owner = this.ultraDockManager;
      this.windowDockingArea1.Size = new System.Drawing.Size(213, 530);
      this.windowDockingArea1.TabIndex = 23;
      // 
      // dockableWindow1
      // 
      this.dockableWindow1.Controls.Add(this.gbDrive);
      this.dockableWindow1.Location = new System.Drawing.Point(0, 0);
      this.dockableWindow1.Name = "dockableWindow1";
      this.dockableWindow1.Owner = this.ultraDockManager;
      this.dockableWindow1.Size = new System.Drawing.Size(208, 208);
      this.dockableWindow1.TabIndex = 28;
      // 
      // dockableWindow2
      // 
      this.dockableWindow2.Controls.Add(this.gbPhonebookGroups);
      this.dockableWindow2.Location = new System.Drawing.Point(0, 213);
      this.dockableWindow2.Name = "dockableWindow2";
      this.dockableWindow2.Owner = this.ultraDockManager;
      this.dockableWindow2.Size = new System.Drawing.Size(208, 317);
      this.dockableWindow2.TabIndex = 29;
      // 
      // LocalPhoneBookView
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(784, 617);
      this.Controls.Add(this._LocalPhoneBookViewAutoHideControl);
      this.Controls.Add(this.LocalPhoneBookView_Fill_Panel);
      this.Controls.Add(this._LocalPhoneBookViewUnpinnedTabAreaLeft);
      this.Controls.Add(this._LocalPhoneBookViewUnpinnedTabAreaTop);
      this.Controls.Add(this._LocalPhoneBookViewUnpinnedTabAreaBottom);
      this.Controls.Add(this._LocalPhoneBookViewUnpinnedTabAreaRight);
      this.Controls.Add(this.windowDockingArea1);
      this.Controls.Add(this._LocalPhoneBookView_Toolbars_Dock_Area_Left);
      this.Controls.Add(this._LocalPhoneBookView_Toolbars_Dock_Area_Right);
      this.Controls.Add(this._LocalPhoneBookView_Toolbars_Dock_Area_Top);
      this.Controls.Add(this._LocalPhoneBookView_Toolbars_Dock_Area_Bottom);
      this.Controls.Add(this.sbStatusBar);
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.KeyPreview = true;
      this.MinimumSize = new System.Drawing.Size(398, 291);
      this.Name = "LocalPhoneBookView";
      this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
      this.Text = "Local Phonebook Maintenance";
      this.Load += new System.EventHandler(this.LocalPhoneBookView_Load);
      this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.LocalPhoneBookView_KeyUp);
      ((System.ComponentModel.ISupportInitialize)(this.gbDrive)).EndInit();
      this.gbDrive.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.gbPhonebookGroups)).EndInit();
      this.gbPhonebookGroups.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.tvAddressFolders)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.gvAddresses)).EndInit();
      this.LocalPhoneBookView_Fill_Panel.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraDockManager)).EndInit();
      this.windowDockingArea1.ResumeLayout(false);
      this.dockableWindow1.ResumeLayout(false);
      this.dockableWindow2.ResumeLayout(false);
      this.ResumeLayout(false);
    }

    #endregion
  }
}

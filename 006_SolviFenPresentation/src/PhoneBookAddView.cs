/*
 * Shows the contacts it is given, all pre-selected, and on OK writes the selected ones either into
 * a local phonebook group file or into the system contact store, depending on the data-source
 * combo. The constructor loads the default group, maps Lotus lookup types to Local, fills the
 * combo with exactly two entries (index 0 Local, index 1 System) and then the list. Changing the
 * combo saves the lookup type through PhoneBookGroupBC and enables the Phonebooks button only for
 * Local. That button opens LocalPhoneBookView, whose selection event replaces the working group
 * that a Local update writes to.
 */
#region

using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;

using ZALBEREN.Globalization;
using SolviFen.BusinessEntities;
using SolviFen.BusinessLogic;
using SolviFen.Presentation.Helpers;

using Infragistics.Win.UltraWinListView;

using SolviFen.BusinessEntities.Enum;

#endregion

namespace SolviFen.Presentation
{
    /// <summary>
    /// Dialog for adding contacts to a local or the system phonebook.
    /// </summary>
    public partial class PhoneBookAddView : BaseForm
    {
        #region Constructors

        public PhoneBookAddView(List<AddressContact> contactsToAdd)
        {
            InitializeComponent();

            //Translate language
            UIFactory.Instance.AddForm(this);

            _contactsToAdd = contactsToAdd;
            _phoneBookGroupBC = new PhoneBookGroupBC();
            _addressContactBC = new AddressContactBC();

            //Check File
            _workingPBGroup = _phoneBookGroupBC.GetDefaultPhoneBookGroup();
            // A missing group file only produces an error message; construction goes on with the
            // same group, so a later Local update may fail to write.
            if (!File.Exists(_workingPBGroup.PBGFullName))
            {
                MessageBoxEx.ShowErrorMessage(string.Format(MessageFactory.GetString("PhoneBookGroup_FileCannotRead"), _workingPBGroup.PBGFullName));
            }

            _folderLookupType = _workingPBGroup.PBGFolderLookupType;
            // The combo offers only Local and System, so both Lotus lookup types are shown as
            // Local, which selects combo index 0.
            if (_folderLookupType == FolderLookupType.LotusAddInDirectory || _folderLookupType == FolderLookupType.LotusDatabase)
            {
                _folderLookupType = FolderLookupType.Local;
            }

            // The combo must be filled before any index is selected. SelectionChanged is already
            // wired by InitializeComponent at this point.
            SetDataSourcesCombo();

            DisplayRecipients();
        }

        #endregion

        /// <summary>
        /// Set only by the OK handler. Cancel, or a combo index other than 0 or 1, leaves it at its
        /// default of false.
        /// </summary>
        public bool IsUpdateSucc { get; set; }

        #region Private Methods

        /// <summary>
        /// Open PhoneBookGroup form if the user selects Local Type.
        /// </summary>
        private void btnPhonebooks_Click(object sender, EventArgs e)
        {
            // Closes an already open LocalPhoneBookView before showing it again.
            if (LocalPhoneBookView.CheckInst != null)
            {
                LocalPhoneBookView.CreateInst.Close();
            }

            InvokeLocalPhoneBookView();
        }

        /// <summary>
        /// Update PhoneBook
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (cbDataSource.SelectedIndex == 0)
            {
                IsUpdateSucc = UpdateLocalActivePhoneBook();
            }
            else if (cbDataSource.SelectedIndex == 1)
            {
                IsUpdateSucc = UpdateSystemPhoneBook();
            }

            Close();
        }

        /// <summary>
        /// Close form
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();    
        }

        /// <summary>
        /// DataSources Combo changed event
        /// </summary>
        private void cbDataSource_SelectionChanged(object sender, EventArgs e)
        {
            if (cbDataSource.SelectedIndex == 0)
            {
                _folderLookupType = FolderLookupType.Local;
            }
            else if (cbDataSource.SelectedIndex == 1)
            {
                _folderLookupType = FolderLookupType.System;
            }

            _phoneBookGroupBC.UpdateFolderLookupType(_folderLookupType);

            //Allow Contacts Edit
            AllowPhoneBookMaintenance();
        }

        #region Support

        /// <summary>
        /// Open Local PhoneBook 
        /// </summary>
        private void InvokeLocalPhoneBookView()
        {
            LocalPhoneBookView localPhoneBook = LocalPhoneBookView.CreateInst;
            localPhoneBook.CurrentPBGroup = this._workingPBGroup;
            // A handler is added on every opening of the view.
            localPhoneBook.OnPhoneBookGroup_SelectionChanged += new PhoneBookGroup_SelectionChanged(PhoneBookGroup_SelectionChanged);

            localPhoneBook.ShowDialog();
        }

        /// <summary>
        /// Customize LocalPhonebooks View PhoneBookGroup_SelectionChanged Event
        /// </summary>
        /// <param name="pbGroup">PhoneBookGroup</param>
        private void PhoneBookGroup_SelectionChanged(PhoneBookGroup pbGroup)
        {
            // This group becomes the target of UpdateLocalActivePhoneBook. The label here joins
            // PBGFolder and PBGName, while SetDataSourcesCombo uses PBGFullName.
            _workingPBGroup = pbGroup;
        
            //Change LocalPhoneBook display
            this.cbDataSource.Items[0].DisplayText = MessageFactory.GetString("PhoneBookGroup_Local") + ", " + _workingPBGroup.PBGFolder + _workingPBGroup.PBGName;
            this.cbDataSource.Refresh();
        }

        /// <summary>
        /// Add Contacts to Active PhoneBook
        /// </summary>
        private bool UpdateLocalActivePhoneBook()
        {
            foreach (UltraListViewItem item in this.lvContactsToAdd.SelectedItems)
            {
                // The key is the list index stored as a string by DisplayRecipients, so key "2"
                // maps to _contactsToAdd[2].
                AddressContact contact = _contactsToAdd[Convert.ToInt32(item.Key)];

                // The first duplicate ends the method with false before Update runs, so no contact
                // from this call reaches the file.
                if (_phoneBookGroupBC.IsDuplicateAddressContacts(contact, _workingPBGroup))
                {
                    MessageBoxEx.ShowErrorMessage(string.Format(MessageFactory.GetString("AddressContact_IsExisted"), contact.NickName));
                    return false;
                }

                _workingPBGroup.AddressContacts.Add(contact);
            }

            // Every selected contact is saved in a single Update call, and any non-zero status
            // counts as a write failure.
            int status = _phoneBookGroupBC.Update(_workingPBGroup);

            if (status != 0)
            {
                MessageBoxEx.ShowErrorMessage(String.Format(ZALBEREN.Globalization.MessageFactory.GetString("PhoneBookGroup_FileCannotWrite"), _workingPBGroup.PBGFullName));
                return false;
            }

            return true;
        }

        /// <summary>
        /// Add Contacts to System PhoneBook
        /// </summary>
        private bool UpdateSystemPhoneBook()
        {
            foreach (UltraListViewItem item in this.lvContactsToAdd.SelectedItems)
            {
                // The same index-string key as in the local path.
                AddressContact contact = _contactsToAdd[Convert.ToInt32(item.Key)];

                int status = _addressContactBC.Insert(contact);
                // Only status 1 is treated as a duplicate and stops the loop. Contacts inserted
                // before it stay inserted, and other status values are ignored.
                if (status == 1)
                {
                    MessageBoxEx.ShowErrorMessage(string.Format(MessageFactory.GetString("AddressContact_IsExisted"), contact.NickName));
                    return false;
                }
            }

            return true;
        }

        #endregion

        #region Set Controls

        /// <summary>
        /// Set value based on folder lookup type
        /// </summary>
        private void SetDataSourcesCombo()
        {
            // The Local entry shows the group's full path after the localized label.
            // PhoneBookGroup_SelectionChanged later rewrites it.
            string strLocalContactsDisplay = MessageFactory.GetString("PhoneBookGroup_Local") + ", " + _workingPBGroup.PBGFullName;
            string strSysContactsDisplay = MessageFactory.GetString("PhoneBookGroup_System");
            
            //Add combo of data sources
            this.cbDataSource.Items.Add(strLocalContactsDisplay);
            this.cbDataSource.Items.Add(strSysContactsDisplay);

            // Any type other than Local, including System, selects index 1.
            if (_folderLookupType == FolderLookupType.Local)
            {
                this.cbDataSource.SelectedIndex = 0;
            }
            else
            {
                this.cbDataSource.SelectedIndex = 1;
            }
        }

        /// <summary>
        /// Display Recipients
        /// </summary>
        private void DisplayRecipients()
        {   
            for (int index = 0; index < _contactsToAdd.Count; index++)
            {
                // The display text comes from the business layer in nickname form for each
                // contact.
                string strDisplay = _phoneBookGroupBC.BuildQueryResultString(PhonebookSearchType.NickName, _contactsToAdd[index]);

                //Display to ListView, key is index
                this.lvContactsToAdd.Items.Add(index.ToString(), strDisplay);
            }

            //Default all items is selected
            List<UltraListViewItem> items = new List<UltraListViewItem>();
            // Every item is collected so that all contacts start out selected; OK then adds
            // everything unless the user deselects some.
            foreach (UltraListViewItem item in this.lvContactsToAdd.Items)
            {
                items.Add(item);
            }

            this.lvContactsToAdd.SelectedItems.AddRange(items.ToArray());
        }

        /// <summary>
        /// Allow PhoneBook Maintness.
        /// </summary>
        private void AllowPhoneBookMaintenance()
        {
            //Enable PhoneBookGroup button if Local Folder.
            if (_folderLookupType == FolderLookupType.Local)
            {
                // Only a Local data source can change the target group, so the button is enabled
                // only for Local.
                this.btnPhonebooks.Enabled = true;
            }
            else
            {
                this.btnPhonebooks.Enabled = false;
            }
        }

        #endregion
        #region Events
        private void PhoneBookAddView_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
            {
                string key = e.KeyCode.ToString();
                // Handles only F1 and F2, passing the key name ("F1" or "F2") with the literal
                // "14" to the help lookup. Handled stops further processing of the key.
                SyriRia.HelpFile.GetHelp(this, "14", "", key);
                e.Handled = true;
            }
        }

        #endregion


        #endregion

        #region Class Members

        #region Instance

        private PhoneBookGroupBC _phoneBookGroupBC;
        private AddressContactBC _addressContactBC;

        private PhoneBookGroup _workingPBGroup;
        private FolderLookupType _folderLookupType;

        #endregion

        #region Class Attributes

        private List<AddressContact> _contactsToAdd;

        #endregion

        #endregion
    }
}

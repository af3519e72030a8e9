/*
 * Describes one phonebook group file: its id, folder and name, the full path joined from them, and
 * a lookup type. Its AddressContact entries sit in a BindingList that bound controls can observe.
 */
namespace SolviFen.BusinessEntities
{
    using System;
    using System.ComponentModel;
    using SolviFen.BusinessEntities.Enum;

    public class PhoneBookGroup
    {
        int _id;
        bool _isDefault;
        string _PBGFolder;              //Will used when inserting new group
        string _PBGName;                //Will used when inserting new group
        string _PBGFullName;            //Will used for references to this file
        FolderLookupType _folderLookupType;
        BindingList<AddressContact> _addressContacts;

        public PhoneBookGroup()
        {
            _addressContacts = new BindingList<AddressContact>();
            // New groups use LOCALRESOLVE (1) unless the caller changes PBGFolderLookupType.
            _folderLookupType = FolderLookupType.LOCALRESOLVE;
        }

        public PhoneBookGroup(int id, string pbgFolder, string pbgName) : this()
        {
            _id = id;
            _PBGFolder = pbgFolder;
            _PBGName = pbgName;

            // Adds a backslash only when the folder lacks one, so folder Pb and folder Pb\ both
            // give Pb\Phonebk.pbg with name Phonebk.pbg. pbgFolder must not be null, since
            // EndsWith is called on it.
            if (pbgFolder.EndsWith("\\"))
            {
                _PBGFullName = pbgFolder + pbgName;
            }
            else
            {
                _PBGFullName = pbgFolder + "\\" + pbgName;
            }
        }
       
        public int Id
        {
            get { return _id; }
            set { _id = value; }
        }

        public bool IsDefault
        {
            get { return _isDefault; }
            set { _isDefault = value; }
        }

        /// <summary>
        /// Changing PBGFolder or PBGName later leaves PBGFullName at the value joined in the
        /// constructor.
        /// </summary>
        public string PBGFolder
        {
            get { return _PBGFolder; }
            set { _PBGFolder = value; }
        }

        public string PBGName
        {
            get { return _PBGName; }
            set { _PBGName = value; }
        }

        public string PBGFullName
        {
            get { return _PBGFullName; }
            set { _PBGFullName = value; }
        }

        public FolderLookupType PBGFolderLookupType
        {
            get { return _folderLookupType; }
            set { _folderLookupType = value; }
        }

        /// <summary>
        /// No setter, so the list object is fixed for the group's life and contacts are changed
        /// through it.
        /// </summary>
        public BindingList<AddressContact> AddressContacts
        {
            get { return _addressContacts; }
        }

    }
}

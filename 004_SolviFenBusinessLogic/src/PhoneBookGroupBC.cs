using System;
using System.Collections.Generic;
using SolviFen.DataAccess;
using GUIDbAC = GUIDbACm;
using SolviFen.BusinessEntities;
using SolviFen.BusinessEntities.Enum;

namespace SolviFen.BusinessLogic
{
    /// <summary>
    /// Facade over PhoneBookGroupDAC, plus in-memory helpers for duplicate checks, list-box text
    /// and contact search.
    /// </summary>
    public class PhoneBookGroupBC
    {
        PhoneBookGroupDAC _dac = new PhoneBookGroupDAC();

        /// <summary>
        /// Update the PhoneBookgroup entity
        /// </summary>
        /// <param name="entity">PhoneBookgroup entity</param>
        /// <returns>Whether update success</returns>
        public int Update(PhoneBookGroup entity)
        {
            return _dac.Update(entity);
        }

        /// <summary>
        /// Delete the PhoneBookgroup entity
        /// </summary>
        /// <param name="entity">PhoneBookgroup entity</param>
        /// <returns>Whether delete success</returns>
        public int Delete(PhoneBookGroup entity)
        {
            return _dac.Delete(entity);
        }

        /// <summary>
        ///  Get PhoneBookgroup entities by directory
        /// </summary>
        /// <param name="sourceDir">Directory</param>
        /// <returns>PhoneBookgroup entity list</returns>
        public List<PhoneBookGroup> GetByDirectory(string sourceDir)
        {
            return _dac.GetByDirectory(sourceDir);
        }

        /// <summary>
        /// Get Default Phone Book Group
        /// </summary>
        /// <returns>Phone Book Group</returns>
        public PhoneBookGroup GetDefaultPhoneBookGroup()
        {
            return _dac.GetDefaultPhoneBookGroup();
        }

        /// <summary>
        /// Get Current PhoneBookGroup Folder
        /// </summary>
        /// <returns>Current PhoneBookGroup Folder</returns>
        public string GetCurrentPhoneBookGroupFolder()
        {
            return _dac.GetCurrentPhoneBookGroupFolder();
        }

        /// <summary>
        /// Update CurrentPhoneBookGroupFolder
        /// </summary>
        /// <param name="currentPBGFolder">current PBG</param>
        /// <returns>Whether update success. 0 is un-success. </returns>
        public int UpdateCurrentPhoneBookGroupFolder(string currentPBGFolder)
        {
            return _dac.UpdateCurrentPhoneBookGroupFolder(currentPBGFolder);
        }
        /// <summary>
        /// Update DefaultPhoneBookGroup
        /// </summary>
        /// <param name="pbGroup">pbGroup</param>
        /// <returns>Whether update success. 0 is un-success. </returns>
        public int UpdateDefaultPhoneBookGroup(PhoneBookGroup pbGroup)
        {
            return _dac.UpdateDefaultPhoneBookGroup(pbGroup);
        }

        /// <summary>
        /// Update Folder Lookup Type
        /// </summary>
        /// <param name="type">fole</param>
        /// <returns>Whether update success. 0 is un-success. </returns>
        public int UpdateFolderLookupType(FolderLookupType type)
        {
            return _dac.UpdateFolderLookupType(type);
        }

        /// <summary>
        /// Check whether the PhoneBookGroup is existed
        /// </summary>
        /// <param name="list">list</param>
        /// <param name="pbGroup">PhoneBookGroup</param>
        /// <returns>Whether the PhoneBookGroup is existed</returns>
        public bool IsPhoneBookGroupExisted(List<PhoneBookGroup> list, PhoneBookGroup pbGroup )
        {
            // A null list or group gives false rather than throwing. Groups match only on an
            // exact, case-sensitive PBGFullName.
            if (list != null && pbGroup != null)
            {
                foreach (PhoneBookGroup item in list)
                {
                    if (item.PBGFullName == pbGroup.PBGFullName)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        ///  Check whether the AddressContact is duplicated
        /// </summary>
        /// <param name="contact">AddressContact</param>
        /// <param name="pbGroup">PhoneBookGroup</param>
        /// <returns>Whether the PhoneBookGroup is existed</returns>
        public bool IsDuplicateAddressContacts(AddressContact contact, PhoneBookGroup pbGroup)
        {
            // The nickname comparison ignores case through ToUpper. A null NickName on either
            // side never matches. A null contact or group gives false.
            if (contact != null && pbGroup != null)
            {
               foreach (AddressContact item in pbGroup.AddressContacts)
               {
                   if (contact.NickName != null && item.NickName != null && contact.NickName.ToUpper() == item.NickName.ToUpper())
                   {
                       return true;
                   }
               }
            }
            return false;
        }

        /// <summary>
        /// Build query result, shown in list box
        /// </summary>
        /// <param name="type">Search type</param>
        /// <param name="contact">contact</param>
        /// <returns>string</returns>
        public string BuildQueryResultString(PhonebookSearchType type, AddressContact contact)
        {
            // A null contact, or a search type not handled below, yields an empty string.
            string queryString = String.Empty;
            if (contact != null)
            {
                // The leading field follows the search type, and the fax number is always wrapped
                // in parentheses. Example for Bob / Robert Smith / 5551234 / Acme: BY_ALIAS "Bob,
                // Robert Smith, (5551234), Acme"; BY_NAME "Robert Smith, Bob, (5551234), Acme";
                // BY_COMPANY "Acme, Bob, Robert Smith, (5551234)".
                if (type == PhonebookSearchType.BY_ALIAS)
                {
                    if (string.IsNullOrEmpty(contact.NickName))
                    {
                        queryString = contact.Name + ", (" + contact.FaxNo + ")";
                    }
                    else
                    {
                        queryString = contact.NickName + ", " + contact.Name + ", (" + contact.FaxNo + ")";
                    }

                    if (!string.IsNullOrEmpty(contact.Company))
                    {
                        queryString += ", " + contact.Company;
                    }
                }
                else if (type == PhonebookSearchType.BY_NAME)
                {
                    queryString = contact.Name;
                    if (!string.IsNullOrEmpty(contact.NickName))
                    {
                        queryString += ", " + contact.NickName;
                    }
                    queryString += ", (" + contact.FaxNo + ")";
                    if (!string.IsNullOrEmpty(contact.Company))
                    {
                        queryString += ", " + contact.Company;
                    }
                }
                else if (type == PhonebookSearchType.BY_COMPANY)
                {
                    // When there is no company, BY_COMPANY falls back to nickname-then-name
                    // ordering, with the fax number still last.
                    if (string.IsNullOrEmpty(contact.Company))
                    {
                        if (!string.IsNullOrEmpty(contact.NickName))
                        {
                            queryString = contact.NickName + ", " + contact.Name;
                        }
                        else
                        {
                            queryString = contact.Name;
                        }
                    }
                    else
                    {
                        queryString = contact.Company;
                        if (!string.IsNullOrEmpty(contact.NickName))
                        {
                            queryString += ", " + contact.NickName;
                        }
                        queryString += ", " + contact.Name;
                    }
                    queryString += ", (" + contact.FaxNo + ")";
                }
            }

            return queryString;
        }

        /// <summary>
        ///  Search
        /// </summary>
        /// <param name="searchType">searchType</param>
        /// <param name="strFilter">strFilter</param>
        /// <param name="pbGroup">PhoneBookGroup </param>
        /// <returns>AddressContact arrays</returns>
        public AddressContact[] Search(PhonebookSearchType searchType, string strFilter, PhoneBookGroup pbGroup)
        {
            // An array is always returned. It is empty for a null group and never null.
            List<AddressContact> contactList = new List<AddressContact>();
            if (pbGroup != null)
            {
                // A null or empty filter returns every contact in the group.
                if (string.IsNullOrEmpty(strFilter))
                {
                    contactList.AddRange(pbGroup.AddressContacts);
                }
                else
                {
                    // The match is a case-insensitive substring test: the filter and the field are
                    // both upper-cased. Only the field for the chosen search type is tested, and a
                    // null field never matches.
                    strFilter = strFilter.ToUpper();
                    foreach (AddressContact item in pbGroup.AddressContacts)
                    {
                        if ((searchType == PhonebookSearchType.BY_ALIAS && item.NickName != null && item.NickName.ToUpper().Contains(strFilter))
                            || (searchType == PhonebookSearchType.BY_NAME && item.Name != null && item.Name.ToUpper().Contains(strFilter))
                            || (searchType == PhonebookSearchType.BY_COMPANY && item.Company != null && item.Company.ToUpper().Contains(strFilter)))
                        {
                            contactList.Add(item);
                        }
                    }
                }
            }
            return contactList.ToArray();
        }
    }
}

/*
 * Reads and writes phonebook entries on the fax server through DbCSFaxLib calls that use the
 * shared SolviFenConstants.hServer handle, so that handle must be set before these methods are
 * useful. Insert, Update and Delete pass an entry's fields straight to the library and return its
 * status, or -1 when the entity is null. Search has the server write matching entries into a
 * temporary file, then parses each line into an AddressContact, numbers the kept ones in order and
 * deletes the file. GetAll is Search with an empty query.
 */
namespace SolviFen.DataAccess
{
    using System.Collections.Generic;
    using System.Text;
    using System.IO;

    using SolviFen.BusinessEntities;

    /// <summary>
    /// Data Access Component for Address Contact
    /// </summary>
    public class AddressContactDAC
    {
        #region Standard DAC Methods

        /// <summary>
        /// Get all address contacts
        /// </summary>
        /// <returns>address contacts</returns>
        public AddressContact[] GetAll()
        {
            // Delegates to Search with an empty query, so GetAll uses the same temporary-file
            // handling and returns an empty array whenever any step fails.
            return this.Search(string.Empty);
        }

        /// <summary>
        /// Insert address contact to the server
        /// </summary>
        /// <param name="entity">address contact entity</param>
        /// <returns>status</returns>
        public int Insert(AddressContact entity)
        {
            // -1 is returned only for a null entity; otherwise the result is whatever the library
            // call returns.
            int status = -1;
            
            // The parameter is already an AddressContact, so this cast acts only as a null check.
            AddressContact addressContact = entity as AddressContact;
            if (addressContact != null)
            {
                // Fields go in the order nickname, name, company, fax number, which is the same
                // order ParseDataExtraction reads them back from a phonebook line.
                status = DbCSFaxLib.DbCSFaxAddPhonebook(
                    SolviFenConstants.hServer,
                    addressContact.NickName,
                    addressContact.Name,
                    addressContact.Company,
                    addressContact.FaxNo);
            }

            return status;
        }

        /// <summary>
        /// Update address contact to the server
        /// </summary>
        /// <param name="entity">address contact entity</param>
        /// <returns>status</returns>
        public int Update(AddressContact entity)
        {
            int status = -1;

            AddressContact addressContact = entity as AddressContact;
            if (addressContact != null)
            {
                // Sends the same four fields in the same order as Insert.
                status = DbCSFaxLib.DbCSFaxSetPhonebook(
                                        SolviFenConstants.hServer,
                                        addressContact.NickName,
                                        addressContact.Name,
                                        addressContact.Company,
                                        addressContact.FaxNo);
            }

            return status;
        }

        /// <summary>
        /// Delete address contact to the server
        /// </summary>
        /// <param name="entity">address contact entity</param>
        /// <returns>status</returns>
        public int Delete(AddressContact entity)
        {
            int status = -1;

            AddressContact addressContact = entity as AddressContact;
            if (addressContact != null)
            {
                // Only NickName is passed, so the nickname is the one value that picks the entry
                // to remove.
                status = DbCSFaxLib.DbCSFaxDelPhonebook(
                                    SolviFenConstants.hServer,
                                    addressContact.NickName);
            }

            return status;
        }

        /// <summary>
        /// Search the address contacts
        /// </summary>
        /// <param name="query">query parameter</param>
        /// <returns>address contacts array</returns>
        public AddressContact[] Search(string query)
        {
            // Allocate tempory file
            List<AddressContact> list = new List<AddressContact>();
            // If no temporary directory can be allocated, every step below is skipped and an empty
            // array is returned.
            string tempPath = SystemSettingHelper.AllocateTemporaryDirectory();
            if (!string.IsNullOrEmpty(tempPath))
            {
                StringBuilder tempFile = new StringBuilder(256);
                // GetTempFileName writes the generated path into the 256-character buffer, which
                // is then read back as the phonebook file path.
                SystemSettingHelper.GetTempFileName(tempPath, "SPB", 1, tempFile);
                string phoneBookFile = tempFile.ToString();
                // The group listing is requested first; a negative status ends the search with an
                // empty result.
                int status = DbCSFaxLib.DbCSFaxGetPhoneGroup(SolviFenConstants.hServer, query, phoneBookFile);
                if (status >= 0)
                {

                    // if file don't exist  
                    if (!File.Exists(phoneBookFile))
                    {
                        // The plain phonebook is requested into the same path only when the group
                        // call succeeded but wrote no file.
                        status = DbCSFaxLib.DbCSFaxGetPhonebook(SolviFenConstants.hServer, query, phoneBookFile);
                    }

                    // Both conditions must hold, so a success status with no file, or a file from
                    // a failed call, is never read.
                    if (status >= 0 && File.Exists(phoneBookFile))
                    {
                        StreamReader reader = File.OpenText(phoneBookFile);
                        string line = null;
                        while ((line = reader.ReadLine()) != null)
                        {
                            // Lines that don't parse (empty, not exactly four fields, or group
                            // entries) return null and are skipped, so they don't use up a tag
                            // number.
                            AddressContact contact = ParseDataExtraction(line);
                            if (contact != null)
                            {
                                // The tag is the contact's position in the list: the first kept
                                // contact gets CT0, the second CT1, and so on.
                                contact.Tag = "CT" + list.Count;
                                list.Add(contact);
                            }
                        }

                        // The reader is closed before the temporary file is deleted below.
                        reader.Close();

                        System.GC.Collect();
                        if (File.Exists(phoneBookFile))
                        {
                            // Deletion happens only inside this success branch, so each completed
                            // search removes its own temporary file.
                            File.Delete(phoneBookFile);
                        }
                    }
                }
            }

            // Returns an empty array, never null, when nothing was found or a step failed.
            return list.ToArray();
        }
        #endregion

        /// <summary>
        /// Parse address contact information
        /// </summary>
        /// <param name="strInput">address contact string</param>
        /// <returns>Address Contact</returns>
        private AddressContact ParseDataExtraction(string strInput)
        {
            // A null or empty line returns null.
            if (!string.IsNullOrEmpty(strInput))
            {
                // found 3 ":" - statements
                AddressContact addressContact = new AddressContact();

                string character = string.Empty;
                string tempData = "";
                int count = 0;
                // Splits on every colon by hand: text before the first colon is the nickname,
                // before the second the name, before the third the company, and whatever follows
                // the last colon is the fax number.
                for (int i = 0; i < strInput.Length; i++)
                {
                    character = strInput.Substring(i, 1);
                    if (character.Equals(":"))
                    {
                        count++;
                        if (count == 1)
                        {
                            addressContact.NickName = tempData;
                        }
                        else if (count == 2)
                        {
                            // A second field of GROUP in any letter case marks a group entry,
                            // which is dropped at once by returning null.
                            if (tempData.ToUpper().Equals("GROUP"))
                            {
                                return null;
                            }

                            addressContact.Name = tempData;
                        }
                        else if (count == 3)
                        {
                            addressContact.Company = tempData;
                        }

                        // Clears the accumulator so each field holds only the text since the
                        // previous colon.
                        tempData = "";
                    }
                    else
                    {
                        tempData = tempData + character;
                    }
                }

                // Counts the trailing field after the last colon, so exactly three colons gives 4:
                // "nick:name:co:555" yields a contact, "nick:name:555" gives 3 and null, and a
                // fourth colon gives 5 and null.
                count++;
                addressContact.FaxNo = tempData;
                if (count == 4)
                {
                    return addressContact;
                }
            }

            return null;
        }
    }
}

/*
 * Stores phone book groups as plain text files with the .pbg extension, one contact per line in
 * the form nickname,name,company,fax. It also keeps the related settings (the default book path,
 * the current folder and the folder lookup mode) in the registry through SystemSettingHelper's
 * PublicProfile mode. Update writes a file in the same four-field form that GetAddressContacts
 * reads back. GetDefaultPhoneBookGroup and GetByDirectory both use that reader to fill each
 * group's AddressContacts. The lookup mode is mapped between the enum and a stored integer by the
 * two conversion helpers.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using SolviFen.BusinessEntities;
using SolviFen.BusinessEntities.Enum;
using System.IO;

namespace SolviFen.DataAccess
{
    public class PhoneBookGroupDAC
    {
        /// <summary>
        /// Writes every contact of the group to the file named by PBGFullName and returns 0, or
        /// returns -1 for a null group.
        /// </summary>
        public int Update(PhoneBookGroup entity)
        {
            PhoneBookGroup pBGroup = (PhoneBookGroup)entity;
            if (null != pBGroup)
            {
                string path = pBGroup.PBGFullName;
                // FileMode.Create replaces any existing file, so the file ends up holding only the
                // contacts written now.
                FileStream fStream = new FileStream(path, FileMode.Create, FileAccess.Write);
                StreamWriter sWriter = new StreamWriter(fStream);
                StringBuilder line;
                foreach (AddressContact item in pBGroup.AddressContacts)
                {
                    line = new StringBuilder();
                    line.Append(item.NickName);
                    line.Append(",");
                    line.Append(item.Name);
                    line.Append(",");
                    line.Append(item.Company);
                    line.Append(",");
                    line.Append(item.FaxNo);
                    // The fields are joined with no quoting. A field that itself contains a comma
                    // produces more than four parts, and GetAddressContacts skips such a line when
                    // reading.
                    sWriter.WriteLine(line);
                }
                // Closing the writer also flushes it and closes the underlying FileStream.
                sWriter.Close();
                return 0;
            }
            return -1;
        }

        /// <summary>
        /// Returns 0 only when the file existed and was deleted. A null group or a missing file
        /// gives -1.
        /// </summary>
        public int Delete(PhoneBookGroup entity)
        {
            PhoneBookGroup pBGroup = (PhoneBookGroup)entity;
            if (null != pBGroup)
            {
                string path = pBGroup.PBGFullName;
                if (File.Exists(path))
                {
                    File.Delete(path);
                    return 0;
                }
            }
            return -1;            
        }

        public int UpdateFolderLookupType(FolderLookupType type)
        {
            // With PublicProfile the value is written to the registry as the integer from
            // FolderLookupTypeToInt, and the null file name plays no part.
            SystemSettingHelper.WriteDbClientSetting("program", "phone_book_resolve", AccessMode.PublicProfile, this.FolderLookupTypeToInt(type).ToString(), null);
            return 0;
        }

        public int UpdateDefaultPhoneBookGroup(PhoneBookGroup pbGroup)
        {
            if (null == pbGroup)
            {
                return -1;
            }
            // Under PublicProfile, WriteDbClientSetting stores this path in the registry. The
            // "dbclient.ini" argument is not used on that branch.
            SystemSettingHelper.WriteDbClientSetting("PHONE", "DEFAULTPB", AccessMode.PublicProfile, pbGroup.PBGFullName, "dbclient.ini");
            return 0;
        }

        public int UpdateCurrentPhoneBookGroupFolder(string currentPBGFolder)
        {
            SystemSettingHelper.WriteDbClientSetting("PHONE", "CurrentPBFolder", AccessMode.PublicProfile, currentPBGFolder, null);
            return 0;
        }

        public string GetCurrentPhoneBookGroupFolder()
        {
            string result = string.Empty;
            // The private GetSetting behind PublicProfile stores the startup path as the value
            // when CurrentPBFolder is missing, so the first read also writes.
            result = SystemSettingHelper.GetDbClientSettingString("PHONE", "CurrentPBFolder", AccessMode.PublicProfile, System.Windows.Forms.Application.StartupPath, null);
            // Adds a trailing backslash when there is none, so callers can append a file name
            // directly. For example, C:\App becomes C:\App\.
            result = (result.EndsWith("\\") ? result : result + "\\");
            return result;
        }

        /// <summary>
        /// Resolves the default phone book path, with StartupPath\Phonebk.pbg as the fallback. It
        /// creates an empty file there when none exists, then fills in the name, folder, lookup
        /// mode and contacts.
        /// </summary>
        public PhoneBookGroup GetDefaultPhoneBookGroup()
        {
            PhoneBookGroup pbGroup = new PhoneBookGroup();
            string defaultPhoneBookPath = SystemSettingHelper.GetDbClientSettingString("PHONE", "DEFAULTPB", AccessMode.PublicProfile, System.Windows.Forms.Application.StartupPath + @"\Phonebk.pbg", null);
            pbGroup.PBGFullName = defaultPhoneBookPath;
            if (!File.Exists(defaultPhoneBookPath))
            {
                try
                {
                    FileStream fileCreate = File.Create(defaultPhoneBookPath);
                    fileCreate.Close();
                }
                catch (System.Exception)
                {
                    // If the file cannot be created, the group is returned with only PBGFullName
                    // set and no contacts, and reading stops here.
                    return pbGroup;
                }
            }
            FileInfo sourceFile = new FileInfo(defaultPhoneBookPath);
            // The lookup mode defaults to 1. That default is also written to the registry when the
            // value is missing.
            int folderLookupType = SystemSettingHelper.GetDbClientSettingInt("program", "phone_book_resolve", AccessMode.PublicProfile, 1, null);
            pbGroup.PBGFolderLookupType = FolderLookupTypeToEnum(folderLookupType);
            pbGroup.PBGName = sourceFile.Name;
            pbGroup.PBGFolder = sourceFile.DirectoryName;
            // FullName replaces the stored string with the absolute path that FileInfo resolved.
            pbGroup.PBGFullName = sourceFile.FullName;

            BindingList<AddressContact> addressContacts = this.GetAddressContacts(defaultPhoneBookPath);
            foreach (AddressContact item in addressContacts)
            {
                pbGroup.AddressContacts.Add(item);
            }
            return pbGroup;
        }

        /// <summary>
        /// Loads every *.pbg file directly in sourceDir into a group with its contacts. Each group
        /// gets the index of the file in the array returned by GetFiles.
        /// </summary>
        public List<PhoneBookGroup> GetByDirectory(string sourceDir)
        {
            List<PhoneBookGroup> allPhoneBooks = new List<PhoneBookGroup>();

            DirectoryInfo d = new DirectoryInfo(sourceDir);
            FileInfo[] files = d.GetFiles("*.pbg");
            if (files != null && files.Length > 0)
            {
                PhoneBookGroup pbGroup = null;
                for (int i = 0; i < files.Length; i++)
                {
                    pbGroup = new PhoneBookGroup(i, sourceDir, files[i].Name);
                    BindingList<AddressContact> addressContacts = this.GetAddressContacts(files[i].FullName);
                    foreach (AddressContact item in addressContacts)
                    {
                        pbGroup.AddressContacts.Add(item);
                    }
                    allPhoneBooks.Add(pbGroup);
                }
            }
            return allPhoneBooks;
        }

        /// <summary>
        /// Reads every line of the file and keeps only those that split into exactly four
        /// comma-separated parts. Blank lines, lines with three fields and lines with extra commas
        /// are dropped without error.
        /// </summary>
        private BindingList<AddressContact> GetAddressContacts(string fileName)
        {
            BindingList<AddressContact> entities = new BindingList<AddressContact>();
            StreamReader sReader = File.OpenText(fileName);
            string line = null;
            AddressContact entity = null;
            while ((line = sReader.ReadLine()) != null)
            {
                string[] lineData = line != null ? line.Split(',') : new string[0];
                if (lineData.Length == 4)
                {                    
                    // The parts are passed in file order: nickname, name, company and fax number,
                    // the same order Update writes.
                    entity = new AddressContact(lineData[0], lineData[1], lineData[2], lineData[3]);                    
                    entities.Add(entity);
                }
            }
            sReader.Close();
            return entities;
        }

        /// <summary>
        /// Maps a stored integer to the enum. Any value that matches no member, such as 99, falls
        /// back to CurrentFolder.
        /// </summary>
        private SolviFen.BusinessEntities.Enum.FolderLookupType FolderLookupTypeToEnum(int type)
        {
            if (type == (int)FolderLookupType.CurrentFolder)
            {
                return SolviFen.BusinessEntities.Enum.FolderLookupType.CurrentFolder;
            }
            if (type == (int)FolderLookupType.ParentFolders)
            {
                return SolviFen.BusinessEntities.Enum.FolderLookupType.ParentFolders;
            }
            if (type == (int)FolderLookupType.SubFolders)
            {
                return SolviFen.BusinessEntities.Enum.FolderLookupType.SubFolders;
            }
            if (type == (int)FolderLookupType.AnyFolder)
            {
                return SolviFen.BusinessEntities.Enum.FolderLookupType.AnyFolder;
            }
            return SolviFen.BusinessEntities.Enum.FolderLookupType.CurrentFolder;
        }

        /// <summary>
        /// The reverse of FolderLookupTypeToEnum. Any value outside the four members is stored as
        /// the CurrentFolder integer.
        /// </summary>
        private int FolderLookupTypeToInt(SolviFen.BusinessEntities.Enum.FolderLookupType type)
        {
            if (type == SolviFen.BusinessEntities.Enum.FolderLookupType.CurrentFolder)
            {
                return (int)FolderLookupType.CurrentFolder;
            }
            if (type == SolviFen.BusinessEntities.Enum.FolderLookupType.ParentFolders)
            {
                return (int)FolderLookupType.ParentFolders;
            }
            if (type == SolviFen.BusinessEntities.Enum.FolderLookupType.SubFolders)
            {
                return (int)FolderLookupType.SubFolders;
            }
            if (type == SolviFen.BusinessEntities.Enum.FolderLookupType.AnyFolder)
            {
                return (int)FolderLookupType.AnyFolder;
            }
            return (int)FolderLookupType.CurrentFolder;
        }
    }
}

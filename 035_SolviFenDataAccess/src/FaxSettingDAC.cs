/*
 * Reads and writes FaxSetting values under the fax queue, EDITORS, general, faxopt, Application
 * Startup and FILEIDS sections of the client settings through SystemSettingHelper, and wraps
 * DbCSFaxLib calls for permissions, logon, version, modem compilation and checks, cover and device
 * enumeration, INI file transfer and node assignment. Get and Update mostly use the same section
 * and key names; Get also reads home_dir, which Update does not write, and Update additionally
 * writes node to the private dbclient.ini profile. Many library calls use the shared
 * SolviFenConstants.hServer handle, while DbCSLogon, DbCSFaxGetIniFile, DbCSFaxPutIniFile and the
 * modem methods take a handle argument. Library result codes are turned into bool by comparing
 * against zero, with each method choosing its own boundary.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Windows.Forms;

using SolviFen.BusinessEntities;

namespace SolviFen.DataAccess
{
    public class FaxSettingDAC
    {
        //get or refresh the faxSetting object from settings
        public FaxSetting Get()
        {
            // Each missing key falls back to its default, for example a refresh rate of 2,
            // resolution 1 and priority 5.
            FaxSetting faxSetting = new FaxSetting();

            //Refresh Rate
            faxSetting.RefreshRate = SystemSettingHelper.GetDbClientSettingInt(SolviFenConstants.FAX_QUEUE, "Refresh Rate", AccessMode.PublicProfile, 2);

            faxSetting.ImageEditor = SystemSettingHelper.GetDbClientSettingString("EDITORS", "IMAGE_EDITOR", AccessMode.PublicProfile, "");
            faxSetting.UserName = SystemSettingHelper.GetDbClientSettingString("general", "UserName", AccessMode.PublicProfile, "");
            // home_dir falls back to the application's startup folder when missing.
            faxSetting.ClientPath = SystemSettingHelper.GetDbClientSettingString("general", "home_dir", AccessMode.PublicProfile, Application.StartupPath);
            faxSetting.ClientNode = SystemSettingHelper.GetDbClientSettingInt("general", "node", AccessMode.PublicProfile, 0);

            //Supervisor Mode
            faxSetting.PdrvRaiseAdmin = Convert.ToBoolean(Convert.ToInt32(SystemSettingHelper.GetDbClientSettingString("general", "PDRV_Raise_Admin", AccessMode.PublicProfile, "1")));
            faxSetting.FaxCopy = Convert.ToBoolean(Convert.ToInt32(SystemSettingHelper.GetDbClientSettingString("faxopt", "fax_copy", AccessMode.PublicProfile, "0")));

            // These two reads use the overload without an explicit default.
            faxSetting.FaxFrom = SystemSettingHelper.GetDbClientSettingString("faxopt", "fax_from", AccessMode.PublicProfile);
            faxSetting.FaxPhone = SystemSettingHelper.GetDbClientSettingString("faxopt", "fax_phone", AccessMode.PublicProfile);
            // The key is spelled "fax_resoultion" here and in Update, so both must change together
            // or saved values stop being found.
            faxSetting.FaxResolution = SystemSettingHelper.GetDbClientSettingInt("faxopt", "fax_resoultion", AccessMode.PublicProfile, 1);
            faxSetting.FaxPriority = SystemSettingHelper.GetDbClientSettingInt("faxopt", "fax_priority", AccessMode.PublicProfile, 5);
            faxSetting.FaxMail = SystemSettingHelper.GetDbClientSettingInt("faxopt", "fax_mail", AccessMode.PublicProfile, 0);
            faxSetting.ServerMail = SystemSettingHelper.GetDbClientSettingInt("faxopt", "server_mail", AccessMode.PublicProfile, 0);
            faxSetting.DefaultCover = SystemSettingHelper.GetDbClientSettingString("faxopt", "default_cover", AccessMode.PublicProfile, "default");
            faxSetting.DefaultModem = SystemSettingHelper.GetDbClientSettingString("faxopt", "default_modem", AccessMode.PublicProfile, "default");
            faxSetting.LastFaxedCover = SystemSettingHelper.GetDbClientSettingString("faxopt", "last_faxed_cover", AccessMode.PublicProfile, String.Empty);
            faxSetting.LastFaxedModem = SystemSettingHelper.GetDbClientSettingString("faxopt", "last_faxed_modem", AccessMode.PublicProfile, String.Empty);
            // The two manual-enable values stay strings and come from their getters, which default
            // to "True".
            faxSetting.ManualEnableFax = GetManualEnableFax();
            faxSetting.ManualEnableArchive = GetManualEnableArchive();
            return faxSetting;
        }

        
        //Save the Setting to registry, return 0 on success and -1 when there is no setting
        public int Update(FaxSetting entity)
        {
            FaxSetting faxSetting = entity;

            // A null entity returns -1 with nothing written; otherwise 0 is returned regardless of
            // the helper's write results.
            if (null != faxSetting)
            {
                //Refresh Rate
                SystemSettingHelper.WriteDbClientSetting(SolviFenConstants.FAX_QUEUE, "Refresh Rate", AccessMode.PublicProfile, faxSetting.RefreshRate.ToString());
                SystemSettingHelper.WriteDbClientSetting("EDITORS", "IMAGE_EDITOR", AccessMode.PublicProfile, faxSetting.ImageEditor);
                SystemSettingHelper.WriteDbClientSetting("general", "UserName", AccessMode.PublicProfile, faxSetting.UserName);
                SystemSettingHelper.WriteDbClientSetting("general", "ManualEnableFax", AccessMode.PublicProfile, faxSetting.ManualEnableFax);
                SystemSettingHelper.WriteDbClientSetting("general", "ManualEnableArchive", AccessMode.PublicProfile, faxSetting.ManualEnableArchive);
                // The node number goes through PadToNDigits with 3 and is written to both the
                // public profile and dbclient.ini, so the two stores get the same text.
                SystemSettingHelper.WriteDbClientSetting("general", "node", AccessMode.PublicProfile, SolviFen.BusinessEntities.StringHelper.PadToNDigits(3, faxSetting.ClientNode.ToString()));
                SystemSettingHelper.WriteDbClientSetting("general", "node", AccessMode.PrivateProfile, SolviFen.BusinessEntities.StringHelper.PadToNDigits(3, faxSetting.ClientNode.ToString()), "dbclient.ini");

                //Supervisor Mode
                SystemSettingHelper.WriteDbClientSetting("general", "PDRV_Raise_Admin", AccessMode.PublicProfile, faxSetting.PdrvRaiseAdmin ? "1" : "0");

                SystemSettingHelper.WriteDbClientSetting("faxopt", "fax_from", AccessMode.PublicProfile, faxSetting.FaxFrom);
                SystemSettingHelper.WriteDbClientSetting("faxopt", "fax_phone", AccessMode.PublicProfile, faxSetting.FaxPhone);
                SystemSettingHelper.WriteDbClientSetting("faxopt", "fax_resoultion", AccessMode.PublicProfile, faxSetting.FaxResolution.ToString());
                SystemSettingHelper.WriteDbClientSetting("faxopt", "fax_priority", AccessMode.PublicProfile, faxSetting.FaxPriority.ToString());
                SystemSettingHelper.WriteDbClientSetting("faxopt", "server_mail", AccessMode.PublicProfile, faxSetting.ServerMail.ToString());
                SystemSettingHelper.WriteDbClientSetting("faxopt", "fax_mail", AccessMode.PublicProfile, faxSetting.FaxMail.ToString());
                SystemSettingHelper.WriteDbClientSetting("faxopt", "default_cover", AccessMode.PublicProfile, faxSetting.DefaultCover);
                SystemSettingHelper.WriteDbClientSetting("faxopt", "last_faxed_cover", AccessMode.PublicProfile, faxSetting.LastFaxedCover);
                SystemSettingHelper.WriteDbClientSetting("faxopt", "default_modem", AccessMode.PublicProfile, faxSetting.DefaultModem);
                SystemSettingHelper.WriteDbClientSetting("faxopt", "last_faxed_modem", AccessMode.PublicProfile, faxSetting.LastFaxedModem);
                SystemSettingHelper.WriteDbClientSetting("faxopt", "fax_copy", AccessMode.PublicProfile, faxSetting.FaxCopy ? "1" : "0");

                return 0;
            }

            return -1;
        }

 
        //get the temporary file path, keyWord is the first part name of the file
        public string GetTemporaryConfigFilePath(int index, string keyWord)
        {
            return SystemSettingHelper.GetTemporaryFile(index, keyWord);
        }

        //check if the client computer connect a solvifen server and test for the administration previledges
        public bool TestForAdministrationPriviledges(String nodeIdentify)
        {
            // Convert.ToInt32 throws FormatException for a non-numeric nodeIdentify and gives 0
            // for null; only a library result of exactly 1 counts as having the permission, and
            // any other value returns false.
            int result = DbCSFaxLib.DbCSFaxGetUserPermissions(SolviFenConstants.hServer, Convert.ToInt32(nodeIdentify));

            if (result == 1)
            {
                return true;
            }

            return false;

        }

        #region Database Account And Authentication

        public int DbCSLogon(Int32 connection, String userName, String password, ref Int32 failReason)
        {
            return DbCSFaxLib.DbCSLogon(connection, userName, password, ref failReason);
        }

        public void DbCSLogoff(Int32 connection)
        {
            DbCSFaxLib.DbCSLogoff(connection);
        }

        #endregion

        #region SolviFen System Setting
        public int DllVersionIdentify()
        {
            // A library result of 0 is mapped to -1, so callers see -1 both for that case and as
            // the unset value.
            int dfaVersion = -1;
            dfaVersion = DbCSFaxLib.DbCSDLLVersion();


            if (dfaVersion == 0)
            {
                dfaVersion = -1;
            }

            return dfaVersion;
        }

        public bool CompileDbModem(int hServer, string modemLogFile)
        {
            // Only a negative result counts as failure; zero and positive results return true.
            int result = DbCSFaxLib.DbCSFaxCompileDbModem(hServer, modemLogFile);

            if (result < 0)
            {
                return false;
            }

            return true;
        }

        public bool CheckStatusDbModem(int hServer, string modemCheckFile)
        {
            // Same sign rule as CompileDbModem: negative means failure.
            int result = DbCSFaxLib.DbCSFaxCheckDbModem(hServer, modemCheckFile);
            if (result < 0)
            {
                return false;
            }
            return true;
        }

        public bool SuccessfulCompileDbModem(string modemLogFile)
        {
            // A missing log file returns false without calling the analysis.
            if (File.Exists(modemLogFile))
            {
                List<string> logContainer = new List<string>();
                // The whole log is read into memory line by line before analysis, and the reader
                // is closed afterwards.
                StreamReader streamReader = File.OpenText(modemLogFile);
                
                string line = null;    //store the line value during the course of reading the text file.
                while ((line = streamReader.ReadLine())!=null)
                {
                    logContainer.Add(line);
                }
                streamReader.Close();

                //Last two or last line needed to analyse for the result
                if (SuccessfullCompileLogAnalyse(logContainer))
                {
                    return true;
                }

            }
             
            return false;
        }

        private bool SuccessfullCompileLogAnalyse(List<string> strContainer)
        {
            // The log must have at least three lines even though only the last two are checked; a
            // two-line log returns false even if its last line matches.
            if (strContainer.Count >= 3)
            {
                string success = "%SOLVIFEN-I-UPDATE";
                string logStr3 = strContainer[strContainer.Count - 2];
                string logStr4 = strContainer[strContainer.Count - 1];

                // Upper-casing before an ordinal StartsWith makes the prefix test
                // case-insensitive, so "%solvifen-i-update done" on either of the last two lines
                // counts as success.
                if (logStr3.ToUpper().StartsWith(success, StringComparison.Ordinal) || logStr4.ToUpper().StartsWith(success, StringComparison.Ordinal))
                {
                    return true;
                }

            }
            
            return false;
        }

        // Get the covers names
        public List<string> GetAvailableCoversNames()
        {
            // The result stays null when the find handle is 0, so callers must tell null (open
            // failed) apart from an empty list (no covers found).
            List<string> covers = null;

            int cover = DbCSFaxLib.DbCSFaxOpenFindCover(SolviFenConstants.hServer);

            if (cover != 0)
            {
                covers = new List<string>();
                
                // One 256-character buffer is reused for every entry and its capacity is passed as
                // the size limit; each name is copied with ToString before the next call
                // overwrites the buffer.
                StringBuilder value = new StringBuilder(256);
                int result = 0;
                do
                {
                    result = DbCSFaxLib.DbCSFaxFindNextCover(cover, value, value.Capacity);
                    if (result != 0)
                    {
                        covers.Add(value.ToString());
                    }

                } while (result != 0);

                // The find handle is closed only after FindNextCover returns 0, which ends the
                // loop.
                DbCSFaxLib.DbCSFaxCloseFindCover(cover);
            }

            return covers;
        }

        //Map the modems from the servers
        public List<string> GetAvailableModemNames()
        {
            List<string> modems = null;

            // The device list is only queried when the DLL version is exactly 257 and the server
            // version is at least 257; otherwise null is returned, the same as when the list
            // cannot be opened.
            if (SolviFenConstants.DllVersionNo == 257 && SolviFenConstants.ServerVersionNo >= 257)
            {

                int modemList = DbCSFaxLib.DbCSFaxOpenDeviceList(SolviFenConstants.hServer);

                if (modemList != 0)
                {
                	
                    modems = new List<string>();
                    
                    StringBuilder value = new StringBuilder(256);

                        int result = 0;
                        do
                        {
                            result = DbCSFaxLib.DbCSFaxNextDevice(modemList, value, value.Capacity);
                            if (result != 0)
                            {
                                modems.Add(value.ToString());
                            }

                        } while (result != 0);
                   

                    // The device list handle is closed once NextDevice returns 0, after all names
                    // have been collected.
                    DbCSFaxLib.DbCSFaxCloseDeviceList(modemList);

                }
            }

            
            return modems;
           


        }

        //update last faxed cover
        public bool UpdateLastFaxedCover(string coverFile)
        {
            // Returns the helper's write result; Update rewrites this same key from the
            // FaxSetting.
            return SystemSettingHelper.WriteDbClientSetting("faxopt", "last_faxed_cover", AccessMode.PublicProfile, coverFile);  
        }
        //update last faxed modem
        public bool UpdateLastFaxedModem(string modemName)
        {
            return SystemSettingHelper.WriteDbClientSetting("faxopt", "last_faxed_modem", AccessMode.PublicProfile, modemName);  
        }


        public bool GetIniFile(int iniType, string iniFile)
        {
                // Any non-negative library result counts as success; this uses the shared hServer
                // handle, unlike DbCSFaxGetIniFile below.
                int result = DbCSFaxLib.DbCSFaxGetIniFile(SolviFenConstants.hServer, iniType, iniFile);
                if (result >= 0)
                {
                    return true;
                }

                return false;
        }

        //Put the Ini Document
        public bool PutIniFile(int iniType, string iniFile)
        {
            
            // Same boundary as GetIniFile: results of 0 and above return true.
            int result = DbCSFaxLib.DbCSFaxPutIniFile(SolviFenConstants.hServer, iniType, SolviFenConstants.TRUE, iniFile);
            
            if (result >= 0)
            {
                return true;
            }

            return false;
        }

        public string GetEditOverlayEditorPath()
        {
            // A missing overlay editor path reads as the string "0", while the graphics editor
            // below falls back to SolviFenConstants.EMPTY.
            return SystemSettingHelper.GetDbClientSettingString("EDITORS", "EDIT_OVERLAY", AccessMode.PublicProfile, "0");

        }

        public string GetGraphicsEditorPath()
        {
            return SystemSettingHelper.GetDbClientSettingString("EDITORS", "IMAGE_EDITOR", AccessMode.PublicProfile,SolviFenConstants.EMPTY);
        }

        public bool UpdateGraphicsEditorPath(string graphicsEditorPath)
        {
            return SystemSettingHelper.WriteDbClientSetting("EDITORS", "IMAGE_EDITOR", AccessMode.PublicProfile, graphicsEditorPath);
        }

        public bool UpdateEditOverlayEditorPath(string overlayEditorPath)
        {

            return SystemSettingHelper.WriteDbClientSetting("EDITORS", "EDIT_OVERLAY", AccessMode.PublicProfile, overlayEditorPath);
            
        }


        #endregion

        #region SolviFen Configuration Para
        public int AssignNodeNumber(String userName)
        {
            // Passes the library's result through unchanged, using the shared hServer handle.
            return DbCSFaxLib.DbCSFaxAssignNodeNumber(SolviFenConstants.hServer, userName);
        }

        public int DbCSFaxGetIniFile(Int32 connection, Int32 iniType, ref string iniFile)
        {
            // A temporary file name is generated with index 1 and keyword "INI" and assigned to
            // the ref argument before the download, so the caller gets the path even when the
            // library result is negative.
            string fileName = SystemSettingHelper.GetTemporaryFile(1, "INI");
            iniFile = fileName;

            return DbCSFaxLib.DbCSFaxGetIniFile(connection, iniType, fileName);
        }

        public bool DbCSFaxPutIniFile(Int32 connection, Int32 iniType, string iniFile)
        {

            int faxIni = -1;
           
            // Non-negative results count as success, the same rule as PutIniFile.
            faxIni = DbCSFaxLib.DbCSFaxPutIniFile(connection, iniType, SolviFenConstants.TRUE, iniFile);

            if (faxIni >= 0)
            {
                return true;
            }
            return false;
            
        }
        #endregion

        #region DbClient FirstTimeInvoke and SupervisorMode

        public int GetFirstTimeInvoke()
        {
            // Returns 0 when the key has never been written; UpdateFirstTimeInvoke stores the TRUE
            // constant in the same key.
            return SystemSettingHelper.GetDbClientSettingInt("Application Startup", "Invoke", AccessMode.PublicProfile, 0);
            
        }
        public void UpdateFirstTimeInvoke()
        {
         
            SystemSettingHelper.WriteDbClientSetting("Application Startup", "Invoke", AccessMode.PublicProfile, SolviFenConstants.TRUE.ToString());
            
        }

        public void WriteDefaultFaxIniSetting()
        {
            //Write Software And Fax Ini Settings
            SystemSettingHelper.WriteDbClientIniSettings();
        }

        public void UpdateQueueFilter()
        {
            //not Administration mode
            if (!SolviFenConstants.AdministrationMode)
            {
                // Outside administration mode a stored filter of 4 is reset to 1; any other value,
                // or any value in administration mode, is left unchanged. The default when missing
                // is 1.
                int filterValue = SystemSettingHelper.GetDbClientSettingInt(SolviFenConstants.FAX_QUEUE, "Display Filter", AccessMode.PublicProfile, 1);

                //in administration mode
                if (filterValue == 4)
                {
                    //Write back to Fax Detail
                    SystemSettingHelper.WriteDbClientSetting(SolviFenConstants.FAX_QUEUE, "Display Filter", AccessMode.PublicProfile, "1");
                }
            }
        }
        #endregion

        // IMAGE OPTIONS
        public void UpdateGlobalFaxImage(bool globalFaxImage)
        {
            // bool.ToString writes "True" or "False", unlike the "1"/"0" form used for other flags
            // in this class.
            SystemSettingHelper.WriteDbClientSetting("general", "bFaxImage", AccessMode.PublicProfile, globalFaxImage.ToString());
        }

        public void UpdateGlobalArchiveImage(bool globalArchiveImage)
        {
            SystemSettingHelper.WriteDbClientSetting("general", "bArchiveImage", AccessMode.PublicProfile, globalArchiveImage.ToString());
        }

        //Get the Image Option value from the registry
        public string GetManualEnableFax()
        {
            // The value is returned as stored text, with "True" when the key is missing; Update
            // writes it back without conversion.
            return SystemSettingHelper.GetDbClientSettingString("general", "ManualEnableFax", AccessMode.PublicProfile, "True");
        }

        public string GetManualEnableArchive()
        {
            return SystemSettingHelper.GetDbClientSettingString("general", "ManualEnableArchive", AccessMode.PublicProfile, "True");
        }
        #region FileIDS

        public int GetFileIds(string section)
        {
            // A missing section key reads as the FALSE constant.
            return SystemSettingHelper.GetDbClientSettingInt("FILEIDS", section, AccessMode.PublicProfile, SolviFenConstants.FALSE);
        }

        public bool UpdateFieldIds(string section, int number)
        {
            // The number is zero-padded to at least four digits: 7 is written as "0007" and 12345
            // as "12345".
            return SystemSettingHelper.WriteDbClientSetting("FILEIDS", section, AccessMode.PublicProfile, String.Format("{0:0000}", number));
        }

        #endregion
    }
}

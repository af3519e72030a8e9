using System;
using System.Collections.Generic;
using System.Text;
using SolviFen.DataAccess;
using System.IO;
using Diagnostics = System.Diagnostics;
using SolviFen.BusinessEntities;
using GUIDbAC = GUIDbACm;

namespace SolviFen.BusinessLogic
{
    /// <summary>
    /// Business facade over FaxSettingDAC. Most members pass straight through. The only local logic
    /// is naming temp files, listing files in the temp directory, and writing the client path and
    /// node settings.
    /// </summary>
    public class FaxSettingBC
    {
        /// <summary>
        /// Each instance creates and owns its own data-access object, so nothing is shared between
        /// FaxSettingBC instances.
        /// </summary>
        FaxSettingDAC _dac = new FaxSettingDAC();

        /// <summary>
        /// Get a FaxSetting entity
        /// </summary>
        /// <returns>A FaxSetting entity</returns>
        public FaxSetting Get()
        {
            return _dac.Get();
        }

        /// <summary>
        /// Update a FaxSetting entity
        /// </summary>
        /// <param name="entity">FaxSetting entity</param>
        /// <returns>int</returns>
        public int Update(FaxSetting entity)
        {
            return _dac.Update(entity);
        }

        /// <summary>
        /// Write Default Fax Ini setting to registry
        /// </summary>
        public void WriteDefaultFaxIniSetting()
        {
            _dac.WriteDefaultFaxIniSetting();
        }

        /// <summary>
        /// Get Temporary Config File Path
        /// </summary>
        /// <param name="index">index</param>
        /// <param name="keyword">keyword for name printing files</param>
        /// <returns>Temporary Config File Path</returns>
        public string GetTemporaryConfigFilePath(int index, string keyword)
        {
            return _dac.GetTemporaryConfigFilePath(index, keyword);
        }

        public int AssignNodeNumber(string userName)
        {
            return _dac.AssignNodeNumber(userName);
        }

        /// <summary>
        /// Provide support for dissimilar Client/Server versioning
        /// </summary>
        /// <returns>Identifier of Client version</returns>
        public int DllVersionIdentify()
        {
            return _dac.DllVersionIdentify();
        }

        /// <summary>
        /// Test if user has priviledges used for Administration
        /// </summary>
        /// <param name="nodeIdentify">node identify</param>
        /// <returns>Whether user has priviledges used for Administration</returns>
        public bool TestForAdministrationPriviledges(string nodeIdentify)
        {
            return _dac.TestForAdministrationPriviledges(nodeIdentify);
        }

        /// <summary>
        /// Perform a logon on the given server connection
        /// </summary>
        /// <param name="connection">Server connection</param>
        /// <param name="userName">User Name</param>
        /// <param name="password">Password</param>
        /// <param name="failReason">fail reason</param>
        /// <returns>Logon result</returns>
        public int DbCSLogon(int connection, string userName, string password, ref int failReason)
        {
            // failReason is passed by reference so the data-access layer can report why a logon
            // failed alongside the returned code.
            return _dac.DbCSLogon(connection, userName, password, ref failReason);
        }

        /// <summary>
        /// Log off from the server
        /// </summary>
        /// <param name="connection">Server connection</param>
        public void DbCSLogoff(int connection)
        {
            _dac.DbCSLogoff(connection);
        }

        //Database Connection Server (dbcs)FaxGetIniFile
        // Returns true to tell it worked ; returns false to tell it failed.
        /// <summary>
        /// Connect to DbControl and fetch a ini file.
        /// This is the current file responsible for this function.
        /// </summary>
        /// <param name="connection">Server Connection</param>
        /// <param name="iniType">The type of ini file to fetch</param>
        /// <param name="iniFile">The ini file path</param>
        /// <returns>Whether connect succeeded or not</returns>
        public bool DbCSFaxGetIniFile(int connection, int iniType, ref string iniFile)
        {
            // The data-access call returns a status number. Only a positive value counts as
            // fetched; zero and negative values both map to false.
            int nRet = _dac.DbCSFaxGetIniFile(connection, iniType, ref iniFile);
            return (nRet > 0);
        }

        //Database Connection Server FaxPutIniFile
        // Returns true to tell it worked ; returns false to tell it failed.
        /// <summary>
        /// Connect to DbControl and put a ini file.
        /// To get the file from the server into a temp directory, use DbCSFaxGetIniFile().
        /// </summary>
        /// <param name="connection">Server Connection</param>
        /// <param name="iniType">The type of ini file to update</param>
        /// <param name="iniFile">The ini file path</param>
        /// <returns>Whether upagte succeeded or not</returns>
        public bool DbCSFaxPutIniFile(int connection, int iniType, string iniFile)
        {
            return _dac.DbCSFaxPutIniFile(connection, iniType, iniFile);
        }

        /// <summary>
        /// Get IniFile from file server
        /// </summary>
        /// <param name="iniType">ini type</param>
        /// <param name="iniFile">ini file name </param>
        /// <returns>Whether get success from server</returns>
        public bool GetIniFile( int iniType, string iniFile )
        {
            return _dac.GetIniFile(iniType, iniFile);
        }

        /// <summary>
        /// Put IniFile into Server
        /// </summary>
        /// <param name="iniType">int</param>
        /// <param name="iniFile">ini file path</param>
        /// <returns>Whether put success from server</returns>
        public bool PutIniFile(int iniType, string iniFile)
        {
            return _dac.PutIniFile(iniType, iniFile);
        }

        //DbCSFaxCompileDbModem
        // Returns true to tell it worked ; returns false to tell it failed.
        /// <summary>
        /// Compile as dbmodem file
        /// </summary>
        /// <param name="hServer">Db cs</param>
        /// <param name="modemLogFile">ModemLogFile</param>
        /// <returns>Whether compile modem success</returns>
        public bool CompileDbModem(int hServer, string modemLogFile)
        {
            return _dac.CompileDbModem(hServer, modemLogFile);
        }

        /// <summary>
        /// Check  status DbModemFile
        /// </summary>
        /// <param name="modemCheckFile">modemCheckFile</param>
        /// <returns>Whether check success</returns>
        public bool CheckStatusDbModem(int hServer, string modemCheckFile)
        {
            return _dac.CheckStatusDbModem(hServer, modemCheckFile);
        }

        /// <summary>
        /// Check whether dbmodem compile successs
        /// </summary>
        /// <param name="modemLogFile">modemLogFile</param>
        /// <returns>Whether dbmodem compile success</returns>
        public bool SuccessfulCompileDbModem(string modemLogFile)
        {
            return _dac.SuccessfulCompileDbModem(modemLogFile);
        }

        /// <summary>
        /// Get audityReportStatusFile path
        /// </summary>
        /// <returns>AuditStatusFile path</returns>
        public string GetAuditStatusFile()
        {
            // An empty string, not null, is returned when no temporary directory can be allocated,
            // so callers must test for an empty path.
            string auditReportStatusFile = string.Empty;
            // The builder's capacity of 256 is the buffer size handed to the temp-name helper, and
            // the generated name is read back from it.
            StringBuilder path = new StringBuilder(256);
            string pathBuf = SystemSettingHelper.AllocateTemporaryDirectory();
            if (!string.IsNullOrEmpty(pathBuf))
            {
                // "AUS" is the prefix of the generated status-file name inside the allocated
                // temporary directory.
                SystemSettingHelper.GetTempFileName(pathBuf, "AUS", 1, path);
                auditReportStatusFile = path.ToString();
            }
            return auditReportStatusFile;
        }

        /// <summary>
        /// Get all cover file names in temp path
        /// </summary>
        /// <returns>All cover file names in temp path</returns>
        public string[] GetCoverFiles()
        {
            // Null is returned when there is no temporary directory. A directory with no matching
            // files gives an empty array instead.
            string coverDirPath = SystemSettingHelper.AllocateTemporaryDirectory();
            if (string.IsNullOrEmpty(coverDirPath))
            {
                return null;
            }

            // Directory.GetFiles returns full paths, not bare names, and searches only the top
            // directory.
            return Directory.GetFiles(coverDirPath, "COV*.*");
        }

        /// <summary>
        /// Get all overlay file names in temp path
        /// </summary>
        /// <returns>All overlay file names in temp path</returns>
        public string[] GetOverlayFiles()
        {
            // This follows the same null-versus-empty rule as GetCoverFiles.
            string coverDirPath = SystemSettingHelper.AllocateTemporaryDirectory();
            if (string.IsNullOrEmpty(coverDirPath))
            {
                return null;
            }

            return Directory.GetFiles(coverDirPath, "OBM*.*,OPX*.*");
        }

        /// <summary>
        /// Get available modem names list
        /// </summary>
        /// <returns>Available modem names list</returns>
        public List<string> GetAvailableModemNames()
        {
            return _dac.GetAvailableModemNames();
        }

        /// <summary>
        /// Get all available cover names
        /// </summary>
        /// <returns>All available cover names</returns>
        public List<string> GetAvailableCoversNames()
        {
            return _dac.GetAvailableCoversNames();
        }

        /// <summary>
        /// Update registry with last faxed cover
        /// </summary>
        /// <param name="coverFile">cover file</param>
        public bool UpdateLastFaxedCover(string coverFile)
        {
            return _dac.UpdateLastFaxedCover(coverFile);
        }

        /// <summary>
        /// Update registry with last faxed modem
        /// </summary>
        /// <param name="modemName">modem name</param>
        public bool UpdateLastFaxedModem(string modemName)
        {
            return _dac.UpdateLastFaxedModem(modemName);
        }

        /// <summary>
        /// Get Overlay Editor Path
        /// </summary>
        /// <returns>Overlay Editor Path</returns>
        public string GetEditOverlayEditorPath()
        {
            return _dac.GetEditOverlayEditorPath();
        }

        /// <summary>
        /// Update Overlay Editor Path
        /// </summary>
        /// <param name="overlayEditorPath">Overlay Editor Path</param>
        /// <returns>Whether update success</returns>
        public bool UpdateEditOverlayEditorPath(string overlayEditorPath)
        {
            return _dac.UpdateEditOverlayEditorPath(overlayEditorPath);
        }

        /// <summary>
        /// Get Graphics Editor Path
        /// </summary>
        /// <returns>Graphics Editor Path</returns>
        public string GetGraphicsEditorPath()
        {
            return _dac.GetGraphicsEditorPath();
        }

        /// <summary>
        /// Update Graphics Editor Path
        /// </summary>
        /// <param name="graphicsEditorPath">Graphics Editor Path</param>
        /// <returns>Whether update success</returns>
        public bool UpdateGraphicsEditorPath(string graphicsEditorPath)
        {
            return _dac.UpdateGraphicsEditorPath(graphicsEditorPath);
        }

        /// <summary>
        /// Get First time invocation  from registry
        /// </summary>
        /// <returns> First time invocation </returns>
        public int GetFirstTimeInvoke()
        {
            return _dac.GetFirstTimeInvoke();
        }

        /// <summary>
        /// Update First time invoke in registry
        /// </summary>
        public void UpdateFirstTimeInvoke()
        {
            _dac.UpdateFirstTimeInvoke();
        }

        /// <summary>
        /// Update queue filter value in registry
        /// </summary>
        public void UpdateQueueFilter()
        {
            _dac.UpdateQueueFilter();
        }

        /// <summary>
        /// Update  Global Fax Image in registry
        /// </summary>
        /// <param name="globalFaxImage">Global Fax Image</param>
        public void UpdateGlobalFaxImage(bool globalFaxImage)
        {
            _dac.UpdateGlobalFaxImage(globalFaxImage);
        }

        /// <summary>
        /// Update  Global Archive Image in registry
        /// </summary>
        /// <param name="globalArchiveImage">Global Fax Image</param>
        public void UpdateGlobalArchiveImage(bool globalArchiveImage)
        {
            _dac.UpdateGlobalArchiveImage(globalArchiveImage);
        }

        /// <summary>
        /// Get Manual Enable Fax from registry
        /// </summary>
        /// <returns>Manual Enable Fax</returns>
        public string GetManualEnableFax()
        {
            return _dac.GetManualEnableFax();
        }

        /// <summary>
        /// Get Manual  EnableArchive from registry
        /// </summary>
        /// <returns>Manual Enable Archive</returns>
        public string GetManualEnableArchive()
        {
            return _dac.GetManualEnableArchive();
        }
        /// <summary>
        /// Update client settings with the client path and node
        /// </summary>
        /// <param name="startupPath">client's path</param>
        public void UpdateRegistryWithClientPathAndNode(string startupPath)
        {
            // The helper's returned length is used to cut the builder's text. It must not exceed
            // the text written, and a length of 0 leaves only the appended backslash.
            StringBuilder startupPathShortSB = new StringBuilder(256);
            int length = SystemSettingHelper.GetShortPathName(startupPath, startupPathShortSB, startupPathShortSB.Capacity);
            // A trailing backslash is appended so that later concatenation forms paths inside the
            // directory, e.g. C:\PROGRA~1\SOLVIFEN plus "\" plus "SolviFen.exe".
            string startupPathShort = startupPathShortSB.ToString().Substring(0, length) + @"\";

            // The same home_dir value goes to two stores: first in registry mode naming
            // dbclient.ini, then in ini-file mode with no file name.
            SystemSettingHelper.WriteDbClientSetting("general", "home_dir", AccessMode.WRITE_OVERRIDE_EXISTING_REGISTRY, startupPathShort, "dbclient.ini");
            SystemSettingHelper.WriteDbClientSetting("general", "home_dir", AccessMode.WRITE_OVERRIDE_EXISTING_INI_FILE, startupPathShort, null);
            SystemSettingHelper.WriteDbClientSetting("general", "fax_executable_path", AccessMode.WRITE_OVERRIDE_EXISTING_INI_FILE, startupPathShort + "SolviFen.exe", null);

            // The node is read with a default of "000" and copied to the ini-file store, so after
            // this call both stores hold the same node value.
            string fullName = SystemSettingHelper.GetDbClientSettingString("general", "node", AccessMode.WRITE_OVERRIDE_EXISTING_REGISTRY, "000", "dbclient.ini");
            SystemSettingHelper.WriteDbClientSetting("general", "node", AccessMode.WRITE_OVERRIDE_EXISTING_INI_FILE, fullName, null);
        }

        /// <summary>
        /// Set Global Variables for Client Directort Structure:HomeDir, WorkDir and NodeIdentify
        /// </summary>
        /// <param name="startupPath">client's path</param>
        public void SetClientDirectoryStructureGlobals(string startupPath)
        {
            // Unlike UpdateRegistryWithClientPathAndNode, no backslash is appended here; it is
            // added only to the fallback default passed below.
            StringBuilder startupPathShortSB = new StringBuilder(256);
            int length = SystemSettingHelper.GetShortPathName(startupPath, startupPathShortSB, startupPathShortSB.Capacity);
            string startupPathShort = startupPathShortSB.ToString().Substring(0, length);

            // Only the registry is read. The short startup path is used when home_dir is absent.
            SolviFenConstants.HomeDir = SystemSettingHelper.GetDbClientSettingString("general", "home_dir", AccessMode.READ_REGISTRY_ONLY, startupPathShort + "\\", null);
            // A stored value may lack the trailing separator. Normalising it means HomeDir always
            // ends in "\" before WorkDir is built from it.
            if (!SolviFenConstants.HomeDir.EndsWith(@"\"))
                SolviFenConstants.HomeDir += @"\";
            // WorkDir is HomeDir plus "dbwork", e.g. C:\SOLVIFEN\ becomes C:\SOLVIFEN\dbwork.
            SolviFenConstants.WorkDir = System.IO.Path.Combine(SolviFenConstants.HomeDir, "dbwork");
            SolviFenConstants.NodeIdentify = SystemSettingHelper.GetDbClientSettingString("general", "node", AccessMode.READ_REGISTRY_ONLY, "000", null);

            // The node identifier goes through PadToNDigits with width 3, the same width as the
            // "000" default.
            SolviFenConstants.NodeIdentify = StringHelper.PadToNDigits(3, SolviFenConstants.NodeIdentify);

            // create work_dir directory if it doesn't exist
            if (!Directory.Exists(SolviFenConstants.WorkDir))
            {
                Directory.CreateDirectory(SolviFenConstants.WorkDir);
            }
        }

        /// <summary>
        /// Create file fields and index
        /// </summary>
        /// <param name="section">file section</param>
        /// <returns>file ids</returns>
        public int GetFileIds(string section)
        {
            return _dac.GetFileIds(section);
        }

        /// <summary>
        /// Set file fields and index
        /// </summary>
        /// <param name="section">file section</param>
        /// <param name="number">file id</param>
        /// <returns>Whether file Id set success </returns>
        public bool UpdateFieldIds(string section, int number)
        {
            return _dac.UpdateFieldIds(section, number);
        }
    }
}

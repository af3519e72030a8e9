using SolviFen.DataAccess;
using SolviFen.BusinessEntities;

namespace SolviFen.BusinessLogic
{
    /// <summary>
    /// Facade over ArchiveSettingDAC, plus the logoff-then-disconnect sequence for an archive
    /// server connection.
    /// </summary>
    public class ArchiveSettingBC
    {
        ArchiveSettingDAC _dac = new ArchiveSettingDAC();

        /// <summary>
        /// Get ArchiveSetting entity
        /// </summary>
        /// <returns>ArhiveSetting entity</returns>
        public ArchiveSetting Get()
        {
            return _dac.Get();
        }

        /// <summary>
        /// Update ArchiveSetting entity
        /// </summary>
        /// <param name="entity">ArchiveSetting entity</param>
        /// <returns>Count</returns>
        public int Update(ArchiveSetting entity)
        {
            return _dac.Update(entity);
        }

        /// <summary>
        /// Get Default ArchiveServer
        /// </summary>
        /// <returns>Default Archive Server</returns>
        public Server GetDefaultArchiveServer()
        {
            return _dac.GetDefaultArchiveServer();
        }

        //DbCSConnect(Database Control Server connect function)
        /// <summary>
        /// Connect to SolviFen server
        /// </summary>
        /// <param name="serverName">Server name</param>
        /// <param name="serverPort">Server port</param>
        /// <returns>Server connection</returns>
        public int DbCSConnect(string serverName, int serverPort)
        {
            return _dac.DbCSConnect(serverName, serverPort);
        }

        /// <summary>
        /// Disconnect from the SolviFen server
        /// </summary>
        /// <param name="connection">Server connection</param>
        public void DbCSDisconnect(int connection)
        {
            _dac.DbCSDisconnect(connection);
        }


        /// <summary>
        /// Perform a logon and provide privilege validation for the requesting client.
        /// This operation must be performed before any methods to the SolviFen server.
        /// </summary>
        /// <param name="connection">Server connection</param>
        /// <param name="userName">User Name</param>
        /// <param name="password">Password</param>
        /// <param name="failReason">fail  reason</param>
        /// <returns>Whether logon success</returns>
        public int DbCSLogon(int connection, string userName, string password, ref int failReason)
        {
            // failReason is passed by reference so the data-access layer can report why the logon
            // failed.
            return _dac.DbCSLogon(connection, userName,  password, ref failReason);
        }

        /// <summary>
        /// Log off from the SolviFen ARchive Server
        /// </summary>
        /// <param name="connection">Server connection</param>
        public void DbCSLogoff(int connection)
        {
            _dac.DbCSLogoff(connection);
        }

        /// <summary>
        /// This method is a convenience.
        /// It calls DbCSLogoff() and then DbCSDisconnect().
        /// </summary>
        /// <param name="connection">Server connection</param>
        public void Logoff(int connection)
        {
            // Logoff runs before disconnect because it is sent over the still-open connection.
            // Reversing the order would log off on a closed handle.
            DbCSLogoff(connection);
            DbCSDisconnect(connection);
        }

        /// <summary>
        /// Logs off and disconnects, then sets archiveSetting.Server, .DocumentType, and .DocumentTypes to 0, empty, and null respectively.
        /// </summary>
        /// <param name="archiveSetting">connected Archive setting</param>
        public void Logoff(ArchiveSetting archiveSetting)
        {
            // This uses the same order as Logoff(int). The fields are then reset so that Server 0
            // marks the setting as not connected, and the old handle must not be reused.
            DbCSLogoff(archiveSetting.Server);
            DbCSDisconnect(archiveSetting.Server);
            archiveSetting.Server = 0;
            archiveSetting.DocumentType = string.Empty;
            archiveSetting.DocumentTypes = null;
        }

        /// <summary>
        /// To support dissimilar versioning between client & server
        /// </summary>
        /// <param name="connection">Server connection</param>
        /// <returns>Server version, or -1 when it is older than 257</returns>
        public int ServerVersionIdentify(int connection)
        {
            int ien_serverVersion = _dac.DbCSServerVersion(connection);
            // Any version below 257 is collapsed to -1, so callers test for -1 instead of
            // comparing numbers. Example: 256 gives -1, 257 gives 257.
            if (ien_serverVersion < 257)
            {
                // 257 is the first version that we need to check.
                ien_serverVersion = -1;
            }            
            return ien_serverVersion;
        }

        /// <summary>
        /// To support dissimilar versioning between client & server
        /// </summary>
        /// <param name="connection">Server connection</param>
        /// <returns>Whether set logon success</returns>
        public int ProcessServerVersion(int connection)
        {
            return _dac.ProcessServerVersion(connection);
        }

        /// <summary>
        /// Get DBCS Connection 
        /// </summary>
        /// <param name="archive">archive</param>
        /// <returns>connection value</returns>
        public int GetDBCSConnection(ref ArchiveSetting archive)
        {
            // archive is passed by reference so the data-access layer can update the caller's
            // setting while obtaining the connection.
            return _dac.GetDBCSConnection(ref archive);
        }

        /// <summary>
        /// Whether user has license for search function. 
        /// </summary>
        /// <returns>Whether user has license for search function.</returns>
        public bool IsLookupEnabled()
        {
            return _dac.IsLookupEnabled();
        }
    }
}

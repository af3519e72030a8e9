/*
 * Loads and saves the archive connection settings (server name, port, user, password, document
 * type, lookup flag) in the DbArchive section of the client settings through SystemSettingHelper,
 * and wraps the DbCSArchiveLib connect, logon, logoff, disconnect and server-version calls. An
 * ArchiveSetting from Get is the usual input to GetDBCSConnection, which first closes any handle
 * already held in its Server field and then stores the new connection handle there.
 * ProcessServerVersion takes such a handle, returns the server version and records an
 * incompatibility flag in the Main section when the version is low. The default server and the
 * lookup switch are read from separate registry paths, not the DbArchive client section.
 */
using System;
using System.Linq;

using SolviFen.BusinessEntities;

namespace SolviFen.DataAccess
{
    public class ArchiveSettingDAC
    {
        //Get the archive setting from registry
        public ArchiveSetting Get()
        {
            // Get builds a new object on each call; a missing key falls back to the given default,
            // so ServerPort reads as "31417" and the other strings as empty.
            ArchiveSetting archive = new ArchiveSetting();

            archive.ServerName = SystemSettingHelper.GetDbClientSettingString("DbArchive", "ServerName", AccessMode.PublicProfile, "");

            archive.ServerPort = SystemSettingHelper.GetDbClientSettingString("DbArchive", "ServerPort", AccessMode.PublicProfile, "31417");

            archive.UserName = SystemSettingHelper.GetDbClientSettingString("DbArchive", "UserName", AccessMode.PublicProfile, "");

            archive.Password = SystemSettingHelper.GetDbClientSettingString("DbArchive", "Password", AccessMode.PublicProfile,"");

            archive.DocumentType = SystemSettingHelper.GetDbClientSettingString("DbArchive", "DocumentType", AccessMode.PublicProfile, "");

            // Lookup is stored as an integer string and Convert.ToInt32 then Convert.ToBoolean
            // turns it into a flag: "1" gives true, "0" gives false, and a non-numeric stored
            // value throws FormatException.
            archive.Lookup = Convert.ToBoolean(Convert.ToInt32(SystemSettingHelper.GetDbClientSettingString("DbArchive", "Lookup", AccessMode.PublicProfile, SolviFenConstants.FALSE.ToString())));

            return archive;
        }

        //Save the archive setting to registry, return 0 on success and -1 when there is no setting
        public int Update(ArchiveSetting entity)
        {
            ArchiveSetting archive = entity;

            // A null entity returns -1 without writing anything; otherwise the result is always 0,
            // whatever the helper's writes return.
            if (null != archive)
            {
                // Lookup is written as the TRUE or FALSE constant's integer string, the same form
                // Get parses back.
                SystemSettingHelper.WriteDbClientSetting("DbArchive", "Lookup", AccessMode.PublicProfile, archive.Lookup ? SolviFenConstants.TRUE.ToString() : SolviFenConstants.FALSE.ToString());                
                   
                SystemSettingHelper.WriteDbClientSetting("DbArchive", "ServerName", AccessMode.PublicProfile, archive.ServerName);
                SystemSettingHelper.WriteDbClientSetting("DbArchive", "ServerPort", AccessMode.PublicProfile, archive.ServerPort);
                SystemSettingHelper.WriteDbClientSetting("DbArchive", "UserName", AccessMode.PublicProfile, archive.UserName);
                SystemSettingHelper.WriteDbClientSetting("DbArchive", "Password", AccessMode.PublicProfile, archive.Password);

                // A null DocumentType leaves the stored value unchanged, while the four strings
                // above are written as given.
                if (null != archive.DocumentType)
                {
                    SystemSettingHelper.WriteDbClientSetting("DbArchive", "DocumentType", AccessMode.PublicProfile, archive.DocumentType);
                }

                return 0;
            }

            return -1;
        }

        //Get the default DbArchive Server
        public Server GetDefaultArchiveServer()
        {
            Server server = new Server();
            server.ServerName = SystemSettingHelper.GetSetting(SolviFenConstants.DbArchiveRegistryPath, "Default Server","Name",SolviFenConstants.EMPTY);
            int port = 0;
            // A missing or non-numeric port makes TryParse set port to 0, so "abc" yields
            // ServerPort 0.
            int.TryParse(SystemSettingHelper.GetSetting(SolviFenConstants.DbArchiveRegistryPath, "Default Server", "Port", SolviFenConstants.EMPTY), out port);
            server.ServerPort = port;
            return server;
        }
        #region Dll functions
        public int DbCSConnect(string serverName, int port)
        {
            return DbCSArchiveLib.DbCSConnect(serverName, port);
        }

        public void DbCSLogoff(Int32 connnection)
        {
            DbCSArchiveLib.DbCSLogoff(connnection);
        }

        public void DbCSDisconnect(Int32 connection)
        {
            DbCSArchiveLib.DbCSDisconnect(connection);
        }

        public int DbCSLogon(Int32 connect, String userName, String password, ref Int32 failReason)
        {
            return DbCSArchiveLib.DbCSLogon(connect, userName, password, ref failReason);
        }

        public int DbCSServerVersion(Int32 connection)
        {
            return DbCSArchiveLib.DbCSServerVersion(connection);
        }

        #endregion

        #region Archive Connection Handler

        public int GetDBCSConnection(ref ArchiveSetting archive)
        {
            //already conencted dbarchive logoff the handler
            if(0 != archive.Server)
            {
                // Log off before disconnecting the same handle, then clear Server so that an
                // exception in the connect step below leaves 0 rather than a closed handle.
                DbCSLogoff(archive.Server);
                DbCSDisconnect(archive.Server);
                archive.Server = 0;
            }

            //call the dll function DbCSConnect to get the connection value
            archive.DocumentTypes = new GUIDbACm.cDocumentTypesClass();
            // Convert.ToInt32 throws FormatException for a non-numeric ServerPort; the handle from
            // DbCSConnect is both stored in archive.Server and returned.
            archive.Server = DbCSConnect(archive.ServerName, Convert.ToInt32(archive.ServerPort));

            return archive.Server;

        }

        /// <summary>
        /// The version is returned unchanged in every case; only a version below 257 touches the
        /// registry.
        /// </summary>
        public int ProcessServerVersion(Int32 connection)
        {
            //check server version
            int dbaVersion = DbCSServerVersion(connection);

            //old server, remember in the registry that the incompatible server was detected
            if (dbaVersion < 257)
            {
                //Read the registry to check if we already flagged the incompatible DbScanArchive service
                string errorFlag = SystemSettingHelper.GetDbClientSettingString("Main", "DbAServer_Incompatible_Flag",AccessMode.PublicProfile,"-1");
                // A missing flag reads as the "-1" default and parses to -1; a non-numeric stored
                // value leaves result at 0.
                int result = 0;
                int.TryParse(errorFlag, out result);

                //If the flag was never set before then set it
                if (result == -1 || result == SolviFenConstants.FALSE)
                {
                    // The flag is written only when it is -1 or equals FALSE, so once it holds
                    // another value it is not rewritten.
                    SystemSettingHelper.WriteDbClientSetting("Main", "DbAServer_Incompatible_Flag", AccessMode.PublicProfile, SolviFenConstants.TRUE.ToString());
                }
            }

            return dbaVersion;
        }

        #endregion

        #region ArchiveLookup

        public bool IsLookupEnabled()
        {
            // This reads the lookup switch through GetSetting under DbClientRegistryPath, and its
            // fallback is TRUE whereas Get falls back to FALSE.
            return Convert.ToBoolean(Convert.ToInt32(SystemSettingHelper.GetSetting(SolviFenConstants.DbClientRegistryPath,"DbArchive","Lookup",SolviFenConstants.TRUE.ToString())));
        }
       
        #endregion
    }
}

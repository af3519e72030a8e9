/*
 * Keeps the client's list of fax servers and the default-server record in the DbClient settings
 * store, and opens and closes server connections through DbCSFaxLib. The list is stored under
 * comms as a NumServers count plus numbered Server1, Server2, ... subkeys holding ServerName and
 * ServerPort; GetAll reads that layout and UpdateServerList rewrites it. Connect fills a Server
 * with its handle, version and IP address. UpdateDefaultServer puts a handle both into the shared
 * SolviFenConstants.hServer and into the Default Server settings, and Disconnect resets the stored
 * handle to 0.
 */
namespace SolviFen.DataAccess
{
    using System;
    using System.Collections.Generic;
    using System.Text;

    using SolviFen.BusinessEntities;

    /// <summary>
    /// Data Access Commponent for Server Entity
    /// </summary>
    public class ServerDAC
    {
        #region Get All Servers

        /// <summary>
        /// Get all listed servers
        /// </summary>
        /// <returns>list of servers</returns>
        public Server[] GetAll()
        {
            List<Server> list = new List<Server>();
            // A missing NumServers reads as the default 0 and gives an empty array; a non-numeric
            // value makes Convert.ToInt32 throw FormatException.
            int numServer = Convert.ToInt32(SystemSettingHelper.GetDbClientSettingString("comms", "NumServers", AccessMode.PublicProfile, @"0"));
            for (int i = 0; i < numServer; i++)
            {
                // Subkeys are numbered from 1: with NumServers 2 the loop reads comms\Server1 and
                // comms\Server2.
                string serverIndex = (i + 1).ToString();
                string serverName = SystemSettingHelper.GetDbClientSettingString(
                                                        "comms" + @"\Server" + serverIndex,
                                                        "ServerName",
                                                        AccessMode.PublicProfile, 
                                                        string.Empty);

                // A missing port falls back to the default string and a missing name to an empty
                // string; the entry is added either way.
                string serverPort = SystemSettingHelper.GetDbClientSettingString(
                                                    "comms" + @"\Server" + serverIndex,
                                                    "ServerPort",
                                                    AccessMode.PublicProfile, 
                                                    @"31419");

                list.Add(new Server(serverName, Convert.ToInt32(serverPort)));
            }

            return list.ToArray();
        }
        #endregion

        #region Update Server List

        public void UpdateServerList(List<Server> servers)
        {
            // A null list leaves the stored settings untouched; otherwise the whole comms key is
            // removed first, so going from three servers to two leaves no stale Server3.
            if (servers != null)
            {
                // Remove all keys
                SystemSettingHelper.DeleteSetting(SolviFenConstants.DbClientRegistryPath, "comms");                

                // Create commuication setting
                SolviFenConstants.DbClientRegistryPath.CreateSubKey("comms");

                // Update number of servers
                int count = servers.Count;
                // The count is written before the numbered subkeys, and GetAll uses it to decide
                // how many subkeys to read.
                SystemSettingHelper.WriteDbClientSetting("comms", "NumServers", AccessMode.PublicProfile, count.ToString());

                // Update servers
                for (int i = 0; i < count; i++)
                {
                    int indexedServer = i+1;
                    string serverIndex = indexedServer.ToString();
                    // Uses the same 1-based numbering as GetAll, and each subkey is created before
                    // its two values are written.
                    SolviFenConstants.DbClientRegistryPath.CreateSubKey("comms" + @"\Server" + serverIndex.ToString());
                    SystemSettingHelper.WriteDbClientSetting(
                                                        "comms" + @"\Server" + serverIndex, 
                                                        "ServerName",
                                                        AccessMode.PublicProfile, 
                                                        servers[i].ServerName);

                    SystemSettingHelper.WriteDbClientSetting(
                                                        "comms" + @"\Server" + serverIndex, 
                                                        "ServerPort", 
                                                        AccessMode.PublicProfile, 
                                                        servers[i].ServerPort.ToString());                    
                }
            }
        }
        #endregion

        #region DbCSFax functions

        /// <summary>
        /// Connect method to server - assigns handle
        /// </summary>
        /// <param name="server">Server value</param>
        /// <returns>succcess/negative-value</returns>
        public bool Connect(Server server)
        {
            bool status = false;

            // Any exception, such as a non-numeric port or a failing library call, is swallowed
            // and reported as false.
            try
            {
                int retVal = DbCSFaxLib.DbCSConnect(server.ServerName, Convert.ToInt32(server.ServerPort));
                // A zero return means no connection, and the Server object is then left unchanged.
                if (retVal != 0)
                {
                    server.Handle = retVal;
                    server.VersionNo = DbCSFaxLib.DbCSServerVersion(retVal);
                    StringBuilder ipAddress = new StringBuilder(256);
                    // The library fills the 256-character buffer with the server's IP address
                    // text.
                    DbCSFaxLib.DbCSIPAddress(retVal, ipAddress);
                    server.IPAddress = ipAddress.ToString();
                    
                    status = true;
                }
            }
            catch (Exception)
            {
            }

            return status;
        }

        public bool Disconnect(Server server)
        {
            // Closes the handle and writes 0 as the stored Default Server handle; the shared
            // SolviFenConstants.hServer is not changed, and the method returns true in every case.
            DbCSFaxLib.DbCSDisconnect(server.Handle);
            SystemSettingHelper.WriteDbClientSetting("Default Server", "Handle", AccessMode.PublicProfile, "0");
            return true;
        }
        #endregion

        public Server GetDefaultServer()
        {
            Server server = new Server();
            string serverPort = string.Empty;
            int retVal = 0;

            // Name is null when unset; Connected defaults to 0.
            server.ServerName = SystemSettingHelper.GetDbClientSettingString("Default Server", "Name", AccessMode.PublicProfile, null);
            serverPort = SystemSettingHelper.GetDbClientSettingString("Default Server", "Port", AccessMode.PublicProfile, "31415");
            server.ServerConnected = SystemSettingHelper.GetDbClientSettingInt("Default Server", "Connected", AccessMode.PublicProfile, 0);
            // A non-numeric stored port gives 0 instead of an exception.
            if (Int32.TryParse(serverPort, out retVal))
            {
                server.ServerPort = retVal;
            }
            else
            {
                server.ServerPort = 0;
            }

            return server;
        }

        public bool UpdateDefaultServer(int hServer)
        {
            // Sets the shared handle that AddressContactDAC and several FaxDAC methods pass on
            // each call, then saves it in the settings.
            SolviFenConstants.hServer = hServer;
            SystemSettingHelper.WriteDbClientSetting("Default Server", "Handle", AccessMode.PublicProfile, hServer.ToString());
            return true;
        }

        public int GetInvokeWarning()
        {
            return SystemSettingHelper.GetDbClientSettingInt(
                                            "Default Server", 
                                            "Server_Incompatible_Flag", 
                                            AccessMode.PublicProfile, 
                                            0);
        }

        public bool UpdateInvokeWarning(string valueSetting)
        {
            SystemSettingHelper.WriteDbClientSetting("Default Server", "Server_Incompatible_Flag", AccessMode.PublicProfile, valueSetting);
            return true;
        }

        public void UpdateRegistyWithServerConnect(Server server)
        {
            // Connected is only ever raised to 1 here and never lowered, while name and port are
            // overwritten on every call.
            int retVal = SystemSettingHelper.GetDbClientSettingInt("Default Server", "Connected", AccessMode.PublicProfile, 0);
            if (retVal == 0)
            {
                SystemSettingHelper.WriteDbClientSetting("Default Server", "Connected", AccessMode.PublicProfile, "1");
            }

            SystemSettingHelper.WriteDbClientSetting("Default Server", "Name", AccessMode.PublicProfile, server.ServerName);
            SystemSettingHelper.WriteDbClientSetting("Default Server", "Port", AccessMode.PublicProfile, server.ServerPort.ToString());
        }
    }
}

using System.Collections.Generic;
using SolviFen.DataAccess;
using SolviFen.BusinessEntities;

namespace SolviFen.BusinessLogic
{
    /// <summary>
    /// Pass-through facade over ServerDAC for the server list, connections, the default server and
    /// the invoke-warning setting.
    /// </summary>
    public class ServerBC
    {
        ServerDAC _dac = new ServerDAC();

        /// <summary>
        /// Get all Server entity
        /// </summary>
        /// <returns> all Server entity</returns>
        public Server[] GetAll()
        {
           return _dac.GetAll();
        }

        /// <summary>
        /// Update Server List
        /// </summary>
        /// <param name="servers">servers</param>
        public void UpdateServerList(List<Server> servers)
        {
            _dac.UpdateServerList(servers);
        }

        /// <summary>
        /// Connect to the Database Connection Server of Solvifen
        /// </summary>
        /// <param name="server">Server entity</param>
        /// <returns>Whether Connect success</returns>
        public bool Connect(Server server)
        {
            return _dac.Connect(server);
        }

        /// <summary>
        /// Disconnect Server
        /// </summary>
        /// <param name="server">Server entity</param>
        /// <returns>Whether disConnect success</returns>
        public bool Disconnect(Server server)
        {
            return _dac.Disconnect(server);
        }

        /// <summary>
        /// Get Default Server
        /// </summary>
        /// <returns>Default Server entity</returns>
        public Server GetDefaultServer()
        {
            return _dac.GetDefaultServer();
        }

        /// <summary>
        /// Update Default Server
        /// </summary>
        /// <param name="hServer">server handle</param>
        /// <returns>Whether Update success</returns>
        public bool UpdateDefaultServer(int hServer)
        {
            // The default server is set by connection handle, not by Server entity, even though
            // GetDefaultServer returns an entity.
            return _dac.UpdateDefaultServer(hServer);
        }

        /// <summary>
        ///  Get InvokeWarning value
        /// </summary>
        /// <returns>InvokeWarning value</returns>
        public int GetInvokeWarning()
        {
            return _dac.GetInvokeWarning();
        }

        /// <summary>
        /// Update InvokeWarning value
        /// </summary>
        /// <param name="valueSetting">valueSetting</param>
        /// <returns>Whether Update suscess</returns>
        public bool UpdateInvokeWarning(string valueSetting)
        {
            // The value is passed as a string, even though GetInvokeWarning reads it back as an
            // int.
            return _dac.UpdateInvokeWarning(valueSetting);
        }

        /// <summary>
        /// Update Registy With Server Connect
        /// </summary>
        /// <param name="server">Server</param>
        public void UpdateRegistyWithServerConnect(Server server)
        {
            _dac.UpdateRegistyWithServerConnect(server);
        }
    }
}

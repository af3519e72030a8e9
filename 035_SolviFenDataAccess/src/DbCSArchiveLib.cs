namespace SolviFen.DataAccess
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// DbCSArchive methods
    /// </summary>
    public static class DbCSArchiveLib
    {
        /// <summary>
        /// DLL name
        /// </summary>
        private const string _dllDbCSArchive = "DbCSArchive.dll";

        /// <summary>
        /// Gets DbClient Server Version
        /// </summary>
        /// <param name="connection">connection handle</param>
        /// <returns>DbClient server version</returns>
        public static int DbCSServerVersion(int connection)
            { return DbCSArchive.ArchiveClient.DbCSServerVersion(connection); }

        /// <summary>
        /// Connects to the DbClient Server
        /// </summary>
        /// <param name="serverName">Server Name</param>
        /// <param name="serverPort">Server Port</param>
        /// <returns>DbClient Connection Handle</returns>
        public static int DbCSConnect(string serverName, int serverPort)
            { return DbCSArchive.ArchiveClient.DbCSConnect(serverName, serverPort); }

        /// <summary>
        /// Disconnect from the dbclient server
        /// </summary>
        /// <param name="connection">connection handle</param>
        public static void DbCSDisconnect(int connection)
            { DbCSArchive.ArchiveClient.DbCSDisconnect(connection); }

        /// <summary>
        /// Binds to the DbCSIPAddress export of DbCSArchive.dll by name. With no CharSet given,
        /// strings here marshal as ANSI. connection is the handle returned by DbCSConnect in this
        /// class.
        /// </summary>
        [DllImport(_dllDbCSArchive, EntryPoint = "DbCSIPAddress")]
        public static extern int DbCSIPAddress(int connection, string ipAddress);

        /// <summary>
        /// Logoff from the dbclient server
        /// </summary>
        /// <param name="connection">connection handle</param>
        /// <returns>Logoff success or error status</returns>
        public static int DbCSLogoff(int connection)
            { return DbCSArchive.ArchiveClient.DbCSLogoff(connection); }

        /// <summary>
        /// Attempts to log onto server
        /// </summary>
        /// <param name="connection">connection handle</param>
        /// <param name="userName">user name</param>
        /// <param name="password">password</param>
        /// <param name="failReason">reason why logon failed (if it fails)</param>
        /// <returns>Logon success or negative status and failReason value</returns>
        public static int DbCSLogon(int connection, string userName, string password, ref int failReason)
            { return DbCSArchive.ArchiveClient.DbCSLogon(connection, userName, password, ref failReason); }

        /// <summary>
        /// Perform a lookup from the DLL Table
        /// The results are returned in the resultFile and
        /// can be read as long as you know what have used to present the result tables
        /// </summary>
        /// <param name="connection">handle</param>
        /// <param name="resultFileName">resultFileName path</param>
        /// <param name="tagBuffer">tagBuffer containing wq, qd</param>
        /// <param name="cmd">command</param>
        /// <returns>sucess</returns>
        [DllImport(_dllDbCSArchive, EntryPoint = "DbCSLookup")]
        public static extern int DbCSLookup(int connection, string resultFileName, string tagBuffer, int cmd);
    }
}

/*
 * Records one server's name and port plus its connection state, handle, version number and IP
 * address as plain settable values.
 */
namespace SolviFen.BusinessEntities
{
    public class Server
    {
        string _serverName;
        int _serverPort;
        string _tag;
        int _connected;         //Neg if connected
        int _handle;
        int _version;
        string _ipAddress;

        public Server()
        {
        }

        /// <summary>
        /// Sets name and port only; connection state, handle and version stay 0, and Tag and
        /// IPAddress stay null.
        /// </summary>
        public Server(string serverName, int serverPort) : this()
        {
            _serverName = serverName;
            _serverPort = serverPort;
        }

        public string ServerName
        {
            get { return _serverName; }
            set { _serverName = value; }
        }

        /// <summary>
        /// An int port, unlike ArchiveSetting.ServerPort, which is text.
        /// </summary>
        public int ServerPort
        {
            get { return _serverPort; }
            set { _serverPort = value; }
        }

        public string Tag
        {
            get { return _tag; }
            set { _tag = value; }
        }

        /// <summary>
        /// A new Server holds 0 here, which is not negative and so reads as not connected.
        /// </summary>
        public int ServerConnected
        {
            get { return _connected; }
            set { _connected = value; }
        }

        public int Handle
        {
            get { return _handle; }
            set { _handle = value; }
        }

        public int VersionNo
        {
            get { return _version; }
            set { _version = value; }
        }

        public string IPAddress
        {
            get { return _ipAddress; }
            set { _ipAddress = value; }
        }

    }
}

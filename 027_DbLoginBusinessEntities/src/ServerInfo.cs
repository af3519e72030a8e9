/*
 * A server's name paired with a port number.
 */
namespace DbLogin.BusinessEntities
{
    public class ServerInfo
    {
        public string Name { get; set; }
        public int Port { get; set; }

    }
}

using SolviFen.BusinessEntities;

namespace SolviFen.Presentation
{
    /// <summary>
    /// Update ServerList event
    /// </summary>
    /// <param name="server">The server after update</param>
    public delegate void UpdateServerListDelegate(Server server);

    /// <summary>
    /// Server data updated event
    /// </summary>
    /// <param name="server">The server after update</param>
    public delegate void ServerDataUpdated(Server server);
}

using System;
using System.ServiceModel;
using DbCapCommon;

namespace RalneMex
{
    /// <summary>
    /// Hosts the capture server's WCF services on this machine.
    /// </summary>
    public static class wcfServerService
    {
        /// <summary>
        /// Opens the session service WCFClient at net.tcp://server:port/DbCaptureWCF (endpoint and
        /// binding from the program's configuration) and the file channel at port + 1, for clients
        /// that use a separate file channel. Returns false with the reason when the host cannot open.
        /// </summary>
        public static bool ServerWCF(string server, int port, ref ServiceHost servicehost, ref string strerrmsg)
        {
            // "Any address" is no target address under Mono, whose listener binds every address.
            if (server == "0.0.0.0") server = System.Net.Dns.GetHostName();
            try
            {
                servicehost = new ServiceHost(typeof(WCFClient), new Uri("net.tcp://" + server + ":" + port + "/DbCaptureWCF"));
                servicehost.AddServiceEndpoint(typeof(IWCFFileTransfer), new NetTcpBinding("DbCaptureTcp"), "net.tcp://" + server + ":" + (port + 1) + "/DbCaptureWCF");
                servicehost.Open();
                return true;
            }
            catch (Exception ex)
            {
                strerrmsg = Globals.FormattedErrorMessage(ex);
                servicehost = null;
                return false;
            }
        }
    }
}

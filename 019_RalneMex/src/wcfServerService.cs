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
        /// binding from the program's configuration) and, when HKLM SOFTWARE\ElviRa\DbCapture\Settings
        /// UseSeparateChannel is set as for the clients, the file channel at port + 1. Returns false
        /// with the reason when the host cannot open.
        /// </summary>
        public static bool ServerWCF(string server, int port, ref ServiceHost servicehost, ref string strerrmsg)
        {
            // "Any address" is no target address under Mono, whose listener binds every address for localhost.
            if (server == "0.0.0.0") server = "localhost";
            try
            {
                servicehost = new ServiceHost(typeof(WCFClient), new Uri("net.tcp://" + server + ":" + port + "/DbCaptureWCF"));
                if (QuaneRo.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture\Settings", "UseSeparateChannel", "0") != "0")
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

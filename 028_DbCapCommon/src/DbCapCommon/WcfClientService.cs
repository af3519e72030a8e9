/*
 * Opens WCF net.tcp channels to a DbCaptureWCF service: a session channel on the given port and,
 * when a registry setting asks for it, a separate file-transfer channel on the next port.
 * ConnectWcf creates the channels and stores them. It also hooks their Faulted events to console
 * logging and fetches the server version. Close later shuts the channels down through the stored
 * communication objects, so it does nothing until a connect has set them. When no separate channel
 * is configured, one channel object serves both roles.
 */
using System;
using System.Windows.Forms;
using System.ServiceModel;

namespace DbCapCommon
{
    public class wcfClientService
    {
        private Object m_session = null;
        private Object m_filetransfer = null;
        private ICommunicationObject m_sessioncomms = null;
        private ICommunicationObject m_filetransfercomms = null;

        public object Session { get { return m_session; } set { m_session = value; } }

        public Object FileTransfer { get { return m_filetransfer; } set { m_filetransfer = value; } }

        public bool ConnectWcf(string servername, ref Object objsession, ref Object objfilesession, int port, ref int version, ref string strerrmsg)
        {
            string wcf_sessionendpointUri = "net.tcp://" + servername + ":" + port + "/DbCaptureWCF";
            // The file endpoint uses the next port up, so port 8000 gives a session URI on 8000
            // and a file URI on 8001.
            string wcf_fileendpointuri = "net.tcp://" + servername + ":" + (port + 1) + "/DbCaptureWCF";

            try
            {
                // session connection
                EndpointAddress sessionepa = new EndpointAddress(new Uri(wcf_sessionendpointUri));
                // The binding comes from the named client endpoint in the application
                // configuration, with the address supplied here.
                ChannelFactory<IWCFClient> sessionfactory = new ChannelFactory<IWCFClient>("RalneMex.WCFClient", sessionepa);
                objsession = sessionfactory.CreateChannel();

                // now can set up a different file server connection
                string str = QuaneRo.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture\Settings", "UseSeparateChannel", "0");
                // if the registry entry is zero or not present then use the same connection for everything.
                if (str == "0")
                {
                    objfilesession = objsession;
                }
                else
                {
                    // file connection
                    EndpointAddress fileepa = new EndpointAddress(new Uri(wcf_fileendpointuri));
                    // Reached for any registry value other than exactly "0", for example "1" or
                    // "true".
                    ChannelFactory<IWCFFileTransfer> filefactory = new ChannelFactory<IWCFFileTransfer>("RalneMex.WCFFileTransfer", fileepa);
                    objfilesession = filefactory.CreateChannel();
                }

                // The channels are kept in fields as well as returned through the ref parameters,
                // since Close and the fault hooks work from the fields.
                m_session = objsession;
                m_filetransfer = objfilesession;

                // get communication objects for fault handling
                if (m_session != null)
                    m_sessioncomms = (ICommunicationObject)m_session;
                if (m_filetransfer != null)
                    m_filetransfercomms = (ICommunicationObject)m_filetransfer;

                // check for faults
                m_sessioncomms.Faulted += new EventHandler(SessionCommsFaulted);
                // When both roles share one channel, only one Faulted handler is attached, so a
                // fault is not logged twice.
                if (m_session != m_filetransfer)
                    m_filetransfercomms.Faulted += new EventHandler(FileTransferCommsFaulted);

                // use version to determine how to communicate
                version = ((IWCFClient)m_session).wcfGetVersion();

                // if reached here must have been OK
                return true;
            }
            catch (System.Exception e)
            {
                // Creating a channel does not contact the server, so an unreachable server usually
                // surfaces at the version call and is reported here. Both ref channel outputs are
                // then set to null.
                strerrmsg = DbCapCommon.Globals.FormattedErrorMessage(e);
                objsession = null;
                objfilesession = null;
                return false;
            }
        }

        private void SessionCommsFaulted(object sender, EventArgs e)
        {
            System.Console.WriteLine("Session comms channel in fault state");
        }

        private void FileTransferCommsFaulted(object sender, EventArgs e)
        {
            System.Console.WriteLine("Session comms channel in fault state");
        }

        public void Close()
        {
            // If the session comms object is missing, nothing was connected, so there is nothing
            // to close.
            if (m_sessioncomms == null)
                return;
            // Close failures are only logged, so the file channel is still attempted after a
            // session close error.
            try
            {
                m_sessioncomms.Close();
            }
            catch (Exception e)
            {
                System.Console.WriteLine(e.Message);
            }
            if (m_filetransfercomms == null)
                return;
            // A shared channel was already closed above through the session comms object.
            if (m_filetransfer != m_session)
            {
                try
                {
                    m_filetransfercomms.Close();
                }
                catch (Exception e)
                {
                    System.Console.WriteLine(e.Message);
                }
            }
        }

        // no longer called by any code
        private static Object ConnectWcfx(string servername, int port, ref string strerrmsg)
        {
            string wcf_endpoint = "net.tcp://" + servername + ":" + port + "/DbCaptureWCF";
            Object objsession = null;

            try
            {
                EndpointAddress epa = new EndpointAddress(new Uri(wcf_endpoint));
                // Builds the binding in code rather than from configuration: no security, buffered
                // transfer, messages up to 100000000 bytes and up to 100 connections. Only a
                // session channel is returned.
                NetTcpBinding binding = new NetTcpBinding();
                binding.Security.Mode = SecurityMode.None;
                binding.TransferMode = TransferMode.Buffered;
                binding.MaxReceivedMessageSize = 100000000;
                binding.MaxConnections = 100;
                ChannelFactory<IWCFClient> factory = new ChannelFactory<IWCFClient>(binding, epa);
                objsession = factory.CreateChannel();
                return objsession;
            }
            catch (System.Exception e)
            {
                strerrmsg = DbCapCommon.Globals.FormattedErrorMessage(e);
                return null;
            }
        }
    }
}

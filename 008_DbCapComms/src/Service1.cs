/*
 * Windows service wrapper that starts the DbCapComms server when the service controller calls
 * OnStart and shuts the WCF host down in OnStop. OnStart reads the port and log level from the
 * service's Settings registry key, written at install time, and the bind host from ServerBindName;
 * RunDbCapCommsService then starts Remoting or WCF according to UseWCF. The WCF host is kept in
 * m_wcfservicehost between the two calls. Host state changes and startup failures go to the
 * Windows event log.
 */
using System;
using System.ComponentModel;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Lifetime;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Remoting.Channels.Http;
using System.ServiceProcess;
using System.ServiceModel;
using System.Net.Sockets;
using DbCapRemote;
using RalneMex;
using DbCapCommon;
using QuaneRo;
namespace DbCapComms
{
   public class Service1 : ServiceBase
   {
      IContainer components = null;
      /// <summary>
      /// Set only after a successful WCF start. Remoting leaves it null, so OnStop has nothing to
      /// close.
      /// </summary>
      ServiceHost m_wcfservicehost = null;

       public Service1()
       {
         InitializeComponent();
       }
       protected override void Dispose(bool disposing)
       {   
           if (disposing && components != null) {
               components.Dispose();
           }
           base.Dispose(disposing);
       }

       private void InitializeComponent()
       {
           this.ServiceName = "Service1";
       }
      protected override void OnStart(string[] args)
      {
         base.OnStart(args);
         int port = ServiceGlobals.port;
         int nport = 0;
         string server = System.Environment.MachineName;
         server = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default",
            "ServerBindName", server);

         string servicename = "";
         servicename = ServiceGlobals.GetServiceName();
         // Without a service name the settings key cannot be found, so start returns without
         // opening any channel.
         if (servicename == null) return;
         string regkeysettings =
            @"HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\" +
             servicename + @"\Settings";
         string strport = RegEdit.GetSetting(regkeysettings, "port", port.ToString());
         string loglevel = RegEdit.GetSetting(regkeysettings, "loglevel", "");
         Globals.LogLevel = loglevel;
         if (Int32.TryParse(strport, out nport))
            port = nport;
         else {
             if (strport.Length > 4) {
                 int pos = strport.ToUpper().IndexOf("@ANY");
                 if (pos > 0) {
                     strport = strport.Substring(0, pos);
                     if (Int32.TryParse(strport, out nport))
                         port = nport;
                     server = "0.0.0.0";
                 }
             }
         }
         // The field is passed by value and is null here; the started host is stored back into it
         // inside RunDbCapCommsService.
         RunDbCapCommsService(server, port, m_wcfservicehost);
      }

       /// <summary>
       /// Unlike debug mode this does not block: the host keeps running after OnStart returns. On
       /// failure the error goes to the console and the event log, and Stop() ends the service.
       /// </summary>
       private void RunDbCapCommsService(string server, int port, ServiceHost servicehost)
       {

             string UseWCFFlag = 
                RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default",
                 "UseWCF", "1");
             string strerrmsg = "";
             DataMaint.ServerStartupConfigure(false);
             if (UseWCFFlag == "0") {
                 // Use remoting
                if (!ServiceGlobals.ServerRemoting(port, ref strerrmsg)) {
                    System.Console.WriteLine(strerrmsg);
                    EventViewer.WriteWindowsEvent("DbCapComms service host stopped due to error. "
                       + strerrmsg, "DbCapComms", (int) WindowsEventCodeEnum.SERVICE_FAILED_TO_START,
                       (int) WindowsEventLogCategoryEnum.DEBUG_CONFIG_LOGGING);
                    Stop();
                 }
                 else {
                    System.Console.WriteLine("DbCapComms Listening on port " +
                      port.ToString());
                    System.Console.WriteLine("Using Remoting Channel");
                 }
             }
             else {
                // Use WCF
                if (!wcfServerService.ServerWCF(server, port, ref servicehost, ref strerrmsg)) {
                   System.Console.WriteLine(strerrmsg);
                   EventViewer.WriteWindowsEvent("DbCapComms service host stopped due to error. "
                      + strerrmsg, "DbCapComms", (int)WindowsEventCodeEnum.SERVICE_FAILED_TO_START,
                      (int)WindowsEventLogCategoryEnum.DEBUG_CONFIG_LOGGING);
                   Stop();
                }
                else {
                    servicehost.Closed += new EventHandler(ServiceClosed);
                    servicehost.Faulted += new EventHandler(ServiceFaulted);
                    servicehost.Closing +=new EventHandler(ServiceClosing);
                    // Kept so that OnStop can close the host later.
                    m_wcfservicehost = servicehost;

                    System.Console.WriteLine("Server active on " + server
                     + " port " + port.ToString());
                    System.Console.WriteLine("Using WCF Channel");
                }
             }
       }
       /// <summary>
       /// These handlers log host state changes to the event log under SERVICE_STATUS_LOGGING.
       /// </summary>
       static private void ServiceFaulted(object sender, EventArgs e)
       {
           EventViewer.WriteWindowsEvent("DbCapComms service host in fault state",
              "DbCapComms", (int)WindowsEventCodeEnum.SERVICE_FAULT_ERROR,
              (int)WindowsEventLogCategoryEnum.SERVICE_STATUS_LOGGING);
       }

       static private void ServiceClosed(object sender, EventArgs e)
       {
           EventViewer.WriteWindowsEvent("DbCapComms service host closed",
              "DbCapComms", (int)WindowsEventCodeEnum.SERVICE_CLOSE,
              (int)WindowsEventLogCategoryEnum.SERVICE_STATUS_LOGGING);

       }
       static private void ServiceClosing(object sender, EventArgs e)
       {
           EventViewer.WriteWindowsEvent("DbCapComms service host closing",
              "DbCapComms", (int)WindowsEventCodeEnum.SERVICE_CLOSING,
              (int)WindowsEventLogCategoryEnum.SERVICE_STATUS_LOGGING);

       }


      /// <summary>
      /// Closes the WCF host, logging before and after. Exceptions from Close are swallowed and the
      /// field is cleared either way, so a later stop finds nothing to close.
      /// </summary>
      protected override void OnStop()
      {
         base.OnStop();
         if (m_wcfservicehost != null) {
             try {
                 EventViewer.WriteWindowsEvent("about to stop DbCapComms service host",
                    "DbCapComms", (int)WindowsEventCodeEnum.SERVICE_STOPPING,
                    (int)WindowsEventLogCategoryEnum.SERVICE_STATUS_LOGGING);
                 m_wcfservicehost.Close();
                 EventViewer.WriteWindowsEvent("DbCapComms service host successfully stopped",
                   "DbCapComms", (int)WindowsEventCodeEnum.SERVICE_STOPPING,
                   (int)WindowsEventLogCategoryEnum.SERVICE_STATUS_LOGGING);
             }
             catch {
             }
         }
         m_wcfservicehost = null;
      }

      /// <summary>
      /// Writes the message both to a temp log file and to the console.
      /// </summary>
      static void LogMsg(string fileprefix, string foldertitle, string strmsg)
      {
         LogFile.WriteEventToTempFile(fileprefix, foldertitle, strmsg);
         System.Console.WriteLine(strmsg);
      }

   }
}

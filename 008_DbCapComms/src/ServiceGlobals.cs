/*
 * Holds the service's default name, display text, install dependencies and TCP port, plus shared
 * helpers. These derive the service name from the running executable's file name and start the
 * .NET Remoting server that exposes DbCapClassFactory.
 */
using System;
using DbCapCommon;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Lifetime;
using System.Runtime.Remoting.Channels.Tcp;
using System.Text;
namespace DbCapComms
{
   public static class ServiceGlobals
   {
      public static string ServiceName = "DbCapComms";
      public static string Description = "DbCapture Communications Server.";
      public static string DisplayName = "DbCapture Communications Server";
      public static string Dependancies = "";
      public static int port = 31450;
      /// <summary>
      /// Returns the executable's file name without directory or extension; for example,
      /// C:\Apps\DbCapComms.exe gives DbCapComms. Returns null if the module path cannot be read.
      /// </summary>
      public static string GetServiceName()
      {
         string servicename = ServiceName;
         string filename;
         StringBuilder buffer = new StringBuilder(256);
         if (Win32if.GetModuleFileNameA(0, buffer, 256) == 0) {
            Console.WriteLine("Unable to determine service name from file name");
            return null;
         }
         filename = buffer.ToString();
         ServiceNameFromFile(filename, ref servicename);
         Console.WriteLine("service name  " + servicename);
         return servicename;
      }
      /// <summary>
      /// Strips the directory, splitting on either slash, then the last extension. A name without a
      /// dot is kept whole, and servicename is always replaced.
      /// </summary>
      public static void ServiceNameFromFile(string filename, ref string servicename)
      {
         int pos = 0;
         pos = filename.LastIndexOfAny(new char[] { '\\', '/' });
         string temp = "";
         string tempstr = filename;
         if (pos >= 0 && pos < filename.Length)
            tempstr = filename.Substring(pos + 1);

         temp = tempstr;
         pos = temp.LastIndexOf(".");
         if (pos >= 0 && pos < filename.Length)
            temp = tempstr.Substring(0, pos);
         servicename = temp;
      }

      /// <summary>
      /// Lease settings are process-wide: objects live 365 days and each call renews a lease to at
      /// least two seconds. The factory is registered as SingleCall at DbCaptureClientURI, so every
      /// remote call gets a fresh DbCapClassFactory. Any exception, such as a port already in use,
      /// returns false with the exception text.
      /// </summary>
      public static bool ServerRemoting(int port, ref string strerrmsg)
      {
           LifetimeServices.LeaseTime = TimeSpan.FromDays(365);
           LifetimeServices.LeaseManagerPollTime = TimeSpan.FromSeconds(3);
           LifetimeServices.RenewOnCallTime = TimeSpan.FromSeconds(2);
           LifetimeServices.SponsorshipTimeout = TimeSpan.FromSeconds(1);
           try {
               // Create the channel.
               TcpChannel channel = new TcpChannel(port);
               // Register the channel.
               ChannelServices.RegisterChannel(channel, false);
               RemotingConfiguration.RegisterWellKnownServiceType(typeof(DbCapClassFactory), "DbCaptureClientURI",
                     WellKnownObjectMode.SingleCall);
               return true;
           }
           catch(Exception ex) {
               strerrmsg = ex.ToString();
               return false;
           }
      }
   }
}

/*
 * Entry point for the DbCapComms server executable, chosen by command-line switch: -install and
 * -remove register or delete a Windows service through the Win32if wrappers, -debug runs the
 * server in the console, and no switch hands control to the service controller with Service1.
 * Install and debug share the same positional-argument parsing: GetNoneIdSwitch pulls out the next
 * argument that is not a known switch, and a port may carry an @ANY suffix. Install stores port,
 * display name and log level under the service's Settings registry key, where Service1 reads port
 * and log level at start. The UseWCF registry value picks WCF by default, or .NET Remoting.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Lifetime;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Remoting.Channels.Http;
using System.ServiceProcess;
using System.Text;
using System.ServiceModel;
using System.Net.Sockets;
using DbCapRemote;
using RalneMex;
using DbCapCommon;
using QuaneRo;

namespace DbCapComms
{
   /// <summary>
   /// Every working member is static; InitializeComponent and Program_Load are the only instance
   /// members.
   /// </summary>
   public class Program : Form
   {
       static void Main(string[] args)
      {
         // Switches match case-insensitively and are tested in this order, so -install wins when
         // several are given.
         if (GetSingleIdSwitch(args, "-install", false) != null) {
            InstallService(args);
         }
         else if (GetSingleIdSwitch(args, "-remove", false) != null) {
            RemoveService(args);
         }
         else if (GetSingleIdSwitch(args, "-debug", false) != null) {
            DbCapCommsDebugMode(args);
         }
         else {
             // Run as a service
             ServiceBase[] servicestorun = new ServiceBase[] {new Service1()};
             // Blocks while the service runs; Service1 does the startup work in OnStart.
             ServiceBase.Run(servicestorun);                       
         }
      }

       /// <summary>
       /// Returns the first non-empty argument that is not one of the five known switches and
       /// removes it from args through the ref parameter, so repeated calls yield successive
       /// positional arguments. Example: {"-install","31451","MyName"} first returns "31451" and
       /// leaves {"-install","MyName"}, then returns "MyName". Returns null when none is left.
       /// </summary>
       static string GetNoneIdSwitch(ref string[] args)
       {
          int i = 0, j = 0;
          foreach (string arg in args) {
             if (!String.IsNullOrEmpty(arg) 
                   && arg.ToUpper() != "-DEBUG"
                   && arg.ToUpper() != "-INSTALL"
                   && arg.ToUpper() != "-REMOVE"
                   && arg.ToUpper() != "-QUEUEUPDATE"
                   && arg.ToUpper() != "-LOGLEVEL"
                   ){

                    // removearg
                    string[] strargs = new string[args.Length-1];
                    // Copies everything before index i and shifts everything after it down one
                    // slot, which drops the matched argument.
                    for (j = 0; j < i; j++) {
                        strargs[j] = args[j];
                    }
                    for (j = i + 1; j < args.Length; j++) {
                        strargs[j - 1] = args[j];
                    }
                    args = strargs;

                    return arg;
                }
              i++;
          }
          return null;
       }

       /// <summary>
       /// Returns the matching argument, upper-cased when bcasesensitive is false, or null; callers
       /// only test for non-null. Only whole-argument matches count, so "-debugx" does not match
       /// "-debug".
       /// </summary>
       static string GetSingleIdSwitch(string[] args, string name, bool bcasesensitive)
       {
          string argname = "";
          string switchname = "";
          foreach (string arg in args) {
             if (!bcasesensitive) {
                 argname = arg.ToUpper();
                 switchname = name.ToUpper();
             }
             else {
                 switchname = name;
                 argname = arg;
             }
             // Both sides were brought to the same case above, so this plain equality is the whole
             // test.
             if (switchname == argname)
                return argname;
          }
          return null;
       }


       /// <summary>
       /// Stops the service named after this executable and waits for it to leave the stop-pending
       /// state. It then deletes the service whether or not the stop succeeded.
       /// </summary>
       static void RemoveService(string[] args)
       {
          IntPtr SCM, hService;
          Win32if.SERVICE_STATUS ss;
          ss = new Win32if.SERVICE_STATUS();
          string servicename = "";
          servicename = ServiceGlobals.GetServiceName();
          if (servicename == null) return;
          SCM = Win32if.OpenSCManager(null, null, Win32if.SC_MANAGER_ALL_ACCESS);
          bool bret;
          hService = Win32if.OpenService(SCM, servicename, Win32if.SERVICE_ALL_ACCESS);
          // A false return, such as for a service that is not running, skips the wait; deletion is
          // still attempted.
          bret = Win32if.ControlService(hService, Win32if.SERVICE_CONTROL.STOP, ref ss);
          if (bret) {
              Console.Write("Stopping service " + servicename + ".");
              System.Threading.Thread.Sleep(1000);
              // Polls once a second while the state is STOP_PENDING; a failed query also ends the
              // loop.
              while (Win32if.QueryServiceStatus(hService, ref ss)) {
                  if (ss.dwCurrentState == Win32if.SERVICE_STATE.SERVICE_STOP_PENDING) {
                      Console.Write(".");
                      System.Threading.Thread.Sleep(1000);
                  }
                  else break;
              }
              // Any state other than STOPPED after polling is reported as a failed stop.
              if (ss.dwCurrentState == Win32if.SERVICE_STATE.SERVICE_STOPPED)
                  Console.WriteLine("\nService " + servicename + " successfully stopped");
              else
                  Console.WriteLine("\n Failed to stop service service " + servicename);
          }

          if (Win32if.DeleteService(hService))
             Console.WriteLine("Service " + servicename + " successfully removed");
          else {
             int nerror = Win32if.GetLastError();
             Console.WriteLine(String.Format("Remove service {2} operation failed. {0} {1}", nerror,
               Win32if.DeleteServiceErrorDescription(nerror), servicename));
          }
          Win32if.CloseServiceHandle(hService);
          Win32if.CloseServiceHandle(SCM);
          // Waits for Enter so the console output stays visible.
          Console.Write("Return to continue");
          Console.ReadLine();
       }

       /// <summary>
       /// Registers this executable as an auto-start, own-process service named after its file,
       /// then records port, display name and log level in the registry. The -u and -p values give
       /// the account; the password is only used when a user name is present.
       /// </summary>
       static void InstallService(string[] args)
       {
          string strusername = null;
          string strpassword = null;
          string fullpathandname;
          string strdisplayname; 
          string strservicedisplayname;
          string strport;
          string strloglevel;
          IntPtr hService;
          int nret;
          string strerrmsg = "";
          string servicename = "";
          StringBuilder buffer = new StringBuilder(256);
          // The running module's full path becomes both the service binary path and the source of
          // the service name.
          if (Win32if.GetModuleFileNameA(0, buffer, 256) == 0) {
             Console.WriteLine("Unable to access file name for service");
             return;
          }

          fullpathandname = buffer.ToString();
          ServiceGlobals.ServiceNameFromFile(fullpathandname, ref servicename);
          Console.WriteLine("service name " + servicename);

          string strun = CommandLine.GetSwitch("-u", args, true);
          string strup = CommandLine.GetSwitch("-p", args, true);

          if (!string.IsNullOrEmpty(strun)) {
              strusername = strun;
              if (!string.IsNullOrEmpty(strup))
                  strpassword = strup;
          }
          

          IntPtr SCM;
          bool bsuccess = false;
          strdisplayname = null;
          strport = null;
          strloglevel = null;
          // GetParameters consumes the positional arguments. A missing display name falls back to
          // ServiceGlobals.DisplayName for the service registration itself.
          GetParameters(ref args, ref strdisplayname, ref strport, ref strloglevel);
          if (strdisplayname != null)
              strservicedisplayname = strdisplayname;
          else
              strservicedisplayname = ServiceGlobals.DisplayName;

          SCM = Win32if.OpenSCManager(null, null, Win32if.SC_MANAGER_ALL_ACCESS);
          // With an account the service runs as that user. Without one, CreateService gets a null
          // account, which means LocalSystem, and the service is also flagged interactive.
          if (!string.IsNullOrEmpty(strusername))
              hService = Win32if.CreateService(SCM, servicename, strservicedisplayname, Win32if.SERVICE_ALL_ACCESS,
                  Win32if.SERVICE_WIN32_OWN_PROCESS, Win32if.SERVICE_AUTO_START, Win32if.SERVICE_ERROR_NORMAL,
                  fullpathandname, null, null, ServiceGlobals.Dependancies, strusername, strpassword);
          else
              hService = Win32if.CreateService(SCM, servicename, strservicedisplayname, Win32if.SERVICE_ALL_ACCESS,
                  Win32if.SERVICE_WIN32_OWN_PROCESS | Win32if.SERVICE_INTERACTIVE_PROCESS, Win32if.SERVICE_AUTO_START, Win32if.SERVICE_ERROR_NORMAL,
                  fullpathandname, null, null, ServiceGlobals.Dependancies, null,null);

          // A zero handle means CreateService failed, so no registry settings are written.
          nret = hService.ToInt32();
          if (nret == 0) {
             int nerror = Win32if.GetLastError();
             Console.WriteLine(String.Format("Failed to create service. {0} {1}", nerror,
               Win32if.CreateServiceErrorDescription(nerror)));
          }
          else {
             // The port is always written, defaulting to 31450 from ServiceGlobals.port. The
             // display name reaches the registry only when it was given on the command line,
             // because strdisplayname rather than strservicedisplayname is passed.
             if (strport == null || strport == "")
                 strport = ServiceGlobals.port.ToString();
             if (!PostInstallOperations(args, servicename, strdisplayname, strport,strloglevel, ref strerrmsg)) {
                 Console.WriteLine(strerrmsg);
             }
             else {
                bsuccess = true;
                Console.WriteLine("Service successfully installed");
                Console.WriteLine("Using port " + strport);
             }
          }

          Win32if.CloseServiceHandle(hService);
          Win32if.CloseServiceHandle(SCM);
          if (bsuccess) {
             // "0" under the server's Default key means Remoting, and any other value or an absent
             // value means WCF, matching the choice the running service makes.
             string UseWCFFlag =
                RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default",
                 "UseWCF", "1");
             if (UseWCFFlag == "0") Console.WriteLine("Using remoting channel");
             else Console.WriteLine("Using WCF channel");
          }
          if (!string.IsNullOrEmpty(strloglevel))
              Console.WriteLine("Log level:" + strloglevel);
          Console.Write("Return to continue");
          Console.ReadLine();
       }

      static void GetParameters(ref string[] args, ref string strdisplayname, ref string strport, ref string strloglevel) 
      {
         int nport = 0;
         strloglevel = CommandLine.GetSwitch("-loglevel", args, false);
         string strarg1 = GetNoneIdSwitch(ref args);
         string strarg2 = GetNoneIdSwitch(ref args);

         strport = null;
         strdisplayname = null;
         if (strarg1 != null) {
            if (Int32.TryParse(strarg1, out nport))
               strport = strarg1;
            else {
                if (strarg1.Length > 4) {
                    // pos > 0 requires at least one character before @ANY. The suffix is not
                    // stripped here, so the registry keeps the full text and Service1 parses it at
                    // start.
                    int pos = strarg1.ToUpper().IndexOf("@ANY");
                    if (pos > 0) {
                        string str = strarg1.Substring(0, pos);
                        if (Int32.TryParse(str, out nport))
                            strport = strarg1;
                    }
                }
            }
            if (String.IsNullOrEmpty(strport))
               strdisplayname = strarg1;
         }
         if (strarg2 != null) {
            if (strdisplayname == null)
               strdisplayname = strarg2;
            else
               strport = strarg2;
         }
      }

      /// <summary>
      /// Writes each non-null value under the service's Settings registry key and stops at the
      /// first failed write. The error comes back through strerrmsg, reported as needing
      /// administrator rights.
      /// </summary>
      static bool PostInstallOperations(string[] args, string servicename, string strdisplayname,
         string strport, string strloglevel, ref string strerrmsg)
      {
         string regkeysettings =
            @"HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\" +
             servicename + @"\Settings\";

         if (strport != null) {
            if (!RegEdit.SaveSetting(regkeysettings, "port", strport)) {
               strerrmsg = "Failed to record service details in registry, administrator rights required";
               return false;
            }
         }

         if (strdisplayname != null) {
            if (!RegEdit.SaveSetting(regkeysettings, "displayname", strdisplayname)) {
               strerrmsg = "Failed to record service details in registry, administrator rights required";
               return false;
            }
         }

         if (strloglevel != null) {
             if (!RegEdit.SaveSetting(regkeysettings, "loglevel", strloglevel)) {
                 strerrmsg = "Failed to record service details in registry, administrator rights required";
                 return false;
             }
         }

         return true;
      }

      /// <summary>
      /// Starts the program without waiting for it; any exception from Start is ignored.
      /// </summary>
      static void TryShellProcess(string title, string appname, string arguments)
      {
         try {

            Process myProcess = new Process();
            myProcess.EnableRaisingEvents = false;
            myProcess.StartInfo.FileName = appname;
            myProcess.StartInfo.Arguments = arguments;
            myProcess.Start();
         }
         catch {
         }
      }

      /// <summary>
      /// Runs the server in the console. The bind host defaults to the machine name, overridden by
      /// the ServerBindName registry value; -loglevel sets Globals.LogLevel and -queueupdate is
      /// passed to startup configuration. Only the first positional argument is read: "31451" sets
      /// the port, and "31451@ANY" sets port 31451 and binds to 0.0.0.0.
      /// </summary>
      static void DbCapCommsDebugMode(string[] args)
      {
         int nport = ServiceGlobals.port;
         int port1 = 0;
         string server = System.Environment.MachineName;
         server = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default",
            "ServerBindName", server);
         bool bqueueupdate = false;
         string strloglevel = CommandLine.GetSwitch("-loglevel", args, false);
         Globals.LogLevel = strloglevel;

          if (GetSingleIdSwitch(args, "-queueupdate", false) != null) {
              bqueueupdate = true;
          }
 
          string strarg1 = GetNoneIdSwitch(ref args);
          if (strarg1 != null) {
             if (Int32.TryParse(strarg1, out port1))
                 nport = port1;
             else {
                 if (strarg1.Length > 4) {
                     int pos = strarg1.ToUpper().IndexOf("@ANY");
                     if (pos > 0) {
                         strarg1 = strarg1.Substring(0, pos);
                         if (Int32.TryParse(strarg1, out port1))
                             nport = port1;
                         server = "0.0.0.0";
                     }
                 }
             }

         }
         RunDbCapCommsService(server, nport, bqueueupdate);
      }
      /// <summary>
      /// Configures data maintenance, then starts Remoting or WCF according to the UseWCF registry
      /// value and blocks on Console.ReadLine. For WCF, pressing Enter closes the host, which fires
      /// the Closing and Closed handlers attached here.
      /// </summary>
      static void RunDbCapCommsService(string server, int nport, bool queueupdate)
      {

          string UseWCFFlag = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default",
              "UseWCF", "1");
          string strerrmsg = "";
          ServiceHost servicehost = null;
          DataMaint.ServerStartupConfigure(queueupdate);

          if (UseWCFFlag == "0") {
              // Use remoting
              if (!ServiceGlobals.ServerRemoting(nport, ref strerrmsg)) {
                  System.Console.WriteLine(strerrmsg);
              }
              else {
                  System.Console.WriteLine("DbCapComms Listening on port " +
                    nport.ToString());
                  System.Console.WriteLine("DbCapComms Version: " + 
                      Application.ProductVersion);
                  System.Console.WriteLine("Using Remoting Channel");
                  System.Console.ReadLine();
              }
          }
          else {
              // Use WCF
              if (!wcfServerService.ServerWCF(server, nport, ref servicehost, ref strerrmsg)) {
                  System.Console.WriteLine(strerrmsg);
              }
              else {
                  // The handlers are attached only once the host has been returned; they report
                  // closing, closed and fault states on the console.
                  servicehost.Closed += new EventHandler(ServiceClosed);
                  servicehost.Faulted += new EventHandler(ServiceFaulted);
                  servicehost.Closing += new EventHandler(ServiceClosing);
                  System.Console.WriteLine("Server active on " + server
                   + " port " + nport.ToString());
                  System.Console.WriteLine("DbCapComms Version: " +
                      Application.ProductVersion);
                  System.Console.WriteLine("Using WCF Channel");
                  
                  System.Console.ReadLine();
                  servicehost.Close();
              }
          }
      }

       static private void ServiceFaulted(object sender, EventArgs e)
       {
           System.Console.WriteLine("DbCapComms service host in fault state");
       }

       static private void ServiceClosed(object sender, EventArgs e)
       {
           System.Console.WriteLine("DbCapComms service host closed");
       }
       static private void ServiceClosing(object sender, EventArgs e)
       {
           System.Console.WriteLine("DbCapComms service host closing");
       }


       private void InitializeComponent()
       {
           this.SuspendLayout();
           // 
           // Program
           // 
           this.ClientSize = new System.Drawing.Size(292, 273);
           this.Name = "Program";
           this.Load += new System.EventHandler(this.Program_Load);
           this.ResumeLayout(false);

       }

       private void Program_Load(object sender, EventArgs e)
       {

       }

   }
}

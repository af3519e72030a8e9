/*
 * Installs, removes, starts, stops and reconfigures Windows services, and reads one service's
 * details. Install and remove follow one of two routes, picked by a UseExeInstall registry
 * setting: run the service executable itself with -install or -remove and scan its console output,
 * or call the WMI Win32_Service create and delete methods. WMI results come back as numbers and
 * are mapped onto ReturnValue. Every method is static and no state is shared. The public
 * operations return false on failure and leave a message in strerrmsg rather than throwing.
 */
namespace DbCapCommsConfig
{
  using System;
  using ServiceRegistry;
  using System.Diagnostics;
  using System.Windows.Forms;
  using DbCapCommsConfig;
  using QuaneRo;

  public class ServiceManager
  {
    /// <summary>
    /// Only the name is used: StartMode.Automatic.ToString() yields "Automatic", the string handed
    /// to the WMI create call.
    /// </summary>
    public enum StartMode
    {
      Boot,
      System,
      Automatic,
      Manual,
      Disabled
    }

    /// <summary>
    /// Passed as the ErrorControl value; UserIsNotNotified has ordinal 0.
    /// </summary>
    public enum OnError
    {
      UserIsNotNotified,
      UserIsNotified,
      SystemRestartedLastGoodConfiguraion,
      SystemAttemptStartWithGoodConfiguration
    }

    /// <summary>
    /// The values match the Win32 SERVICE_* type flags, so OwnProcess is 0x10 (16).
    /// </summary>
    public enum ServiceType : uint
    {
      KernelDriver = 0x00000001,
      FileSystemDriver = 0x00000002,
      Adapter = 0x00000004,
      RecognizerDriver = 0x00000008,
      OwnProcess = 0x00000010,
      ShareProcess = 0x00000020,
      Interactive = 0x00000100
    }

    /// <summary>
    /// Order matters: WMI returns a number and Enum.Parse maps it by ordinal, so "0" becomes
    /// Success and "2" becomes AccessDenied. Inserting or reordering members would mislabel every
    /// code after the change.
    /// </summary>
    public enum ReturnValue
    {
      Success,
      NotSupported,
      AccessDenied,
      DependentServicesRunning,
      InvalidServiceControl,
      ServiceCannotAcceptControl,
      ServiceNotActive,
      ServiceRequestTimeout,
      UnknownFailure,
      PathNotFound,
      ServiceAlreadyRunning,
      ServiceDatabaseLocked,
      ServiceDependencyDeleted,
      ServiceDependencyFailure,
      ServiceDisabled,
      ServiceLogonFailure,
      ServiceMarkedForDeletion,
      ServiceNoThread,
      StatusCircularDependency,
      StatusDuplicateName,
      StatusInvalidName,
      StatusInvalidParameter,
      StatusInvalidServiceAccount,
      StatusServiceExists,
      ServiceAlreadyPaused,
      ServiceNotFound
    }

    /// <summary>
    /// Backslashes are doubled before quotes are escaped; in the other order, the backslash added
    /// for a quote would be doubled too. For example, O'Brien becomes O\'Brien and a\b becomes
    /// a\\b.
    /// </summary>
    private static string EscapeWql(string value)
    {
      if (value == null)
        return value;
      return value.Replace("\\", "\\\\").Replace("'", "\\'");
    }

    /// <summary>
    /// Returns null when no service has this name; otherwise it fills the result from the first
    /// match only.
    /// </summary>
    public static DbCapCommsService GetService(string servicename)
    {
      DbCapCommsService service = null;
      SelectQuery serviceQuery = new SelectQuery("select name, displayname, description, startname, startmode, state, status, processid, pathname from Win32_Service where name = '" + EscapeWql(servicename) + "'");
      using (ManagementObjectSearcher serviceSearcher = new ManagementObjectSearcher(serviceQuery))
      {
        ManagementObjectCollection services = serviceSearcher.Get();
        foreach (ManagementObject mo in serviceSearcher.Get())
        {
          service = new DbCapCommsService();
          // Name is copied from the argument rather than read from the query result.
          service.Name = servicename;
          service.DisplayName = (string)mo["DisplayName"];
          service.LogOnAs = (string)mo["StartName"];
          service.State = (string)mo["State"];
          service.StartupType = (string)mo["StartMode"];
          service.ExecutablePath = (string)mo["PathName"];
          service.Description = (string)mo["Description"];
          string regKey = @"HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\" + servicename + @"\Settings";
          // The port is read from the service's Settings subkey, the same subkey InstallServiceWMI
          // writes it to, with "31450" passed as the fallback argument.
          service.Port = RegEdit.GetSetting(regKey, "port", "31450");
          break;
        }
      }
      return service;
    }

    public static bool InstallService(string displayname, string port,
      string servicestartname, string password, string filename, string description, ref string strerrmsg)
    {
      bool retCode = false;
      string installmethod = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbCapComms\Settings", "UseExeInstall", "0");
      // Any value other than "1", including the "0" fallback, takes the WMI route. On the exe
      // route the display name is wrapped in quotes so that a name with spaces stays a single
      // command-line argument.
      if (installmethod == "1")
        retCode = InstallServiceExe("\"" + displayname + "\"", port, servicestartname, password, filename, description, ref strerrmsg);
      else
        retCode = InstallServiceWMI(displayname, port, servicestartname, password, filename, description, ref strerrmsg);
      return retCode;
    }

    public static bool InstallServiceExe(string displayname, string port,
      string servicestartname, string password, string filename, string description, ref string strerrmsg)
    {
      string args;
      // The service name is the file name without extension, so C:\svc\DbComms.exe gives DbComms.
      // The description key written below matches only if the executable registers itself under
      // that name.
      string finalservicename = System.IO.Path.GetFileNameWithoutExtension(filename);
      // -, /, Install, setting, port, username, password, servicename
      args = "-install";
      if (!string.IsNullOrEmpty(port))
        args += " " + port;
      if (!string.IsNullOrEmpty(displayname))
        args += " " + displayname;      
      if (!string.IsNullOrEmpty(servicestartname))
      {
        args += " -u" + servicestartname;
        if (!string.IsNullOrEmpty(password))
          args += " -p" + password;
      }
      ProcessStartInfo startinfo = new ProcessStartInfo();
      startinfo.CreateNoWindow = true;
      startinfo.UseShellExecute = false;
      startinfo.FileName = filename;
      startinfo.Arguments = args;
      startinfo.RedirectStandardOutput = true;
      startinfo.RedirectStandardInput = true;
      string processOutput = "";
      using (Process p = System.Diagnostics.Process.Start(startinfo))
      {
        p.StandardInput.Close(); // answers the program's closing "Return to continue"
        // All output is read before WaitForExit, so the child cannot block on a full output pipe
        // while this side waits for it to exit.
        processOutput = p.StandardOutput.ReadToEnd();
        p.WaitForExit();
      }
      // The exit code is not checked; failure is detected only by the word FAILED in the output.
      if (ErrorReported(processOutput, ref strerrmsg))
        return false;
      RegEdit.SaveSetting(@"HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\" + finalservicename,
        "description", description);
      return true;
    }

    public static bool InstallServiceWMI(string displayname, string port, 
      string servicestartname, string password, string filename, string description, ref string strerrmsg)
    {
      string finalservicename = System.IO.Path.GetFileNameWithoutExtension(filename);
      ManagementClass mgmtClass = new ManagementClass("Win32_Service");
      ManagementBaseObject inParams = mgmtClass.GetMethodParameters("create");
      inParams["Name"] = finalservicename;
      inParams["DisplayName"] = displayname;
      inParams["PathName"] = filename;
      // With no account given, the service runs as LocalSystem and may interact with the desktop.
      // With an account, the supplied password is used and desktop interaction is off.
      inParams["StartMode"] = StartMode.Automatic.ToString();
      inParams["ServiceType"] = ServiceType.OwnProcess;
      inParams["ErrorControl"] = OnError.UserIsNotNotified;
      if (string.IsNullOrEmpty(servicestartname))
      {
        inParams["StartName"] = ".\\LocalSystem";
        inParams["StartPassword"] = "";
        inParams["DesktopInteract"] = "True";
      }
      else 
      {
        inParams["StartName"] = servicestartname;
        inParams["StartPassword"] = password;
        inParams["DesktopInteract"] = "False";
      }
      inParams["LoadOrderGroup"] = null;
      inParams["LoadOrderGroupDependencies"] = null;
      inParams["ServiceDependencies"] = null;
      try
      {
        ManagementBaseObject outParams = mgmtClass.InvokeMethod("create", inParams, null);
        // Any nonzero code is reported by its enum name, for example "Create service error
        // reported AccessDenied".
        ReturnValue retVal = (ReturnValue)(Enum.Parse(typeof(ReturnValue), outParams["ReturnValue"].ToString()));
        if (retVal != ReturnValue.Success)
        {
          strerrmsg = "Create service error reported " + retVal.ToString();
          return false;
        }
        // These registry writes happen only after WMI reports success. Port and display name go
        // under the Settings subkey, where GetService reads the port back.
        RegEdit.SaveSetting(@"HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\" + finalservicename,
          "description", description);
        RegEdit.SaveSetting(@"HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\" + finalservicename + @"\Settings",
          "port", port);
        RegEdit.SaveSetting(@"HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\" + finalservicename + @"\Settings",
          "displayname", displayname);
        return true;
      }
      catch(Exception e2)
      {
        strerrmsg = e2.ToString();
        return false;
      }
    }

    public static bool RemoveServiceWMI(string servicename, ref string strerrmsg) 
    {
      // The object path picks the one service whose Name equals the escaped value.
      string targetInstance = String.Format("Win32_Service.Name='{0}'", EscapeWql(servicename));
      using (ManagementObject service = new ManagementObject(new ManagementPath(targetInstance)))
      {
        try
        {
          ManagementBaseObject outParams = service.InvokeMethod("delete", null, null);
          ReturnValue retVal = (ReturnValue)(Enum.Parse(typeof(ReturnValue), outParams["ReturnValue"].ToString()));
          if (retVal != ReturnValue.Success)
          {
            strerrmsg = "Remove service error reported " + retVal.ToString();
            return false;
          }
          return true;
        }
        catch (Exception e)
        {
          strerrmsg = e.ToString();
          return false;
        }
      }
    }

    public static bool RemoveService(string servicename, string filename, int timeoutMilliseconds, ref string strerrmsg)
    {
      // The exe route needs only the file name and ignores servicename and the timeout. The WMI
      // route needs the service name and uses the timeout only when it has to stop the service.
      bool retCode = false;
      string installmethod = RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbCapComms\Settings", "UseExeInstall", "0");
      if (installmethod == "1")
        retCode = RemoveServiceExe(filename, ref strerrmsg);
      else
      {
        DbCapCommsService dbcs = GetService(servicename);
        // A null result here also covers a service that no longer exists.
        if (dbcs == null)
        {
          strerrmsg = "Unable to remove service, unexpected error";
          return false;
        }
        // The state check is case-insensitive. A running service is stopped first, and if that
        // fails nothing is deleted.
        if (dbcs.State.ToUpper() == "RUNNING")
        {
          if (!StopService(servicename, timeoutMilliseconds, ref strerrmsg))
          {
            // The message from StopService is kept and given a prefix.
            strerrmsg = "Error stopping service, " + strerrmsg;
            return false;
          }
        }
        retCode = RemoveServiceWMI(servicename, ref strerrmsg);
      }
      return retCode;
    }

    public static bool RemoveServiceExe(string filename, ref string strerrmsg)
    {
      string finalservicename = System.IO.Path.GetFileNameWithoutExtension(filename);
      string args;
      // -, /, Remove, servicename
      args = "-remove";
      ProcessStartInfo startinfo = new ProcessStartInfo();
      startinfo.CreateNoWindow = true;
      startinfo.UseShellExecute = false;
      startinfo.FileName = filename;
      startinfo.Arguments = args;
      startinfo.RedirectStandardOutput = true;
      startinfo.RedirectStandardInput = true;
      string processOutput = "";
      using (Process p = System.Diagnostics.Process.Start(startinfo))
      {
        // As with install, stdin is closed and all output is read before waiting for exit.
        p.StandardInput.Close(); // answers the program's closing "Return to continue"
        processOutput = p.StandardOutput.ReadToEnd();
        p.WaitForExit();
      }
      if (ErrorReported(processOutput, ref strerrmsg))
        return false;
      return true;
    }

    public static bool StartService(string serviceName, int timeoutMilliseconds, ref string strerrmsg)
    {
      // Every failure, including a wait that times out, gives the same fixed message, so the
      // exception detail is lost.
      ServiceController service = new ServiceController(serviceName);
      try
      {
        // The timeout applies only to the wait for Running; Start itself returns without waiting.
        TimeSpan timeout = TimeSpan.FromMilliseconds(timeoutMilliseconds);
        service.Start();
        service.WaitForStatus(ServiceControllerStatus.Running, timeout);
        return true;
      }
      catch (Exception)
      {
        strerrmsg = "Failed to start service.";
        return false;
      }
    }

    public static bool StopService(string serviceName, int timeoutMilliseconds, ref string strerrmsg)
    {
      ServiceController service = new ServiceController(serviceName);
      try
      {
        TimeSpan timeout = TimeSpan.FromMilliseconds(timeoutMilliseconds);
        // Fails if the service does not reach Stopped within the timeout, even though the stop
        // request may already have been sent.
        service.Stop();
        service.WaitForStatus(ServiceControllerStatus.Stopped, timeout);
        return true;
		  }
      catch (Exception)
      {
        strerrmsg = "Failed to stop service.";
        return false;
      }
    }
    
    /// <summary>
    /// The timeout applies to each wait on its own, so 30000 ms allows up to 30 s to stop and
    /// another 30 s to start. If stopping fails, no start is attempted.
    /// </summary>
    public static bool RestartService(string serviceName, int timeoutMilliseconds, ref string strerrmsg)
    {
      ServiceController service = new ServiceController(serviceName);
      try
      {
        int millisec1 = Environment.TickCount;
        TimeSpan timeout = TimeSpan.FromMilliseconds(timeoutMilliseconds);
        service.Stop();
        service.WaitForStatus(ServiceControllerStatus.Stopped, timeout);

        service.Start();
        service.WaitForStatus(ServiceControllerStatus.Running, timeout);
        return true;
      }
      catch (Exception)
      {
        strerrmsg = "Failed to restart service.";
        return false;
      }
    }

    private static bool ErrorReported(string report, ref string msg)
    {
      // Splitting on '\n' and then trimming also removes the '\r' of CRLF line endings. The first
      // line that contains "failed" in any letter case becomes msg. For example, "  Install
      // FAILED: access\r" gives "Install FAILED: access".
      string[] vetReport = report.Split('\n');
      foreach (string line in vetReport)
      {
        string sTrim = line.Trim();
        if (sTrim.ToUpper().IndexOf("FAILED") >= 0)
        {
          msg = sTrim;
          return true;
        }
      }
      return false;
    }

    /// <summary>
    /// A name with no backslash, or with a backslash at index 0, gets ".\" in front, so "svc"
    /// becomes ".\svc". A name with a domain part, and an empty or null name, are left unchanged.
    /// </summary>
    private static void MissingDomainFormat(ref string logonas)
    {
      int idx;
      if (string.IsNullOrEmpty(logonas))
        return;
      idx = logonas.IndexOf('\\');
      if (idx <= 0)
        logonas = ".\\" + logonas;
    }

    private static bool ValidateUser(string logonas, string password, ref string strerrmsg)
    {
      string username = "";
      string domain = "";
      int idx = 0;
      bool ret;
      // get domain/username from logonas
      idx = logonas.IndexOf('\\');
      if (idx <= 0)
      {
        username = logonas;
        domain = "";
      }
      else
      {
        if (idx > 0)
        {
          domain = logonas.Substring(0, idx);
          if (domain == ".")
            domain = "";
          username = logonas.Substring(idx+1, logonas.Length - idx - 1);
        }
      }
      try
      {
        // A false result and an exception both return false, with different messages in strerrmsg.
        ret = Common.Validate( domain, username, password );
        if (!ret)
        {
          strerrmsg = "Failed to identify username/password";
          return false;
        }
        return true;
      }
      catch (Exception e)
      {
        strerrmsg = e.ToString();
        return false;
      }
    }

    public static bool ChangeServiceSettings(
      bool bconfiguredisplayname, bool bconfiguredescription, bool bconfigureaccount,
      string servicename, string displayname, string description,
      string logonas, string password, ref string strerrmsg)
    {
      // At least one of the three flags must be set.
      if (!bconfiguredisplayname && !bconfiguredescription && !bconfigureaccount)
      {
        strerrmsg = "Incorrect procedure call to change service settings";
        return false;
      }
      string targetInstance = String.Format("Win32_Service.Name='{0}'", EscapeWql(servicename));
      using (ManagementObject service = new ManagementObject(new ManagementPath(targetInstance)))
      {
        ManagementBaseObject inParams = service.GetMethodParameters("Change");
        // Only the fields whose flag is set are put into inParams.
        if (bconfigureaccount)
        {
          if (string.IsNullOrEmpty(logonas))
          {
            inParams["StartName"] = ".\\LocalSystem";
            inParams["StartPassword"] = "";
            inParams["DesktopInteract"] = "True";
          }
          else
          {
            inParams["StartName"] = logonas;
            inParams["StartPassword"] = password;
            inParams["DesktopInteract"] = "False";
          }
        }
        if (bconfiguredisplayname)
          inParams["DisplayName"] = displayname;
        // The description is written straight to the registry before Change is invoked, so it
        // stays even if the Change call then fails.
        if (bconfiguredescription)
          RegEdit.SaveSetting(@"HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\" + servicename,
            "description", description);

        try
        {
          // Change runs even when only the description flag is set; in that case inParams carries
          // none of the account or display name fields.
          ManagementBaseObject outParams = service.InvokeMethod("Change", inParams, null);
          ReturnValue retVal = (ReturnValue)(Enum.Parse(typeof(ReturnValue), outParams["ReturnValue"].ToString()));
          if (retVal != ReturnValue.Success)
          {
            strerrmsg = "Change service account error reported " + retVal.ToString();
            return false;
          }
          return true;
        }
        catch (Exception e)
        {
          strerrmsg = e.ToString();
          return false;
        }
      }
    }
  }
}

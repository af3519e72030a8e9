// Stand-in for the Windows service control manager: the installed services (name, display name,
// program, start mode, log-on account) and their running state. Services are recorded in
// services.xml in the folder that the SERVICEREGISTRY_STORE environment variable names, else
// <local application data>/ServiceRegistry, so every program on the machine sees the same services.
// A service's description and settings stay where Windows keeps them, under
// HKLM\SYSTEM\CurrentControlSet\Services\<name>, and go with the service when it is deleted.
// Starting a service runs its program on this machine as a child process of the caller, in its
// console mode "<program> -debug <port>", the port read from the service's Settings key as the
// service reads it (default 31450). The child lives while its standard input is open, that is while
// the starting process runs; stopping a service ends its process. The process runs as the current
// user whatever account is recorded, and no password is kept.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Xml.Linq;
using Microsoft.Win32;

namespace ServiceRegistry
{
    public class ServiceRecord
    {
        public string Name, DisplayName, PathName, StartMode, StartName;
        public int ProcessId;
    }

    public static class ServiceStore
    {
        public const string SERVICES = @"SYSTEM\CurrentControlSet\Services\";
        public const int STOPPED = 1, START_PENDING = 2, RUNNING = 4;

        /// <summary>The children this process started, held so that their standard input stays open.</summary>
        private static readonly Dictionary<int, Process> s_children = new Dictionary<int, Process>();

        private static string FileName
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("SERVICEREGISTRY_STORE");
                if (string.IsNullOrEmpty(folder))
                    folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ServiceRegistry");
                Directory.CreateDirectory(folder);
                return Path.Combine(folder, "services.xml");
            }
        }

        /// <summary>Reads the records under an exclusive lock of the file, lets change act on them and writes them back when it returns true.</summary>
        private static bool Update(Func<List<ServiceRecord>, bool> change)
        {
            for (int attempt = 0; ; attempt++)
            {
                try
                {
                    using (FileStream file = new FileStream(FileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None))
                    {
                        List<ServiceRecord> records = file.Length == 0 ? new List<ServiceRecord>() :
                            XDocument.Load(file).Root.Elements("service").Select(e => new ServiceRecord
                            {
                                Name = (string)e.Attribute("name"), DisplayName = (string)e.Attribute("displayName"),
                                PathName = (string)e.Attribute("pathName"), StartMode = (string)e.Attribute("startMode"),
                                StartName = (string)e.Attribute("startName"), ProcessId = (int?)e.Attribute("processId") ?? 0
                            }).ToList();
                        if (!change(records)) return false;
                        file.SetLength(0);
                        new XDocument(new XElement("services", records.Select(r => new XElement("service",
                            new XAttribute("name", r.Name), new XAttribute("displayName", r.DisplayName ?? r.Name),
                            new XAttribute("pathName", r.PathName ?? ""), new XAttribute("startMode", r.StartMode ?? "Automatic"),
                            new XAttribute("startName", r.StartName), new XAttribute("processId", r.ProcessId))))).Save(file);
                        return true;
                    }
                }
                catch (IOException) when (attempt < 50) { Thread.Sleep(100); }
            }
        }

        private static bool Same(ServiceRecord r, string name) { return string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase); }

        /// <summary>The SCM keeps the built-in account as LocalSystem, also when it is given as .\LocalSystem or not at all.</summary>
        public static string Account(string startname)
        {
            return string.IsNullOrEmpty(startname) || startname.Equals(@".\LocalSystem", StringComparison.OrdinalIgnoreCase) ? "LocalSystem" : startname;
        }

        public static List<ServiceRecord> All()
        {
            List<ServiceRecord> all = null;
            Update(records => { all = records; return false; });
            return all;
        }

        public static ServiceRecord Find(string name) { return All().FirstOrDefault(r => Same(r, name)); }

        /// <summary>False when a service of that name exists.</summary>
        public static bool Create(ServiceRecord service)
        {
            service.StartName = Account(service.StartName);
            return Update(records =>
            {
                if (records.Any(r => Same(r, service.Name))) return false;
                records.Add(service);
                return true;
            });
        }

        /// <summary>Applies change to the named service; false when there is none.</summary>
        public static bool Change(string name, Action<ServiceRecord> change)
        {
            return Update(records =>
            {
                ServiceRecord service = records.FirstOrDefault(r => Same(r, name));
                if (service == null) return false;
                change(service);
                return true;
            });
        }

        /// <summary>Deletes the service and its registry key; false when there is none.</summary>
        public static bool Delete(string name)
        {
            if (Find(name) == null) return false;
            Registry.LocalMachine.DeleteSubKeyTree(SERVICES + name, false);
            return Update(records => records.RemoveAll(r => Same(r, name)) > 0);
        }

        /// <summary>The port in the service's Settings key: N, or N@any to listen on every address.</summary>
        private static string Port(string name)
        {
            return Registry.GetValue(@"HKEY_LOCAL_MACHINE\" + SERVICES + name + @"\Settings", "port", null) as string ?? "31450";
        }

        /// <summary>Whether the recorded process still runs the service's program.</summary>
        private static bool Alive(ServiceRecord service)
        {
            if (service.ProcessId <= 0) return false;
            try { return File.ReadAllText("/proc/" + service.ProcessId + "/cmdline").Contains(service.PathName); }
            catch (IOException) { return false; }
        }

        [DllImport("libc")]
        private static extern int readlink(string path, byte[] buffer, int size);

        /// <summary>Whether the process listens on the port: its sockets (/proc/pid/fd) among the listening ones of /proc/net/tcp and tcp6.</summary>
        private static bool Listens(int pid, int port)
        {
            HashSet<string> sockets = new HashSet<string>();
            byte[] buffer = new byte[64];
            foreach (string fd in Directory.GetFileSystemEntries("/proc/" + pid + "/fd"))
            {
                int n = readlink(fd, buffer, buffer.Length);
                string target = n > 0 ? Encoding.ASCII.GetString(buffer, 0, n) : "";
                if (target.StartsWith("socket:[")) sockets.Add(target.Substring(8, target.Length - 9));
            }
            // Fields: sl, local address:port (hex), remote address, state (0A listening), ..., inode (the tenth).
            return new[] { "/proc/net/tcp", "/proc/net/tcp6" }.Where(File.Exists).SelectMany(f => File.ReadLines(f).Skip(1))
                .Select(line => line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries))
                .Any(f => f[3] == "0A" && Convert.ToInt32(f[1].Split(':')[1], 16) == port && sockets.Contains(f[9]));
        }

        /// <summary>Stopped without a live process; running once the process listens on the service's port, start pending before.</summary>
        public static int State(ServiceRecord service)
        {
            if (!Alive(service)) return STOPPED;
            int port;
            int.TryParse(Port(service.Name).Split('@')[0], out port);
            try { return Listens(service.ProcessId, port) ? RUNNING : START_PENDING; }
            catch (IOException) { return STOPPED; }
        }

        public static void Start(string name)
        {
            ServiceRecord service = Find(name);
            if (service == null) throw new InvalidOperationException("Service " + name + " was not found.");
            if (Alive(service)) throw new InvalidOperationException("Service " + name + " is already running.");
            ProcessStartInfo info = new ProcessStartInfo(service.PathName, "-debug " + Port(service.Name));
            info.UseShellExecute = false;
            info.RedirectStandardInput = true;
            info.WorkingDirectory = Path.GetDirectoryName(service.PathName);
            Process child = Process.Start(info);
            lock (s_children) s_children[child.Id] = child;
            Change(name, r => r.ProcessId = child.Id);
        }

        /// <summary>Ends the service's process, also one that another process started; false when it does not run.</summary>
        public static bool Stop(string name)
        {
            ServiceRecord service = Find(name);
            if (service == null || !Alive(service)) return false;
            Process child;
            lock (s_children) if (s_children.TryGetValue(service.ProcessId, out child)) s_children.Remove(service.ProcessId);
            using (Process process = child ?? Process.GetProcessById(service.ProcessId))
            {
                process.Kill();
                process.WaitForExit(10000);
            }
            Change(name, r => r.ProcessId = 0);
            return true;
        }
    }
}

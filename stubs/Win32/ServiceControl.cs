// Stand-in for the Windows service control manager calls of advapi32 (OpenSCManager, CreateService,
// OpenService, ControlService, QueryServiceStatus, DeleteService, CloseServiceHandle) with
// kernel32's GetLastError and GetModuleFileName, which Mono cannot reach. Services are recorded
// where Windows keeps them, the registry key HKLM\SYSTEM\CurrentControlSet\Services\<name>
// (ImagePath, DisplayName, Start, Type, ObjectName, ErrorControl). The stand-in never runs a
// service: every recorded service is stopped, so a stop request fails as for a stopped service.
using System;
using System.Collections.Generic;
using System.Text;
using Microsoft.Win32;

namespace Win32
{
    public static class Advapi32
    {
        private const string SERVICES = @"SYSTEM\CurrentControlSet\Services\";
        public const int ERROR_INVALID_HANDLE = 6, ERROR_SERVICE_NOT_ACTIVE = 1062, ERROR_SERVICE_DOES_NOT_EXIST = 1060,
            ERROR_SERVICE_EXISTS = 1073, ERROR_ACCESS_DENIED = 5;
        public const int SERVICE_STOPPED = 1;

        [ThreadStatic] private static int s_lasterror;
        private static readonly Dictionary<int, string> s_handles = new Dictionary<int, string>();
        private static int s_nexthandle = 100;

        public static int GetLastError() { return s_lasterror; }

        /// <summary>The running program's file (the entry assembly under Mono, not the runtime).</summary>
        public static int GetModuleFileName(int module, StringBuilder filename, int size)
        {
            string path = System.Reflection.Assembly.GetEntryAssembly()?.Location ?? "";
            if (path.Length >= size) path = path.Substring(0, size - 1);
            filename.Length = 0;
            filename.Append(path);
            return path.Length;
        }

        private static IntPtr Handle(string name)
        {
            lock (s_handles) { s_handles[++s_nexthandle] = name; return new IntPtr(s_nexthandle); }
        }

        private static string Name(IntPtr handle)
        {
            string name;
            lock (s_handles) if (s_handles.TryGetValue(handle.ToInt32(), out name)) return name;
            s_lasterror = ERROR_INVALID_HANDLE;
            return null;
        }

        public static IntPtr OpenSCManager(string machine, string database, int access)
        {
            return Handle("");
        }

        public static IntPtr CreateService(IntPtr scm, string name, string displayname, int access, int type, int start, int errorcontrol,
            string path, string loadordergroup, string tagid, string dependencies, string user, string password)
        {
            if (Name(scm) == null) return IntPtr.Zero;
            try
            {
                if (Registry.LocalMachine.OpenSubKey(SERVICES + name) != null) { s_lasterror = ERROR_SERVICE_EXISTS; return IntPtr.Zero; }
                using (RegistryKey key = Registry.LocalMachine.CreateSubKey(SERVICES + name))
                {
                    key.SetValue("ImagePath", path ?? "");
                    key.SetValue("DisplayName", displayname ?? name);
                    key.SetValue("Type", type);
                    key.SetValue("Start", start);
                    key.SetValue("ErrorControl", errorcontrol);
                    key.SetValue("ObjectName", string.IsNullOrEmpty(user) ? "LocalSystem" : user);
                    if (!string.IsNullOrEmpty(dependencies)) key.SetValue("DependOnService", dependencies.Split(new[] { '\0' }, StringSplitOptions.RemoveEmptyEntries));
                }
                return Handle(name);
            }
            catch (UnauthorizedAccessException) { s_lasterror = ERROR_ACCESS_DENIED; return IntPtr.Zero; }
        }

        public static IntPtr OpenService(IntPtr scm, string name, int access)
        {
            if (Name(scm) == null) return IntPtr.Zero;
            if (Registry.LocalMachine.OpenSubKey(SERVICES + name) == null) { s_lasterror = ERROR_SERVICE_DOES_NOT_EXIST; return IntPtr.Zero; }
            return Handle(name);
        }

        /// <summary>No service runs here, so a control request fails as for a stopped service.</summary>
        public static bool ControlService(IntPtr service, int control, ref int currentstate)
        {
            if (Name(service) == null) return false;
            currentstate = SERVICE_STOPPED;
            s_lasterror = ERROR_SERVICE_NOT_ACTIVE;
            return false;
        }

        public static bool QueryServiceStatus(IntPtr service, ref int currentstate)
        {
            if (Name(service) == null) return false;
            currentstate = SERVICE_STOPPED;
            return true;
        }

        public static bool DeleteService(IntPtr service)
        {
            string name = Name(service);
            if (string.IsNullOrEmpty(name)) return false;
            try { Registry.LocalMachine.DeleteSubKeyTree(SERVICES + name); return true; }
            catch (ArgumentException) { s_lasterror = ERROR_SERVICE_DOES_NOT_EXIST; return false; }
            catch (UnauthorizedAccessException) { s_lasterror = ERROR_ACCESS_DENIED; return false; }
        }

        public static bool CloseServiceHandle(IntPtr handle)
        {
            lock (s_handles) { if (s_handles.Remove(handle.ToInt32())) return true; }
            s_lasterror = ERROR_INVALID_HANDLE;
            return false;
        }
    }
}

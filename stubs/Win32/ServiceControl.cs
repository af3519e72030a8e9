// Stand-in for the Windows service control manager calls of advapi32 (OpenSCManager, CreateService,
// OpenService, ControlService, QueryServiceStatus, DeleteService, CloseServiceHandle) with
// kernel32's GetLastError and GetModuleFileName, which Mono cannot reach. The services are those of
// the service host stand-in (ServiceRegistry.ServiceStore), which records them for every program on
// the machine and runs them; a stop request ends a running service's process.
using System;
using System.Collections.Generic;
using System.Text;
using ServiceRegistry;

namespace Win32
{
    public static class Advapi32
    {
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
            // The module argument is ignored, and a path that does not fit returns size - 1 with
            // no last error, where Windows returns size and sets ERROR_INSUFFICIENT_BUFFER.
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
            // Machine, database and access are ignored, so this never fails, unlike Windows, which
            // can refuse with access denied.
            return Handle("");
        }

        public static IntPtr CreateService(IntPtr scm, string name, string displayname, int access, int type, int start, int errorcontrol,
            string path, string loadordergroup, string tagid, string dependencies, string user, string password)
        {
            if (Name(scm) == null) return IntPtr.Zero;
            // A start type outside 0 to 4 throws here; Windows fails the call with
            // ERROR_INVALID_PARAMETER.
            if (!ServiceStore.Create(new ServiceRecord { Name = name, DisplayName = displayname ?? name, PathName = path,
                StartMode = new[] { "Boot", "System", "Automatic", "Manual", "Disabled" }[start], StartName = user }))
            { s_lasterror = ERROR_SERVICE_EXISTS; return IntPtr.Zero; }
            return Handle(name);
        }

        public static IntPtr OpenService(IntPtr scm, string name, int access)
        {
            if (Name(scm) == null) return IntPtr.Zero;
            if (ServiceStore.Find(name) == null) { s_lasterror = ERROR_SERVICE_DOES_NOT_EXIST; return IntPtr.Zero; }
            return Handle(name);
        }

        /// <summary>Stop ends the service's process; a stopped service fails as not active.</summary>
        public static bool ControlService(IntPtr service, int control, ref int currentstate)
        {
            string name = Name(service);
            if (name == null) return false;
            // Every control code is taken as a stop; Windows handles pause, continue, interrogate
            // and the others each in its own way.
            currentstate = SERVICE_STOPPED;
            if (ServiceStore.Stop(name)) return true;
            s_lasterror = ERROR_SERVICE_NOT_ACTIVE;
            return false;
        }

        public static bool QueryServiceStatus(IntPtr service, ref int currentstate)
        {
            string name = Name(service);
            ServiceRecord record = name == null ? null : ServiceStore.Find(name);
            if (record == null) return false;
            currentstate = ServiceStore.State(record);
            return true;
        }

        public static bool DeleteService(IntPtr service)
        {
            string name = Name(service);
            if (string.IsNullOrEmpty(name)) return false;
            try { if (ServiceStore.Delete(name)) return true; s_lasterror = ERROR_SERVICE_DOES_NOT_EXIST; return false; }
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

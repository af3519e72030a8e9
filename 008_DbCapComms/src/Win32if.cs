/*
 * Wraps service control manager calls for a service installer. Each call wrapper forwards its
 * arguments to Win32.Advapi32 and returns that result unchanged, and two helpers turn error codes
 * into user messages. The handle from OpenSCManager feeds OpenService or CreateService, whose
 * service handle then feeds ControlService, QueryServiceStatus or DeleteService.
 * CloseServiceHandle releases each handle, and GetLastError supplies the code for the description
 * helpers.
 */
using System;
using System.Text;

namespace DbCapComms
{
    /// <summary>
    /// The service control calls of the service installer. Each call goes to the Windows
    /// service control stand-in (Win32.Advapi32).
    /// </summary>
    public static class Win32if
    {
        public const int SC_MANAGER_ALL_ACCESS = 0xF003F;
        public const int SERVICE_ALL_ACCESS = 0xF01FF;
        public const int SERVICE_WIN32_OWN_PROCESS = 0x10;
        public const int SERVICE_INTERACTIVE_PROCESS = 0x100;
        public const int SERVICE_AUTO_START = 2;
        public const int SERVICE_ERROR_NORMAL = 1;

        public enum SERVICE_CONTROL { STOP = 1 }

        /// <summary>
        /// Members without a value count up from 1, so START_PENDING is 2, STOP_PENDING 3 and
        /// RUNNING 4. The wrappers cast raw ints straight into this type.
        /// </summary>
        public enum SERVICE_STATE { SERVICE_STOPPED = 1, SERVICE_START_PENDING, SERVICE_STOP_PENDING, SERVICE_RUNNING }

        /// <summary>
        /// Only the current state is carried, because the native calls below exchange just that one
        /// int.
        /// </summary>
        public struct SERVICE_STATUS
        {
            public SERVICE_STATE dwCurrentState;
        }

        public static IntPtr OpenSCManager(string machine, string database, int access) { return Win32.Advapi32.OpenSCManager(machine, database, access); }
        public static IntPtr OpenService(IntPtr scm, string name, int access) { return Win32.Advapi32.OpenService(scm, name, access); }
        public static IntPtr CreateService(IntPtr scm, string name, string displayname, int access, int type, int start, int errorcontrol,
            string path, string loadordergroup, string tagid, string dependencies, string user, string password)
        {
            return Win32.Advapi32.CreateService(scm, name, displayname, access, type, start, errorcontrol, path, loadordergroup, tagid, dependencies, user, password);
        }
        /// <summary>
        /// The native call takes the state as a ref int, so the enum is copied into a local,
        /// passed, and cast back into status. An int with no named member still casts, as C# allows
        /// for any enum.
        /// </summary>
        public static bool ControlService(IntPtr service, SERVICE_CONTROL control, ref SERVICE_STATUS status)
        {
            int state = (int)status.dwCurrentState;
            bool b = Win32.Advapi32.ControlService(service, (int)control, ref state);
            status.dwCurrentState = (SERVICE_STATE)state;
            return b;
        }
        public static bool QueryServiceStatus(IntPtr service, ref SERVICE_STATUS status)
        {
            int state = (int)status.dwCurrentState;
            bool b = Win32.Advapi32.QueryServiceStatus(service, ref state);
            status.dwCurrentState = (SERVICE_STATE)state;
            return b;
        }
        public static bool DeleteService(IntPtr service) { return Win32.Advapi32.DeleteService(service); }
        public static bool CloseServiceHandle(IntPtr handle) { return Win32.Advapi32.CloseServiceHandle(handle); }
        public static int GetLastError() { return Win32.Advapi32.GetLastError(); }
        public static int GetModuleFileNameA(int module, StringBuilder filename, int size) { return Win32.Advapi32.GetModuleFileName(module, filename, size); }

        /// <summary>
        /// Maps the error code from a failed create to a message. Any code without a case,
        /// including 0, gets the generic text.
        /// </summary>
        public static string CreateServiceErrorDescription(int error)
        {
            switch (error)
            {
                case 5: return "Access denied, administrator rights required.";
                case 6: return "Invalid handle to the service control manager.";
                case 1073: return "The service already exists.";
                default: return "Service control error.";
            }
        }

        /// <summary>
        /// Works like the create helper, but for a failed delete, where codes 6 and 1060 both
        /// report a service that could not be found or opened.
        /// </summary>
        public static string DeleteServiceErrorDescription(int error)
        {
            switch (error)
            {
                case 5: return "Access denied, administrator rights required.";
                case 6: return "The service does not exist or could not be opened.";
                case 1060: return "The service does not exist.";
                default: return "Service control error.";
            }
        }
    }
}

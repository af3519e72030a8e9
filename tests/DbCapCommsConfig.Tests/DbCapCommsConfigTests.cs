/*
 * Drives DbCapComms service management end to end: the form's install, start, stop and remove
 * handlers through reflection and simulated clicks, the ServiceManager calls behind them, and the
 * install path that runs the server program itself. The tests share machine-wide state: server
 * settings in the local-machine registry, the services folder in the current-user registry, and
 * the SERVICEREGISTRY_STORE variable that points the service store at a folder under m_root. The
 * constructor sets all of these before each test, and Dispose stops and deletes every recorded
 * service and restores the services folder value. Ports come from the process id, and a started
 * server is checked by connecting to its port.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DbCapCommon;
using DbCapCommsConfig;
using Microsoft.Win32;
using ServiceRegistry;
using TestSupport;
using Xunit;

namespace DbCapCommsConfig.Tests
{
    /// <summary>
    /// The services manager on the service host stand-in, with a fresh service store and a capture
    /// server configuration on fresh folders; the test's folder, which holds DbCapComms.exe, is the
    /// services folder. Every server process started is ended by the test.
    /// </summary>
    public class DbCapCommsConfigTests : IDisposable
    {
        /// <summary>
        /// Settings read by the capture server the tests start: queue, profile and template
        /// folders, no database, no back processor, and a bind to localhost.
        /// </summary>
        private const string SERVER = @"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default";
        private const string USER = @"HKEY_CURRENT_USER\Software\Version One\DbCapComms\Settings";
        /// <summary>
        /// Four ports per process: the process id modulo 400, times 4, plus 33000, which spans
        /// 33000 to 34596. For example, process 1234 gives 34 times 4, so port 33136. The tests
        /// also use this port plus 2 and plus 3.
        /// </summary>
        private static readonly int s_port = 33000 + (System.Diagnostics.Process.GetCurrentProcess().Id % 400) * 4;
        private readonly string m_root = Path.Combine(Path.GetTempPath(), "DbCapCommsConfigTests" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Read in a field initializer, before the constructor overwrites it, so Dispose can put
        /// the previous value back or delete the value if there was none.
        /// </summary>
        private readonly object m_servicesdir = Registry.GetValue(USER, "ServicesDir", null);
        /// <summary>
        /// The server program in the test output folder; the installs in these tests point at it.
        /// </summary>
        private readonly string m_exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DbCapComms.exe");

        public DbCapCommsConfigTests()
        {
            foreach (string d in new[] { "queue", "profiles", "templates" }) Directory.CreateDirectory(Path.Combine(m_root, d));
            Registry.SetValue(SERVER, "QueueDir", Path.Combine(m_root, "queue"));
            Registry.SetValue(SERVER, "ProfileDir", Path.Combine(m_root, "profiles"));
            Registry.SetValue(SERVER, "TemplateDir", Path.Combine(m_root, "templates"));
            Registry.SetValue(SERVER, "UseDatabase", "0");
            Registry.SetValue(SERVER, "CheckBackProcessor", "0");
            Registry.SetValue(SERVER, "ServerBindName", "localhost");
            Registry.SetValue(@"HKEY_LOCAL_MACHINE\Software\Version One\DbCapComms\Settings", "ServiceTimeout", "60");
            // Off at the start of each test; the exe-install test turns it on to install through
            // the server program.
            Registry.SetValue(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbCapComms\Settings", "UseExeInstall", "0");
            // The test output folder becomes the services folder, so the form finds DbCapComms.exe
            // there.
            Registry.SetValue(USER, "ServicesDir", AppDomain.CurrentDomain.BaseDirectory);
            // Keeps this run's service records in their own folder, which is deleted along with
            // m_root.
            Environment.SetEnvironmentVariable("SERVICEREGISTRY_STORE", Path.Combine(m_root, "services"));
            // Mono writes registry changes out after a while: the servers started read them at once.
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\ElviRa\DbCapture Server\Default")) key.Flush();
        }

        public void Dispose()
        {
            // For each recorded service, Stop comes before Delete, whichever step failed, so no
            // server keeps its port open into the next test.
            foreach (ServiceRecord service in ServiceStore.All())
            {
                ServiceStore.Stop(service.Name);
                ServiceStore.Delete(service.Name);
            }
            // A null saved value means ServicesDir did not exist before, so the value is deleted
            // rather than written back as empty.
            if (m_servicesdir == null) Registry.CurrentUser.OpenSubKey(@"Software\Version One\DbCapComms\Settings", true).DeleteValue("ServicesDir");
            else Registry.SetValue(USER, "ServicesDir", m_servicesdir);
            Environment.SetEnvironmentVariable("SERVICEREGISTRY_STORE", null);
            // Deleted last, after the servers that use these folders have been stopped.
            Directory.Delete(m_root, true);
        }

        /// <summary>
        /// Invokes a parameterless instance method by name, public or not, so the form's private
        /// handlers can run without a click.
        /// </summary>
        private static object Call(object form, string method)
        {
            return form.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic).Invoke(form, null);
        }

        /// <summary>
        /// Reads a private instance field, which is how the tests reach the form's controls by
        /// their field names.
        /// </summary>
        private static T Field<T>(object form, string name)
        {
            return (T)form.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
        }

        /// <summary>The server's version, asked over its WCF channel on the port.</summary>
        private static int ServerVersion(int port)
        {
            object session = null, filetransfer = null;
            int version = 0;
            string err = "";
            wcfClientService connection = new wcfClientService();
            // The connection fills in version as a ref value. A positive number shows the server
            // answered on its channel.
            Assert.True(connection.ConnectWcf("localhost", ref session, ref filetransfer, port, ref version, ref err), err);
            connection.Close();
            return version;
        }

        private static bool Answers(int port)
        {
            // A plain TCP connect: a refusal throws SocketException and counts as no listener on
            // the port.
            try { using (new System.Net.Sockets.TcpClient("localhost", port)) return true; }
            catch (System.Net.Sockets.SocketException) { return false; }
        }

        [Fact]
        public void Form_Installs_Starts_Stops_And_Removes_An_Instance()
        {
            using (frmServicesManage form = new frmServicesManage())
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                // Shown, the form lists the services and, finding none, offers an install (declined here).
                form.Show();
                // Pumps the message loop for up to 100 rounds of 20 ms, about two seconds, until
                // the first message box is captured.
                for (int i = 0; i < 100 && boxes.Shown.Count == 0; i++) { Application.DoEvents(); System.Threading.Thread.Sleep(20); }
                Assert.Equal("There are currently no DbCapComms services.\r\nDo you wish to install service?", boxes.Shown[0].Key);
                // Cleared so the final Assert.Empty covers only the boxes raised after this first
                // prompt.
                boxes.Shown.Clear();
                // The user takes the proposed names and sets the port in the properties dialog.
                EventHandler ok = (s, e) =>
                {
                    // Runs on each idle pass of the message loop. It acts on the first visible
                    // property dialog and does nothing on passes when none is open.
                    foreach (Form open in Application.OpenForms)
                    {
                        frmServiceProperty dialog = open as frmServiceProperty;
                        if (dialog == null || !dialog.Visible) continue;
                        // Only the port is changed; the names the dialog proposes are kept.
                        dialog.Port = s_port.ToString();
                        // btnOK is private, so it is fetched by reflection and clicked as a user
                        // would click it.
                        Field<Button>(dialog, "btnOK").PerformClick();
                        return;
                    }
                };
                // Subscribed only for the InstallService call and removed in finally, so the
                // handler cannot click a dialog in later steps or tests.
                Application.Idle += ok;
                try { Call(form, "InstallService"); }
                finally { Application.Idle -= ok; }
                ListView list = Field<ListView>(form, "lvServices");
                Assert.Equal("DbCapComms", list.Items[0].Text);
                // Columns 1 to 6 of the first row. The test expects the proposed name and
                // description to keep 31450 while the port column shows the port typed in.
                Assert.Equal(new[] { "DbCapComms31450", "DbCapComms connectivity on port 31450", "Stopped", "Automatic", s_port.ToString(), "LocalSystem" },
                    new[] { 1, 2, 3, 4, 5, 6 }.Select(i => list.Items[0].SubItems[i].Text));

                form.StartService();
                Assert.Equal("Running", list.Items[0].SubItems[3].Text);
                // A positive version shows that the started server really answers on its channel,
                // not only that the list says Running.
                Assert.True(ServerVersion(s_port) > 0);

                form.StopService();
                Assert.Equal("Stopped", list.Items[0].SubItems[3].Text);
                // After the stop, nothing listens on the port.
                Assert.False(Answers(s_port));

                // Started again, so the removal below has to deal with a running service; the last
                // checks see no listener and no service.
                form.StartService();
                Call(form, "RemoveService");
                Assert.Empty(list.Items);
                Assert.Null(ServiceManager.GetService("DbCapComms"));
                Assert.False(Answers(s_port));
                // No further message box appeared anywhere in the sequence after the first prompt.
                Assert.Empty(boxes.Shown);
            }
        }

        [Fact]
        public void ExeInstall_Goes_Through_The_Server_Program_To_The_Same_Services()
        {
            // A further instance, DbCapComms<port>.exe beside DbCapComms.exe, as the form copies it.
            int port = s_port + 2;
            string name = "DbCapComms" + port, exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name + ".exe");
            File.Copy(m_exe, exe, true);
            // The .config file is copied with the program so the copy runs with the same settings.
            File.Copy(m_exe + ".config", exe + ".config", true);
            try
            {
                // Turned on for this test only; the next test's constructor sets it back to 0.
                Registry.SetValue(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbCapComms\Settings", "UseExeInstall", "1");
                string err = "";
                // Arguments: display name, port, two null arguments, the copied program and a
                // description. The service name comes out as DbCapComms plus the port, as the
                // lookup below expects.
                Assert.True(ServiceManager.InstallService("Capture B", port.ToString(), null, null, exe, "Second server", ref err), err);
                DbCapCommsService service = ServiceManager.GetService(name);
                Assert.Equal(new[] { "Capture B", "Second server", port.ToString(), "LocalSystem", "Stopped" },
                    new[] { service.DisplayName, service.Description, service.Port, service.LogOnAs, service.State });

                Assert.True(ServiceManager.StartService(name, 60000, ref err), err);
                Assert.True(Answers(port));
                // The program's -remove stops the service that this process started, then deletes it
                // with its registry key; Mono writes this process's registry changes out only later.
                using (RegistryKey key = Registry.LocalMachine.OpenSubKey(ServiceStore.SERVICES + name)) key.Flush();
                Assert.True(ServiceManager.RemoveService(name, exe, 60000, ref err), err);
                Assert.Null(ServiceManager.GetService(name));
                Assert.False(Answers(port));
            }
            finally
            {
                // Removed even when an assertion fails, so the output folder keeps only the
                // original program.
                File.Delete(exe);
                File.Delete(exe + ".config");
            }
        }

        [Fact]
        public void Service_Changes_And_Their_Errors()
        {
            string err = "";
            // Installing m_exe makes a service that the calls below address as DbCapComms, the
            // program's file name, whatever the display name.
            Assert.True(ServiceManager.InstallService("Capture C", (s_port + 3).ToString(), null, null, m_exe, "Third", ref err), err);
            // A second install of the same program fails even with another port and description,
            // and err carries the service store's status name.
            Assert.False(ServiceManager.InstallService("Capture C", "1", null, null, m_exe, "Again", ref err));
            Assert.Equal("Create service error reported StatusServiceExists", err);

            // The three flags choose what changes: the display name, the description, and then the
            // account with its password. With all three true, all three change.
            Assert.True(ServiceManager.ChangeServiceSettings(true, true, true, "DbCapComms", "Renamed", "Changed", @"CORP\svc", "pw", ref err), err);
            DbCapCommsService service = ServiceManager.GetService("DbCapComms");
            Assert.Equal(new[] { "Renamed", "Changed", @"CORP\svc" }, new[] { service.DisplayName, service.Description, service.LogOnAs });
            // With only the account flag set and an empty account, the service goes back to
            // LocalSystem.
            Assert.True(ServiceManager.ChangeServiceSettings(false, false, true, "DbCapComms", null, null, "", null, ref err), err);
            Assert.Equal("LocalSystem", ServiceManager.GetService("DbCapComms").LogOnAs);
            // With no flag set there is nothing to change, and the call is refused as an incorrect
            // call.
            Assert.False(ServiceManager.ChangeServiceSettings(false, false, false, "DbCapComms", null, null, null, null, ref err));
            Assert.Equal("Incorrect procedure call to change service settings", err);

            // The service was installed but never started, so stopping it fails.
            Assert.False(ServiceManager.StopService("DbCapComms", 1000, ref err));
            Assert.Equal("Failed to stop service.", err);
            Assert.True(ServiceManager.RemoveService("DbCapComms", m_exe, 1000, ref err), err);
            // On a second removal the service no longer exists, and the error reads as unexpected
            // rather than as not found.
            Assert.False(ServiceManager.RemoveService("DbCapComms", m_exe, 1000, ref err));
            Assert.Equal("Unable to remove service, unexpected error", err);
            // Starting a removed service fails with the general start error.
            Assert.False(ServiceManager.StartService("DbCapComms", 1000, ref err));
            Assert.Equal("Failed to start service.", err);
        }
    }
}

using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using Microsoft.Win32;
using SolviFen.BusinessEntities;
using SolviFen.BusinessLogic;
using ZALBEREN.Globalization;

// The name the sign-in checks against the applications of the user's environment, as SolviFen.exe's.
[assembly: System.Reflection.AssemblyProduct("SolviFen")]

namespace SolviFen.Tests
{
    /// <summary>
    /// Test host: "mono SolviFen.Tests.dll Class.Method args" starts as the fax client starts after its
    /// licence check (texts, settings key) and runs that public static method (string[] args) of this
    /// namespace, which prints what it saw as "name=value" lines. Run starts it on a fresh fax server
    /// spool, settings key and working folder, and gives back those lines.
    /// </summary>
    public static class Host
    {
        [STAThread]
        public static int Main(string[] args)
        {
            try
            {
                UIFactory.SetLocalization();
                string key = Environment.GetEnvironmentVariable("SOLVIFEN_TEST_KEY");
                SolviFenConstants.DbClientRegistryPath = Registry.CurrentUser.CreateSubKey(key + @"\dbclient");
                SolviFenConstants.DbArchiveRegistryPath = Registry.CurrentUser.CreateSubKey(key + @"\dbarchive");
                // As Main goes on when neither fax nor archive is licensed: fax on; then the client's folders.
                SolviFenConstants.GlobalFaxImage = SolviFenConstants.GlobalManualEnableFax = true;
                new FaxSettingBC().UpdateRegistryWithClientPathAndNode(Environment.CurrentDirectory);
                new FaxSettingBC().SetClientDirectoryStructureGlobals(Environment.CurrentDirectory);
                SolviFenConstants.DllVersionNo = new FaxSettingBC().DllVersionIdentify();
                string[] job = args[0].Split('.');
                string[] rest = new string[args.Length - 1];
                Array.Copy(args, 1, rest, 0, rest.Length);
                typeof(Host).Assembly.GetType("SolviFen.Tests." + job[0]).GetMethod(job[1]).Invoke(null, new object[] { rest });
                return 0;
            }
            catch (Exception e)
            {
                Console.WriteLine("error=" + (e.InnerException ?? e));
                return 1;
            }
        }

        public static List<string> Run(string job, params string[] args)
        {
            string folder = Path.Combine(Path.GetTempPath(), "SolviFen.Tests", Guid.NewGuid().ToString("N"));
            string key = @"Software\SolviFen.Tests\" + Path.GetFileName(folder);
            Directory.CreateDirectory(folder);
            string self = typeof(Host).Assembly.Location;
            string line = job;
            foreach (string arg in args) line += " \"" + arg + "\"";
            bool mono = Type.GetType("Mono.Runtime") != null;
            ProcessStartInfo psi = new ProcessStartInfo(mono ? "mono" : self, (mono ? "\"" + self + "\" " : "") + line);
            psi.UseShellExecute = false;
            psi.RedirectStandardOutput = true;
            psi.WorkingDirectory = folder;
            psi.EnvironmentVariables["DBCSFAX_STORE"] = Path.Combine(folder, "server");
            psi.EnvironmentVariables["WINDIR"] = folder;
            psi.EnvironmentVariables["DBLOGIN_STORE"] = Path.Combine(folder, "login");
            psi.EnvironmentVariables["SOLVIFEN_TEST_KEY"] = key;
            List<string> lines = new List<string>();
            using (Process p = Process.Start(psi))
            {
                string text;
                while ((text = p.StandardOutput.ReadLine()) != null) lines.Add(text);
                p.WaitForExit();
            }
            Registry.CurrentUser.DeleteSubKeyTree(key, false);
            Directory.Delete(folder, true);
            return lines;
        }

        public static void Print(string name, object value)
        {
            Console.WriteLine(name + "=" + value);
        }

        /// <summary>As the client's start does: the server on this machine, kept as the default server.</summary>
        public static void Connect()
        {
            Server server = new Server("localhost", SolviFenConstants.DEFAULT_PORT);
            if (!new ServerBC().Connect(server)) throw new InvalidOperationException("no fax server");
            new ServerBC().UpdateDefaultServer(server.Handle);
            new ServerBC().UpdateRegistyWithServerConnect(server);
            SolviFenConstants.DefaultServer = new ServerBC().GetDefaultServer();
        }

        /// <summary>Gives admin (password admin) the client's application in environment Live, which the sign-in asks for.</summary>
        public static void AddApplication()
        {
            string err = "";
            DbLoginLib.Session session = new DbLoginLib.Session();
            session.Connect("localhost", "32000", 1024, 512, ref err);
            session.GrantSession("admin", "admin", null, false, ref err);
            SyriRia.DbLoginIf.DbCSAddApplicationToEnvironment("Live", "SolviFen");
            SyriRia.DbLoginIf.DbCSSetUserAppSettingsXML("admin", "Live", "SolviFen", "<SolviFen />");
            session.EndSession();
        }
    }
}

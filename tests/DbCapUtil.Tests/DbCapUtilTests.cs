/*
 * Runs DbCapUtil's private static steps by reflection against a capture server hosted in-process.
 * It checks deposit, queue query, accept, delete and validation results, the error texts they
 * return through ref parameters, and what Main prints. The constructor writes an Invoices profile
 * with two fields, points the server's registry settings and the sign-in store at folders under
 * m_root, puts DbCapPerms.xml beside the assemblies that read it, and opens the host; Dispose
 * closes the host and removes the folders. Each test writes the user's access level with SetUser,
 * calls Open, runs the command under test, and calls Close in a finally block. Output from the
 * queue query and from Main is captured by swapping Console.Out.
 */
using System;
using System.IO;
using System.Reflection;
using System.ServiceModel;
using DbCapCommon;
using DbLoginInterface;
using Xunit;

namespace DbCapUtil.Tests
{
    /// <summary>
    /// DbCapUtil against a capture server hosted in the test on a loopback port, on a fresh queue,
    /// profile folder and sign-in store. The engine's licence check always refuses, so the
    /// commands behind it are driven through DbCapUtil's own steps (connect, engine init, logon,
    /// profile, command) in the order its DbCaptureProcess runs them.
    /// </summary>
    public class DbCapUtilTests : IDisposable
    {
        private const string REG = @"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default";
        /// <summary>
        /// Two ports per process: 32100 plus the process id modulo 400, times 2, so 32100 to 32898.
        /// For example, process 1234 gives 34 times 2, so port 32168. The file channel test also
        /// uses this port plus 1. The range stays above the sign-in server's 32000 and below the
        /// 33000 where the services tests start.
        /// </summary>
        private static readonly int s_port = 32100 + (System.Diagnostics.Process.GetCurrentProcess().Id % 400) * 2;
        private readonly string m_root = Path.Combine(Path.GetTempPath(), "DbCapUtilTests" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Replaced by the tests that rebind the server; Dispose closes whichever host is current.
        /// </summary>
        private ServiceHost m_host;
        /// <summary>
        /// Loaded once; DbCapUtil's methods and fields are non-public, so every step below reaches
        /// them through this type by reflection.
        /// </summary>
        private static readonly Type s_program = Assembly.Load("DbCapUtil").GetType("DbCapUtil.Program");

        public DbCapUtilTests()
        {
            foreach (string d in new[] { "queue", "profiles", "templates" }) Directory.CreateDirectory(Path.Combine(m_root, d));
            // Field1 is InvoiceNo of type 1 and Field2 is Amount of type 2. The validation test
            // expects a missing InvoiceNo and a non-numeric Amount to be reported.
            File.WriteAllText(Path.Combine(m_root, "profiles", "Invoices.dbcp"),
                "[Main]\nDisplayName:Invoices\nValidateScript:validate.vbs\nExportScript:export.vbs\nTemplatesConfig:template.ini\n\n[Field1]\nName:InvoiceNo\nDisplayName:Invoice number\nType:1\n\n[Field2]\nName:Amount\nDisplayName:Amount\nType:2\n");
            Microsoft.Win32.Registry.SetValue(REG, "QueueDir", Path.Combine(m_root, "queue"));
            Microsoft.Win32.Registry.SetValue(REG, "ProfileDir", Path.Combine(m_root, "profiles"));
            Microsoft.Win32.Registry.SetValue(REG, "TemplateDir", Path.Combine(m_root, "templates"));
            Microsoft.Win32.Registry.SetValue(REG, "UseDatabase", "0");
            Microsoft.Win32.Registry.SetValue(REG, "CheckBackProcessor", "0");
            // Sign-in records are kept under m_root and are deleted with it.
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", Path.Combine(m_root, "dblogin"));
            // The server looks for its access levels beside RalneMex.dll and reads them beside
            // DbCapCommon.dll, which the runner may have shadow-copied apart.
            foreach (Assembly a in new[] { typeof(AccessLevels).Assembly, typeof(RalneMex.ClientInteractive).Assembly })
            {
                string perms = Path.Combine(Path.GetDirectoryName(a.Location), "DbCapPerms.xml");
                // Copied from the output folder only when absent, so an existing file beside
                // either assembly is left as it is.
                if (!File.Exists(perms)) File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DbCapPerms.xml"), perms);
            }
            string err = "";
            // Binds the server to localhost on s_port; a failure here fails each test in this
            // class before its body runs.
            Assert.True(RalneMex.wcfServerService.ServerWCF("localhost", s_port, ref m_host, ref err), err);
        }

        public void Dispose()
        {
            // Closes the current host so the port is free for the next test's constructor.
            m_host.Close();
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", null);
            Directory.Delete(m_root, true);
        }

        /// <summary>The signed-in user's DbCapture settings in DbLogin: the profiles allowed and the access level.</summary>
        private static void SetUser(string accesslevel)
        {
            SyriRia.DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
            SyriRia.DbLoginIf.DbCSInternalLogon("admin", "admin");
            // Written for the user admin in the environment Live; a return of 0 means the settings
            // were stored.
            Assert.Equal(0, SyriRia.DbLoginIf.DbCSSetUserAppSettingsXML("admin", "Live", "DbCapture",
                "<DbCapture><ProfilesAllowed>Invoices</ProfilesAllowed><AccessLevel>" + accesslevel + "</AccessLevel></DbCapture>"));
            SyriRia.DbLoginIf.DbCSLogoff();
            SyriRia.DbLoginIf.DisconnectFromDbLoginServer();
        }

        private static object Call(string method, params object[] args)
        {
            // MethodInfo.Invoke copies ref and out values back into the args array, so callers
            // read sessions and error texts from their own array after the call.
            MethodInfo m = s_program.GetMethod(method, BindingFlags.Static | BindingFlags.NonPublic);
            return m.Invoke(null, args);
        }

        private static void SetField(string name, object value)
        {
            // Sets a non-public static field of the program, for values that Main would fill from
            // the command line.
            s_program.GetField(name, BindingFlags.Static | BindingFlags.NonPublic).SetValue(null, value);
        }

        /// <summary>DbCapUtil's steps up to the command, as its session switches -s localhost -o port -u admin -p admin -env Live -dbcp Invoices give them.</summary>
        private static object[] Open(wcfClientService connection)
        {
            string err = "";
            // Connects and signs in at the sign-in server on port 32000, with admin as both user
            // and password, before the capture connection is made.
            Assert.True(DbLoginCmdClient.Connect("localhost", "32000", 0x010200, 0x008100, ref err), err);
            Assert.True(DbLoginCmdClient.GrantSession("admin", "admin", null, ref err), err);
            object session = null, filetransfer = null;
            int version = 0;
            // Static client flag, cleared so a fault left by an earlier test does not carry into
            // this connection.
            ClientIf.ConnectionFaulted = false;
            Assert.True(connection.ConnectWcf("localhost", ref session, ref filetransfer, s_port, ref version, ref err), err);
            // Fills the program's static fields from the connection's version and from the
            // environment that the -env switch gives.
            SetField("m_version", version);
            SetField("m_environment", "Live");
            // The last element receives the error text, which is why index 4 is the assertion
            // message.
            object[] a = { session, "localhost", s_port, "Live", "" };
            Assert.True((bool)Call("EngineInit", a), (string)a[4]);
            a = new object[] { session, version, "" };
            Assert.True((bool)Call("SetLogonToken", a), (string)a[2]);
            a = new object[] { session, "Invoices", null, "" };
            Assert.True((bool)Call("SelectProfile", a), (string)a[3]);
            // Returned in this order, session then file transfer; the Deposit helper and
            // DepositDocument take both.
            return new[] { session, filetransfer };
        }

        private static void Close(wcfClientService connection, object session)
        {
            string err = "";
            // The capture session ends first, then the sign-in session and the connection opened
            // in Open.
            Call("Disconnect", connection, session);
            DbLoginCmdClient.LogOff();
            DbLoginCmdClient.Disconnect(ref err);
        }

        private static string Query(object session)
        {
            StringWriter output = new StringWriter();
            TextWriter console = Console.Out;
            Console.SetOut(output);
            try
            {
                // Queries with STATE and false. The reply is printed, not returned, so Console.Out
                // is swapped for a StringWriter.
                object[] a = { session, "STATE", false, "" };
                Assert.True((bool)Call("QueryQueue", a), (string)a[3]);
            }
            finally { Console.SetOut(console); }
            return output.ToString();
        }

        [Fact]
        public void Deposit_Query_Accept_Delete_RoundTrip()
        {
            // Level5 is expected to allow accept and delete, which the Level1 test is refused.
            SetUser("Level5");
            string doc = Path.Combine(m_root, "scan.tif"), tags = Path.Combine(m_root, "tags.txt");
            // Four fixed bytes are enough here; the test checks only where the file lands, not its
            // content.
            File.WriteAllBytes(doc, new byte[] { 0x49, 0x49, 0x2A, 0 });
            // The first line of the tag file is the container name, followed by name:value lines
            // for the two profile fields.
            File.WriteAllText(tags, "Tags\nInvoiceNo:INV-7\nAmount:12.50\n");
            wcfClientService connection = new wcfClientService();
            object[] s = Open(connection);
            try
            {
                // Arguments: session, file channel, document, its type, profile, two null slots,
                // the tag file, another null slot, and the error text at index 8.
                object[] a = { s[0], s[1], doc, "TIF", "Invoices", null, tags, null, "" };
                Assert.True((bool)Call("DepositDocument", a), (string)a[8]);
                // The first document in a fresh queue is number 1; it is stored in a folder named
                // 1 and the file is renamed 1 with the extension of its type.
                Assert.True(File.Exists(Path.Combine(m_root, "queue", "1", "1.tif")));
                string queue = Query(s[0]);
                Assert.Contains("Documents:1", queue);
                // Matches a line that starts with document 1 and shows state 0 and False in the
                // third and fourth columns.
                Assert.Matches(@"\n1,[^,]+,0,False", queue);

                a = new object[] { s[0], 1, "" };
                Assert.True((bool)Call("AcceptDocument", a), (string)a[2]);
                // Accepting moves the document's state from 0 to 2.
                Assert.Matches(@"\n1,[^,]+,2,False", Query(s[0]));

                a = new object[] { s[0], 1, "not needed", "" };
                // Delete takes a reason text. Afterwards the count is 0 and the document's folder
                // is gone.
                Assert.True((bool)Call("DeleteDocument", a), (string)a[3]);
                Assert.Contains("Documents:0", Query(s[0]));
                Assert.False(Directory.Exists(Path.Combine(m_root, "queue", "1")));
            }
            finally { Close(connection, s[0]); }
        }
    

        /// <summary>
        /// Deposits a three-byte .jpg with the given tag lines and returns the argument array so
        /// callers can read its outputs.
        /// </summary>
        private object[] Deposit(object[] s, string tagtext)
        {
            string doc = Path.Combine(m_root, "scan.jpg"), tags = Path.Combine(m_root, "tags.txt");
            File.WriteAllBytes(doc, new byte[] { 0xFF, 0xD8, 0xFF });
            File.WriteAllText(tags, "Tags\n" + tagtext);
            object[] a = { s[0], s[1], doc, "JPG", "Invoices", null, tags, null, "" };
            Assert.True((bool)Call("DepositDocument", a), (string)a[8]);
            return a;
        }

        [Fact]
        public void AcceptAndDelete_RefusedBelowTheirAccessLevel()
        {
            SetUser("Level1");
            wcfClientService connection = new wcfClientService();
            object[] s = Open(connection);
            try
            {
                // The deposit itself succeeds at Level1; only the accept and delete below are
                // refused.
                Deposit(s, "InvoiceNo:INV-8\nAmount:3\n");
                object[] a = { s[0], 1, "" };
                Assert.False((bool)Call("AcceptDocument", a));
                // Accept returns its error at index 2 and delete at index 3, both with the same
                // permission text.
                Assert.Equal("You do not have the required permissions.", a[2]);
                a = new object[] { s[0], 1, "", "" };
                Assert.False((bool)Call("DeleteDocument", a));
                Assert.Equal("You do not have the required permissions.", a[3]);
                // The state is still 0, so the refused calls changed nothing in the queue.
                Assert.Matches(@"\n1,[^,]+,0,False", Query(s[0]));
            }
            finally { Close(connection, s[0]); }
        }

        [Fact]
        public void ValidateAndAccept_RefuseMissingOrBadData_AndDepositNeedsTheDocument()
        {
            SetUser("Level5");
            wcfClientService connection = new wcfClientService();
            object[] s = Open(connection);
            try
            {
                // No InvoiceNo line and a non-numeric Amount, so validation has two faults to
                // report.
                Deposit(s, "Amount:many\n");
                object[] a = { s[0], 1, "" };
                Assert.False((bool)Call("ValidateDocument", a));
                // Faults are named by display name, in field order, and joined with a semicolon
                // and a space.
                Assert.Equal("Invoice number has no value; Amount is not a number", a[2]);
                a = new object[] { s[0], 1, "" };
                Assert.False((bool)Call("AcceptDocument", a));
                // Accept validates too and puts its own line before the same list of faults.
                Assert.Equal("Document validation flagged error status.\nInvoice number has no value; Amount is not a number", a[2]);
                // State 1 after a failed validation, between the deposited 0 and the accepted 2.
                Assert.Matches(@"\n1,[^,]+,1,False", Query(s[0]));

                // A document path that does not exist and no tag file.
                a = new object[] { s[0], s[1], Path.Combine(m_root, "none.tif"), "TIF", "Invoices", null, null, null, "" };
                Assert.False((bool)Call("DepositDocument", a));
                Assert.Equal("Unable to find deposit file", a[8]);
            }
            finally { Close(connection, s[0]); }
        }

        private static string Main(params string[] args)
        {
            StringWriter output = new StringWriter();
            TextWriter console = Console.Out;
            Console.SetOut(output);
            // args is wrapped in an object array so the whole string array reaches Main as its
            // single parameter instead of being spread out as separate arguments.
            try { s_program.GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, new object[] { args }); }
            finally { Console.SetOut(console); }
            return output.ToString();
        }

        [Fact]
        public void Main_GivesHelp_RefusesUnknownCommands_AndStopsAtTheLicence()
        {
            // The HELP output lists the DEPOSIT command.
            Assert.Contains("DEPOSIT", Main("HELP"));
            // FETCH is not a known command, and Main says so before anything else.
            Assert.StartsWith("Command has either not been stated or is unrecognized", Main("FETCH", "-d", "1"));
            SetUser("Level5");
            // With a complete set of session switches, Main gets as far as the licence check and
            // prints its refusal.
            Assert.Contains("No valid DbCapture licence is installed.", Main("QUERY", "-s", "localhost", "-o", s_port.ToString(), "-u", "admin", "-p", "admin", "-env", "Live", "-dbcp", "Invoices"));
        }

        [Fact]
        public void Server_OnAnyAddress_AnswersOnLocalhost()
        {
            // The constructor's host is closed to free the port for a host bound to all addresses.
            m_host.Close();
            string err = "";
            Assert.True(RalneMex.wcfServerService.ServerWCF("0.0.0.0", s_port, ref m_host, ref err), err);
            SetUser("Level5");
            // The same refusal as with a localhost binding shows that the client still reached the
            // server.
            Assert.Contains("No valid DbCapture licence is installed.", Main("QUERY", "-s", "localhost", "-o", s_port.ToString(), "-u", "admin", "-p", "admin", "-env", "Live", "-dbcp", "Invoices"));
        }

        [Fact]
        public void Template_ReadFromItsFile_PutsEachTableInItsEngineSlot()
        {
            string err = "", file = Path.Combine(m_root, "templates", "t.000");
            RalneMex.Template written = new RalneMex.Template();
            // One table with a distinct left, top, width and height, so a mixed-up value would
            // show.
            written.TableExtractions.Add(new RalneMex.TableExtract(written, 1) { Left = 10, Top = 20, Width = 300, Height = 40 });
            Assert.True(written.Write(file, ref err), err);
            RalneMex.Template read = new RalneMex.Template();
            Assert.True(read.Read(file, ref err), err);
            // A fresh engine object: the extracts are pushed into it and read back, so a table
            // that went to the wrong place in the engine would come back changed.
            read.COMEngine = new DbCaptureVB.Engine();
            read.UpdateTableExtractsToCOM_DLLMethod();
            read.RefreshTableExtractsFromCOM_DLLMethod();
            // Exactly one table after the round trip, with its geometry unchanged.
            RalneMex.TableExtract table = Assert.Single(read.TableExtractions);
            Assert.Equal(new[] { 10, 20, 300, 40 }, new[] { table.Left, table.Top, table.Width, table.Height });
        }

        [Fact]
        public void FileChannel_AtPortPlusOne_OnlyWithUseSeparateChannel()
        {
            const string CLIENT = @"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture\Settings";
            string err = "";
            ServiceHost neighbour = null;
            // Binding and then closing a host at port plus 1 first shows that this port is free
            // for the separate file channel.
            Assert.True(RalneMex.wcfServerService.ServerWCF("localhost", s_port + 1, ref neighbour, ref err), err);
            neighbour.Close();

            // The main host is closed so that it restarts after UseSeparateChannel has been set.
            m_host.Close();
            // Turned on before the host restarts and set back to 0 in finally.
            Microsoft.Win32.Registry.SetValue(CLIENT, "UseSeparateChannel", "1");
            try
            {
                Assert.True(RalneMex.wcfServerService.ServerWCF("localhost", s_port, ref m_host, ref err), err);
                SetUser("Level5");
                wcfClientService connection = new wcfClientService();
                object[] s = Open(connection);
                try
                {
                    // With the setting on, the session and file-transfer channels are different
                    // objects.
                    Assert.NotSame(s[0], s[1]);
                    Deposit(s, "InvoiceNo:INV-9\nAmount:1\n");
                    // A deposit over the separate channel lands in the queue like any other.
                    Assert.True(File.Exists(Path.Combine(m_root, "queue", "1", "1.jpg")));
                }
                finally { Close(connection, s[0]); }
            }
            finally { Microsoft.Win32.Registry.SetValue(CLIENT, "UseSeparateChannel", "0"); }
        }
    }
}

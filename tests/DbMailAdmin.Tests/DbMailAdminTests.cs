/*
 * Checks the mail administration tool in two ways: the log parser is called directly on in-memory
 * log text, and the forms are driven by running the test host as a child process that prints
 * name=value lines. The host learns its job from HOST_JOB, written as job|parameters, while the
 * command line carries only what the program itself takes, such as a log path. The FTP cases start
 * a local Python FTP server on a free port and let the host download and upload the INI through
 * it. Temporary folders are deleted once the host has exited.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using DbMailAdmin.Forms;
using Xunit;

namespace DbMailAdmin.Tests
{
    public class DbMailAdminTests
    {
        // A send log of DbMail: one sent mail, one failed (status 0x1A), one sent with attachment.
        private const string Log =
            "+ 0000000005 0x000000 Mon Jan 05 13:07:09 2015\r\nF sender@example.org\r\nT alice@example.org\r\nT bob@example.org\r\nS Monthly report\r\n! Delivered\r\n-\r\n" +
            "+ 0000000002 0x00001A Tue Jan 06 09:15:00 2015\r\nF sender@example.org\r\nT carol@example.org\r\nC dave@example.org\r\nS Invoice 42\r\n! 550 Mailbox unavailable\r\n-\r\n" +
            "+ 0000000000 0x000000 Tue Jan 06 18:40:30 2015\r\nF admin@example.org\r\nT erin@example.org\r\nA report.pdf\r\nS Weekly summary\r\n-\r\n";

        /// <summary>
        /// An INI with SMTP delivery and LOGIN credentials stored with the B64: prefix; the edit
        /// tests expect the dialog to show them decoded and to write the new password back with the
        /// same prefix.
        /// </summary>
        private const string Ini = "[General]\r\nDelivery=SMTP\r\nAdministrator=admin@example.org\r\n[smtp]\r\nMailHost=smtp.example.org\r\nMailPort=25\r\nAuthMethod=LOGIN\r\nAuthUsername=B64:bWFpbGVy\r\nAuthPassword=B64:czNjcmV0\r\n";

        /// <summary>
        /// Creates a uniquely named folder under the temp path, and the caller deletes it.
        /// </summary>
        private static string TempFolder()
        {
            string folder = Path.Combine(Path.GetTempPath(), "DbMailAdminTests" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            return folder;
        }

        /// <summary>Runs the host program on a fresh sign-in store and returns its "name=value" lines.</summary>
        private static List<string> Run(string job, params string[] args)
        {
            string self = typeof(Host).Assembly.Location;
            // The store folder is created here, so the finally block can delete it without
            // checking.
            string store = TempFolder();
            bool mono = Type.GetType("Mono.Runtime") != null;
            // Unlike the sign-in tests, arguments are joined with plain spaces and no quotes, so
            // each argument has to be free of spaces; the job travels in HOST_JOB instead.
            ProcessStartInfo psi = new ProcessStartInfo(mono ? "mono" : self, (mono ? "\"" + self + "\" " : "") + string.Join(" ", args));
            psi.UseShellExecute = false;
            psi.RedirectStandardOutput = true;
            psi.EnvironmentVariables["DBLOGIN_STORE"] = store;
            psi.EnvironmentVariables["HOST_JOB"] = job;
            List<string> lines = new List<string>();
            try
            {
                // If the host hangs, the timer kills it after 60 seconds; its output then closes,
                // ReadLine returns null and the loop ends. Disposing the timer at the end of the
                // using block cancels it once the host has finished.
                using (Process p = Process.Start(psi))
                using (new Timer(_ => { try { p.Kill(); } catch (Exception) { } }, null, 60000, Timeout.Infinite)) // a dialog left open
                {
                    // Output is read to the end before WaitForExit, so a full pipe cannot stall
                    // the child.
                    for (string line; (line = p.StandardOutput.ReadLine()) != null; )
                        if (line.Contains("="))
                            lines.Add(line);
                    p.WaitForExit();
                }
            }
            finally
            {
                Directory.Delete(store, true);
            }
            return lines;
        }

        [Fact]
        public void ListMail_ReadsEachRecordWithStatusDateAndAddresses()
        {
            // Parses the three-record Log: To joins the T lines with ';', the date comes from the
            // header, status 0x000000 counts as sent and 0x00001A as not, and the '!' line is kept
            // with a trailing ';'.
            List<MailInfo> mails = new LogFileManager().ListMail(new StreamReader(new MemoryStream(System.Text.Encoding.ASCII.GetBytes(Log))));
            Assert.Equal(3, mails.Count);
            Assert.Equal("alice@example.org;bob@example.org", mails[0].To);
            Assert.Equal(new DateTime(2015, 1, 5, 13, 7, 9), mails[0].ReceivedDate);
            Assert.True(mails[0].SentStatus);
            Assert.False(mails[1].SentStatus);
            // The status code keeps the space that comes before it in the header line.
            Assert.Equal(" 0x00001A", mails[1].LogMailHeader.RealStatusCode);
            Assert.Equal("dave@example.org", mails[1].Cc);
            Assert.Equal("! 550 Mailbox unavailable;", mails[1].Information);
            Assert.Equal("report.pdf", mails[2].Attachment);
        }

        [Theory]
        [InlineData("+ 0000000005 0x000000 Mon Jan 05 13:07:09 2015\r\nS open\r\n", 0)]  // no closing line: dropped
        [InlineData("+ 0000000005 0x000000 Mon Jan 05 13:07:09 2015\r\n-\r\n\r\n" + "+ 0000000001 0x000000 Mon Jan 05 13:07:09 2015\r\n-\r\n", 1)]  // stops at a blank line
        [InlineData("+ 0000000005 0x000000 Foo Bar 05 13:07:09 2015\r\n-\r\n", -1)]  // bad date: no list
        public void ListMail_Rules(string log, int count)
        {
            // A null result is mapped to -1, so the bad-date case can be stated as a count.
            List<MailInfo> mails = new LogFileManager().ListMail(new StreamReader(new MemoryStream(System.Text.Encoding.ASCII.GetBytes(log))));
            Assert.Equal(count, mails == null ? -1 : mails.Count);
        }

        [Fact]
        public void ShowFail_FromCommandLineLog_ShowsOnlyFailedMails_ThenOkAndAll()
        {
            string folder = TempFolder();
            // The log is written to a file because the program loads it from the path on its
            // command line.
            File.WriteAllText(Path.Combine(folder, "dbmail.log"), Log);
            List<string> lines = Run("filter", Path.Combine(folder, "dbmail.log"));
            Directory.Delete(folder, true);
            // btnShowFail leaves only the failed record, the first mniShowOk shows the sent ones,
            // and a second press of mniShowOk is expected to show all three again.
            Assert.Equal(new[] { "btnShowFail=Invoice 42;", "mniShowOk=Monthly report;Weekly summary;", "mniShowOk=Monthly report;Invoice 42;Weekly summary;" }, lines);
        }

        [Fact]
        public void DateFilter_OperatorTypedInFilterRow_ComparesCalendarDays()
        {
            string log = "";
            // Each record's subject is six characters of its date starting at index 4, so "Wed Oct
            // 28 10:00:00" gives "Oct 28"; two records fall on Nov 25 at different times.
            foreach (string date in new[] { "Wed Oct 28 10:00:00", "Thu Nov 05 09:30:00", "Wed Nov 25 08:15:00", "Wed Nov 25 17:45:00", "Thu Dec 03 12:00:00", "Sun Dec 13 23:59:00" })
                log += "+ 0000000000 0x000000 " + date + " 2026\r\nT hank@globex.example\r\nS " + date.Substring(4, 6) + "\r\n-\r\n";
            string folder = TempFolder();
            File.WriteAllText(Path.Combine(folder, "dbmail.log"), log);
            List<string> lines = Run("datefilter", Path.Combine(folder, "dbmail.log"));
            Directory.Delete(folder, true);
            // Typed dates are day/month/year and compare whole days: ">=25/11/2026" keeps both Nov
            // 25 records despite their times, a bare date matches just that day, and "<05/11/2026"
            // keeps only Oct 28.
            Assert.Equal(new[] { ">=25/11/2026=Nov 25;Nov 25;Dec 03;Dec 13;", "<05/11/2026=Oct 28;", "25/11/2026=Nov 25;Nov 25;", "<=25/11/2026=Oct 28;Nov 05;Nov 25;Nov 25;" }, lines);
        }

        [Theory]
        [InlineData("rdbWin", "txtServer=True", "txtUnixServer=False", "txtUsername=False", "txtPassword=False", "DbMail Location=1")]
        [InlineData("rdbUnixServer", "txtServer=False", "txtUnixServer=True", "txtUsername=True", "txtPassword=True", "DbMail Location=2")]
        public void Configure_ClickOnLocation_EnablesItsFields_OkKeepsIt(string set, params string[] expected)
        {
            // Choosing the Windows location enables only the server box and stores 1; the Unix
            // server choice enables the other three boxes and stores 2.
            Assert.Equal(expected, Run("location|" + set));
        }

        [Fact]
        public void EditIni_ShowsB64Credentials_RefusesBadAddress_WritesB64()
        {
            string folder = TempFolder();
            string ini = Path.Combine(folder, "dbmail.ini");
            File.WriteAllText(ini, Ini);
            // The INI path follows "ini|" in the job, and the host opens the properties form on
            // that local file.
            List<string> lines = Run("ini|" + ini);
            string written = File.ReadAllText(ini);
            Directory.Delete(folder, true);
            // The host first types an address without '@', which is expected to be refused, and
            // then a valid address and a new password, which are saved.
            Assert.Equal(new[] { "txtHostname=smtp.example.org", "txtUsername=mailer", "txtPassword=s3cret", "cbStore=True",
                "refused=The administrator e-mail address is not a valid e-mail address." }, lines);
            // The new administrator address and the new password are written, while the unchanged
            // user name keeps its original B64 text.
            Assert.Contains("Administrator=postmaster@example.org\r\n", written);
            Assert.Contains("AuthUsername=B64:bWFpbGVy\r\nAuthPassword=B64:bjN3IHBhc3M=\r\n", written);
        }

        [Theory]
        [InlineData("dbmail.ini", "elradfmw")]
        [InlineData("db mail.ini", "elradfmw")]
        [InlineData("dbmail.ini", "elr")] // upload refused: reported, not taken as saved
        public void EditIni_OverFtp_DownloadsAndUploadsTheIni(string name, string perm)
        {
            // The FTP server's root is this folder, so /etc/<name> on the server is the file
            // written here.
            string home = TempFolder();
            Directory.CreateDirectory(Path.Combine(home, "etc"));
            File.WriteAllText(Path.Combine(home, "etc", name), Ini);
            // Binding to port 0 lets the system pick a free port; the listener is stopped at once
            // so the FTP server can bind that port.
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            int port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            // Debian's python3-pyftpdlib: user mail / pw with the temp folder as its root.
            ProcessStartInfo psi = new ProcessStartInfo("/usr/bin/python3", "-c \"from pyftpdlib.authorizers import DummyAuthorizer as A; " +
                "from pyftpdlib.handlers import FTPHandler as H; from pyftpdlib.servers import FTPServer as S; a = A(); " +
                "a.add_user('mail', 'pw', '" + home + "', perm='" + perm + "'); H.authorizer = a; S(('127.0.0.1', " + port + "), H).serve_forever()\"");
            psi.UseShellExecute = false;
            psi.RedirectStandardError = true;
            using (Process ftp = Process.Start(psi))
            {
                try
                {
                    // Polls up to 50 times at 100 ms intervals, about five seconds, until the
                    // server accepts connections.
                    for (int i = 0; i < 50 && !Listening(port); i++)
                        Thread.Sleep(100);
                    // The job carries the remote path, server with port, user and password
                    // separated by '|'; the name with a space checks that such a path survives
                    // both transfers.
                    List<string> lines = Run("ftp|/etc/" + name + "|localhost:" + port + "|mail|pw");
                    Assert.Equal(new[] { "txtHostname=smtp.example.org", "txtUsername=mailer", "txtPassword=s3cret", "cbStore=True" }, lines.GetRange(0, 4));
                    // pyftpdlib's "elr" grants listing and reading but not storing (w), so the
                    // upload fails: the test expects the could-not-create box and an unchanged
                    // file.
                    Assert.Equal(perm == "elr", lines.Contains("box=The INI file could not be created."));
                    Assert.Equal(perm != "elr", File.ReadAllText(Path.Combine(home, "etc", name)).Contains("AuthPassword=B64:bjN3IHBhc3M=\r\n"));
                }
                finally
                {
                    // The server is killed in finally, even when an assertion fails, and before
                    // its root folder is deleted.
                    ftp.Kill();
                    Directory.Delete(home, true);
                }
            }
        }

        [Fact]
        public void DeleteFile_ServerRefusesConnection_ReportsServerError()
        {
            // Nothing listens on this port after Stop, so the delete's connection is refused.
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            int port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            // Common is internal; -1 is what a delete that went through returns.
            object result = typeof(MainForm).Assembly.GetType("DbMailAdmin.Forms.Common").GetMethod("DeleteFile")
                .Invoke(null, new object[] { "localhost:" + port, "/etc/dbmail.log", "mail", "pw" });
            // The refused connection is expected to report 0 rather than the value of a completed
            // delete.
            Assert.Equal(0, result);
        }

        /// <summary>
        /// Returns true once a TCP connection to the port succeeds, and the client is closed at
        /// once; a refused connection throws SocketException, which gives false.
        /// </summary>
        private static bool Listening(int port)
        {
            try
            {
                using (new TcpClient("127.0.0.1", port))
                    return true;
            }
            catch (SocketException)
            {
                return false;
            }
        }
    }
}

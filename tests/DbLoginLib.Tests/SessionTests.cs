/*
 * Runs the sign-in host as a child process for each dialog or silent sign-in case and compares the
 * name=value lines it prints. Run gives each child its own store folder through DBLOGIN_STORE and
 * removes that folder afterwards, so no case sees another case's users, passwords or defaults. The
 * last test is different: it calls the command client in-process, so it sets DBLOGIN_STORE on the
 * test process itself and clears it when done.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using DbLoginInterface;
using Xunit;

namespace DbLoginLib.Tests
{
    /// <summary>
    /// Each test runs the host program on a fresh sign-in store (admin / admin, environment Live)
    /// and reads the lines it prints.
    /// </summary>
    public class SessionTests
    {
        /// <summary>
        /// Starts the host with each argument wrapped in double quotes, so an empty or comma-only
        /// argument arrives intact: Run("logon", ",") gives "logon" ",". Under Mono the mono
        /// command runs the assembly, and the quoted assembly path goes before the arguments.
        /// </summary>
        private static List<string> Run(params string[] args)
        {
            string self = typeof(Host).Assembly.Location;
            // A new GUID in the folder name keeps repeated or parallel runs from sharing a store;
            // the folder is not created here, so it exists afterwards only if the host made it.
            string store = Path.Combine(Path.GetTempPath(), "DbLoginLibTests" + Guid.NewGuid().ToString("N"));
            // Type.GetType finds Mono.Runtime only when running on Mono, which decides how the
            // host is launched.
            bool mono = Type.GetType("Mono.Runtime") != null;
            ProcessStartInfo psi = new ProcessStartInfo(mono ? "mono" : self,
                (mono ? "\"" + self + "\" " : "") + "\"" + string.Join("\" \"", args) + "\"");
            // UseShellExecute must be false both for output redirection and for setting
            // environment variables on the child.
            psi.UseShellExecute = false;
            psi.RedirectStandardOutput = true;
            psi.EnvironmentVariables["DBLOGIN_STORE"] = store;
            List<string> lines = new List<string>();
            try
            {
                using (Process p = Process.Start(psi))
                {
                    // All output is read before WaitForExit, because waiting first could stall
                    // once the child fills the output pipe while nothing reads it.
                    for (string line; (line = p.StandardOutput.ReadLine()) != null; )
                        if (line.Contains("="))     // not the library's own log lines
                            lines.Add(line);
                    p.WaitForExit();
                }
            }
            finally
            {
                if (Directory.Exists(store))
                    Directory.Delete(store, true);
            }
            return lines;
        }

        [Fact]
        public void SilentLogon_RightPassword_GrantsSessionUntilEnded()
        {
            // A right password grants a session with empty error text, and the session id exists
            // while granted and is gone once the session ends.
            Assert.Equal(new[] { "granted=True", "error=", "user=admin", "sid=True", "sid after end=False" }, Run("logon", "admin,admin"));
        }

        [Fact]
        public void SilentLogon_WrongPassword_IsRefused()
        {
            // Only the first two lines are compared; whatever the host prints after the refusal is
            // left unchecked.
            List<string> lines = Run("logon", "admin,wrong");
            Assert.Equal(new[] { "granted=False", "error=Unable to authenticate user, incorrect password" }, lines.GetRange(0, 2));
        }

        [Fact]
        public void LoginDialog_RefusesWrongPasswordWithMessage_ThenLogsOn()
        {
            // The "," argument is an empty user and password, which per the expected lines leads
            // to the dialog; one wrong pair yields one message box, and the next pair signs in.
            Assert.Equal(new[] { "box=User name/password authentication failed.", "granted=True", "error=", "user=admin", "sid=True", "sid after end=False" },
                Run("logon", ",", "admin,wrong", "admin,admin"));
        }

        [Fact]
        public void LoginDialog_StopsAfterFiveTries()
        {
            // Five wrong pairs follow the empty one, and the test expects four failure boxes and
            // then the re-attempt limit error instead of a fifth box.
            List<string> lines = Run("logon", ",", "admin,1", "admin,2", "admin,3", "admin,4", "admin,5");
            Assert.Equal(4, lines.FindAll(l => l.StartsWith("box=User name/password")).Count);
            Assert.Contains("granted=False", lines);
            Assert.Contains("error=Authentication failed, maximum number of re-attempts exceeded", lines);
        }

        [Fact]
        public void LoginDialog_MustChangePassword_ForcesTheChange()
        {
            // The third argument carries the old password, the new one and its confirmation, and
            // the forced-change box is expected before the grant.
            Assert.Equal(new[] { "box=You must change your password before you continue.", "granted=True", "error=" },
                Run("mustchange", "clerk,first1", "clerk,first1", "first1,second2,second2"));
        }

        [Fact]
        public void ChangePassword_RefusedByRule_ThenAccepted()
        {
            // "abc" is refused by the minimum-length rule; "secret" is then accepted, and the new
            // password is expected to work.
            Assert.Equal(new[] { "refused=The new password is shorter than the minimum length.", "changed=True", "new password=True" },
                Run("password", "admin,admin", "admin,abc,abc", "admin,secret,secret"));
        }

        [Fact]
        public void ChangeEnvironment_AsDefault_IsReadBack()
        {
            // Choosing Test with "default" makes it both the current and the stored default
            // environment.
            Assert.Equal(new[] { "chosen=Test", "current=Test", "default=Test" }, Run("environment", "admin,admin", "Test,default"));
        }

        [Fact]
        public void ChangeLanguage_AsDefault_IsReadBack()
        {
            Assert.Equal(new[] { "chosen=en-US", "language=en-US" }, Run("language", "admin,admin", "en-US,default"));
        }

        [Fact]
        public void CurrentStatus_ShowsUserEnvironmentAndLanguages()
        {
            // With nothing changed, both environments read Live, while the current and default
            // languages differ as listed.
            Assert.Equal(new[] { "lblUserName=admin", "lblCurEnvironment=Live", "lblDefaultEnvironment=Live", "lblCurLanguage=English (United Kingdom)", "lblDefaultLanguage=Use Windows default" },
                Run("status", "admin,admin"));
        }

        [Fact]
        public void CommandClient_ConnectsOnlyHere_AndLogsOnWithUserAndPassword()
        {
            // The store is named through the test process's own environment, because this test
            // runs in-process; the finally block sets it back to unset.
            string store = Path.Combine(Path.GetTempPath(), "DbLoginLibTests" + Guid.NewGuid().ToString("N"));
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", store);
            try
            {
                string err = "";
                // A host other than localhost is refused with the connect error, and localhost
                // then succeeds.
                Assert.False(DbLoginCmdClient.Connect("db.example.org", "32000", 0x604, 0x302, ref err));
                Assert.Equal("Unable to connect to DbLogin server", err);
                Assert.True(DbLoginCmdClient.Connect("localhost", "32000", 0x604, 0x302, ref err));
                Assert.False(DbLoginCmdClient.GrantSession("admin", "wrong", null, ref err));
                Assert.Equal("Unable to authenticate user, incorrect password", err);
                Assert.True(DbLoginCmdClient.GrantSession("admin", "admin", null, ref err));
                Assert.Equal("admin", DbLoginFcnWrap.GetUserName());
                // The id of the granted session lets GrantSession sign in again with an empty
                // password, while an unknown id is refused.
                string sid = DbLoginCmdClient.GetSID(ref err);
                Assert.NotNull(sid);
                Assert.True(DbLoginCmdClient.GrantSession("admin", "", sid, ref err), err);
                Assert.False(DbLoginCmdClient.GrantSession("admin", "", "no-such-sid", ref err));
                // The test logs off first and then expects Disconnect to succeed.
                DbLoginCmdClient.LogOff();
                Assert.True(DbLoginCmdClient.Disconnect(ref err));
            }
            finally
            {
                Environment.SetEnvironmentVariable("DBLOGIN_STORE", null);
                Directory.Delete(store, true);
            }
        }
    }
}

/*
 * Runs each console job in its own process and checks the name=value lines it prints. Run starts
 * the test assembly as a program with the job name, gives it a new store directory through
 * DBLOGIN_STORE, keeps only lines containing '=' and deletes the directory afterwards. Each test
 * then asserts on those lines in order.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace DbLoginAdminConsole.Tests
{
    /// <summary>
    /// Each test runs the host program on a fresh sign-in store (admin / admin, environment Live)
    /// and reads the lines it prints.
    /// </summary>
    public class ConsoleTests
    {
        public static List<string> Run(params string[] args)
        {
            string self = typeof(Host).Assembly.Location;
            // A GUID in N format (32 hex digits, no dashes) keeps each run's store apart.
            string store = Path.Combine(Path.GetTempPath(), "DbLoginAdminConsoleTests" + Guid.NewGuid().ToString("N"));
            // Only Mono defines Mono.Runtime; there, the assembly path is passed to mono as its
            // first argument.
            bool mono = Type.GetType("Mono.Runtime") != null;
            ProcessStartInfo psi = new ProcessStartInfo(mono ? "mono" : self,
                (mono ? "\"" + self + "\" " : "") + "\"" + string.Join("\" \"", args) + "\"");
            psi.UseShellExecute = false;
            psi.RedirectStandardOutput = true;
            psi.WorkingDirectory = Path.GetDirectoryName(self);
            psi.EnvironmentVariables["DBLOGIN_STORE"] = store;
            List<string> lines = new List<string>();
            try
            {
                using (Process p = Process.Start(psi))
                {
                    // Output is read to its end before WaitForExit, so the child never waits on a
                    // full pipe.
                    for (string line; (line = p.StandardOutput.ReadLine()) != null; )
                        if (line.Contains("="))     // not the libraries' own log lines
                            lines.Add(line);
                    p.WaitForExit();
                }
            }
            finally
            {
                // In finally, so the store is removed even when the job fails or the process
                // cannot start.
                if (Directory.Exists(store))
                    Directory.Delete(store, true);
            }
            return lines;
        }

        [Fact]
        public void Start_AsksForTheServerUntilItAnswers_ThenAdminSeesUsers()
        {
            List<string> lines = Run("ConsoleJobs.Start");
            // Find returns the first row= line, which is the grid's first row.
            Assert.Equal("row=admin Live DbLogin", lines.Find(l => l.StartsWith("row=")));
            Assert.Equal("saved=localhost", lines[lines.Count - 1]);
            // The unreachable first server must have been reported in a message box.
            Assert.Contains(lines, l => l.StartsWith("box=") && l.Contains("db.example.org"));
        }
    
        [Fact]
        public void UserGrid_FiltersByEnvironment_AndNoneShowsUsersWithout()
        {
            List<string> lines = Run("ConsoleJobs.Filter");
            // Order matters: the grid unfiltered, then for Test, then for Test and no environment.
            Assert.Equal(new[] { "row=admin Live DbLogin", "row=clerk Test DbLogin", "row=typist <none> <none>",
                "filter=Test", "row=clerk Test DbLogin",
                "filter=Test,<NONE>", "row=clerk Test DbLogin", "row=typist <none> <none>" }, lines);
        }

        [Fact]
        public void UserSettings_MakeApplicationAdmin_IsSaved()
        {
            Assert.Equal(new[] { "environment=Live", "application=DbLogin", "ApplicationAdmin=1" }, Run("ConsoleJobs.Settings"));
        }

        [Fact]
        public void Menu_StatusAboutPasswordExit()
        {
            Assert.Equal(new[] { "status=admin Live", "about=DbLogin Admin Console", "closed=True", "new password=True" }, Run("ConsoleJobs.Session"));
        }
    }
}

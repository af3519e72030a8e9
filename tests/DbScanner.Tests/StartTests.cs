/*
 * Starts the built host program as a child process with a command and a sign-in, points it at a
 * throwaway sign-in store through DBLOGIN_STORE, and keeps only the "name=value" lines it prints.
 * The test then checks those lines for what the main window reports after a sign-in.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace DbScanner.Tests
{
    /// <summary>
    /// Runs the host program on a fresh sign-in store (admin / admin, environment Live) with an
    /// empty batch folder and reads the lines it prints.
    /// </summary>
    public class StartTests
    {
        /// <summary>
        /// Each call makes its own store folder, named with a GUID, and a Batches folder inside it,
        /// so runs never share state. The folder is deleted even when the run throws.
        /// </summary>
        private static List<string> Run(params string[] args)
        {
            string self = typeof(Host).Assembly.Location;
            string store = Path.Combine(Path.GetTempPath(), "DbScannerTests" + Guid.NewGuid().ToString("N"));
            string batches = Path.Combine(store, "Batches");
            Directory.CreateDirectory(batches);
            // Under Mono the assembly is not run directly, so "mono" is started with the assembly
            // path as its first argument.
            bool mono = Type.GetType("Mono.Runtime") != null;
            // Every argument is wrapped in quotes and the batch folder is added as the last one,
            // so ("start", "admin,admin") becomes "start" "admin,admin" "<store>/Batches".
            ProcessStartInfo psi = new ProcessStartInfo(mono ? "mono" : self,
                (mono ? "\"" + self + "\" " : "") + "\"" + string.Join("\" \"", args) + "\" \"" + batches + "\"");
            psi.UseShellExecute = false;
            psi.RedirectStandardOutput = true;
            psi.WorkingDirectory = Path.GetDirectoryName(self);
            psi.EnvironmentVariables["DBLOGIN_STORE"] = store;
            try
            {
                return Read(psi);
            }
            finally
            {
                if (Directory.Exists(store))
                    Directory.Delete(store, true);
            }
        }

        /// <summary>Runs the host program and returns the "name=value" lines it prints.</summary>
        internal static List<string> Read(ProcessStartInfo psi)
        {
            List<string> lines = new List<string>();
            using (Process p = Process.Start(psi))
            {
                // Standard output is read to its end before WaitForExit, so the child cannot block
                // on a full output pipe while this side waits for it to exit.
                for (string line; (line = p.StandardOutput.ReadLine()) != null; )
                    if (line.Contains("="))
                        lines.Add(line);
                p.WaitForExit();
            }
            return lines;
        }

        [Fact]
        public void Start_SignInAsAdmin_ShowsMainWindowWithGridToolbarsAndThumbnails()
        {
            List<string> lines = Run("start", "admin,admin");
            Assert.Contains("grid=True", lines);
            Assert.Contains("rows=0", lines);
            Assert.Contains("globalProfiles=True", lines);
            Assert.Contains("thumbnails=True", lines);
            Assert.Contains("toolbar=tbmScanWizardToolbar", lines);
            Assert.Contains(lines, l => l.StartsWith("main="));
        }
    }
}

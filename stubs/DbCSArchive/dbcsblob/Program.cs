// Stand-in for the DbArchive command-line depositor dbcsblob.exe: deposits one document with its tag file.
//   -s server  -o port       the DbArchive server
//   -z2 -k token             log on with a session token given out by a program's logon (-z other: -u user -p password)
//   -t tagfile               "DOCTYPE" then "NAME:value" lines
//   -b file | -b @listfile   the BLOB file, or a list file (document list, then its images, one a line) for a compound document
//   -y type                  BLOB type, a number or a registered name (DL, TIFF, PDF, ...); by default from the file's extension
//   -x<n>                    after the deposit delete 1 the tag file, 2 the BLOB files (and list file), 3 both
//   -l logfile               lines of what was done are added to it
// Exit codes: 0 deposited, -1 deposit refused by the server, -2 arguments missing or wrong, -3 no connection, -4 logon failed.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace DbCSArchive
{
    internal static class Program
    {
        private static string logFile;

        private static void Log(string line)
        {
            Console.WriteLine(line);
            if (logFile != null)
                try { File.AppendAllText(logFile, DateTime.Now.ToString("s") + " " + line + Environment.NewLine); }
                catch (IOException) { }
        }

        private static int Main(string[] args)
        {
            Dictionary<char, string> switches = new Dictionary<char, string>();
            for (int i = 0; i < args.Length; i++)
                if (args[i].Length >= 2 && args[i][0] == '-')
                    switches[char.ToLowerInvariant(args[i][1])] = args[i].Length > 2 ? args[i].Substring(2)
                        : i + 1 < args.Length && !args[i + 1].StartsWith("-") ? args[++i] : "";
            string value;
            logFile = switches.TryGetValue('l', out value) && value != "" ? value : null;
            int port;
            if (!switches.ContainsKey('s') || !switches.ContainsKey('t') || !switches.ContainsKey('b')
                || !switches.TryGetValue('o', out value) || !int.TryParse(value, out port))
            {
                Log("Usage: dbcsblob -s server -o port (-z2 -k token | -u user -p password) -t tagfile -b file|@listfile [-y type] [-x<n>] [-l logfile]");
                return -2;
            }
            int connection = ArchiveClient.DbCSConnect(switches['s'], port);
            if (connection == 0)
            {
                Log("Unable to connect to DbArchive server " + switches['s'] + " port " + port);
                return -3;
            }
            try
            {
                int token, reason = 0;
                bool byToken = switches.TryGetValue('z', out value) && value == "2";
                if (byToken ? !switches.TryGetValue('k', out value) || !int.TryParse(value, out token) || ArchiveClient.DbCSSetLogonToken(connection, token) != 0
                    : ArchiveClient.DbCSLogon(connection, switches.ContainsKey('u') ? switches['u'] : "", switches.ContainsKey('p') ? switches['p'] : "", ref reason) == 0)
                {
                    Log("Unable to log on to the DbArchive server" + (byToken ? " with the session token" : ", reason " + reason));
                    return -4;
                }
                string blob = switches['b'];
                List<string> files = new List<string>();
                if (!blob.StartsWith("@"))
                    files.Add(blob);
                else if (File.Exists(blob.Substring(1)))
                    files.AddRange(Array.FindAll(File.ReadAllLines(blob.Substring(1)), line => line.Trim() != ""));
                if (files.Count == 0)
                {
                    Log("No BLOB files listed in " + blob.Substring(1));
                    return -2;
                }
                int type = 0;
                if (switches.TryGetValue('y', out value) && !int.TryParse(value, out type))
                    type = value.ToUpperInvariant() == "DL" ? 255 : ArchiveClient.DbCSGetBLOBTypeFromName(connection, value, new StringBuilder());
                if (type == 0)
                    type = ArchiveClient.DbCSGetBLOBTypeFromName(connection, Path.GetExtension(files[0]), new StringBuilder());
                int handle = 0;
                string source = "dbcsblob, machine " + Environment.MachineName;
                int result = blob.StartsWith("@")
                    ? ArchiveClient.UniversalAddCompoundDocument(connection, switches['t'], string.Join("\n", files.ToArray()), "", type, source, ref handle)
                    : ArchiveClient.UniversalAddSingleDocument(connection, switches['t'], files[0], "", type, source, ref handle);
                if (result != 0)
                {
                    Log("Deposit refused by the DbArchive server, error " + result);
                    return -1;
                }
                Log("Deposited as BLOB " + handle + " with " + files.Count + " file(s)");
                int erase;
                switches.TryGetValue('x', out value);
                int.TryParse(value, out erase);
                if (erase == 1 || erase == 3)
                    File.Delete(switches['t']);
                if (erase == 2 || erase == 3)
                {
                    files.ForEach(File.Delete);
                    if (blob.StartsWith("@"))
                        File.Delete(blob.Substring(1));
                }
                return 0;
            }
            finally
            {
                ArchiveClient.DbCSDisconnect(connection);
            }
        }
    }
}

// Stand-in for the fax server's spool: a folder that the DBCSFAX_STORE environment variable names,
// else <local application data>/DbCSFax. It holds queue/<id>/ (fax.txt, log.txt, docs/), covers/,
// overlays/, ini/ (the five server ini files), phonebook.txt, scheduler.log, AUDITRPT.TXT and print/.
// Every call takes a lock on spool.lock, so all programs on the machine see the same server.
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;

namespace DbCSFax
{
    internal static class Spool
    {
        private static readonly object sync = new object();

        public static string Folder
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("DBCSFAX_STORE");
                return string.IsNullOrEmpty(folder) ? System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "DbCSFax") : folder;
            }
        }

        public static string Path(params string[] parts)
        {
            string path = Folder;
            foreach (string part in parts) path = System.IO.Path.Combine(path, part);
            return path;
        }

        /// <summary>A name as the client passes it, kept inside one spool folder.</summary>
        public static string Entry(string folder, string name)
        {
            return Path(folder, System.IO.Path.GetFileName((name ?? "").Replace('\\', '/')));
        }

        /// <summary>A path the client passes, with its backslashes.</summary>
        public static string Local(string path)
        {
            return (path ?? "").Replace('\\', System.IO.Path.DirectorySeparatorChar);
        }

        public static T Use<T>(Func<T> work)
        {
            lock (sync)
            {
                bool fresh = !Directory.Exists(Path("queue"));
                Directory.CreateDirectory(Folder);
                using (FileStream lockFile = new FileStream(Path("spool.lock"), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite))
                {
                    for (int i = 0; ; i++)
                    {
                        try { lockFile.Lock(0, 1); break; }
                        catch (IOException) { if (i > 1000) throw; Thread.Sleep(10); }
                    }
                    try
                    {
                        if (fresh) Seed();
                        return work();
                    }
                    finally { lockFile.Unlock(0, 1); }
                }
            }
        }

        // A new server has the node 000 (the server's own) as administrator, the user admin/admin
        // and one plain cover layout.
        static void Seed()
        {
            foreach (string folder in new[] { "queue", "covers", "overlays", "ini", "print" })
                Directory.CreateDirectory(Path(folder));
            File.WriteAllText(IniFile(5), "[Admin]\r\nNodes=000\r\n[Users]\r\nadmin=admin\r\n[Nodes]\r\n");
            File.WriteAllText(Path("covers", "default"), "FACSIMILE\r\n");
        }

        static readonly string[] iniNames = { "solvifen.ini", "prn2fax.ini", "dbmodem.ini", "epson.ini", "dbperms.ini" };

        /// <summary>The server ini file of a type 1 to 5, or null.</summary>
        public static string IniFile(int type)
        {
            return type >= 1 && type <= 5 ? Path("ini", iniNames[type - 1]) : null;
        }

        /// <summary>Sections of an ini file in order, each with its key/value lines.</summary>
        public static List<KeyValuePair<string, List<string[]>>> ReadIni(string path)
        {
            var sections = new List<KeyValuePair<string, List<string[]>>>();
            if (path == null || !File.Exists(path)) return sections;
            foreach (string raw in File.ReadAllLines(path))
            {
                string line = raw.Trim();
                if (line.StartsWith("[") && line.EndsWith("]"))
                    sections.Add(new KeyValuePair<string, List<string[]>>(line.Substring(1, line.Length - 2), new List<string[]>()));
                else if (sections.Count > 0 && line.IndexOf('=') > 0 && !line.StartsWith(";"))
                    sections[sections.Count - 1].Value.Add(new[] { line.Substring(0, line.IndexOf('=')).Trim(), line.Substring(line.IndexOf('=') + 1).Trim() });
            }
            return sections;
        }

        public static string IniValue(int type, string section, string key)
        {
            foreach (var s in ReadIni(IniFile(type)))
                if (s.Key.Equals(section, StringComparison.OrdinalIgnoreCase))
                    foreach (string[] pair in s.Value)
                        if (pair[0].Equals(key, StringComparison.OrdinalIgnoreCase)) return pair[1];
            return null;
        }

        public static void Log(string text)
        {
            File.AppendAllText(Path("scheduler.log"), DateTime.Now.ToString("dd/MM/yy HH:mm:ss") + "  " + text + Environment.NewLine);
        }

        public static bool SchedulerRunning
        {
            get { return !File.Exists(Path("scheduler.stopped")); }
            set
            {
                if (value) File.Delete(Path("scheduler.stopped"));
                else File.WriteAllText(Path("scheduler.stopped"), DateTime.Now.ToString("dd/MM/yy HH:mm:ss"));
                Log(value ? "Scheduler started" : "Scheduler stopped");
            }
        }
    }
}

// Stand-in for the exports of DbCSFax.dll, the client of the fax server, with the same signatures
// and results. Connection handles live in this process; the server answers only for this machine's
// names (localhost, 127.0.0.1, ::1, the machine name), on any port, and keeps its data in the Spool.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;

namespace DbCSFax
{
    public static class DbCSFaxDll
    {
        public const int Version = 257;     // the V6 image format, which the client expects

        class Connection { public string Server; public string User; }
        static readonly Dictionary<int, Connection> connections = new Dictionary<int, Connection>();
        static readonly Dictionary<int, Queue<string>> finds = new Dictionary<int, Queue<string>>();
        static int lastHandle;

        static int Next() { lock (connections) return ++lastHandle; }

        static bool Valid(int connection) { lock (connections) return connections.ContainsKey(connection); }

        /// <summary>Runs work in the spool for a live connection; -1 (no server) otherwise.</summary>
        static int Call(int connection, Func<int> work)
        {
            return Valid(connection) ? Spool.Use(work) : -1;
        }

        static int Copy(string from, string to)
        {
            if (!File.Exists(from)) return 0;
            File.Copy(from, to, true);
            return 1;
        }

        public static int DbCSDLLVersion() { return Version; }

        public static int DbCSServerVersion(int connection) { return Valid(connection) ? Version : -1; }

        public static int DbCSConnect(string serverName, int serverPort)
        {
            string name = (serverName ?? "").Trim();
            if (serverPort <= 0 || !(name.Equals("localhost", StringComparison.OrdinalIgnoreCase) || name == "127.0.0.1" || name == "::1"
                || name.Equals(Environment.MachineName, StringComparison.OrdinalIgnoreCase)))
                return 0;
            int handle = Next();
            lock (connections) connections[handle] = new Connection { Server = name, User = Environment.UserName };
            return handle;
        }

        public static int DbCSDisconnect(int connection)
        {
            lock (connections) return connections.Remove(connection) ? 0 : -1;
        }

        public static int DbCSIPAddress(int connection, StringBuilder ipAddress)
        {
            Connection c;
            lock (connections) if (!connections.TryGetValue(connection, out c)) return -1;
            string address = c.Server;
            try { address = Dns.GetHostAddresses(c.Server)[0].ToString(); }
            catch (Exception) { }
            ipAddress.Length = 0;
            ipAddress.Append(address);
            return address.Length;
        }

        #region Lists: covers, modems, overlays

        static int OpenFind(int connection, Func<List<string>> names)
        {
            if (!Valid(connection)) return 0;
            int handle = Next();
            lock (finds) finds[handle] = new Queue<string>(Spool.Use(names));
            return handle;
        }

        static int FindNext(int findhandle, StringBuilder buf, int bufLen)
        {
            lock (finds)
            {
                Queue<string> names;
                if (!finds.TryGetValue(findhandle, out names) || names.Count == 0) return 0;
                string name = names.Dequeue();
                buf.Length = 0;
                buf.Append(name.Length < bufLen ? name : name.Substring(0, Math.Max(0, bufLen - 1)));
                return 1;
            }
        }

        static int CloseFind(int findhandle) { lock (finds) return finds.Remove(findhandle) ? 0 : -1; }

        static List<string> FileNames(string folder)
        {
            List<string> names = new List<string>();
            foreach (string file in Directory.GetFiles(Spool.Path(folder))) names.Add(Path.GetFileName(file));
            names.Sort(StringComparer.OrdinalIgnoreCase);
            return names;
        }

        /// <summary>The modems are the sections of dbmodem.ini.</summary>
        internal static List<string> Modems()
        {
            List<string> names = new List<string>();
            foreach (var section in Spool.ReadIni(Spool.IniFile(3))) names.Add(section.Key);
            return names;
        }

        public static int DbCSFaxOpenFindCover(int connection) { return OpenFind(connection, () => FileNames("covers")); }
        public static int DbCSFaxFindNextCover(int findhandle, StringBuilder buf, int buuLen) { return FindNext(findhandle, buf, buuLen); }
        public static int DbCSFaxCloseFindCover(int findhandle) { return CloseFind(findhandle); }
        public static int DbCSFaxOpenDeviceList(int connection) { return OpenFind(connection, Modems); }
        public static int DbCSFaxNextDevice(int findhandle, StringBuilder buf, int bufLen) { return FindNext(findhandle, buf, bufLen); }
        public static int DbCSFaxCloseDeviceList(int findhandle) { return CloseFind(findhandle); }
        public static int DbCSFaxOpenFindOverlay(int connection) { return OpenFind(connection, () => FileNames("overlays")); }
        public static int DbCSFaxFindNextOverlay(int findhandle, StringBuilder buf, int buuLen) { return FindNext(findhandle, buf, buuLen); }
        public static int DbCSFaxCloseFindOverlay(int findhandle) { return CloseFind(findhandle); }

        #endregion

        #region Files: overlays, covers, ini files

        public static int DbCSFaxGetOverlayFile(int connection, string serverName, string localName)
        {
            return Call(connection, () => Copy(Spool.Entry("overlays", serverName), Spool.Local(localName)));
        }

        public static int DbCSFaxPutOverlayFile(int connection, string serverName, string localName)
        {
            return Call(connection, () => Copy(Spool.Local(localName), Spool.Entry("overlays", serverName)) > 0 ? 1 : -1);
        }

        public static int DbCSFaxGetCoverFile(int connection, string serverName, string localFile)
        {
            return Call(connection, () => Copy(Spool.Entry("covers", serverName), Spool.Local(localFile)));
        }

        public static int DbCSFaxPutCoverFile(int connection, string serverName, string localFile)
        {
            return Call(connection, () => Copy(Spool.Local(localFile), Spool.Entry("covers", serverName)) > 0 ? 1 : -1);
        }

        /// <summary>Types 1 to 5: solvifen.ini, prn2fax.ini, dbmodem.ini, epson.ini, dbperms.ini; a file not yet written comes empty.</summary>
        public static int DbCSFaxGetIniFile(int connection, int iniType, string fileName)
        {
            return Call(connection, () =>
            {
                string ini = Spool.IniFile(iniType);
                if (ini == null) return -1;
                if (File.Exists(ini)) File.Copy(ini, Spool.Local(fileName), true);
                else File.WriteAllText(Spool.Local(fileName), "");
                return 1;
            });
        }

        public static int DbCSFaxPutIniFile(int connection, int iniType, int deleteFile, string fileName)
        {
            return Call(connection, () =>
            {
                string ini = Spool.IniFile(iniType), local = Spool.Local(fileName);
                if (ini == null || !File.Exists(local)) return -1;
                File.Copy(local, ini, true);
                if (deleteFile != 0) File.Delete(local);
                Spool.Log(Path.GetFileName(ini) + " updated");
                return 1;
            });
        }

        /// <summary>Reads dbmodem.ini: every line a [section], key=value, comment or blank; writes the log the client reads.</summary>
        public static int DbCSFaxCompileDbModem(int connection, string localFile)
        {
            return Call(connection, () =>
            {
                string ini = Spool.IniFile(3);
                StringBuilder log = new StringBuilder("Compiling " + Path.GetFileName(ini) + Environment.NewLine);
                string[] lines = File.Exists(ini) ? File.ReadAllLines(ini) : new string[0];
                for (int i = 0; i < lines.Length; i++)
                {
                    string line = lines[i].Trim();
                    if (line.Length > 0 && !line.StartsWith(";") && !(line.StartsWith("[") && line.EndsWith("]")) && line.IndexOf('=') <= 0)
                    {
                        log.AppendLine("%SOLVIFEN-E-SYNTAX, line " + (i + 1) + ": " + line);
                        File.WriteAllText(Spool.Local(localFile), log.ToString());
                        return 1;
                    }
                }
                log.AppendLine(Modems().Count + " modem(s) defined");
                log.AppendLine("%SOLVIFEN-I-UPDATE, modem configuration updated");
                File.WriteAllText(Spool.Local(localFile), log.ToString());
                Spool.Log("Modem configuration updated");
                return 1;
            });
        }

        public static int DbCSFaxCheckDbModem(int connection, string localFile)
        {
            return Call(connection, () =>
            {
                bool sending = false;
                foreach (QueuedFax fax in QueuedFax.All()) sending |= fax["status"] == "P";
                StringBuilder text = new StringBuilder();
                foreach (string modem in Modems()) text.AppendLine(modem + ": " + (sending ? "busy" : "idle"));
                if (text.Length == 0) text.AppendLine("No modem defined in " + Path.GetFileName(Spool.IniFile(3)));
                File.WriteAllText(Spool.Local(localFile), text.ToString());
                return 1;
            });
        }

        #endregion

        #region Queue and scheduler

        /// <summary>
        /// Takes a scheduler step when it runs, then writes the faxes whose status is in filter, one a
        /// line; a '=' in filter writes a "=" line first and escapes the text fields. Returns the count.
        /// </summary>
        public static int DbCSFaxQueue(int connection, string filter, string fileName)
        {
            return Call(connection, () =>
            {
                List<QueuedFax> all = QueuedFax.All();
                if (Spool.SchedulerRunning)
                    foreach (QueuedFax fax in all) fax.Step();
                bool escape = (filter ?? "").Contains("=");
                StringBuilder text = new StringBuilder(escape ? "=" + Environment.NewLine : "");
                int count = 0;
                foreach (QueuedFax fax in all)
                    if (fax["status"].Length > 0 && (filter ?? "").Contains(fax["status"]))
                    {
                        text.AppendLine(fax.QueueLine(escape));
                        count++;
                    }
                File.WriteAllText(Spool.Local(fileName), text.ToString(), Encoding.Default);
                return count;
            });
        }

        public static int DbCSFaxStatus(int connection, string fileName)
        {
            return Call(connection, () =>
            {
                StringBuilder text = new StringBuilder(Spool.SchedulerRunning ? "Scheduler is running" : "Scheduler is NOT running");
                text.AppendLine();
                Dictionary<string, int> counts = new Dictionary<string, int>();
                foreach (QueuedFax fax in QueuedFax.All())
                    counts[fax["status"]] = (counts.ContainsKey(fax["status"]) ? counts[fax["status"]] : 0) + 1;
                foreach (var pair in counts) text.AppendLine("Status " + pair.Key + ": " + pair.Value + " fax(es)");
                File.WriteAllText(Spool.Local(fileName), text.ToString());
                return 1;
            });
        }

        public static int DbCSFaxStart(int connection)
        {
            return Call(connection, () => { if (!Spool.SchedulerRunning) Spool.SchedulerRunning = true; return 0; });
        }

        public static int DbCSFaxStop(int connection, int removeLocks)
        {
            return Call(connection, () => { if (Spool.SchedulerRunning) Spool.SchedulerRunning = false; return 0; });
        }

        /// <summary>Cancels a fax not yet sent or failed: 1 done, 0 when there is nothing to cancel.</summary>
        public static int DbCSFaxCancel(int connection, int requestId)
        {
            return Call(connection, () =>
            {
                QueuedFax fax = QueuedFax.Load(requestId);
                if (fax == null || "-+fFXxE".Contains(fax["status"])) return 0;
                fax.SetStatus(fax["status"] == "p" ? "x" : "X", "Cancelled");
                return 1;
            });
        }

        /// <summary>Queues a finished fax again: 1 done, 0 when it is still in the queue.</summary>
        public static int DbCSFaxAgain(int connection, int requestId)
        {
            return Call(connection, () =>
            {
                QueuedFax fax = QueuedFax.Load(requestId);
                if (fax == null || !"-+fFXxE".Contains(fax["status"])) return 0;
                fax["date"] = DateTime.Now.ToString("dd/MM/yy");
                fax["time"] = DateTime.Now.ToString("HH:mm");
                fax.SetStatus("C", "Queued again");
                return 1;
            });
        }

        /// <summary>The log of a fax, or with id 0 the scheduler's: 1 written, 0 when there is none.</summary>
        public static int DbCSFaxGetLogFile(int connection, int requestId, string faxLogFile)
        {
            return Call(connection, () => Copy(requestId == 0 ? Spool.Path("scheduler.log") : Spool.Path("queue", requestId.ToString("00000"), "log.txt"), Spool.Local(faxLogFile)));
        }

        public static int DbCSFaxGetImageList(int connection, int requestId, ref int minFileNo, ref int maxFileNo)
        {
            if (!Valid(connection)) return -1;
            int count = Spool.Use(() => { QueuedFax fax = QueuedFax.Load(requestId); return fax == null ? -1 : fax.Documents().Length; });
            minFileNo = count < 0 ? -1 : 1;
            maxFileNo = count;
            return Math.Max(count, 0);
        }

        public static int DbCSFaxGetImageFile(int connection, int requestId, int fileNo, string fileName)
        {
            return Call(connection, () =>
            {
                QueuedFax fax = QueuedFax.Load(requestId);
                string[] docs = fax == null ? new string[0] : fax.Documents();
                return fileNo >= 1 && fileNo <= docs.Length ? Copy(docs[fileNo - 1], Spool.Local(fileName)) : 0;
            });
        }

        /// <summary>
        /// Queues the request workDir\requestId.REQ (or .RSB, a requeue) with its document .FAX: one
        /// fax for each record of the request file. Consumes the files; returns the count, -1 without a request.
        /// </summary>
        public static int DbCSFaxSendRequest(int connection, string workDir, string requestId)
        {
            string user;
            lock (connections) user = Valid(connection) ? connections[connection].User : null;
            return Call(connection, () =>
            {
                string basePath = Path.Combine(Spool.Local(workDir), requestId);
                string request = File.Exists(basePath + ".REQ") ? basePath + ".REQ" : basePath + ".RSB";
                if (!File.Exists(request)) return -1;
                List<QueuedFax> faxes = new List<QueuedFax>();
                QueuedFax fax = null;
                foreach (string line in File.ReadAllLines(request, Encoding.Default))
                {
                    if (line.Length == 0 || line == "REQ:1.1" || line[0] == ':') continue;
                    if (line[0] == '-') { fax = null; continue; }
                    if (fax == null)
                    {
                        fax = QueuedFax.New();
                        fax["status"] = "C"; fax["priority"] = "5"; fax["resolution"] = "1"; fax["mail"] = "0"; fax["merge"] = "0";
                        fax["cover"] = "0"; fax["pages"] = "0"; fax["faxtime"] = "0"; fax["unprotected"] = "0"; fax["user"] = user;
                        fax["date"] = DateTime.Now.ToString("dd/MM/yy"); fax["time"] = DateTime.Now.ToString("HH:mm");
                        fax["controlid"] = requestId + (faxes.Count + 1).ToString("0000");
                        fax.Save();
                        faxes.Add(fax);
                    }
                    string data = line.Substring(1);
                    switch (line[0])
                    {
                        case 'c': fax["to"] = data; break;
                        case 'n': fax["phone"] = data; break;
                        case 'b': fax["company"] = data; break;
                        case 'p': fax["priority"] = data; break;
                        case 'q': fax["resolution"] = data; break;
                        case 'r': fax["mail"] = data; break;
                        case 'f': fax["from"] = data; break;
                        case 'k': fax["contact"] = data; break;
                        case 'd': fax["date"] = data; break;
                        case 't': fax["time"] = data; break;
                        case 'a': fax["subject"] = data; break;
                        case 'g': fax["group"] = data; fax["unprotected"] = "1"; break;
                        case 'h': fax["coverfile"] = data; fax["cover"] = "1"; break;
                        case 'x': fax["cover"] = "0"; break;
                        case 'e': fax.Message += (fax.Message.Length > 0 ? Environment.NewLine : "") + data; break;
                        case 'C': fax["hardcopy"] = data; break;
                        case '+': fax.Attachments.Add(data); break;
                        case 'o': fax.Overlay = data; break;
                        case 'm': fax.Modem = data; break;
                    }
                }
                foreach (QueuedFax queued in faxes)
                {
                    if (File.Exists(basePath + ".FAX")) File.Copy(basePath + ".FAX", Path.Combine(queued.Docs, "1_" + requestId + ".FAX"), true);
                    queued.Save();
                    queued.Log("Queued for " + queued["to"] + " (" + queued["phone"] + ") by " + queued["user"]);
                }
                File.Delete(request);
                File.Delete(basePath + ".FAX");
                return faxes.Count;
            });
        }

        #endregion

        #region Audit

        public static int DbCSFaxRunDbAudit(int connection, string fileName)
        {
            return Call(connection, () =>
            {
                List<QueuedFax> all = QueuedFax.All();
                StringBuilder report = new StringBuilder("Fax audit report " + DateTime.Now.ToString("dd/MM/yy HH:mm") + Environment.NewLine + Environment.NewLine);
                report.AppendLine(string.Format("{0,-6} {1,-8} {2,-5} {3,-20} {4,-20} {5,-12} {6,5} {7}", "Id", "Date", "Time", "To", "Fax number", "User", "Pages", "Status"));
                foreach (QueuedFax fax in all)
                    report.AppendLine(string.Format("{0,-6:00000} {1,-8} {2,-5} {3,-20} {4,-20} {5,-12} {6,5} {7}", fax.Id, fax["date"], fax["time"], fax["to"], fax["phone"], fax["user"], fax["pages"], fax["status"]));
                File.WriteAllText(Spool.Path("AUDITRPT.TXT"), report.ToString());
                File.WriteAllText(Spool.Local(fileName), "DbAudit started" + Environment.NewLine + all.Count + " fax record(s) audited"
                    + Environment.NewLine + "Report AUDITRPT.TXT written" + Environment.NewLine);
                Spool.Log("Audit run, " + all.Count + " fax record(s)");
                return 1;
            });
        }

        /// <summary>1 with the report, 0 when no audit has run.</summary>
        public static int DbCSFaxGetDbAuditReport(int connection, string fileName)
        {
            return Call(connection, () => Copy(Spool.Path("AUDITRPT.TXT"), Spool.Local(fileName)));
        }

        /// <summary>Puts the report in the server's print spool (print/) and writes the status file.</summary>
        public static int DbCSFaxPrintDbAuditReport(int connection, string fileName)
        {
            return Call(connection, () =>
            {
                string job = Spool.Path("print", "AUDITRPT-" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".TXT");
                if (Copy(Spool.Path("AUDITRPT.TXT"), job) == 0) return 0;
                File.WriteAllText(Spool.Local(fileName), "Audit report sent to the server printer as " + Path.GetFileName(job) + Environment.NewLine);
                return 1;
            });
        }

        #endregion

        #region System phone book: phonebook.txt, lines nick:name:company:fax; a group is nick:GROUP::member,member

        static List<string[]> PhoneBook()
        {
            List<string[]> entries = new List<string[]>();
            string file = Spool.Path("phonebook.txt");
            if (File.Exists(file))
                foreach (string line in File.ReadAllLines(file))
                    if (line.Split(':').Length == 4) entries.Add(line.Split(':'));
            return entries;
        }

        static void SavePhoneBook(List<string[]> entries)
        {
            StringBuilder text = new StringBuilder();
            foreach (string[] entry in entries) text.AppendLine(string.Join(":", entry));
            File.WriteAllText(Spool.Path("phonebook.txt"), text.ToString());
        }

        static int Find(List<string[]> entries, string nickName)
        {
            return entries.FindIndex(e => e[0].Equals(nickName ?? "", StringComparison.OrdinalIgnoreCase));
        }

        static string Field(string value) { return (value ?? "").Replace(":", " ").Replace("\r", "").Replace("\n", " "); }

        /// <summary>The members of a group into localFile; no file and 0 when groupName is no group.</summary>
        public static int DbCSFaxGetPhoneGroup(int connection, string groupName, string localFile)
        {
            return Call(connection, () =>
            {
                List<string[]> entries = PhoneBook();
                int group = Find(entries, groupName);
                if (group < 0 || !entries[group][1].Equals("GROUP", StringComparison.OrdinalIgnoreCase)) return 0;
                StringBuilder text = new StringBuilder();
                foreach (string member in entries[group][3].Split(','))
                    if (Find(entries, member.Trim()) >= 0) text.AppendLine(string.Join(":", entries[Find(entries, member.Trim())]));
                File.WriteAllText(Spool.Local(localFile), text.ToString());
                return 1;
            });
        }

        /// <summary>Entries whose nickname starts with nickName (all for an empty one) into localFile; returns the count.</summary>
        public static int DbCSFaxGetPhonebook(int connection, string nickName, string localFile)
        {
            return Call(connection, () =>
            {
                StringBuilder text = new StringBuilder();
                int count = 0;
                foreach (string[] entry in PhoneBook())
                    if (entry[0].StartsWith(nickName ?? "", StringComparison.OrdinalIgnoreCase)) { text.AppendLine(string.Join(":", entry)); count++; }
                File.WriteAllText(Spool.Local(localFile), text.ToString());
                return count;
            });
        }

        /// <summary>0 added, 1 when the nickname is taken, -1 when it is empty.</summary>
        public static int DbCSFaxAddPhonebook(int connection, string nickName, string fullName, string company, string faxNo)
        {
            return Call(connection, () =>
            {
                List<string[]> entries = PhoneBook();
                if (string.IsNullOrEmpty(Field(nickName).Trim())) return -1;
                if (Find(entries, Field(nickName)) >= 0) return 1;
                entries.Add(new[] { Field(nickName), Field(fullName), Field(company), Field(faxNo) });
                SavePhoneBook(entries);
                return 0;
            });
        }

        /// <summary>1 changed, 0 when there is no such nickname.</summary>
        public static int DbCSFaxSetPhonebook(int connection, string nickName, string fullName, string company, string faxNo)
        {
            return Call(connection, () =>
            {
                List<string[]> entries = PhoneBook();
                int index = Find(entries, Field(nickName));
                if (index < 0) return 0;
                entries[index] = new[] { entries[index][0], Field(fullName), Field(company), Field(faxNo) };
                SavePhoneBook(entries);
                return 1;
            });
        }

        public static int DbCSFaxDelPhonebook(int connection, string nickName)
        {
            return Call(connection, () =>
            {
                List<string[]> entries = PhoneBook();
                int index = Find(entries, nickName);
                if (index < 0) return 0;
                entries.RemoveAt(index);
                SavePhoneBook(entries);
                return 1;
            });
        }

        #endregion

        #region Users and nodes: dbperms.ini [Users] name=password, [Admin] Nodes=000,..., [Nodes] name=number

        /// <summary>1 logged on; else -1 with failReason 1 (wrong name or password) or 3 (no [Users] list).</summary>
        public static int DbCSLogon(int connection, string userName, string password, ref int failReason)
        {
            if (!Valid(connection)) { failReason = 7; return -1; }
            int reason = Spool.Use(() =>
            {
                bool list = false;
                foreach (var section in Spool.ReadIni(Spool.IniFile(5)))
                    list |= section.Key.Equals("Users", StringComparison.OrdinalIgnoreCase);
                if (!list) return 3;
                return Spool.IniValue(5, "Users", userName ?? "") == password ? 0 : 1;
            });
            failReason = reason;
            if (reason != 0) return -1;
            lock (connections) connections[connection].User = userName;
            return 1;
        }

        public static int DbCSLogoff(int connection)
        {
            lock (connections) if (connections.ContainsKey(connection)) { connections[connection].User = Environment.UserName; return 0; }
            return -1;
        }

        /// <summary>1 when the node is listed under [Admin] Nodes, else 0.</summary>
        public static int DbCSFaxGetUserPermissions(int connection, int nodeNum)
        {
            return Call(connection, () =>
            {
                foreach (string node in (Spool.IniValue(5, "Admin", "Nodes") ?? "").Split(','))
                {
                    int number;
                    if (int.TryParse(node.Trim(), out number) && number == nodeNum) return 1;
                }
                return 0;
            });
        }

        /// <summary>The user's node from [Nodes], or the next free number (1 to 999) given to a new user; 0 when none is left.</summary>
        public static int DbCSFaxAssignNodeNumber(int connection, string userName)
        {
            return Call(connection, () =>
            {
                if (string.IsNullOrEmpty(userName)) return 0;
                int node;
                if (int.TryParse(Spool.IniValue(5, "Nodes", userName), out node)) return node;
                List<int> used = new List<int>();
                foreach (var section in Spool.ReadIni(Spool.IniFile(5)))
                    if (section.Key.Equals("Nodes", StringComparison.OrdinalIgnoreCase))
                        foreach (string[] pair in section.Value) if (int.TryParse(pair[1], out node)) used.Add(node);
                for (node = 1; used.Contains(node); node++) { }
                if (node > 999) return 0;
                List<string> lines = new List<string>(File.Exists(Spool.IniFile(5)) ? File.ReadAllLines(Spool.IniFile(5)) : new string[0]);
                int at = lines.FindIndex(l => l.Trim().Equals("[Nodes]", StringComparison.OrdinalIgnoreCase));
                if (at < 0) { lines.Add("[Nodes]"); at = lines.Count - 1; }
                lines.Insert(at + 1, userName + "=" + node.ToString("000"));
                File.WriteAllLines(Spool.IniFile(5), lines.ToArray());
                return node;
            });
        }

        #endregion
    }
}

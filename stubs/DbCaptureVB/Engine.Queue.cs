// Stands in for the capture engine DbCaptureVB.Engine: its queue and document workflow, kept in
// the queue folder (see Engine.cs).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using DbCapCommon;

namespace DbCaptureVB
{
    public partial class Engine
    {
        // Item numbers of a queue entry, in the field order of the .id file (1 to 39), then the slot and
        // the secondary identifier.
        private const int QE_DOCID = 1, QE_SCANPROF = 2, QE_PROFILE = 3, QE_DATESCANNED = 7, QE_DATEMODIFIED = 8, QE_PAGECOUNT = 10,
            QE_DATAEXTRACTED = 31, QE_DATAVALID = 32, QE_MANCHECK = 33, QE_MANACCEPTED = 34, QE_PRIORITY = 35, QE_DEPOSITTYPE = 37,
            QE_REJECT = 38, QE_STATE = 39, QE_SLOT = 40;
        private static readonly int[] s_boolitems = { 4, 9, 31, 33, 34, 36, 38 };
        private static readonly int[] s_numitems = { 5, 6, 10, 32, 35, 37, 39 };
        // Queue record the clients read (35 items): the entry item shown at each position.
        private static readonly int[] s_queuerecord = { 1, 40, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 22, 23, 24,
            25, 26, 27, 28, 29, 31, 32, 33, 34, 38, 39 };
        private const int STATE_BEING_PROCESSED = 0, STATE_TO_BE_CHECKED = 1, STATE_EXPORTED = 2, STATE_DELETED = -1;
        private const int ACCEPT_VALIDATION_ERROR = 1, ACCEPT_REJECT = 2, ACCEPT_CORRECT = 5;
        private const int PERM_DELETE = 2, PERM_ACCEPT = 512, PERM_ONHOLD = 1024, PERM_REINSTATE = 2048, PERM_REPROCESS = 4096;

        #region queue entry files

        private static string[] NewEntry()
        {
            string[] e = Enumerable.Repeat("", 42).ToArray();
            foreach (int i in s_boolitems) e[i] = "False";
            foreach (int i in s_numitems) e[i] = "0";
            e[0] = "ver0.945"; e[QE_PRIORITY] = "5"; e[QE_SLOT] = "0";
            return e;
        }

        private static string[] ReadEntry(int docid)
        {
            string file = DocFile(docid, ".id");
            if (!File.Exists(file)) return null;
            string[] lines = File.ReadAllLines(file, Encoding.Default);
            if (lines.Length < 2) return null;
            string[] e = NewEntry();
            string rest = lines[1];
            for (int idx = 1; idx <= 39 && rest != null; idx++)
            {
                int end = rest.StartsWith("\"") ? rest.IndexOf("\",", 1) : rest.IndexOf(',');
                string v = end < 0 ? rest : rest.Substring(0, end + (rest.StartsWith("\"") ? 1 : 0));
                rest = end < 0 ? null : rest.Substring(end + (rest.StartsWith("\"") ? 2 : 1));
                v = v.Trim('"', '#');
                if (idx == 21 || idx == 30) v = v.Replace("\\Q", "\"").Replace("\\\\", "\\");
                e[idx] = s_boolitems.Contains(idx) ? (v.ToUpper() == "TRUE").ToString() : v;
            }
            return e;
        }

        private static void WriteEntry(string[] e)
        {
            e[QE_DATEMODIFIED] = Now();
            StringBuilder sb = new StringBuilder();
            for (int idx = 1; idx <= 39; idx++)
            {
                string v = e[idx];
                if (idx == 21 || idx == 30) v = v.Replace("\\", "\\\\").Replace("\"", "\\Q");
                if (s_boolitems.Contains(idx)) sb.Append("#" + v.ToUpper() + "#");
                else if (s_numitems.Contains(idx)) sb.Append(v);
                else sb.Append("\"" + v + "\"");
                if (idx < 39) sb.Append(",");
            }
            File.WriteAllLines(DocFile(int.Parse(e[QE_DOCID]), ".id"), new string[] { "\"ver0.945\"", sb.ToString() }, Encoding.Default);
        }

        private static string Now() { return DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture); }

        private static Dictionary<string, string> ReadTags(int docid)
        {
            Dictionary<string, string> tags = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            string file = DocFile(docid, ".tag");
            if (File.Exists(file))
                foreach (string line in File.ReadAllLines(file, Encoding.UTF8))
                {
                    int i = line.IndexOf(':');
                    if (i > 0) tags[line.Substring(0, i)] = line.Substring(i + 1);
                }
            return tags;
        }

        private static void WriteTags(int docid, Dictionary<string, string> tags)
        {
            File.WriteAllLines(DocFile(docid, ".tag"), tags.Select(t => t.Key + ":" + t.Value).ToArray(), Encoding.UTF8);
        }

        private static int[] QueuedIds()
        {
            if (!Directory.Exists(QueueDir)) return new int[0];
            List<int> ids = new List<int>();
            foreach (string d in Directory.GetDirectories(QueueDir))
            {
                int id;
                if (int.TryParse(Path.GetFileName(d), out id) && File.Exists(DocFile(id, ".id"))) ids.Add(id);
            }
            ids.Sort();
            return ids.ToArray();
        }

        #endregion

        #region locks

        private static string LockOwner(int docid)
        {
            string file = DocFile(docid, ".lck");
            return File.Exists(file) ? File.ReadAllText(file).Trim() : "";
        }

        /// <summary>
        /// False with the owner in lockedout when another user holds the document.
        /// </summary>
        private bool LockedByOther(int docid, ref Array lockedout, ref string strerrmsg)
        {
            string owner = LockOwner(docid);
            if (owner == "" || owner == m_user) return false;
            lockedout = new string[] { owner };
            strerrmsg = "Document " + docid + " is locked by " + owner;
            return true;
        }

        #endregion

        #region queue

        public bool dbcsAllocateQueueID(ref int docid, ref string strerrmsg)
        {
            try
            {
                lock (s_queuelock)
                {
                    if (!Directory.Exists(QueueDir)) { strerrmsg = "Queue folder " + QueueDir + " does not exist"; return false; }
                    string counter = Path.Combine(QueueDir, "queueid");
                    int last = File.Exists(counter) ? int.Parse(File.ReadAllText(counter).Trim()) : 0;
                    int[] ids = Directory.GetDirectories(QueueDir).Select(d => { int n; return int.TryParse(Path.GetFileName(d), out n) ? n : 0; }).ToArray();
                    docid = Math.Max(last, ids.Length == 0 ? 0 : ids.Max()) + 1;
                    File.WriteAllText(counter, docid.ToString());
                    Directory.CreateDirectory(DocFolder(docid));
                    return true;
                }
            }
            catch (Exception ex) { strerrmsg = ex.Message; return false; }
        }

        public bool dbcsAddQueueEntry(ref int docid, ref string scannerprofile, ref string profile, ref int pagecount, ref string tags, ref string strerrmsg)
        {
            int priority = -1, type = 0;
            string password = "";
            return dbcsAddQueueEntryEx(ref docid, ref scannerprofile, ref profile, ref pagecount, ref tags, ref priority, ref type, ref password, ref strerrmsg);
        }

        /// <summary>
        /// Queues an allocated document: the entry waits for processing (state 0) and its tags are
        /// the given name:value lines. A priority below 0 keeps the default 5.
        /// </summary>
        public bool dbcsAddQueueEntryEx(ref int docid, ref string scannerprofile, ref string profile, ref int pagecount, ref string tags, ref int priority, ref int deposittype, ref string password, ref string strerrmsg)
        {
            if (!Directory.Exists(DocFolder(docid))) { strerrmsg = "Queue ID " + docid + " has not been allocated"; return false; }
            if (FindProfile(profile) == 0) { strerrmsg = "Profile " + profile + " does not exist"; return false; }
            if (File.Exists(DocFile(docid, ".id"))) { strerrmsg = "Document " + docid + " is already queued"; return false; }
            try
            {
                string[] e = NewEntry();
                e[QE_DOCID] = docid.ToString(); e[QE_SCANPROF] = scannerprofile ?? ""; e[QE_PROFILE] = FindProfileName(profile);
                e[QE_DATESCANNED] = Now(); e[QE_PAGECOUNT] = pagecount.ToString(); e[QE_DEPOSITTYPE] = deposittype.ToString();
                if (priority >= 0) e[QE_PRIORITY] = priority.ToString();
                Dictionary<string, string> t = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                foreach (string line in (tags ?? "").Split('\n'))
                {
                    int i = line.IndexOf(':');
                    if (i > 0) t[line.Substring(0, i)] = line.Substring(i + 1).TrimEnd('\r');
                }
                WriteTags(docid, t);
                WriteEntry(e);
                return true;
            }
            catch (Exception ex) { strerrmsg = ex.Message; return false; }
        }

        private string FindProfileName(string name) { return m_profiles[FindProfile(name) - 1].Name; }

        /// <summary>
        /// The queue as the clients read it: per document the 35-item queue record, the document
        /// (status, message, then name, value, status and message per profile field) and the
        /// profile's fields (name, display name, type, location, hidden), each newline-separated.
        /// </summary>
        public bool dbcsGetQueueSlotsArrayOut(ref int serverversion, ref Array queue, ref Array documents, ref Array profiles, ref string strerrmsg)
        {
            List<string> q = new List<string>(), d = new List<string>(), p = new List<string>();
            foreach (int docid in QueuedIds())
            {
                string[] e = ReadEntry(docid);
                if (e == null) continue;
                int pidx = FindProfile(e[QE_PROFILE]);
                List<Field> fields = pidx == 0 ? new List<Field>() : m_profiles[pidx - 1].Fields;
                Dictionary<string, string> tags = ReadTags(docid);
                q.Add(string.Join("\n", s_queuerecord.Select(i => (s_boolitems.Contains(i) ? (e[i] == "True" ? "1" : "0") : e[i])).ToArray()));
                List<string> doc = new List<string> { Valid(e, tags) ? "0" : "2", e[QE_REJECT] == "True" ? "On hold" : "" };
                foreach (Field f in fields)
                {
                    string v;
                    doc.AddRange(new string[] { f.Name, tags.TryGetValue(f.Name, out v) ? v : "", "0", "" });
                }
                d.Add(string.Join("\n", doc.ToArray()));
                p.Add(fields.Count == 0 ? null : string.Join("\n", fields.SelectMany(f => new string[] { f.Name, f.DisplayName, f.DataType.ToString(), f.DataLocation.ToString(), f.Hidden.ToString() }).ToArray()));
            }
            queue = q.ToArray(); documents = d.ToArray(); profiles = p.ToArray();
            return true;
        }

        public bool dbcsGetQueueEntriesAndSlots(ref VBA.Collection entries, ref string strerrmsg)
        {
            entries = new VBA.Collection();
            foreach (int docid in QueuedIds()) entries.Add(docid + "," + (ReadEntry(docid) ?? NewEntry())[QE_SLOT]);
            return true;
        }

        /// <summary>
        /// Mode 1 resets every entry, any other mode only the failed ones (state below -1): locks
        /// are cleared and the entries wait for processing again. Returns the queue afterwards.
        /// </summary>
        public bool dbcsResetQueueArrayOut(ref int serverversion, ref Array queue, ref Array documents, ref Array profiles, ref int mode, ref string strerrmsg)
        {
            foreach (int docid in QueuedIds())
            {
                string[] e = ReadEntry(docid);
                if (mode != 1 && int.Parse(e[QE_STATE]) >= -1) continue;
                File.Delete(DocFile(docid, ".lck"));
                e[QE_STATE] = STATE_BEING_PROCESSED.ToString();
                WriteEntry(e);
            }
            return dbcsGetQueueSlotsArrayOut(ref serverversion, ref queue, ref documents, ref profiles, ref strerrmsg);
        }

        public int dbcsSQLGetQueue(ref int dbcstate, ref int status, ref bool rejected, ref Array a1, ref Array a2, ref Array a3, ref Array a4, ref Array a5, ref Array a6, ref Array a7, ref Array a8, ref Array a9, ref Array a10, ref Array a11, ref Array a12, ref Array a13, ref Array a14, ref Array a15, ref string strerrmsg)
        {
            strerrmsg = "The queue is not held in a database.";
            return -1;
        }

        public bool dbcsSQLResetFailedEntries(ref string strerrmsg) { strerrmsg = "The queue is not held in a database."; return false; }
        public bool dbcsSQLUnLockDocument(ref int docid, ref string strerrmsg) { strerrmsg = "The queue is not held in a database."; return false; }

        public bool dbcsUnLockDocument_SLOTS(ref int docid, ref string strerrmsg)
        {
            File.Delete(DocFile(docid, ".lck"));
            return true;
        }

        /// <summary>1 with the message when the document is on hold, 0 when not, -1 when unknown.</summary>
        public int dbcsGetRejectMessage(ref int docid, ref string message, ref string strerrmsg)
        {
            string[] e = ReadEntry(docid);
            if (e == null) { strerrmsg = "Document " + docid + " does not exist"; return -1; }
            string file = DocFile(docid, ".rej");
            message = File.Exists(file) ? File.ReadAllText(file) : "";
            return e[QE_REJECT] == "True" ? 1 : 0;
        }

        #endregion

        #region workflow

        /// <summary>
        /// The document's data errors: a visible profile field without a value, or a numeric
        /// field (types 2, 4, 200, 300) whose value is no number.
        /// </summary>
        private List<string> DataErrors(string[] e, Dictionary<string, string> tags)
        {
            List<string> errors = new List<string>();
            int pidx = FindProfile(e[QE_PROFILE]);
            if (pidx == 0) { errors.Add("Profile " + e[QE_PROFILE] + " does not exist"); return errors; }
            foreach (Field f in m_profiles[pidx - 1].Fields)
            {
                string v;
                tags.TryGetValue(f.Name, out v);
                decimal n;
                if (f.Hidden == 0 && string.IsNullOrEmpty(v)) errors.Add(f.DisplayName + " has no value");
                else if (!string.IsNullOrEmpty(v) && new[] { 2, 4, 200, 300 }.Contains(f.DataType) && !decimal.TryParse(v, NumberStyles.Number, CultureInfo.InvariantCulture, out n))
                    errors.Add(f.DisplayName + " is not a number");
            }
            return errors;
        }

        private bool Valid(string[] e, Dictionary<string, string> tags) { return DataErrors(e, tags).Count == 0; }

        /// <summary>Reads an entry for a batch action; false with the reason when it cannot be had.</summary>
        private string[] EntryFor(int docid, int perm, ref Array lockedout, ref string strerrmsg)
        {
            if (perm != 0 && (m_perms & perm) == 0) { strerrmsg = "You do not have the required permissions."; return null; }
            string[] e = ReadEntry(docid);
            if (e == null) { strerrmsg = "Document " + docid + " does not exist"; return null; }
            if (LockedByOther(docid, ref lockedout, ref strerrmsg)) return null;
            return e;
        }

        /// <summary>
        /// Checks the document's data: valid data marks it checked and valid (state 1, to be
        /// checked becomes done by accept); invalid data records the errors and fails.
        /// </summary>
        public bool dbcsValidateDocument(ref int docid, ref int slot, ref Array lockedout, ref string strerrmsg)
        {
            string[] e = EntryFor(docid, 0, ref lockedout, ref strerrmsg);
            if (e == null) return false;
            List<string> errors = DataErrors(e, ReadTags(docid));
            e[QE_DATAVALID] = errors.Count == 0 ? "1" : "3";
            e[QE_MANCHECK] = (errors.Count != 0).ToString();
            e[QE_STATE] = STATE_TO_BE_CHECKED.ToString();
            WriteEntry(e);
            if (errors.Count == 0) return true;
            strerrmsg = string.Join("; ", errors.ToArray());
            return false;
        }

        public bool dbcsExportPost(ref int docid, ref int slot, ref Array lockedout, ref string strerrmsg)
        {
            int accepttype = 0, status = 0;
            string statusmsg = "";
            if (!dbcsExportPost(ref docid, ref accepttype, ref status, ref statusmsg, ref lockedout, ref strerrmsg)) return false;
            if (accepttype == ACCEPT_CORRECT) return true;
            strerrmsg = statusmsg;
            return false;
        }

        /// <summary>
        /// Accepts the document for export: a document on hold is refused (accept type 2), one
        /// with data errors is refused (type 1, status 2 with the errors), otherwise it is
        /// manually accepted and exported (state 2, type 5).
        /// </summary>
        public bool dbcsExportPost(ref int docid, ref int accepttype, ref int status, ref string statusmsg, ref Array lockedout, ref string strerrmsg)
        {
            string[] e = EntryFor(docid, PERM_ACCEPT, ref lockedout, ref strerrmsg);
            if (e == null) return false;
            if (e[QE_STATE] == STATE_EXPORTED.ToString()) { strerrmsg = "Document " + docid + " has already been exported"; return false; }
            if (e[QE_REJECT] == "True") { accepttype = ACCEPT_REJECT; status = 2; statusmsg = "Document is on hold"; return true; }
            List<string> errors = DataErrors(e, ReadTags(docid));
            if (errors.Count > 0) { accepttype = ACCEPT_VALIDATION_ERROR; status = 2; statusmsg = string.Join("; ", errors.ToArray()); return true; }
            e[QE_MANACCEPTED] = "True"; e[QE_DATAVALID] = "1"; e[QE_STATE] = STATE_EXPORTED.ToString();
            WriteEntry(e);
            accepttype = ACCEPT_CORRECT; status = 0; statusmsg = "";
            return true;
        }

        /// <summary>Removes the document and its folder from the queue: state -1.</summary>
        public bool dbcsDeleteDocumentProcess(ref int docid, ref int slot, ref string message, ref Array lockedout, ref string strerrmsg, ref int dbcstate, ref int status, ref string statusmsg)
        {
            string[] e = EntryFor(docid, PERM_DELETE, ref lockedout, ref strerrmsg);
            if (e == null) return false;
            try { Directory.Delete(DocFolder(docid), true); }
            catch (Exception ex) { strerrmsg = ex.Message; return false; }
            dbcstate = STATE_DELETED; status = 0; statusmsg = message ?? "";
            return true;
        }

        public bool dbcsDeleteDocument(ref int docid, ref string strerrmsg)
        {
            Array lockedout = null;
            int state = 0, status = 0;
            string msg = "", statusmsg = "";
            return dbcsDeleteDocumentProcess(ref docid, ref docid, ref msg, ref lockedout, ref strerrmsg, ref state, ref status, ref statusmsg);
        }

        private bool SetFlags(int docid, int perm, ref Array lockedout, ref string strerrmsg, Action<string[]> change)
        {
            string[] e = EntryFor(docid, perm, ref lockedout, ref strerrmsg);
            if (e == null) return false;
            change(e);
            WriteEntry(e);
            return true;
        }

        public bool dbcsRejectDocument(ref int docid, ref int slot, ref string message, ref Array lockedout, ref string strerrmsg)
        {
            string msg = message ?? "";
            int id = docid;
            return SetFlags(docid, PERM_ONHOLD, ref lockedout, ref strerrmsg, e => { e[QE_REJECT] = "True"; File.WriteAllText(DocFile(id, ".rej"), msg); });
        }

        public bool dbcsReinstateDocument(ref int docid, ref int slot, ref string message, ref Array lockedout, ref string strerrmsg)
        {
            return SetFlags(docid, PERM_REINSTATE, ref lockedout, ref strerrmsg, e => e[QE_REJECT] = "False");
        }

        public bool dbcsReprocessDocumentPost(ref int docid, ref int slot, ref string message, ref Array lockedout, ref string strerrmsg)
        {
            return SetFlags(docid, PERM_REPROCESS, ref lockedout, ref strerrmsg, e => { e[QE_STATE] = "0"; e[QE_DATAEXTRACTED] = "False"; e[QE_MANACCEPTED] = "False"; });
        }

        public bool dbcsChangeStateOfDocument(ref int docid, ref int slot, ref int newstate, ref Array lockedout, ref string strerrmsg)
        {
            int state = newstate;
            return SetFlags(docid, 0, ref lockedout, ref strerrmsg, e => e[QE_STATE] = state.ToString());
        }

        public bool dbcsReIdentifyAndExractDocument(ref int docid, ref Array lockedout, ref string strerrmsg)
        {
            strerrmsg = NOTRECOGNISED;
            return false;
        }

        #endregion
    }
}

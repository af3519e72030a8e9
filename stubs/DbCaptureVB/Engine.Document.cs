// Stands in for the capture engine DbCaptureVB.Engine: the open document (see Engine.cs). Opening
// locks the document for the user and loads its entry and tags into the engine's data; closing
// writes them back and unlocks it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace DbCaptureVB
{
    public partial class Engine
    {
        private bool OpenDoc(int docid, string statesallowed, ref Array lockedout, ref string strerrmsg, ref string rejectmsg)
        {
            string[] e = EntryFor(docid, 0, ref lockedout, ref strerrmsg);
            if (e == null) return false;
            if (!string.IsNullOrEmpty(statesallowed) && !statesallowed.Split(',').Contains(e[QE_STATE]))
            {
                strerrmsg = "Document " + docid + " is not in an allowed state";
                return false;
            }
            File.WriteAllText(DocFile(docid, ".lck"), m_user);
            m_opendocid = docid;
            m_entry = e;
            dbcsSetProfileName(ref e[QE_PROFILE]);
            Clear("Tag"); Clear("Document"); Clear("Page");
            Dictionary<string, string> tags = ReadTags(docid);
            int pidx = FindProfile(e[QE_PROFILE]);
            foreach (DbCapCommon.Field f in pidx == 0 ? new List<DbCapCommon.Field>() : m_profiles[pidx - 1].Fields)
            {
                int n = New("Tag");
                string v;
                S("Tag", f.Name, n, 1); S("Tag", tags.TryGetValue(f.Name, out v) ? v : f.DefaultValue, n, 2);
                S("Tag", f.DataType, n, 9); S("Tag", f.DataLocation, n, 10);
            }
            foreach (string page in Directory.GetFiles(DocFolder(docid)).Select(Path.GetFileName).Where(f => !f.StartsWith(docid + ".")).OrderBy(f => f))
                S("Page", page, New("Page"), 1);
            string msg = "", err2 = "";
            if (dbcsGetRejectMessage(ref docid, ref msg, ref err2) == 1) rejectmsg = msg;
            return true;
        }

        public bool dbcsOpenDocumentEx(ref int docid, ref string statesallowed, ref Array lockedout, ref string strerrmsg, ref string rejectmsg)
        {
            return OpenDoc(docid, statesallowed, ref lockedout, ref strerrmsg, ref rejectmsg);
        }

        /// <summary>Opens the first unlocked document in the given state (or in any allowed one): 1, or 0 when none.</summary>
        public int dbcsOpenNextDocument(ref int docid, ref bool resetcache, ref string state, ref string statesallowed, ref string strerrmsg, ref string rejectmsg)
        {
            foreach (int id in QueuedIds())
            {
                Array lockedout = null;
                string err = "";
                string[] e = ReadEntry(id);
                if (e[QE_REJECT] == "True" || (!string.IsNullOrEmpty(state) && e[QE_STATE] != state)) continue;
                if (OpenDoc(id, statesallowed, ref lockedout, ref err, ref rejectmsg)) { docid = id; return 1; }
            }
            strerrmsg = "No document is available";
            return 0;
        }

        public int dbcsOpenNextDocumentFilter(ref int docid, ref int filter, ref bool resetcache, ref string state, ref string statesallowed, ref string strerrmsg, ref string rejectmsg)
        {
            return dbcsOpenNextDocument(ref docid, ref resetcache, ref state, ref statesallowed, ref strerrmsg, ref rejectmsg);
        }

        public bool dbcsCloseDocument(ref string strerrmsg)
        {
            if (m_opendocid == 0) { strerrmsg = "No document is open"; return false; }
            int docid = m_opendocid;
            m_opendocid = 0;
            if (!Directory.Exists(DocFolder(docid))) return true;
            Dictionary<string, string> tags = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            for (int i = 1; i <= N("Tag"); i++) tags[GS("Tag", i, 1)] = GS("Tag", i, 2);
            WriteTags(docid, tags);
            WriteEntry(m_entry);
            File.Delete(DocFile(docid, ".lck"));
            return true;
        }

        private bool OpenEntry(ref string strerrmsg)
        {
            if (m_opendocid != 0) return true;
            strerrmsg = "No document is open";
            return false;
        }

        /// <summary>Accepts the open document; breject tells that it went on hold instead.</summary>
        public bool dbcsManualAccept(ref bool breject, ref string rejectmsg, ref string strerrmsg)
        {
            if (!OpenEntry(ref strerrmsg)) return false;
            if ((m_perms & PERM_ACCEPT) == 0) { strerrmsg = "You do not have the required permissions."; return false; }
            breject = m_entry[QE_REJECT] == "True";
            if (breject) return true;
            m_entry[QE_MANACCEPTED] = "True";
            m_entry[QE_STATE] = STATE_EXPORTED.ToString();
            return true;
        }

        public bool dbcsOnHoldUnlockedDocument(ref string message, ref string strerrmsg)
        {
            if (!OpenEntry(ref strerrmsg)) return false;
            m_entry[QE_REJECT] = "True";
            File.WriteAllText(DocFile(m_opendocid, ".rej"), message ?? "");
            return true;
        }

        public bool dbcsReinstateUnlockedDocument(ref string strerrmsg)
        {
            if (!OpenEntry(ref strerrmsg)) return false;
            m_entry[QE_REJECT] = "False";
            return true;
        }

        /// <summary>Marks the open document deleted (state -1); the server deletes it once closed.</summary>
        public bool dbcsDeleteUnlockedDocument(ref string message, ref string strerrmsg, ref int status, ref string statusmsg)
        {
            if (!OpenEntry(ref strerrmsg)) return false;
            if ((m_perms & PERM_DELETE) == 0) { strerrmsg = "You do not have the required permissions."; return false; }
            m_entry[QE_STATE] = STATE_DELETED.ToString();
            status = 0; statusmsg = message ?? "";
            return true;
        }

        public bool dbcsDocumentStatusInitialize(ref string strerrmsg)
        {
            if (!OpenEntry(ref strerrmsg)) return false;
            S("Document", 0, 1); S("Document", "", 2);
            return true;
        }

        /// <summary>Checks the open document's data: document status 0 when valid, 2 with the errors.</summary>
        public bool dbcsDbFormValidationScript(ref string strerrmsg)
        {
            if (!OpenEntry(ref strerrmsg)) return false;
            Dictionary<string, string> tags = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            for (int i = 1; i <= N("Tag"); i++) tags[GS("Tag", i, 1)] = GS("Tag", i, 2);
            List<string> errors = DataErrors(m_entry, tags);
            S("Document", errors.Count == 0 ? 0 : 2, 1); S("Document", string.Join("; ", errors.ToArray()), 2);
            return true;
        }

        public bool dbcsFilterDocument() { return m_opendocid != 0; }

        // Recognition, extraction and templates: the stand-in recognises nothing, so these leave
        // the document's data as it is and report that.
        public bool dbcsExtractData(ref int a, ref int b, ref int c, ref int d, ref int e, ref int f, ref int g, ref int h, ref int i, ref int j, ref string text, ref string strerrmsg) { text = ""; strerrmsg = NOTRECOGNISED; return false; }
        public bool dbcsExtractPrimaryData(ref int a, ref int b, ref int c, ref int d, ref int e, ref string text, ref string strerrmsg) { text = ""; strerrmsg = NOTRECOGNISED; return false; }
        public bool dbcsExtractSecondaryData(ref int a, ref int b, ref int c, ref int d, ref int e, ref string text, ref string strerrmsg) { text = ""; strerrmsg = NOTRECOGNISED; return false; }
        public bool dbcsExtractDocumentTags(ref string tags, ref bool a, ref bool b, ref string strerrmsg) { strerrmsg = NOTRECOGNISED; return false; }
        public bool dbcsExtractOCRRegionsLineLevel(ref bool a, ref string strerrmsg) { strerrmsg = NOTRECOGNISED; return false; }
        public bool dbcsProcessOCRData(ref string strerrmsg) { strerrmsg = NOTRECOGNISED; return false; }
        public void dbcsFloatingTextSearch(ref string text, ref int a, ref int b, ref int c, ref int d, ref int e, ref string found, ref int l, ref int t, ref int w, ref int h, ref string strerrmsg) { found = ""; strerrmsg = NOTRECOGNISED; }
        public void dbcsCandidatesSearch() { Clear("CandidateGroup"); Clear("Candidate"); }
        public bool dbcsSaveTemplate(ref bool primary, ref bool secondary, ref string strerrmsg) { strerrmsg = NOTRECOGNISED; return false; }
        public bool dbcsRollBackTemplate(ref string strerrmsg) { strerrmsg = NOTRECOGNISED; return false; }
        public void dbcsAuditTemplateDelete() { }
    }
}

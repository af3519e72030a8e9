// Stands in for the capture engine DbCaptureVB.Engine: its object model (see Engine.cs). Every
// item the server sets or reads by index (profiles, fields, template, extractions, tags, line
// data, pseudo values, pages, candidates) is held in one store keyed by kind and indexes, with a
// count per kind; the open document's queue entry is the entry read from its .id file.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace DbCaptureVB
{
    public partial class Engine
    {
        private readonly Dictionary<string, object> m_store = new Dictionary<string, object>();

        private static string Key(string kind, int[] idx) { return kind + ":" + string.Join(":", idx.Select(i => i.ToString()).ToArray()); }
        private object G(string kind, params int[] idx) { object v; return m_store.TryGetValue(Key(kind, idx), out v) ? v : null; }
        private string GS(string kind, params int[] idx) { object v = G(kind, idx); return v == null ? "" : Convert.ToString(v, CultureInfo.InvariantCulture); }
        private int GI(string kind, params int[] idx) { int n; return int.TryParse(GS(kind, idx), out n) ? n : 0; }
        private void S(string kind, object value, params int[] idx) { m_store[Key(kind, idx)] = value; }

        /// <summary>Number of items of a kind (under the given parent indexes).</summary>
        private int N(string kind, params int[] parent) { return GI("#" + kind, parent); }

        /// <summary>Adds an item of a kind and returns its index (from 1).</summary>
        private int New(string kind, params int[] parent)
        {
            int n = N(kind, parent) + 1;
            S("#" + kind, n, parent);
            return n;
        }

        private void Clear(string kind, params int[] parent)
        {
            string prefix = Key(kind, parent);
            foreach (string k in m_store.Keys.Where(k => k.StartsWith(prefix) || k.StartsWith("#" + prefix)).ToList()) m_store.Remove(k);
        }

        private void Add(string kind, params object[] values)
        {
            int n = New(kind);
            for (int i = 0; i < values.Length; i++) S(kind, values[i], n, i + 1);
        }

        private void Get3(string kind, int idx, ref string a, ref string b, ref string c) { a = GS(kind, idx, 1); b = GS(kind, idx, 2); c = GS(kind, idx, 3); }

        private bool Zone(string kind, int idx, ref string l, ref string t, ref string w, ref string h)
        {
            l = GS(kind, idx, 1); t = GS(kind, idx, 2); w = GS(kind, idx, 3); h = GS(kind, idx, 4);
            return G(kind, idx, 1) != null;
        }

        private void SetZone(string kind, int idx, string l, string t, string w, string h) { S(kind, l, idx, 1); S(kind, t, idx, 2); S(kind, w, idx, 3); S(kind, h, idx, 4); }

        private string Entry(int item) { return m_entry == null || item < 0 || item >= m_entry.Length ? "" : m_entry[item]; }
        private void SetEntry(int item, string value) { if (m_entry != null && item > 0 && item < m_entry.Length) m_entry[item] = value; }

        /// <summary>
        /// Keeps the line rows as set: per row the names, values, statuses and messages of its
        /// items ('\f'-separated), the row state and message and its location and rectangle.
        /// </summary>
        public void COMSetLineRows(ref Array names, ref Array values, ref Array statuses, ref Array messages, ref Array states, ref Array statemessages, ref Array locations, ref Array lefts, ref Array tops, ref Array widths, ref Array heights)
        {
            S("LineRows", new Array[] { names, values, statuses, messages, states, statemessages, locations, lefts, tops, widths, heights });
        }

        /// <summary>
        /// Gives back the rows as set; item rectangles, types and options the stand-in does not
        /// find are 0 and none.
        /// </summary>
        public void COMGetLineRows(ref Array names, ref Array values, ref Array statuses, ref Array messages, ref Array lefts, ref Array tops, ref Array widths, ref Array heights, ref Array reserved, ref Array types, ref Array optionsfrom, ref Array optionsto, ref Array optionnames, ref Array optionvalues, ref Array states, ref Array statemessages, ref Array locations, ref Array rowlefts, ref Array rowtops, ref Array rowwidths, ref Array rowheights)
        {
            Array[] r = G("LineRows") as Array[];
            int rows = r == null ? 0 : r[0].Length;
            names = new string[rows]; values = new string[rows]; statuses = new string[rows]; messages = new string[rows];
            Array[] zeros = { lefts = new string[rows], tops = new string[rows], widths = new string[rows], heights = new string[rows], reserved = new string[rows], types = new string[rows], optionsfrom = new string[rows], optionsto = new string[rows] };
            optionnames = new string[0]; optionvalues = new string[0];
            states = new int[rows]; statemessages = new string[rows]; locations = new int[rows]; rowlefts = new int[rows]; rowtops = new int[rows]; rowwidths = new int[rows]; rowheights = new int[rows];
            Array[] outs = { names, values, statuses, messages, states, statemessages, locations, rowlefts, rowtops, rowwidths, rowheights };
            for (int i = 0; i < rows; i++)
            {
                for (int a = 0; a < outs.Length; a++)
                    outs[a].SetValue(outs[a] is int[] ? (object)Convert.ToInt32(r[a].GetValue(i)) : Convert.ToString(r[a].GetValue(i)), i);
                int items = ((string)names.GetValue(i) ?? "").Split('\f').Length;
                foreach (Array z in zeros) z.SetValue(string.Join("\f", Enumerable.Repeat(z == optionsfrom || z == optionsto ? "-1" : "0", items).ToArray()), i);
            }
        }

        /// <summary>The stand-in keeps no line entry row: none is given.</summary>
        public void COMGetLineEntryRow(ref Array names, ref Array values, ref Array statuses, ref Array messages, ref Array lefts, ref Array tops, ref Array widths, ref Array heights, ref Array reserved, ref Array types, ref Array optionsfrom, ref Array optionsto, ref Array optionnames, ref Array optionvalues, ref Array states, ref Array statemessages, ref Array locations, ref Array rowlefts, ref Array rowtops, ref Array rowwidths, ref Array rowheights)
        {
            names = new string[0];
        }

        public void COMAddLineDataCondition(string p1, string p2, string p3) { Add("LineDataCondition", p1, p2, p3); }
        public void COMAddLineDataEndCondition(string p1, string p2, string p3) { Add("LineDataEndCondition", p1, p2, p3); }
        public void COMAddLineDataRptCondition(string p1, string p2, string p3) { Add("LineDataRptCondition", p1, p2, p3); }
        public void COMAddLineDataRuleData(string p1, string p2, string p3) { Add("LineDataRule", p1, p2, p3); }
        public void COMAddTagOptionItemData(int p1, string p2, string p3) { int n = New("TagOption", p1); S("TagOption", p2, p1, n, 1); S("TagOption", p3, p1, n, 2); }
        public void COMAddTemplateDocEndMark(string p1, int p2, int p3) { Add("TemplateDocEndMark", p1, p2, p3); }
        public void COMCreateDocDocEndMarks() { New("DocDocEndMark"); }
        public void COMCreateDocLinePseudoData() { New("DocLinePseudo"); }
        public void COMCreateDocPseudoData() { New("DocPseudo"); }
        public void COMCreateExtraction() { New("Extraction"); }
        public void COMCreateLineData() { New("LineData"); }
        public void COMCreateTableExtraction() { New("TableExtraction"); }
        public void COMCreateTemplatePseudo() { New("TemplatePseudo"); }
        public int COMGetCandidateDataInt(int p1, int p2, int p3) { return GI("Candidate", p1, p2, p3); }
        public string COMGetCandidateDataString(int p1, int p2, int p3) { return GS("Candidate", p1, p2, p3); }
        public string COMGetCandidateGroupsDataString(int p1, int p2) { return GS("CandidateGroup", p1, p2); }
        public void COMGetDbcStateData(int p1, int p2, ref int p3, ref string p4, ref string p5) { p3 = GI("DbcState", p1, p2, 1); p4 = GS("DbcState", p1, p2, 2); p5 = GS("DbcState", p1, p2, 3); }
        public int COMGetDocDocEndMarkDataInt(int p1, int p2) { return GI("DocDocEndMark", p1, p2); }
        public string COMGetDocDocEndMarkDataString(int p1, int p2) { return GS("DocDocEndMark", p1, p2); }
        public int COMGetDocLinePseuodoDataInt(int p1, int p2) { return GI("DocLinePseudo", p1, p2); }
        public string COMGetDocLinePseuodoDataString(int p1, int p2) { return GS("DocLinePseudo", p1, p2); }
        public int COMGetDocPseuodoDataInt(int p1, int p2) { return GI("DocPseudo", p1, p2); }
        public string COMGetDocPseuodoDataString(int p1, int p2) { return GS("DocPseudo", p1, p2); }
        public int COMGetDocumentDataInt(int p1) { return GI("Document", p1); }
        public string COMGetDocumentDataString(int p1) { return GS("Document", p1); }
        public int COMGetDocumentLineHeaders(ref Array p1) { string[] h = G("LineHeaders") as string[] ?? new string[0]; p1 = h; return h.Length; }
        public bool COMGetExtractAnchorData(int p1, ref string p2, ref int p3, ref int p4) { p2 = GS("ExtractAnchor", p1, 1); p3 = GI("ExtractAnchor", p1, 2); p4 = GI("ExtractAnchor", p1, 3); return p2 != ""; }
        public int COMGetExtractInt(int p1, int p2) { return GI("Extraction", p1, p2); }
        public string COMGetExtractString(int p1, int p2) { return GS("Extraction", p1, p2); }
        public bool COMGetExtractZoneData(int p1, ref string p2, ref string p3, ref string p4, ref string p5) { return Zone("ExtractZone", p1, ref p2, ref p3, ref p4, ref p5); }
        public int COMGetFieldDataInt(int p1, int p2, int p3) { return GI("Field", p1, p2, p3); }
        public string COMGetFieldDataString(int p1, int p2, int p3) { return GS("Field", p1, p2, p3); }
        public void COMGetLineDataCondition(int p1, ref string p2, ref string p3, ref string p4) { Get3("LineDataCondition", p1, ref p2, ref p3, ref p4); }
        public void COMGetLineDataEndCondition(int p1, ref string p2, ref string p3, ref string p4) { Get3("LineDataEndCondition", p1, ref p2, ref p3, ref p4); }
        public int COMGetLineDataRootInt(int p1, int p2) { return GI("LineData", p1, p2); }
        public string COMGetLineDataRootString(int p1, int p2) { return GS("LineData", p1, p2); }
        public void COMGetLineDataRptCondition(int p1, ref string p2, ref string p3, ref string p4) { Get3("LineDataRptCondition", p1, ref p2, ref p3, ref p4); }
        public void COMGetLineDataRuleData(int p1, ref string p2, ref string p3, ref string p4) { Get3("LineDataRule", p1, ref p2, ref p3, ref p4); }
        public int COMGetLineHeaderInt(int p1, int p2, int p3) { return GI("LineHeader", p1, p2, p3); }
        public string COMGetLineHeaderString(int p1, int p2, int p3) { return GS("LineHeader", p1, p2, p3); }
        public int COMGetLineItemDataInt(int p1, int p2, int p3) { return GI("LineItem", p1, p2, p3); }
        public string COMGetLineItemDataString(int p1, int p2, int p3) { return GS("LineItem", p1, p2, p3); }
        public void COMGetLineItemOptionData(int p1, int p2, int p3, ref string p4, ref string p5) { p4 = GS("LineItemOption", p1, p2, p3, 1); p5 = GS("LineItemOption", p1, p2, p3, 2); }
        public int COMGetNumCandidateGroups() { return N("CandidateGroup"); }
        public int COMGetNumDbcStates(int p1) { return N("DbcState", p1); }
        public string COMGetNumDeleteReason(int p1, int p2) { return GS("DeleteReason", p1, p2); }
        public int COMGetNumDeleteReasons(int p1) { return N("DeleteReason", p1); }
        public int COMGetNumDocDocEndMarks() { return N("DocDocEndMark"); }
        public int COMGetNumDocLinePseudos() { return N("DocLinePseudo"); }
        public int COMGetNumDocPseudos() { return N("DocPseudo"); }
        public int COMGetNumExtractions() { return N("Extraction"); }
        public int COMGetNumFields(int p1) { return N("Field", p1); }
        public int COMGetNumGroupCandidates(int p1) { return N("Candidate", p1); }
        public int COMGetNumLineDataConditions() { return N("LineDataCondition"); }
        public int COMGetNumLineDataEndConditions() { return N("LineDataEndCondition"); }
        public int COMGetNumLineDataRptConditions() { return N("LineDataRptCondition"); }
        public int COMGetNumLineDataRules() { return N("LineDataRule"); }
        public int COMGetNumLineHeaders(int p1) { return N("LineHeader", p1); }
        public int COMGetNumLineItemOptionItems(int p1, int p2) { return N("LineItemOption", p1, p2); }
        public string COMGetNumOnHoldReason(int p1, int p2) { return GS("OnHoldReason", p1, p2); }
        public int COMGetNumOnHoldReasons(int p1) { return N("OnHoldReason", p1); }
        public int COMGetNumPages() { return N("Page"); }
        public int COMGetNumProfiles() { return m_profiles.Count; }
        public int COMGetNumPseudoFields(int p1) { return N("PseudoField", p1); }
        public int COMGetNumTableExtractions() { return N("TableExtraction"); }
        public int COMGetNumTagOptionItems(int p1) { return N("TagOption", p1); }
        public int COMGetNumTags() { return N("Tag"); }
        public int COMGetNumTemplateDocEndMarks() { return N("TemplateDocEndMark"); }
        public int COMGetNumTemplatePseudos() { return N("TemplatePseudo"); }
        public int COMGetNumUsers(int p1) { return N("User", p1); }
        public bool COMGetPageData(int p1, ref string p2, ref int p3, ref int p4, ref string p5, ref int p6, ref int p7) { p2 = GS("Page", p1, 1); p3 = GI("Page", p1, 2); p4 = GI("Page", p1, 3); p5 = GS("Page", p1, 4); p6 = GI("Page", p1, 5); p7 = GI("Page", p1, 6); return p2 != ""; }
        public int COMGetProfileDataInt(int p1, int p2) { return GI("Profile", p1, p2); }
        public string COMGetProfileDataString(int p1, int p2) { return GS("Profile", p1, p2); }
        public int COMGetPseudoFieldDataInt(int p1, int p2, int p3) { return GI("PseudoField", p1, p2, p3); }
        public string COMGetPseudoFieldDataString(int p1, int p2, int p3) { return GS("PseudoField", p1, p2, p3); }
        public bool COMGetQueueEntryDataBool(int p1) { return Entry(p1) == "True"; }
        public DateTime COMGetQueueEntryDataDate(int p1) { DateTime d; return DateTime.TryParse(Entry(p1), CultureInfo.InvariantCulture, DateTimeStyles.None, out d) ? d : DateTime.Now; }
        public int COMGetQueueEntryDataInt(int p1) { int n; return int.TryParse(Entry(p1), out n) ? n : 0; }
        public string COMGetQueueEntryDataString(int p1) { return Entry(p1); }
        public int COMGetTagDataInt(int p1, int p2) { return GI("Tag", p1, p2); }
        public string COMGetTagDataString(int p1, int p2) { return GS("Tag", p1, p2); }
        public void COMGetTagOptionItemData(int p1, int p2, ref string p3, ref string p4) { p3 = GS("TagOption", p1, p2, 1); p4 = GS("TagOption", p1, p2, 2); }
        public int COMGetTemplateDataInt(int p1) { return GI("Template", p1); }
        public string COMGetTemplateDataString(int p1) { return GS("Template", p1); }
        public void COMGetTemplateDocEndMarks(int p1, ref string p2, ref int p3, ref int p4) { p2 = GS("TemplateDocEndMark", p1, 1); p3 = GI("TemplateDocEndMark", p1, 2); p4 = GI("TemplateDocEndMark", p1, 3); }
        public int COMGetTemplatePseudoInt(int p1, int p2) { return GI("TemplatePseudo", p1, p2); }
        public string COMGetTemplatePseudoString(int p1, int p2) { return GS("TemplatePseudo", p1, p2); }
        public bool COMGetTemplatePseudoZoneData(int p1, ref string p2, ref string p3, ref string p4, ref string p5) { return Zone("TemplatePseudoZone", p1, ref p2, ref p3, ref p4, ref p5); }
        public string COMGetUser(int p1, int p2) { return GS("User", p2, p1); }
        public void COMInitDocDocEndMarks() { Clear("DocDocEndMark"); }
        public void COMInitDocLinePseudos() { Clear("DocLinePseudo"); }
        public void COMInitDocPseudos() { Clear("DocPseudo"); }
        public void COMInitExtractions() { Clear("Extraction"); Clear("ExtractZone"); Clear("ExtractAnchor"); }
        public void COMInitLineData() { Clear("LineData"); Clear("LineItem"); Clear("LineItemOption"); }
        public void COMInitLineDataConditions() { Clear("LineDataCondition"); }
        public void COMInitLineDataEndConditions() { Clear("LineDataEndCondition"); }
        public void COMInitLineDataRptConditions() { Clear("LineDataRptCondition"); }
        public void COMInitLineDataRules() { Clear("LineDataRule"); }
        public void COMInitTableExtractions() { Clear("TableExtraction"); }
        public void COMInitTagOptionItems(int p1) { Clear("TagOption", p1); }
        public void COMInitTemplateDocEndMarks() { Clear("TemplateDocEndMark"); }
        public void COMInitTemplatePseudos() { Clear("TemplatePseudo"); Clear("TemplatePseudoZone"); }
        public void COMSetDocDocEndMarkDataInt(int p1, int p2, int p3) { S("DocDocEndMark", p3, p1, p2); }
        public void COMSetDocDocEndMarkDataString(int p1, int p2, string p3) { S("DocDocEndMark", p3, p1, p2); }
        public void COMSetDocLinePseuodoDataInt(int p1, int p2, int p3) { S("DocLinePseudo", p3, p1, p2); }
        public void COMSetDocLinePseuodoDataString(int p1, int p2, string p3) { S("DocLinePseudo", p3, p1, p2); }
        public void COMSetDocPseuodoDataInt(int p1, int p2, int p3) { S("DocPseudo", p3, p1, p2); }
        public void COMSetDocPseuodoDataString(int p1, int p2, string p3) { S("DocPseudo", p3, p1, p2); }
        public void COMSetDocumentDataInt(int p1, int p2) { S("Document", p2, p1); }
        public void COMSetDocumentDataString(int p1, string p2) { S("Document", p2, p1); }
        public void COMSetDocumentLineHeaders(string[] p1) { S("LineHeaders", p1); }
        public void COMSetExtractAnchorData(int p1, string p2, int p3, int p4) { S("ExtractAnchor", p2, p1, 1); S("ExtractAnchor", p3, p1, 2); S("ExtractAnchor", p4, p1, 3); }
        public void COMSetExtractInt(int p1, int p2, int p3) { S("Extraction", p3, p1, p2); }
        public void COMSetExtractString(int p1, int p2, string p3) { S("Extraction", p3, p1, p2); }
        public void COMSetExtractZoneData(int p1, string p2, string p3, string p4, string p5) { SetZone("ExtractZone", p1, p2, p3, p4, p5); }
        public void COMSetLineDataRootInt(int p1, int p2, int p3) { S("LineData", p3, p1, p2); }
        public void COMSetLineDataRootString(int p1, int p2, string p3) { S("LineData", p3, p1, p2); }
        public void COMSetLineItemDataInt(int p1, int p2, int p3, int p4) { S("LineItem", p4, p1, p2, p3); }
        public void COMSetLineItemDataString(int p1, int p2, int p3, string p4) { S("LineItem", p4, p1, p2, p3); }
        public void COMSetQueueEntryDataBool(int p1, bool p2) { SetEntry(p1, p2.ToString()); }
        public void COMSetQueueEntryDataInt(int p1, int p2) { SetEntry(p1, p2.ToString()); }
        public void COMSetQueueEntryDataString(int p1, string p2) { SetEntry(p1, p2); }
        public void COMSetTableExtractData(int p1, string p2) { S("TableExtraction", p2, p1); }
        public void COMSetTagDataInt(int p1, int p2, int p3) { S("Tag", p3, p1, p2); }
        public void COMSetTagDataString(int p1, int p2, string p3) { S("Tag", p3, p1, p2); }
        public void COMSetTemplateDataInt(int p1, int p2) { S("Template", p2, p1); }
        public void COMSetTemplateDataString(int p1, string p2) { S("Template", p2, p1); }
        public void COMSetTemplatePseudoInt(int p1, int p2, int p3) { S("TemplatePseudo", p3, p1, p2); }
        public void COMSetTemplatePseudoString(int p1, int p2, string p3) { S("TemplatePseudo", p3, p1, p2); }
        public void COMSetTemplatePseudoZoneData(int p1, string p2, string p3, string p4, string p5) { SetZone("TemplatePseudoZone", p1, p2, p3, p4, p5); }
        public string COMGetTableExtractData(int p1) { return GS("TableExtraction", p1); }
    }
}

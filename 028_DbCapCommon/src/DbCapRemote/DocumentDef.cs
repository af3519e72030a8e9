/*
 * Declares the abstract document that ClientInteractiveDef.GetDocument returns, with members for
 * tag data, line data, anchors, table boundaries, properties and per-document actions. Because the
 * class is a MarshalByRefObject, the implementation stays on the server and a remote caller works
 * through a proxy. Each call is a round trip, and serializable arguments such as List and string[]
 * are copied across. Results mostly come back through ref or out parameters, with failure text in
 * a trailing ref string strerrmsg.
 */
using System;
using System.Collections.Generic;

namespace DbCapRemote
{
    /// <summary>
    /// The document a session has open, handed out by reference (MarshalByRefObject) over Remoting.
    /// </summary>
    public abstract class DocumentDef : MarshalByRefObject
    {
        public abstract string[] GetDataEx();
        public abstract void SetLineHeadersProperties(string[] lineheadersdata);
        public abstract TemplateDef GetTemplateRemote();
        /// <summary>
        /// Every implementation must assign all four out values before returning, so callers need
        /// not initialise them. This overload takes an extra row and column index pair, which the
        /// other lacks.
        /// </summary>
        public abstract void LineDataCellInMostError(int rowidxin, int colidxin, out int state, out int rowidx, out int colidx, out string name);
        public abstract void LineDataCellInMostError(out int state, out int rowidx, out int colidx, out string name);
        public abstract int TagInMostError(bool bincludereadonly, out int state, out string name);
        /// <summary>
        /// All lists are ref, so callers must pass assigned variables. Across Remoting, what the
        /// server fills reaches the caller only as the copies written back on return.
        /// </summary>
        public abstract void GetLineData(ref List<string[]> rownames, ref List<string[]> rowvalues, ref List<int[]> rowcellstatus, ref List<int> rowstatus);
        /// <summary>
        /// The fuller form returns per-cell values as List&lt;int[]&gt; or List&lt;string[]&gt; and
        /// per-row values as flat lists. Options come as rowcelloptionsfrom and rowcelloptionsto
        /// arrays alongside separate optionnames and optionvalues lists.
        /// </summary>
        public abstract void GetLineData(ref List<string[]> rownames, ref List<string[]> rowvalues, ref List<int[]> rowcellstatus, ref List<string[]> rowcellstatusmessage, ref List<int[]> rowcelldataentrytype, ref List<int> rowstatus, ref List<string> rowstatusmessage, ref List<int> rowlocation, ref List<int> rowleft, ref List<int> rowtop, ref List<int> rowwidth, ref List<int> rowheight, ref List<int> rowindex, ref List<int[]> rowcelloptionsfrom, ref List<int[]> rowcelloptionsto, ref List<string> optionnames, ref List<string> optionvalues);
        /// <summary>
        /// Both overloads take their lists by value and return void with no error string, so
        /// nothing comes back to the caller; the fuller one leads with the bsyncdotnet flag.
        /// </summary>
        public abstract void SetLineDataCOMSupport(bool bsyncdotnet, List<string[]> rownames, List<string[]> rowvalues, List<int[]> rowcellstatuses, List<string[]> rowcellstatusmessages, List<int> rowstates, List<string> rowstatusmessages, List<int> rowlocations, List<int> rowlefts, List<int> rowtops, List<int> rowwidths, List<int> rowheights);
        public abstract void SetLineDataCOMSupport(List<string[]> rownames, List<string[]> rowvalues);
        public abstract bool Validate(ref string strerrmsg);
        public abstract bool ProcessOCRData(ref string strerrmsg);
        public abstract bool ProcessOCRData(bool bpresavetemplate, ref string strerrmsg);
        public abstract bool OnHold(string message, ref string strerrmsg);
        public abstract bool Reinstate(ref string strerrmsg);
        public abstract bool Delete(string message, ref int deletestatus, ref string deletestatusmsg, ref string strerrmsg);
        /// <summary>
        /// Returns an int rather than bool, with rejection text and error text through separate ref
        /// strings.
        /// </summary>
        public abstract int Accept(ref string strrejectmsg, int nstate, ref string strerrmsg);
        public abstract bool ExtractLineLevelData(ref string strerrmsg);
        public abstract bool ExtractSecondaryData(int datalocation, int left, int top, int width, int height, ref string value, ref string strerrmsg);
        /// <summary>
        /// Takes a region as datalocation plus left, top, width and height, and returns a second
        /// rectangle through the four ref icept values besides the extracted value.
        /// </summary>
        public abstract bool ExtractGenericData(int datalocation, int left, int top, int width, int height, ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value, ref string strerrmsg);
        public abstract bool ExtractToNonZonalTag(string name, int datalocation, int left, int top, int width, int height, ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value, ref string strerrmsg);
        public abstract bool ExtractPrimaryData(int datalocation, int left, int top, int width, int height, ref string value, ref string strerrmsg);
        public abstract bool ExtractTagData(string fieldname, bool validate, bool reset, ref string strerrmsg);
        public abstract bool SetDotMatrix(bool value, ref string strerrmsg);
        public abstract bool SetDisambiguateFlag(bool enabled, ref string strerrmsg);
        public abstract bool RefreshOCR(ref string strerrmsg);
        public abstract bool SetUserData(ref string strerrmsg);
        public abstract string[] GetPrimaryData();
        public abstract string[] GetSecondaryData();
        public abstract bool AddTagExtraction(string fieldname, int datalocation, int left, int top, int width, int height, ref string strerrmsg);
        public abstract string[] GetAnchoredTableExtractData(int pos);
        public abstract bool SaveTableExtractionColumnBoundary(int pageidx, string name, int left, int top, int width, int height, ref string strerrmsg);
        public abstract string[] GetExtractTableAvailableAnchors(int pageidx, ref string strerrmsg);
        public abstract string[] GetExtractTableAvailableAnchors(int pageidx, bool btop, ref string strerrmsg);
        public abstract bool SetTableAnchor(int pageidx, bool btop, string name, ref string strerrmsg);
        public abstract string[] GetTableAnchorData(int pageidx, bool btop, ref string strerrmsg);
        public abstract bool DeleteDocumentFilterMark(ref int lastsheetidx, ref string strerrmsg);
        /// <summary>
        /// Carries two rectangles, the plain one and the icept one, plus docinclusive and
        /// pageextract ints; lastsheetidx is ref so the server can write it back.
        /// </summary>
        public abstract bool UpdateDocumentFilterMark(int pageidx, string caption, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, int docinclusive, int pageextract, ref int lastsheetidx, ref string strerrmsg);
        public abstract string[] GetDocumentFilterMark();
        /// <summary>
        /// Takes the same parameter list as CreateTableAnchor, with btop choosing between two
        /// anchors per page.
        /// </summary>
        public abstract bool UpdateTableAnchor(int pageidx, bool btop, string caption, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg);
        public abstract bool DeleteTableAnchor(int pageidx, bool btop, ref string strerrmsg);
        public abstract bool CreateTableAnchor(int pageidx, bool btop, string caption, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg);
        public abstract bool DeleteTableExtractionBoundaryColumn(int pageidx, string name, ref string strerrmsg);
        public abstract bool DeleteTableExtractionBoundary(int pageidx, ref string strerrmsg);
        public abstract string[] GetMainProperties();
        public abstract string[] GetLineLevelProperties(ref string strerrmsg);
        public abstract bool SaveMainProperties(int ocrpages, int flattenduplex, int linelevel, ref string strerrmsg);
        /// <summary>
        /// entityspacemax and subrowspacemax travel as strings, and header conditions, footer
        /// conditions and rules as List&lt;string[]&gt; rows.
        /// </summary>
        public abstract bool SaveLineLevelProperties(int rowpartitionmode, int discardheader, int discardfooter, string entityspacemax, string subrowspacemax, List<string[]> headerconditions, List<string[]> footerconditions, List<string[]> rules, ref string strerrmsg);
        public abstract bool SaveTableExtractionBoundary(int pageidx, int left, int top, int width, int height, ref string strerrmsg);
        public abstract bool SetTableExtractLocation(int pos, int newdatalocation, int newsheetidx, int newpageextract, ref string strerrmsg);
        public abstract bool SetRotation(int posidx, int value, ref string strerrmsg);
        /// <summary>
        /// Takes the column index first, while LineDataCellInMostError takes the row first, so
        /// arguments are easy to swap.
        /// </summary>
        public abstract string[] GetLineItemData(int colidx, int rowidx);
        public abstract bool ResetExtractions(ref string strerrmsg);
        public abstract bool ResetLineLevelExtractions(ref string strerrmsg);
        public abstract bool ResetTagExtractions(ref string strerrmsg);
        public abstract bool RollBackTemplate(ref string strerrmsg);
        public abstract bool GetCandidates(ref string[] arrcandidates, ref string strerrmsg);
        /// <summary>
        /// TagSetValue, TagsSetValues and TagSetDataType return void and take no error string, so
        /// they report no failure text.
        /// </summary>
        public abstract void TagSetValue(int tagidx, string strvalue);
        public abstract void TagsSetValues(string[] strdata);
        public abstract List<string[]> TagGetOptionItems(int tagidx);
        public abstract string[] TagGetData(int tagidx);
        public abstract string[] TagGetAvailableAnchors(int tagidx);
        public abstract bool TagApplyAutoTemplate(int tagidx, int value, ref string strerrmsg);
        public abstract bool TagDeleteExtraction(int tagidx, ref string strerrmsg);
        public abstract bool TagSetAnchor(int tagidx, string name, ref string strerrmsg);
        public abstract bool TagCreateAnchor(int tagidx, string caption, int datalocation, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg);
        public abstract bool TagUpdateAnchor(int tagidx, string caption, int datalocation, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg);
        public abstract bool TagDeleteAnchor(int tagidx, ref string strerrmsg);
        public abstract string[] TagGetAnchorData(int tagidx);
        public abstract void TagSetDataType(int tagidx, int value);
        /// <summary>
        /// Unlike the other tag setters, this returns an int and fills strerrmsg.
        /// </summary>
        public abstract int TagSetPattern(int tagidx, string pattern, int patternmode, ref string strerrmsg);
    }
}

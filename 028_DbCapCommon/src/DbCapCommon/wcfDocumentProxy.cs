/*
 * Exposes the operations of one IWCFClient session as instance methods, each forwarding its
 * arguments unchanged to the matching wcf-prefixed session call and returning that call's result.
 * Only the session reference is kept, so results, errors and any order the calls need are decided
 * by the session. Where two overloads share a name, the parameter list picks a numbered session
 * variant, such as a ...2 or ...3 call. Nothing here catches exceptions: failures reported through
 * a bool and a ref strerrmsg come from the session, and anything the session throws reaches the
 * caller.
 */
using System.ServiceModel;
using System.Collections.Generic;

namespace DbCapCommon
{
    public class wcfDocumentProxy
    {
        /// <summary>
        /// Assigned once in the constructor and never changed; it is not checked for null, so a
        /// proxy built with null throws NullReferenceException on its first call.
        /// </summary>
        IWCFClient m_session = null;

        public wcfDocumentProxy(IWCFClient session)
        {
            m_session = session;
        }

        /// <summary>
        /// Get all the tag values from the server as a string array
        /// </summary>
        public string[] GetDataEx()
        {
            // The array is returned as the session gave it, with no copy or parsing here.
            return m_session.wcfGetDocumentData();
        }

        /// <summary>
        /// The int result and the out values state and name all come directly from the session;
        /// bincludereadonly is passed on untouched.
        /// </summary>
        public int TagInMostError(bool bincludereadonly, out int state, out string name)
        {
            return m_session.wcfTagInMostError(bincludereadonly, out state, out name);
        }

        /// <summary>
        /// rowidxin is the line idx starting at 0 colidxin is the cellidx starting at 0. -1 means get the first
        /// </summary>
        public void LineDataCellInMostError(int rowidxin, int colidxin, out int state, out int rowidx, out int colidx, out string name)
        {
            // Forwards to the session's second variant, which accepts the starting row and column;
            // the overload below calls the older variant without them.
            m_session.wcfLineDataCellInMostError2(rowidxin, colidxin, out state, out rowidx, out colidx, out name);
        }
        
        // Old method
        public void LineDataCellInMostError(out int state, out int rowidx, out int colidx, out string name)
        {
            // With no starting position, which cell is reported is left to the session's original
            // call.
            m_session.wcfLineDataCellInMostError(out state, out rowidx, out colidx, out name); 
        }

        /// <summary>
        /// The lists go by ref, so the session may replace a list object instead of filling it.
        /// Read the variables after the call rather than keeping earlier references to the lists.
        /// </summary>
        public void GetLineData(ref List<string[]> rownames, ref List<string[]> rowvalues, ref List<int[]> rowcellstatus, ref List<int> rowstatus)
        {
            m_session.wcfGetLineData(ref rownames, ref rowvalues, ref rowcellstatus, ref rowstatus); 
        }

        /// <summary>
        /// Forwards to wcfGetLineData2 with the same ref semantics. The seventeen lists are
        /// positional, so adding or reordering one must be matched in the session call.
        /// </summary>
        public void GetLineData(ref List<string[]> rownames, ref List<string[]> rowvalues, ref List<int[]> rowcellstatus, 
            ref List<string[]> rowcellstatusmessage, ref List<int[]> rowcelldataentrytype, ref List<int> rowstatus, ref List<string> rowstatusmessage,
            ref List<int> rowlocation, ref List<int> rowleft, ref List<int> rowtop, ref List<int> rowwidth, ref List<int> rowheight, ref List<int> rowindex,
            ref List<int[]> celloptionsfrom, ref List<int[]> celloptionsto, ref List<string> optionnames, ref List<string> optionvalues)
        {
            m_session.wcfGetLineData2(ref rownames, ref rowvalues, ref rowcellstatus, ref rowcellstatusmessage, ref rowcelldataentrytype, ref rowstatus, ref rowstatusmessage,
                ref rowlocation, ref rowleft, ref rowtop, ref rowwidth, ref rowheight, ref rowindex,
                ref celloptionsfrom, ref celloptionsto, ref optionnames, ref optionvalues);
        }

        /// <summary>
        /// The lists go by value: the session can change their contents but cannot hand back
        /// different list objects.
        /// </summary>
        public void SetLineDataCOMSupport(List<string[]> rownames, List<string[]> rowvalues)
        {
            m_session.wcfSetLineDataCOMSupport(rownames, rowvalues);
        }

        /// <summary>
        /// Forwards to the third session variant with twelve arguments. It carries no data entry
        /// types, row indexes or option lists, unlike the extended GetLineData.
        /// </summary>
        public void SetLineDataCOMSupport(bool bsyncdotnet, List<string[]> rownames, List<string[]> rowvalues,
            List<int[]> rowcellstatus, List<string[]> rowcellstatusmessage, List<int> rowstatus, List<string> rowstatusmessage,
            List<int> rowlocations, List<int> rowlefts, List<int> rowtops, List<int> rowwidths, List<int> rowheights)
        {          
            m_session.wcfSetLineDataCOMSupport3(bsyncdotnet, rownames, rowvalues, rowcellstatus, rowcellstatusmessage, rowstatus, rowstatusmessage,
                rowlocations, rowlefts, rowtops, rowwidths, rowheights);
        }

        /// <summary>
        /// Re-run OCR engine.
        /// </summary>
        public bool RefreshOCR(ref string strerrmsg)
        {             
            // strerrmsg goes by ref, so any message the session writes reaches the caller; this
            // wrapper adds no text of its own.
            return m_session.wcfRefreshOCR(ref strerrmsg);
        }

        /// <summary>
        /// Wrapper to set candidate positions enumeration.
        /// </summary>
        public bool SetDisambiguateFlag(bool enabled, ref string strerrmsg)
        {
            // enabled is passed through as a plain bool; the result and any message are the
            // session's.
            return m_session.wcfSetDisambiguateFlag(enabled, ref strerrmsg);
        }

        /// <summary>
        /// Wrapper to set dot matrix processing mode.
        /// </summary>
        public bool SetDotMatrix(bool value, ref string strerrmsg)
        {
            return m_session.wcfSetDotMatrix(value, ref strerrmsg);
        }


        /// <summary>
        /// Returns the session's int rather than a bool. Both strrejectmsg and strerrmsg go by ref,
        /// so the session can write either one, while nstate goes by value.
        /// </summary>
        public int Accept(ref string strrejectmsg, int nstate, ref string strerrmsg)
        {
            return m_session.wcfAccept(ref strrejectmsg, nstate, ref strerrmsg);
        }

        /// <summary>
        /// Validate data
        /// </summary>
        public bool Validate(ref string strerrmsg)
        {         
            return m_session.wcfValidate(ref strerrmsg);
        }

        public bool ExtractLineLevelData(ref string strerrmsg)
        {
            return m_session.wcfExtractLineLevelData(ref strerrmsg); 
        }

        /// <summary>
        /// Put on hold
        /// </summary>
        public bool OnHold(string message, ref string strerrmsg)
        {             
            return m_session.wcfOnHold(message, ref strerrmsg);
        }

        /// <summary>
        /// Reinstate a document
        /// </summary>
        public bool Reinstate(ref string strerrmsg)
        {             
            return m_session.wcfReinstate(ref strerrmsg);
        }

        /// <summary>
        /// Delete document with message, with access to delete status and message.
        /// </summary>
        public bool Delete(string message, ref int deletestatus, ref string deletestatusmsg, ref string strerrmsg)
        {             
            // Three ref values can come back from the session: deletestatus, deletestatusmsg and
            // strerrmsg; message goes by value.
            return m_session.wcfDelete(message, ref deletestatus, ref deletestatusmsg, ref strerrmsg);
        }

        /// <summary>
        /// Update server's db and RAM with any field data changed.
        /// </summary>
        public bool SetUserData(ref string strerrmsg)
        {             
            return m_session.wcfSetUserData(ref strerrmsg);
        }

        /// <summary>
        /// Same as ExtractTagData, but completes rest of processData.
        /// </summary>
        public bool ProcessOCRData(ref string strerrmsg)
        {             
            return m_session.wcfProcessOCRData(ref strerrmsg);
        }

        /// <summary>
        /// Same as ExtractTagData, but completes rest of processData.
        /// </summary>
        public bool ProcessOCRData(bool bpresavetemplate, ref string strerrmsg)
        {             
            // This overload, with bpresavetemplate, forwards to wcfProcessOCRData2; the one
            // without it calls the original variant.
            return m_session.wcfProcessOCRData2(bpresavetemplate, ref strerrmsg);
        }

        /// <summary>
        /// fieldname can be "_PRIMARYDATA_", "_SECONDARYDATA_"
        /// </summary>
        public bool ExtractTagData(string fieldname, bool validate, bool reset, ref string strerrmsg)
        {
            // fieldname, validate and reset are passed through unchanged; which names are accepted
            // is up to the session.
            return m_session.wcfExtractTagData(fieldname, validate, reset, ref strerrmsg);
        }

        /// <summary>
        /// value goes by ref, so the session can return a string through it while the bool and
        /// strerrmsg report the outcome; the rectangle is passed as given.
        /// </summary>
        public bool ExtractPrimaryData(int datalocation, int left, int top, int width, int height, ref string value, ref string strerrmsg)
        {             
            return m_session.wcfExtractPrimaryData(datalocation, left, top, width, height, ref value, ref strerrmsg);
        }

        /// <summary>
        /// Same argument shape as ExtractPrimaryData, but forwards to wcfExtractSecondaryData.
        /// </summary>
        public bool ExtractSecondaryData(int datalocation, int left, int top, int width, int height, ref string value, ref string strerrmsg)
        { 
            return m_session.wcfExtractSecondaryData(datalocation, left, top, width, height, ref value, ref strerrmsg);
        }

        /// <summary>
        /// Besides value and strerrmsg, the session can write the four ref ints iceptleft,
        /// icepttop, iceptwidth and iceptheight; their incoming values are also sent.
        /// </summary>
        public bool ExtractToNonZonalTag(string name, int datalocation, int left, int top, int width, int height, 
            ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value, ref string strerrmsg)
        {
            return m_session.wcfExtractToNonZonalTag(name, datalocation, left, top, width, height, ref iceptleft, 
                ref icepttop, ref iceptwidth, ref iceptheight, ref value, ref strerrmsg);
        }

        /// <summary>
        /// Same shape as ExtractToNonZonalTag without the name argument, forwarding to
        /// wcfExtractGenericData.
        /// </summary>
        public bool ExtractGenericData(int datalocation, int left, int top, int width, int height, 
            ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value, ref string strerrmsg)
        {
            return m_session.wcfExtractGenericData(datalocation, left, top, width, height, ref iceptleft, 
                ref icepttop, ref iceptwidth, ref iceptheight, ref value, ref strerrmsg);
        }

        /// <summary>
        /// Returns the session's array directly; GetSecondaryData below does the same with the
        /// secondary call.
        /// </summary>
        public string[] GetPrimaryData()
        {
            return m_session.wcfGetPrimaryData();
        }

        public string[] GetSecondaryData()
        {
            return m_session.wcfGetSecondaryData();
        }

        /// <summary>
        /// The rectangle and datalocation are forwarded as given; no bounds are checked here.
        /// </summary>
        public bool AddTagExtraction(string fieldname, int datalocation, int left, int top, int width, int height, ref string strerrmsg)
        {
            return m_session.wcfAddTagExtraction(fieldname, datalocation, left, top, width, height, ref strerrmsg);
        }

        public bool SetRotation(int posidx, int value, ref string strerrmsg)
        {
            return m_session.wcfSetRotation(posidx, value, ref strerrmsg); 
        }

        public string[] GetAnchoredTableExtractData(int pos)
        {
            return m_session.wcfGetAnchoredTableExtractData(pos);
        }

        /// <summary>
        /// The page index and rectangle pass through without checks; the bool and strerrmsg come
        /// from the session.
        /// </summary>
        public bool SaveTableExtractionBoundary(int pageidx, int left, int top, int width, int height, ref string strerrmsg)
        {
            return m_session.wcfSaveTableExtractionBoundary(pageidx, left, top, width, height, ref strerrmsg);
        }

        public string[] GetMainProperties()
        {
            return m_session.wcfGetMainProperties();
        }

        /// <summary>
        /// Unlike GetMainProperties, this takes a ref strerrmsg, so the session can report a
        /// problem alongside the array it returns.
        /// </summary>
        public string[] GetLineLevelProperties(ref string strerrmsg)
        {
            return m_session.wcfGetLineLevelProperties(ref strerrmsg); 
        }

        public bool SaveTableExtractionColumnBoundary(int pageidx, string name, int left, int top, int width, int height, ref string strerrmsg)
        { 
            return m_session.wcfSaveTableExtractionColumnBoundary(pageidx, name, left, top, width, height, ref strerrmsg);
        }

        /// <summary>
        /// With the btop flag this calls wcfGetExtractTableAvailableAnchors; the overload below,
        /// without it, calls the ...2 variant.
        /// </summary>
        public string[] GetExtractTableAvailableAnchors(int pageidx, bool btop, ref string strerrmsg)
        {
            return m_session.wcfGetExtractTableAvailableAnchors(pageidx, btop, ref strerrmsg); 
        }

        public string[] GetExtractTableAvailableAnchors(int pageidx, ref string strerrmsg)
        {
            return m_session.wcfGetExtractTableAvailableAnchors2(pageidx, ref strerrmsg); 
        }

        public string[] GetTableAnchorData(int pageidx, bool btop, ref string strerrmsg)
        {
            return m_session.wcfGetTableAnchorData(pageidx, btop, ref strerrmsg); 
        }

        /// <summary>
        /// The intercept rectangle goes by value here, unlike ExtractGenericData and
        /// ExtractToNonZonalTag, where the session can write it back.
        /// </summary>
        public bool CreateTableAnchor(int pageidx, bool btop, string caption, int left, int top, int width, int height, 
            int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg)
        {
            return m_session.wcfCreateTableAnchor(pageidx, btop, caption, left, top, width, height, 
                iceptleft, icepttop, iceptwidth, iceptheight, ref strerrmsg); 
        }

        /// <summary>
        /// Same argument list as CreateTableAnchor, forwarding to wcfUpdateTableAnchor.
        /// </summary>
        public bool UpdateTableAnchor(int pageidx, bool btop, string caption, int left, int top, int width, int height, 
            int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg)
        {
            return m_session.wcfUpdateTableAnchor(pageidx, btop, caption, left, top, width, height, 
                iceptleft, icepttop, iceptwidth, iceptheight, ref strerrmsg);
        }

        public bool SetTableAnchor(int pageidx, bool btop, string name, ref string strerrmsg)
        {
            return m_session.wcfSetTableAnchor(pageidx, btop, name, ref strerrmsg); 
        }

        public bool DeleteTableExtractionBoundary(int pageidx, ref string strerrmsg)
        {
            return m_session.wcfDeleteTableExtractionBoundary(pageidx, ref strerrmsg); 
        }

        public bool DeleteTableExtractionBoundaryColumn(int pageidx, string name, ref string strerrmsg)
        {
            return m_session.wcfDeleteTableExtractionBoundaryColumn(pageidx, name, ref strerrmsg);
        }

        public bool DeleteTableAnchor(int pageidx, bool btop, ref string strerrmsg)
        {
            return m_session.wcfDeleteTableAnchor(pageidx, btop, ref strerrmsg); 
        }
        
        /// <summary>
        /// The four ints go in positional order pos, newdatalocation, newsheetidMainx,
        /// newpageextract, so swapped arguments at a call site are not caught.
        /// </summary>
        public bool SetTableExtractLocation(int pos, int newdatalocation, int newsheetidMainx, int newpageextract, ref string strerrmsg)
        {
            return m_session.wcfSetTableExtractLocation(pos, newdatalocation, newsheetidMainx, newpageextract, ref strerrmsg); 
        }

        public bool SaveMainProperties(int ocrpages, int flattenduplex, int linelevel, ref string strerrmsg)
        {             
            return m_session.wcfSaveMainProperties(ocrpages, flattenduplex, linelevel, ref strerrmsg); 
        }

        /// <summary>
        /// The three condition lists go by value, and entityspacemax and subrowspacemax are
        /// strings; all are forwarded unparsed.
        /// </summary>
        public bool SaveLineLevelProperties(int rowpartitionmode, int discardheader, int discardfooter, string entityspacemax, string subrowspacemax, 
            List<string[]> headerconditions, List<string[]> footerconditions, List<string[]> rules, ref string strerrmsg)
        {
            return m_session.wcfSaveLineLevelProperties(rowpartitionmode, discardheader, discardfooter, entityspacemax, subrowspacemax, headerconditions, footerconditions, rules, ref strerrmsg); 
        }

        public string[] GetDocumentFilterMark()
        {
            return m_session.wcfGetDocumentFilterMark();
        }

        /// <summary>
        /// lastsheetidx goes by ref, so the session can return a value through it along with
        /// strerrmsg; docinclusive and pageextract go by value.
        /// </summary>
        public bool UpdateDocumentFilterMark(int pageidx, string caption, int left, int top, int width, int height, 
            int iceptleft, int icepttop, int iceptwidth, int iceptheight, int docinclusive, int pageextract, ref int lastsheetidx, ref string strerrmsg)
        {
            return m_session.wcfUpdateDocumentFilterMark(pageidx, caption, left, top, width, height, iceptleft, icepttop,
                iceptwidth, iceptheight, docinclusive, pageextract, ref lastsheetidx, ref strerrmsg);
        }

        /// <summary>
        /// Like UpdateDocumentFilterMark, this can write lastsheetidx back through its ref
        /// parameter.
        /// </summary>
        public bool DeleteDocumentFilterMark(ref int lastsheetidx, ref string strerrmsg)
        {
            return m_session.wcfDeleteDocumentFilterMark(ref lastsheetidx, ref strerrmsg); 
        }

        /// <summary>
        /// Note the argument order: column index first, then row, which is the reverse of
        /// LineDataCellInMostError.
        /// </summary>
        public string[] GetLineItemData(int colidx, int rowidx)
        {
            return m_session.wcfGetLineItemData(colidx, rowidx); 
        }

        public bool RollBackTemplate(ref string strerrmsg)
        {
            return m_session.wcfRollBackTemplate(ref strerrmsg); 
        }

        /// <summary>
        /// This and the two reset calls below each forward only strerrmsg to their own session
        /// method; what each one clears is decided by the session.
        /// </summary>
        public bool ResetTagExtractions(ref string strerrmsg)
        {
            return m_session.wcfResetTagExtractions(ref strerrmsg); 
        }

        public bool ResetLineLevelExtractions(ref string strerrmsg)
        {             
            return m_session.wcfResetLineLevelExtractions(ref strerrmsg);
        }

        public bool ResetExtractions(ref string strerrmsg)
        {
            return m_session.wcfResetExtractions(ref strerrmsg);
        }

        /// <summary>
        /// arrcandidates goes by ref, so the session may supply a new array; pass a variable and
        /// read it after the call.
        /// </summary>
        public bool GetCandidates(ref string[] arrcandidates, ref string strerrmsg)
        {
            return m_session.wcfGetCandidates(ref arrcandidates, ref strerrmsg);
        }

        /// <summary>
        /// Returns nothing, so there is no result to check; an error only surfaces if the session
        /// throws.
        /// </summary>
        public void TagSetValue(int tagidx, string strvalue)
        {
            m_session.wcfTagSetValue(tagidx, strvalue);
        }

        /// <summary>
        /// Sends the whole array in one call; how its entries map to tags is defined by the
        /// session.
        /// </summary>
        public void TagsSetValues(string[] strdata)
        {
            m_session.wcfTagsSetValues(strdata);
        }

        public List<string[]> TagGetOptionItems(int tagidx)
        {
            return m_session.wcfTagGetOptionItems(tagidx);
        }

        public string[] TagGetData(int tagidx)
        {
            return m_session.wcfTagGetData(tagidx);
        }

        public string[] TagGetAvailableAnchors(int tagidx)
        {
            return m_session.wcfTagGetAvailableAnchors(tagidx); 
        }

        public bool TagApplyAutoTemplate(int tagidx, int value, ref string strerrmsg)
        {             
            return m_session.wcfTagApplyAutoTemplate(tagidx, value, ref strerrmsg);
        }

        public bool TagDeleteExtraction(int tagidx, ref string strerrmsg)
        {             
            return m_session.wcfTagDeleteExtraction(tagidx, ref strerrmsg); 
        }

        public bool TagSetAnchor(int tagidx, string name, ref string strerrmsg)
        {
            return m_session.wcfTagSetAnchor(tagidx, name, ref strerrmsg);
        }

        /// <summary>
        /// Like CreateTableAnchor, but keyed by tagidx and with a datalocation; the intercept
        /// rectangle again goes by value.
        /// </summary>
        public bool TagCreateAnchor(int tagidx, string caption, int datalocation, int left, int top, int width, int height, 
            int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg)
        {
            return m_session.wcfTagCreateAnchor(tagidx, caption, datalocation, left, top, width, height, 
                iceptleft, icepttop, iceptwidth, iceptheight, ref strerrmsg); 
        }

        /// <summary>
        /// Same argument list as TagCreateAnchor, forwarding to wcfTagUpdateAnchor.
        /// </summary>
        public bool TagUpdateAnchor(int tagidx, string caption, int datalocation, int left, int top, int width, int height, 
            int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg)
        {
            return m_session.wcfTagUpdateAnchor(tagidx, caption, datalocation, left, top, width, height, 
                iceptleft, icepttop, iceptwidth, iceptheight, ref strerrmsg); 
        }

        public bool TagDeleteAnchor(int tagidx, ref string strerrmsg)
        {
            return m_session.wcfTagDeleteAnchor(tagidx, ref strerrmsg); 
        }

        public string[] TagGetAnchorData(int tagidx)
        {
            return m_session.wcfTagGetAnchorData(tagidx); 
        }

        /// <summary>
        /// Returns void like TagSetValue: success is not reported, only exceptions from the
        /// session.
        /// </summary>
        public void TagSetDataType(int tagidx, int value)
        {
            m_session.wcfTagSetDataType(tagidx, value);
        }

        /// <summary>
        /// Passes the array through unchanged and returns no result.
        /// </summary>
        public void SetLineHeadersProperties(string[] lineheadersdata)
        {
            m_session.wcfSetLineHeadersProperties(lineheadersdata);
        }
        
        /// <summary>
        /// Set pattern on tag
        /// </summary>
        public int TagSetPattern(int tagidx, string pattern, int patternmode, ref string strerrmsg)
        {
            // Returns an int from the session rather than a bool, while strerrmsg still carries
            // any message.
            return m_session.wcfTagSetPattern(tagidx, pattern, patternmode, ref strerrmsg);
        }
    }
}

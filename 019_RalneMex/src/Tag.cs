/*
 * Represents one extracted data item of a Document. It holds the item's value, status and found
 * rectangle, and mirrors each change into the document's COM engine by numbered slot (1 name, 2
 * value, 3 status, 4 message, 5 to 8 rectangle, 9 type, 10 location, 11 entry type). Data type,
 * data location and pattern are resolved from the template extraction at m_extractidx, and fall
 * back to the Field when the extraction holds -100 or the ##USE_DEFAULT_PROPERTY## marker.
 * GetData, GetAvailableAnchors and GetAnchorData flatten the tag and its anchor candidates into
 * positional string arrays for a client. Most editing methods require permission bits 1, 8 and 16,
 * change the Template, push it to the engine and mark it dirty, and those that change anchors or
 * extractions also re-run ExtractDocumentTags.
 */
using System;
using System.Collections.Generic;
using DbCapCommon;

namespace RalneMex
{
    /// <summary>
    /// A tag reaches its template extraction only through m_extractidx, and its engine copy is
    /// addressed by m_comtagidx. Both must refer to the same item for local reads, engine pushes
    /// and template edits to agree.
    /// </summary>
    public class Tag : IDocumentData
    {
        // members
        private Extraction m_extraction = null;
        private Field m_field = null;
        /// <summary>
        /// Owning document. Its COMEngine decides whether setters push values, and its Template
        /// supplies the extraction list. The syncing setters and editing methods dereference it
        /// without a null check.
        /// </summary>
        private Document m_document = null;

        private string m_name = "";
        private string m_value = "";
        private int m_status = 0;
        private string m_statusmessage = "";
        private int m_left = 0;
        private int m_top = 0;
        private int m_width = 0;
        private int m_height = 0;
        /// <summary>
        /// Zero means not yet resolved: the DataLocation getter replaces it with
        /// DefaultDataLocation on the first read.
        /// </summary>
        private int m_datalocation = 0;
        /// <summary>
        /// Zero means not yet resolved: the DataType getter replaces it with DefaultDataType on the
        /// first read, and SetValue and GetData test this raw field directly.
        /// </summary>
        private int m_datatype = 0;
        /// <summary>
        /// -1 means no extraction. GetExtraction returns null for this value or for any index at or
        /// beyond the template's extraction count.
        /// </summary>
        private int m_extractidx = -1;
        /// <summary>
        /// 1-based index of this tag in the engine. The full constructor sets it to m_extractidx +
        /// 1.
        /// </summary>
        private int m_comtagidx = 0;
        /// <summary>
        /// Bit mask tested by the editing methods, which refuse unless bits 1, 8 and 16 are all
        /// set.
        /// </summary>
        private int m_permissions = 0;
        private bool bdatatypeset = false;
        private int m_dataentrytype = 0;
        /// <summary>
        /// Compared against Globals client-version thresholds to decide whether dates are converted
        /// on the server side and whether GetData includes the pattern pair.
        /// </summary>
        private int m_clientversion = 100;
        /// <summary>
        /// Name/value pairs that are pushed to the engine, read back from it and appended at the
        /// end of GetData's array.
        /// </summary>
        private List<KeyPair> m_optionitems;

        // properties
        public int ClientVersion
        {
            get { return m_clientversion; }
            set { m_clientversion = value; }
        }
        public int DataEntryType
        {
            get { return m_dataentrytype; }
            set { m_dataentrytype = value; }
        }
        public int COMTagIdx
        {
            get { return m_comtagidx; }
            set { m_comtagidx = value; }
        }
        public int Permissions
        {
            get { return m_permissions; }
            set { m_permissions = value; }
        }
        public string Name
        {
            get { return m_name; }
            set 
            { 
                // Stores the name locally, then writes it to engine slot 1 only when the document
                // has an engine.
                m_name = value;
                if (m_document.COMEngine != null) EngineIf.COMSetTagDataString(m_document.COMEngine, m_comtagidx, 1, value);
            }
        }
        /// <summary>
        /// Writes the value to slot 2 exactly as given, with no date handling; SetValue is the
        /// type-aware path.
        /// </summary>
        public string Value
        {
            get { return m_value; }
            set 
            { 
                m_value = value;
                if (m_document.COMEngine != null) EngineIf.COMSetTagDataString(m_document.COMEngine, m_comtagidx, 2, value);
            }
        }
        /// <summary>
        /// Stores a value coming from a client and pushes it to engine slot 2. It branches on the
        /// raw m_datatype rather than the DataType getter, so a type still at 0 takes neither
        /// branch and is stored unchanged.
        /// </summary>
        public void SetValue(string strvalue)
        {
            string strsrc;

            if ((m_datatype == Globals.DBCS_DT_DATE_DEFAULT) ||
                (m_datatype == Globals.DBCS_DT_DATE_DDMMYYYY) || (m_datatype == Globals.DBCS_DT_DATE_MMDDYYYY) || (m_datatype == Globals.DBCS_DT_DATE_YYYYMMDD) ||
                (m_datatype == Globals.DBCS_DT_DATE_FR) || (m_datatype == Globals.DBCS_DT_DATE_PT) || (m_datatype == Globals.DBCS_DT_DATE_ES) || (m_datatype == Globals.DBCS_DT_DATE_DE) || (m_datatype == Globals.DBCS_DT_DATE_IT))
            {
                strsrc = strvalue;
                // Only clients below CLIENT_VERSION_SUPPRESS_DATE_SERVER_CONVERSION go through
                // Globals.DateAbsoluteToFormattedServer, which receives strvalue by ref and so
                // decides what gets stored. Newer clients' dates are stored as sent.
                if (m_clientversion < Globals.CLIENT_VERSION_SUPPRESS_DATE_SERVER_CONVERSION) Globals.DateAbsoluteToFormattedServer(strsrc, ref strvalue);     // Legacy clients relied on server date conversion to perform date formatting, 
            }
            else if ((m_datatype == Globals.DBCS_DT_NUMERIC) || (m_datatype == Globals.DBCS_DT_NUMERIC_1000EURO) || (m_datatype == Globals.DBCS_DT_AMOUNT_EURO) || (m_datatype == Globals.DBCS_DT_NUMERIC_XXYY))
            {
                strsrc = strvalue;
            }
            m_value = strvalue;
            if (m_document.COMEngine != null) EngineIf.COMSetTagDataString(m_document.COMEngine, m_comtagidx, 2, strvalue);
        }
        /// <summary>
        /// Status is pushed to engine slot 3 as an integer; StatusMessage follows in slot 4.
        /// </summary>
        public int Status
        {
            get { return m_status; }
            set 
            { 
                m_status = value;
                if (m_document.COMEngine != null) EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 3, value);
            }
        }
        public string StatusMessage
        {
            get { return m_statusmessage; }
            set 
            { 
                m_statusmessage = value;
                if (m_document.COMEngine != null) EngineIf.COMSetTagDataString(m_document.COMEngine, m_comtagidx, 4, value);
            }
        }
        /// <summary>
        /// Left, Top, Width and Height are the tag's found rectangle, pushed to slots 5 to 8. They
        /// are separate from the template Region that SetExtractionRegion edits.
        /// </summary>
        public int Left
        {
            get { return m_left; }
            set 
            { 
                m_left = value;
                if (m_document.COMEngine != null) EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 5, value);
            }
        }
        public int Top
        {
            get { return m_top; }
            set 
            { 
                m_top = value;
                if (m_document.COMEngine != null) EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 6, value);
            }
        }
        public int Width
        {
            get { return m_width; }
            set 
            { 
                m_width = value;
                if (m_document.COMEngine != null) EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 7, value);
            }
        }
        public int Height
        {
            get { return m_height; }
            set 
            { 
                m_height = value;
                if (m_document.COMEngine != null) EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 8, value);
            }
        }
        /// <summary>
        /// Each missing link (document, template, list, index out of range) returns null, so
        /// callers need only one null check. Example: with 3 extractions, both index 3 and index -1
        /// give null.
        /// </summary>
        private Extraction GetExtraction()
        {
            if (m_document == null) return null;
            if (m_document.Template == null) return null;
            if (m_document.Template.Extractions == null) return null;
            if (m_extractidx < 0) return null;
            if (m_extractidx >= m_document.Template.Extractions.Count) return null;
            return m_document.Template.Extractions[m_extractidx];
        }
        /// <summary>
        /// A value of -100 in the extraction means inherit, and the field's location is used
        /// instead, or 0 without a field. Example: an extraction at -100 with a field at 2 gives 2,
        /// and an extraction at -1 gives -1 whatever the field holds.
        /// </summary>
        public int DefaultDataLocation
        {
            get
            {
                Extraction extraction = GetExtraction();
                if ((extraction != null) && (extraction.DataLocation != -100))
                {
                    return extraction.DataLocation;
                }
                else if (m_field != null) return m_field.DataLocation;
                else return 0;
            }
        }
        public int DataLocation
        {
            get
            {
                // The resolved value is stored in m_datalocation, so later reads keep it even if
                // the extraction changes, until the setter or RefreshFromCOM_DLLMethod overwrites
                // it. A default of 0 leaves the field at 0 and is looked up again on every read.
                // Reading never pushes to the engine.
                if (m_datalocation == 0) // if the value hasn't been set or is 0 then use the field and extract defaults
                {
                    m_datalocation = DefaultDataLocation;
                }
                return m_datalocation;
            }
            set 
            { 
                m_datalocation = value;
                // Engine slot 10 holds the data location.
                if (m_document.COMEngine != null) EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 10, value);
            }
        }
        /// <summary>
        /// Uses the same -100 inherit rule as DefaultDataLocation, applied to the data type.
        /// </summary>
        public int DefaultDataType
        {
            get
            {
                Extraction extraction = GetExtraction();
                if ((extraction != null) && (extraction.DataType != -100))
                {
                    return extraction.DataType;
                }
                else if (m_field != null) return m_field.DataType;
                else return 0;
            }
        }
        /// <summary>
        /// Not cached; resolved on every read with the -100 inherit rule.
        /// </summary>
        public int PatternMode
        {
            get
            {
                Extraction extraction = GetExtraction();
                if ((extraction != null) && (extraction.PatternMode != -100)) return extraction.PatternMode;
                else if (m_field != null) return m_field.Patternmode;
                else return 0;
            }
        }
        public string Pattern
        {
            get
            {
                Extraction extraction = GetExtraction();
                // The text marker plays the role of -100 for patterns. SetPattern writes it when
                // the new pattern equals the field's.
                if ((extraction != null) && (extraction.Pattern != "##USE_DEFAULT_PROPERTY##")) return extraction.Pattern;
                else if (m_field != null) return m_field.Pattern;
                else return "";
            }
        }
        public int DataType
        {
            get
            {
                // Cached in the same way as DataLocation; the setter writes engine slot 9.
                if (m_datatype == 0) // if the value hasn't been set or is 0 then use the field and extract defaults
                {
                    m_datatype = DefaultDataType;
                }
                return m_datatype;
            }
            set 
            { 
                m_datatype = value;
                if (m_document.COMEngine != null) EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 9, value);
            }
        }
        public Field Field
        {
            get { return m_field; }
            set { m_field = value; }
        }
        /// <summary>
        /// Always looked up through m_extractidx, so it reflects the template list's current
        /// contents at that index.
        /// </summary>
        public Extraction Extraction
        {
            get 
            {
                return GetExtraction();
            }
        }
        public List<KeyPair> OptionItems
        {
            get { return m_optionitems; }
            set { m_optionitems = value; }
        }
        public Document Document
        {
            get { return m_document; }
            set { m_document = value; }
        }

        // methods
        public Tag()
        {
            // Document, field and extraction index stay unset (index -1), so GetExtraction yields
            // null and Document must be assigned before any syncing setter is used.
            m_optionitems = new List<KeyPair>();
        }
        public Tag(Document document, Field field, int extractidx, Extraction extraction)
        {
            m_optionitems = new List<KeyPair>();

            m_document = document;
            m_field = field;
            m_extraction = extraction;
            m_extractidx = extractidx;
            // Engine tags are numbered from 1, so extraction index 0 maps to engine tag 1.
            m_comtagidx = extractidx + 1;
        }
        /// <summary>
        /// Pushes the whole local state: slots 1 to 11, then the option list, item by item in
        /// order. The raw fields are sent, so an unresolved data type or location goes out as 0
        /// rather than the inherited default. Nothing happens without an engine.
        /// </summary>
        public void UpdateToCOM_DLLMethod()
        {
            if (m_document.COMEngine == null) return;

            EngineIf.COMSetTagDataString(m_document.COMEngine, m_comtagidx, 1, m_name);
            EngineIf.COMSetTagDataString(m_document.COMEngine, m_comtagidx, 2, m_value);
            EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 3, m_status);
            EngineIf.COMSetTagDataString(m_document.COMEngine, m_comtagidx, 4, m_statusmessage);
            EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 5, m_left);
            EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 6, m_top);
            EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 7, m_width);
            EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 8, m_height);
            EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 9, m_datatype);
            EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 10, m_datalocation);
            EngineIf.COMSetTagDataInt(m_document.COMEngine, m_comtagidx, 11, m_dataentrytype);
            // pass the tag option items between components
            EngineIf.COMInitTagOptionItems(m_document.COMEngine, m_comtagidx);
            // Pairs are added after the init call in list order; RefreshFromCOM_DLLMethod reads
            // them back by index from 1.
            foreach (KeyPair kp in m_optionitems)
            {
                EngineIf.COMAddTagOptionItemData(m_document.COMEngine, m_comtagidx, kp.Name, kp.Value);
            }
        }
        /// <summary>
        /// Reverses UpdateToCOM_DLLMethod by reading the same slots into the fields. This
        /// overwrites the cached data type and location, so the engine's values replace any
        /// resolved defaults. Fields are assigned directly, so nothing is pushed back.
        /// </summary>
        public void RefreshFromCOM_DLLMethod()
        {
            if (m_document.COMEngine == null) return;

            m_name = EngineIf.COMGetTagDataString(m_document.COMEngine, m_comtagidx, 1);
            m_value = EngineIf.COMGetTagDataString(m_document.COMEngine, m_comtagidx, 2);
            m_status = EngineIf.COMGetTagDataInt(m_document.COMEngine, m_comtagidx, 3);
            m_statusmessage = EngineIf.COMGetTagDataString(m_document.COMEngine, m_comtagidx, 4);
            m_left = EngineIf.COMGetTagDataInt(m_document.COMEngine, m_comtagidx, 5);
            m_top = EngineIf.COMGetTagDataInt(m_document.COMEngine, m_comtagidx, 6);
            m_width = EngineIf.COMGetTagDataInt(m_document.COMEngine, m_comtagidx, 7);
            m_height = EngineIf.COMGetTagDataInt(m_document.COMEngine, m_comtagidx, 8);
            m_datatype = EngineIf.COMGetTagDataInt(m_document.COMEngine, m_comtagidx, 9);
            m_datalocation = EngineIf.COMGetTagDataInt(m_document.COMEngine, m_comtagidx, 10);
            m_dataentrytype = EngineIf.COMGetTagDataInt(m_document.COMEngine, m_comtagidx, 11);
            // pass the tag option items between components
            int ncount = 0;
            ncount = EngineIf.COMGetNumTagOptionItems(m_document.COMEngine, m_comtagidx);
            // The local list is cleared first, so it ends with exactly the engine's items. Engine
            // indexes run from 1 to ncount inclusive, and a count of 0 or less leaves the list
            // empty.
            m_optionitems.Clear();
            for (int i = 1; i <= ncount; i++)
            {
                KeyPair kp = new KeyPair();
                string strkey = "";
                string strval = "";
                EngineIf.COMGetTagOptionItemData(m_document.COMEngine, m_comtagidx, i, ref strkey, ref strval);
                kp.Name = strkey;
                kp.Value = strval;
                m_optionitems.Add(kp);
            }
        }
        /// <summary>
        /// Builds a new list of two-element {name, value} arrays in list order, so editing the
        /// result leaves the tag's own items unchanged.
        /// </summary>
        public List<string[]> GetOptionItems()
        {
            List<string[]> lstoptionitems = new List<string[]>();
            foreach (KeyPair kp in m_optionitems)
            {
                lstoptionitems.Add(new string[] { kp.Name, kp.Value });
            }
            return lstoptionitems;
        }
        /// <summary>
        /// Appends the flat array to a caller's list; a null list is ignored rather than created.
        /// </summary>
        public void GetData(ref List<string> lstdata)
        {
            if (lstdata == null) return;
            string[] arrdata = GetData();
            lstdata.AddRange(arrdata);
        }
        /// <summary>
        /// Flattens the tag into an array read by position: name, display name, value, status,
        /// message, rectangle, data location and type, the optional pattern pair, eight extraction
        /// slots, eight anchor slots, flag and type descriptions, the hidden flag, the option
        /// count, then each option's name and value. Inserting or reordering a slot shifts every
        /// later position.
        /// </summary>
        public string[] GetData()
        {
            int narrsize;
            // DOCTAG_DATA_ITEM_NUMBER has to cover every fixed slot written below, including the
            // pattern pair; older clients get two fewer. Each option adds two. Example: with 3
            // options, an extended client gets DOCTAG_DATA_ITEM_NUMBER + 6 entries.
            if (m_clientversion >= Globals.CLIENT_VERSION_EXTENDED_API) narrsize = Globals.DOCTAG_DATA_ITEM_NUMBER + m_optionitems.Count*2; //Pattern 
            else narrsize = Globals.DOCTAG_DATA_ITEM_NUMBER-2 + m_optionitems.Count * 2;
            string[] arrdata = new string[narrsize];
            string strdebugname = "";
            string strdebugdisplayname = "";
            int ndebugx = 0;
            int ndebugy = 0;
            int ndebugwidth = 0;
            int ndebugheight = 0;
            int ndebugcatagory = Globals.DB_CAT_UNSPECIFIED;
            string strdebugvalue = "";

            int x;
	        x = 0;
	        arrdata[x++] = m_name;
	
	        // Without a field, the tag name doubles as the display name.
	        if (m_field != null) arrdata[x++] = m_field.DisplayName;
	        else arrdata[x++] = m_name;
	
            string strsrc;
            string strvalue = m_value;
            if ((m_datatype == Globals.DBCS_DT_DATE_DEFAULT) ||
                (m_datatype == Globals.DBCS_DT_DATE_DDMMYYYY) || (m_datatype == Globals.DBCS_DT_DATE_MMDDYYYY) || (m_datatype == Globals.DBCS_DT_DATE_YYYYMMDD) || 
                (m_datatype == Globals.DBCS_DT_DATE_FR) || (m_datatype == Globals.DBCS_DT_DATE_PT) || (m_datatype == Globals.DBCS_DT_DATE_ES) || (m_datatype == Globals.DBCS_DT_DATE_DE) || (m_datatype == Globals.DBCS_DT_DATE_IT))
            {
                // For legacy clients the absolute date is written into the array only. The stored
                // m_value is left as it is.
                if (m_clientversion < Globals.CLIENT_VERSION_SUPPRESS_DATE_SERVER_CONVERSION)  // Legacy clients relied on server date conversion to perform date formatting, 
                {
                    strsrc = m_value;
                    Globals.DateFormattedToAbsoluteServer(strsrc, ref strvalue);
                }
            }
            else if ((m_datatype == Globals.DBCS_DT_NUMERIC) || (m_datatype == Globals.DBCS_DT_NUMERIC_1000EURO) || (m_datatype == Globals.DBCS_DT_AMOUNT_EURO) || (m_datatype == Globals.DBCS_DT_NUMERIC_XXYY))
            {
                strsrc = m_value;
            }
            arrdata[x++] = strvalue;
	
	        arrdata[x++] = m_status.ToString();
	        arrdata[x++] = m_statusmessage;
	        arrdata[x++] = m_left.ToString();
	        arrdata[x++] = m_top.ToString();
	        arrdata[x++] = m_width.ToString();
	        arrdata[x++] = m_height.ToString();
	        // DataLocation and DataType go through the getters, so inherited defaults are resolved
	        // and cached here, unlike in UpdateToCOM_DLLMethod.
	        arrdata[x++] = DataLocation.ToString();
	        arrdata[x++] = DataType.ToString();
            if (m_clientversion >= Globals.CLIENT_VERSION_EXTENDED_API)
            {
                // Pattern and PatternMode resolve their inherit markers, so the client sees the
                // field's values when the extraction defers to them.
                arrdata[x++] = Pattern;
                arrdata[x++] = PatternMode.ToString();
            }
	        Extraction extraction;
	        extraction = GetExtraction();
	        // The extraction block always takes eight slots: a region flag, four region numbers,
	        // then the extraction's data location, data type and auto template. Missing parts are
	        // skipped with x += so later slots keep their positions, and the skipped entries stay
	        // null.
	        if (extraction != null)
	        {
		        if (extraction.Region != null)
		        {
			        arrdata[x++] = "true";
			        ndebugx = extraction.Region.Left;
			        ndebugy = extraction.Region.Top;
			        ndebugwidth = extraction.Region.Width;
			        ndebugheight = extraction.Region.Height;
			        arrdata[x++] = ndebugx.ToString();
			        arrdata[x++] = ndebugy.ToString();
			        arrdata[x++] = ndebugwidth.ToString();
			        arrdata[x++] = ndebugheight.ToString();
		        }
		        else
		        {
			        arrdata[x++] = "false";
			        x += 4;
		        }
		        // These are the extraction's raw values, so -100 can appear here even though the
		        // resolved value was sent earlier.
		        arrdata[x++] = extraction.DataLocation.ToString();
		        arrdata[x++] = extraction.DataType.ToString();
                arrdata[x++] = extraction.AutoTemplate.ToString();		}
	        else
	        {
		        arrdata[x++] = "false";
		        x += 7;
	        }

            // anchor data
            int ndbgext_left = 0;
            int ndbgext_top = 0;
            int ndbgext_width = 0;
            int ndbgext_height = 0;
            int ndebugdocpage = 0;
            // GetAnchorData resets and refills the ndebug rectangle variables. These slots
            // therefore carry the anchor's own rectangle, not the extraction region written above,
            // and category -1 only if the document is missing.
            GetAnchorData(ref strdebugname, ref strdebugdisplayname, ref ndebugdocpage, ref ndbgext_left, ref ndbgext_top, ref ndbgext_width, ref ndbgext_height, ref ndebugx, ref ndebugy, ref ndebugwidth, ref ndebugheight, ref strdebugvalue, ref ndebugcatagory);
	        arrdata[x++] = strdebugname;
	        arrdata[x++] = strdebugdisplayname;
	        arrdata[x++] = ndebugx.ToString();
	        arrdata[x++] = ndebugy.ToString();
	        arrdata[x++] = ndebugwidth.ToString();
	        arrdata[x++] = ndebugheight.ToString();
	        arrdata[x++] = strdebugvalue;
	        arrdata[x++] = ndebugcatagory.ToString();
	        arrdata[x++] = FlagDescription();
	        arrdata[x++] = TypeDescription();
	        // bool.ToString gives True or False; a tag without a field reports False.
	        if (m_field != null) arrdata[x++] = m_field.Hidden.ToString();
	        else arrdata[x++] = false.ToString();
            arrdata[x++] = m_optionitems.Count.ToString();
            foreach (KeyPair kp in m_optionitems)
            {
                arrdata[x++] = kp.Name;
                arrdata[x++] = kp.Value;
            }
	        return(arrdata);
        }
        /// <summary>
        /// Turns the data location into text. The relative codes 0, -1, -10 and -11 are first
        /// replaced by the document's first page, last page, first side page and last side page; -2
        /// to -5 get fixed texts, and any other value is reported as a page. Example: location -1
        /// with GetDocPage(LastSheetIndex - 1, false) returning 3 gives OCR extraction from page 3.
        /// </summary>
        private string FlagDescription()
        {
	        string strdesc = "Unspecified";
	        int ndatalocation = DataLocation;
	        int nfirstpage = m_document.GetDocPage(0,false);
	        int nfirstsidepage = m_document.GetDocPage(0,true);
	        int nlastpage = m_document.GetDocPage(m_document.LastSheetIndex-1,false);
	        int nlastsidepage = m_document.GetDocPage(m_document.LastSheetIndex-1,true);
	        if(ndatalocation == 0)  ndatalocation = nfirstpage;
	        else if (ndatalocation == -1) ndatalocation = nlastpage;
	        else if (ndatalocation == -10) ndatalocation = nfirstsidepage;
	        else if (ndatalocation == -11) ndatalocation = nlastsidepage;
	        if (ndatalocation == -2) strdesc = "External or keyed";
	        else if (ndatalocation == -3) strdesc = "External, keyed or BrasaBex knowledgebase (-3)";
	        else if (ndatalocation == -4) strdesc = "External, keyed or BrasaBex knowledgebase (-4)";
	        else if (ndatalocation == -5) strdesc = "External or keyed. Read only";
	        else strdesc = "OCR extraction from page "+ndatalocation.ToString();
	        return(strdesc);
        }
        /// <summary>
        /// Maps the resolved data type code to a display name; a code not listed here gives an
        /// empty string.
        /// </summary>
        private string TypeDescription()
        {
	        string strdesc = "";
	        int ndatatype = DataType;
	        if(ndatatype == 1) strdesc = "String";
	        else if (ndatatype == 2) strdesc = "Numeric";
	        else if (ndatatype == 3) strdesc = "Date Default";
	        else if (ndatatype == 4) strdesc = "Amount";
	        else if (ndatatype == 5) strdesc = "Post Code";
	        else if (ndatatype == 100) strdesc = "Date 'dd/mm/yyyy'";
	        else if (ndatatype == 101) strdesc = "Date 'mm/dd/yyyy'";
	        else if (ndatatype == 102) strdesc = "Date 'yyyy/mm/dd'";
	        else if (ndatatype == 103) strdesc = "Date 'FR'";
	        else if (ndatatype == 104) strdesc = "Date 'PT'";
	        else if (ndatatype == 105) strdesc = "Date 'ES'";
	        else if (ndatatype == 106) strdesc = "Date 'DE'";
	        else if (ndatatype == 107) strdesc = "Date 'IT'";
	        else if (ndatatype == 200) strdesc = "Amount United States";
            else if (ndatatype == 300) strdesc = "Numeric 123,00";
            return (strdesc);
        }
        private bool CyclicCondition(Tag objtag)  // returns true if this tag is anchored to 'objtag' (objtag has cyclic dependancy on this object to be compared)
        {
            // Names are compared upper-cased, so the match ignores case. A candidate with no
            // extraction or no anchor reference is never treated as cyclic.
            if ((objtag.Extraction != null) && (objtag.Extraction.AnchorRef != null)) // test for cyclic condition that would trigger infinite recursion 
            {
                if (objtag.Extraction.AnchorRef.Name.ToUpper() == m_name.ToUpper())
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Lists everything this tag could be anchored to, as count-prefixed blocks of eight
        /// strings: the other tags first, then the pseudo-tags. Example: 2 candidate tags and 1
        /// pseudo give 2 + 16 + 8 = 26 entries: 2, two tag blocks, 1, one pseudo block.
        /// </summary>
        public string[] GetAvailableAnchors()
        {
            int ndata = 0;
	        List<Tag> lstobjectsdocscandp = new List<Tag>();
            List<DocumentPseudo> lstobjectspseudos = new List<DocumentPseudo>();
	        Extraction extractionthis = GetExtraction();
	        foreach(Tag objtag in m_document.Tags)
	        {
		        // Skips this tag by upper-cased name. Keeps only tags whose location is 0 or
		        // above, -1, -10 or -11, which excludes the -2 to -5 kinds, and then drops tags
		        // already anchored to this one.
		        if (m_name.ToUpper() != objtag.Name.ToUpper())
		        {
			        if  ((objtag.DataLocation >= -1) || (objtag.DataLocation == -10) || (objtag.DataLocation == -11))
		            {
                        if (!CyclicCondition(objtag)) lstobjectsdocscandp.Add(objtag);
		            }		
		        }
	        }
	        foreach (DocumentPseudo objtagpseudo in m_document.Pseudos) // anchoring to pseudo-tags is supported
	        {                                                                // DocumentPseudo can either have a name (from the template) or be anonymous (blank name)
                // A pseudo is listed only when FindDocEndMarkPseudo returns null for its name.
                if (m_document.FindDocEndMarkPseudo(objtagpseudo.Name) == null) lstobjectspseudos.Add(objtagpseudo);
	        }
	        
            int ndataitemtotal = lstobjectsdocscandp.Count * 8 + lstobjectspseudos.Count*8 + 2;
	        string[] arrdocument = new string[ndataitemtotal];
	        arrdocument[ndata] = lstobjectsdocscandp.Count.ToString();
	        ndata++;
	        foreach(Tag objtag in lstobjectsdocscandp)
	        {
		        arrdocument[ndata] = objtag.Name;
		        ndata++;
		        arrdocument[ndata] = objtag.Value;
		        ndata++;
		        arrdocument[ndata] = objtag.Left.ToString();
		        ndata++;
		        arrdocument[ndata] = objtag.Top.ToString();
		        ndata++;
		        arrdocument[ndata] = objtag.Width.ToString();
		        ndata++;
		        arrdocument[ndata] = objtag.Height.ToString();
		        ndata++;
		        arrdocument[ndata] = objtag.DataLocation.ToString();
		        ndata++;
		        // The eighth entry is True only for the candidate this tag's extraction already
		        // anchors to, compared case-insensitively.
		        bool babortonmissingbarcode = false;
                string anchorname;
		        if (extractionthis != null)
		        {
                    if (extractionthis.AnchorRef != null)
                    {
                        anchorname = extractionthis.AnchorRef.Name;
               			if (anchorname.ToUpper() == objtag.Name.ToUpper()) babortonmissingbarcode = true;
                    }
		        }
		        arrdocument[ndata] = babortonmissingbarcode.ToString();
		        ndata++;
	        }	
	        arrdocument[ndata] = lstobjectspseudos.Count.ToString();  // pseudo tags (could be anchors or barcodes)
	        ndata++;
	        // Pseudo blocks use the same eight-entry layout and current-anchor flag as tag blocks.
	        foreach(DocumentPseudo objpseudotag in lstobjectspseudos)
	        {
		        arrdocument[ndata] = objpseudotag.Name;
		        ndata++;
		        arrdocument[ndata] = objpseudotag.Value;
		        ndata++;
		        arrdocument[ndata] = objpseudotag.Left.ToString();
		        ndata++;
		        arrdocument[ndata] = objpseudotag.Top.ToString();
		        ndata++;
		        arrdocument[ndata] = objpseudotag.Width.ToString();
		        ndata++;
		        arrdocument[ndata] = objpseudotag.Height.ToString();
		        ndata++;
		        arrdocument[ndata] = objpseudotag.DataLocation.ToString();
		        ndata++;
		        bool babortonmissingbarcode = false;
                String anchorname;    		
                if(extractionthis != null)
		        {
                    if(extractionthis.AnchorRef != null)
			        {
                        anchorname = extractionthis.AnchorRef.Name;
               			if (anchorname.ToUpper() == objpseudotag.Name.ToUpper()) babortonmissingbarcode = true;
			        }
		        }
		        arrdocument[ndata] = babortonmissingbarcode.ToString();
		        ndata++;
	        }	
	        return(arrdocument);
        }
        /// <summary>
        /// Writes a new region into this tag's template extraction, creating the Region if absent,
        /// and pushes that one extraction using the 1-based index m_extractidx + 1. It does nothing
        /// when there is no extraction, checks no permissions and does not mark the template dirty.
        /// </summary>
        public void SetExtractionRegion(int left, int top, int width, int height)
        {
            Extraction objextraction = GetExtraction();
            if (objextraction == null) return;
            if (m_document.Template.Extractions[m_extractidx] == null) return;
            if(m_document.Template.Extractions[m_extractidx].Region == null) m_document.Template.Extractions[m_extractidx].Region = new Region();
	        m_document.Template.Extractions[m_extractidx].Region.Left = left;
	        m_document.Template.Extractions[m_extractidx].Region.Top = top;
	        m_document.Template.Extractions[m_extractidx].Region.Width = width;
	        m_document.Template.Extractions[m_extractidx].Region.Height = height;
	        int nextractidx = m_extractidx + 1;
	        m_document.Template.UpdateExtractionToCOM_DLLMethod(m_document.Template.Extractions[m_extractidx],nextractidx);
        }
	    /// <summary>
	    /// Follows the same path for the location alone. Passing -100 lets DefaultDataLocation fall
	    /// back to the field again, though a location already cached in m_datalocation is kept.
	    /// </summary>
	    public void SetExtractionDataLocation(int value)
        {
            Extraction objextraction = GetExtraction();
            if (objextraction == null) return;
            if (m_document.Template.Extractions[m_extractidx] == null) return;
            m_document.Template.Extractions[m_extractidx].DataLocation = value;
	        int nextractidx = m_extractidx + 1;
	        m_document.Template.UpdateExtractionToCOM_DLLMethod(m_document.Template.Extractions[m_extractidx],nextractidx);
        }
        /// <summary>
        /// Packs the anchor lookup into 13 strings: name, value, display name, the extraction
        /// region rectangle, the anchor's own rectangle, the resolved location and the category (1
        /// tag, 2 pseudo, 3 secondary id, 0 primary id, -1 if no document). The order differs from
        /// the private method's parameter order.
        /// </summary>
        public string[] GetAnchorData()
        {
	        string strname = "";
	        string strdisplayname = "";
	        int nxext = 0;
	        int nyext = 0;
	        int nwidthext = 0;
	        int nheightext = 0;
	        int nxb = 0;
	        int nyb = 0;
	        int nwidthb = 0;
	        int nheightb = 0;
	        string strvalue = "";
	        int ncatagory = -1;
	        int ndocpage = 0;
	        GetAnchorData(ref strname, ref strdisplayname, ref ndocpage, ref nxext, ref nyext, ref nwidthext, ref nheightext, ref nxb, ref nyb, ref nwidthb, ref nheightb, ref strvalue, ref ncatagory);
	        String[] arrresult = new String[13];
	        arrresult[0] = strname;
	        arrresult[1] = strvalue;
	        arrresult[2] = strdisplayname;
	        arrresult[3] = nxext.ToString();
	        arrresult[4] = nyext.ToString();
	        arrresult[5] = nwidthext.ToString();
	        arrresult[6] = nheightext.ToString();
	        arrresult[7] = nxb.ToString();
	        arrresult[8] = nyb.ToString();
	        arrresult[9] = nwidthb.ToString();
	        arrresult[10] = nheightb.ToString();
	        arrresult[11] = ndocpage.ToString();
	        arrresult[12] = ncatagory.ToString();
	        return (arrresult);
        }
        /// <summary>
        /// Resolves what this tag is positioned against. It tries, in order, the anchor named by
        /// its extraction as a tag, then as a pseudo-tag, then the document's secondary
        /// identification, then the primary one. Every output except datalocation is reset first,
        /// so a missing document returns empty strings, zero rectangles and category -1.
        /// </summary>
        private void GetAnchorData(ref string name, ref string displayname, ref int datalocation, ref int extractleft, ref int extracttop, ref int extractwidth, ref int extractheight, ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value, ref int catagory)
        {
	        int npnm = 0;
	        Extraction extractionthis;
	        Extraction extractionanchored;
	        Extraction extractiondeveloped;
	        extractionthis = GetExtraction();
	        name = "";
	        displayname = "";
	        iceptleft = 0;
	        icepttop = 0;
	        iceptwidth = 0;
	        iceptheight = 0;
	        extractleft = 0;
	        extracttop = 0;
	        extractwidth = 0;
	        extractheight = 0;
	        catagory = -1;
	        value = "";
	        if (m_document == null) return;
	        if (extractionthis != null)
	        {
		        if (extractionthis.AnchorRef != null)
		        {
			        // A tag match wins over a pseudo with the same name. Its location comes
			        // through the tag's DataLocation getter, so inherited values are already
			        // resolved.
			        Tag objtag = m_document.FindTag(extractionthis.AnchorRef.Name);
			        if (objtag != null)
			        {
				        extractionanchored = objtag.Extraction;
				        if (extractionanchored != null)
				        {
					        if (extractionanchored.Region != null)
					        {
						        extractleft = extractionanchored.Region.Left;
						        extracttop = extractionanchored.Region.Top;
						        extractwidth = extractionanchored.Region.Width;
						        extractheight = extractionanchored.Region.Height;
					        }
				        }
				        name = objtag.Name;
				        if (objtag.Field != null) displayname = objtag.Field.DisplayName;
				        else displayname = name;
				        iceptleft = objtag.Left;
				        icepttop = objtag.Top;
				        iceptwidth = objtag.Width;
				        iceptheight = objtag.Height;
				        datalocation = objtag.DataLocation;
				        value = objtag.Value;
				        catagory = 1;
				        return;
			        }
			        // For a pseudo, the region comes from the matching pseudo extraction in the
			        // template, and the display name is the pseudo's Value.
			        DocumentPseudo objpseudo = m_document.FindPseudo(extractionthis.AnchorRef.Name);
			        if (objpseudo != null)
			        {
				        extractiondeveloped = m_document.Template.FindPseudoExtraction(extractionthis.AnchorRef.Name, ref npnm);
				        if (extractiondeveloped != null)
				        {
					        if (extractiondeveloped.Region != null)
					        {
						        extractleft = extractiondeveloped.Region.Left;
						        extracttop = extractiondeveloped.Region.Top;
						        extractwidth = extractiondeveloped.Region.Width;
						        extractheight = extractiondeveloped.Region.Height;
					        }
				        }
				        name = objpseudo.Name;
				        displayname = objpseudo.Value;
				        iceptleft = objpseudo.Left;
				        icepttop = objpseudo.Top;
				        iceptwidth = objpseudo.Width;
				        iceptheight = objpseudo.Height;
				        value = objpseudo.Value;
	                    int nfirstpage;
	                    int nfirstsidepage;
	                    int nlastpage;
	                    int nlastsidepage;
	                    nfirstpage = m_document.GetDocPage(0,false);
	                    nfirstsidepage = m_document.GetDocPage(0,true);
	                    nlastpage = m_document.GetDocPage(m_document.LastSheetIndex-1,false);
	                    nlastsidepage = m_document.GetDocPage(m_document.LastSheetIndex-1,true);
				        // The pseudo extraction's location is preferred over the pseudo's own.
				        // Relative codes become concrete pages, and any other value below 1 or
				        // beyond the last side page becomes -1. Example: with a last side page of
				        // 4, 7 gives -1 and -10 gives the first side page.
				        if (extractiondeveloped != null) datalocation = extractiondeveloped.DataLocation;
				        else datalocation = objpseudo.DataLocation;
				        if (datalocation == 0)  datalocation = nfirstpage;
				        else if (datalocation == -1) datalocation = nlastpage;
				        else if (datalocation == -10) datalocation = nfirstsidepage;
				        else if (datalocation == -11) datalocation = nlastsidepage;
				        else if ((datalocation < 1) || (datalocation > nlastsidepage)) datalocation = -1;
				        catagory = 2;
				        return;
			        }
		        }
	        }
	        // The secondary id is used only when all four of its rectangle values are non-zero; a
	        // zero anywhere falls back to the primary id. Both fill the region and anchor
	        // rectangles with the same values and prefer Text over Value when Text is non-empty.
	        if ((m_document.SecondaryId.Left != 0) && (m_document.SecondaryId.Top != 0) && (m_document.SecondaryId.Width != 0) && (m_document.SecondaryId.Height != 0))
	        {
		        name = "Secondary_Identification";
		        displayname = "Secondary_Identification";
		        iceptleft = m_document.SecondaryId.Left;
		        icepttop = m_document.SecondaryId.Top;
		        iceptwidth = m_document.SecondaryId.Width;
		        iceptheight = m_document.SecondaryId.Height;
		        extractleft = iceptleft;
		        extracttop = icepttop;
		        extractwidth = iceptwidth;
		        extractheight = iceptheight;
		        if(m_document.SecondaryId.Text != "") value = m_document.SecondaryId.Text;
		        else value = m_document.SecondaryId.Value;
		        datalocation = m_document.SecondaryId.DataLocation;
		        catagory = 3;
	        }
	        else
	        {
		        name = "Primary_Identification";
		        displayname = "Primary_Identification";
		        iceptleft = m_document.PrimaryId.Left ;
		        icepttop = m_document.PrimaryId.Top ;
		        iceptwidth = m_document.PrimaryId.Width ;
		        iceptheight = m_document.PrimaryId.Height ;
		        extractleft = iceptleft;
		        extracttop = icepttop;
		        extractwidth = iceptwidth;
		        extractheight = iceptheight;
		        if(m_document.PrimaryId.Text != "") value = m_document.PrimaryId.Text;
		        else value = m_document.PrimaryId.Value;
		        datalocation = m_document.PrimaryId.DataLocation;
		        catagory = 0;
	        }
        }
        /// <summary>
        /// Sets the extraction's AutoTemplate value, pushes the whole template and marks it dirty;
        /// the document's tags are not re-extracted. Returns false with a message when permissions
        /// are missing or there is no extraction.
        /// </summary>
        public bool ApplyAutoTemplate(int value, ref string strerrmsg)
        {
            // Bits 1, 8 and 16 must all be set, and missing any one refuses the change. The same
            // test guards every editing method below.
            if (((m_permissions & 1) == 0 ) || ((m_permissions & 8) == 0 ) || ((m_permissions & 16) == 0 ))
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }

            Extraction extractionthis = GetExtraction();
            if (extractionthis == null)
            {
                strerrmsg = "Unable to find extraction to set auto template";
                return false;
            }

            extractionthis.AutoTemplate = value;
            m_document.Template.UpdateToCOM_DLLMethod();
            m_document.SetTemplateIsDirty(true);

            return true;
        }
        /// <summary>
        /// Resets this tag's extraction so that its data type and location inherit from the field
        /// again (-100), and removes its region and anchor. The template is pushed and the document
        /// re-extracted, and the template is marked dirty only when extraction succeeds.
        /// </summary>
        public bool DeleteExtraction(ref string strerrmsg)
        {
            if (((m_permissions & 1) == 0) || ((m_permissions & 8) == 0) || ((m_permissions & 16) == 0))
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }

            string strpseudoname;
	        Extraction extractionthis = GetExtraction();
	        if (extractionthis == null)
	        {
		        strerrmsg = "Unable to find extraction to delete";
		        return false;
	        }
	        extractionthis.DataType = -100;
	        extractionthis.DataLocation = -100;
	        extractionthis.Region = null;
            // The anchor name is kept before AnchorRef is cleared because the purge call needs it
            // afterwards. The pseudos and pseudo extractions are then pushed along with the
            // extractions.
            if (extractionthis.AnchorRef != null && !string.IsNullOrEmpty(extractionthis.AnchorRef.Name))
            {
                strpseudoname = extractionthis.AnchorRef.Name;
                extractionthis.AnchorRef = null;
                m_document.PurgeAnchorIfNotUsed(strpseudoname);
                m_document.UpdatePseudosToCOM_DLLMethod();
                m_document.Template.UpdatePseudoExtractionsToCOM_DLLMethod();
            }
	        m_document.Template.UpdateExtractionsToCOM_DLLMethod();
	        // Re-extraction refreshes the tags from the updated template. On failure the error is
	        // left in strerrmsg and the template is not marked dirty.
	        if(!m_document.ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg))
	        {
		        return(false);
	        }
	        m_document.SetTemplateIsDirty(true);
	        return (true);
        }
        /// <summary>
        /// Removes the anchor reference from this tag's extraction, purges the anchor by name,
        /// pushes template and document, then re-extracts. A tag with no anchor counts as success.
        /// The extraction list is indexed directly, so m_extractidx must be a valid index.
        /// </summary>
        public bool DeleteAnchor(ref string strerrmsg)
        {
            if (((m_permissions & 1) == 0) || ((m_permissions & 8) == 0) || ((m_permissions & 16) == 0))
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }

            string strpseudoname;
	        if (m_document.Template.Extractions[m_extractidx].AnchorRef == null)
	        {
		        return (true);
	        }
	        strpseudoname = m_document.Template.Extractions[m_extractidx].AnchorRef.Name;
            m_document.Template.Extractions[m_extractidx].AnchorRef = null;
            m_document.PurgeAnchorIfNotUsed(strpseudoname);
            m_document.Template.UpdateToCOM_DLLMethod();
            m_document.UpdateToCOM_DLLMethod(false);
	        if(!m_document.ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg))
	        {
		        return(false);
	        }
	        m_document.SetTemplateIsDirty(true);
	        return (true);
        }
        /// <summary>
        /// Moves or re-captions the pseudo-tag this tag is anchored to, and hands over to
        /// CreateAnchor when there is no anchor yet. An empty caption, an all-zero region or a
        /// search that reports all four match results as zero returns true without changing
        /// anything.
        /// </summary>
        public bool UpdateAnchor(string caption, int datalocation, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg)
        {
            if (((m_permissions & 1) == 0) || ((m_permissions & 8) == 0) || ((m_permissions & 16) == 0))
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }

            bool bcreatedpseudotag = false;
            bool bcreatedpseudoextraction = false;

	        if (caption == "")
	        {
		        return true; 
	        }
	        if ((left == 0) && (top == 0) && (width == 0) && (height == 0))
	        {
		        return true; 
	        }
	        if (m_document.Template.Extractions[m_extractidx].AnchorRef == null) return CreateAnchor(caption, datalocation, left, top, width, height, iceptleft, icepttop, iceptwidth, iceptheight, ref strerrmsg);
            string strext_bestcaption = "";
            int next_dataitem_match = 0;
            int next_pseudo_match = 0;
            int next_levenshtein_distance = 0;
            int utilization_factor = 0;
	        // The engine search takes caption, location and region by ref, so any adjustment it
	        // makes is what gets stored below.
	        EngineIf.dbcsFloatingTextSearch(m_document.COMEngine, ref caption, ref datalocation, ref left, ref top, ref width, ref height, ref strext_bestcaption, ref next_dataitem_match, ref next_pseudo_match, ref next_levenshtein_distance, ref utilization_factor, ref strerrmsg);
	        if ((next_dataitem_match == 0) && (next_pseudo_match == 0) && (next_levenshtein_distance == 0) && (utilization_factor == 0))
	        {
		        return true;
	        }	
	        int ndeveloptagindex = 0;
	        String strpseudoname = m_document.Template.Extractions[m_extractidx].AnchorRef.Name;
	        Tag objtag;
	        objtag = m_document.FindTag(strpseudoname);
	        // An anchor that names a real tag is refused; only pseudo-tags are edited here.
	        if(objtag != null)
	        {
		        strerrmsg = "Anchor is read-only, possibly a tag field anchor";
		        return false;		
	        }
            DocumentPseudo objpseudo = null;
            // ndeveloptagindex is passed by ref to both lookups, so whatever the pseudo lookup
            // leaves in it is what the extraction lookup receives.
            objpseudo = m_document.FindPseudo(strpseudoname, ref ndeveloptagindex);
	        if(objpseudo == null)
	        {
                // This situation can occur when the template is updated to reference an anchor descriptor that doesn't exist in the document.  The code will just create it here.
                bcreatedpseudotag = true;
		        objpseudo = m_document.COMCreatePseudo_DLLMethod();
	        }
            Extraction objext;
            objext = m_document.Template.FindPseudoExtraction(strpseudoname, ref ndeveloptagindex);
	        // Newly created objects are added to the document and template lists only after they
	        // are filled, and existing ones are never added again.
	        if(objext == null)
	        {
                bcreatedpseudoextraction = true;
		        objext = m_document.Template.CreatePseudoExtraction_DLLMethod();
	        }
            objpseudo.Name = strpseudoname;
	        objpseudo.DataLocation = datalocation;

            int ndbg_left = objpseudo.Left;
            int ndbg_top = objpseudo.Top;
            int ndbg_width = objpseudo.Width;
            int ndbg_height = objpseudo.Height;    
            
            // The pseudo takes the intercept rectangle and the caption; its extraction gets a
            // fresh Region from the search rectangle, replacing any earlier one.
            objpseudo.Left = iceptleft;
	        objpseudo.Top = icepttop;
	        objpseudo.Width = iceptwidth;
	        objpseudo.Height = iceptheight;
	        objpseudo.Value = caption;
	        objext.CaptionSearch = caption;
	        objext.Name = strpseudoname;
	        objext.Region = new Region();
	        objext.Region.Left = left;
	        objext.Region.Top = top;
	        objext.Region.Width = width;
	        objext.Region.Height = height;
            if (bcreatedpseudotag == true) m_document.Pseudos.Add(objpseudo);
            if (bcreatedpseudoextraction == true) m_document.Template.PseudoExtractions.Add(objext);
            // Pseudos and template are pushed before re-extraction so the engine works from the
            // edited anchor.
            m_document.UpdatePseudosToCOM_DLLMethod();
	        m_document.Template.UpdateToCOM_DLLMethod();
	        if(!m_document.ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg))
	        {
		        return(false);
	        }
	        m_document.SetTemplateIsDirty(true);
	        return (true);
        }
        /// <summary>
        /// Creates a pseudo-tag named by GetPseudoName from a caption search and anchors this tag's
        /// extraction to it. Empty caption, an all-zero region or an all-zero search result return
        /// true with nothing created.
        /// </summary>
        public bool CreateAnchor(string caption, int datalocation, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg)
        {
            if (((m_permissions & 1) == 0) || ((m_permissions & 8) == 0) || ((m_permissions & 16) == 0))
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }

	        if (caption == "")
	        {
		        return true; 
	        }
	        if ((left == 0) && (top == 0) && (width == 0) && (height == 0))
	        {
		        return true; 
	        }
	        string strbestcaption = "";
	        int ndataitemmatch = 0;
	        int npseudomatch = 0;
            int nlevdist = 0;
            int utilizationfactor = 0;
	        EngineIf.dbcsFloatingTextSearch(m_document.COMEngine, ref caption, ref datalocation, ref left, ref top, ref width, ref height, ref strbestcaption, ref ndataitemmatch, ref npseudomatch, ref nlevdist, ref utilizationfactor, ref strerrmsg);
	        if((ndataitemmatch == 0) && (npseudomatch == 0) && (nlevdist == 0) && (utilizationfactor == 0))
	        {
		        return true;
	        }
            string strpseudoname = m_document.GetPseudoName();

            DocumentPseudo objpseudo;
            // The pseudo is added to the document and pushed to the engine before its extraction
            // is built.
            objpseudo = m_document.COMCreatePseudo_DLLMethod();
	        objpseudo.Name = strpseudoname;
	        objpseudo.DataLocation = datalocation;
	        objpseudo.Left = iceptleft;
	        objpseudo.Top = icepttop;
	        objpseudo.Width = iceptwidth;
	        objpseudo.Height = iceptheight;
	        objpseudo.Value = caption;
	        m_document.Pseudos.Add(objpseudo);
	        m_document.UpdatePseudosToCOM_DLLMethod();
	        Extraction objext;
	        objext = m_document.Template.CreatePseudoExtraction_DLLMethod();
            int nfirstpage;
            int nfirstsidepage;
            int nlastpage;
            int nlastsidepage;
            nfirstpage = m_document.GetDocPage(0, false);
            nfirstsidepage = m_document.GetDocPage(0, true);
            nlastpage = m_document.GetDocPage(m_document.LastSheetIndex - 1, false);
            nlastsidepage = m_document.GetDocPage(m_document.LastSheetIndex - 1, true);

            // When the page being viewed has no explicit definition in the template, then the nominated page in the auto anchor dialgo is not incorporated into the committed description
            // But this is not the only problem, since this situation will only provide a wrong answer if the page in the auto anchor dialog does not agree with the first page of the template, which is the way
            // the void page works in the auto anchor dialog.  So in this fix we normalize the data location currently defined in the extract to the void page status to correct this situation - this will only do any good
            // if the page being viewed is the first page of the document, but this is ok as it will acheive the void page effect if the normalized selection in the auto anchor was the first page of the document
            int npagecount = m_document.Pages.GetSidesCount();
            // Only for a document with one physical page: when the chosen page equals the first
            // page (or first side page), the extraction's matching relative code is kept, or the
            // field's location is used if the extraction holds -100, which needs m_field to be
            // set. Example: existing 0 with datalocation equal to the first page gives 0.
            int npageactualcount = m_document.Pages.Pages.Count;
            if (npageactualcount == 1)
            {
                int nexistingdatalocation = m_document.Template.Extractions[m_extractidx].DataLocation;
                if (datalocation == nfirstpage)
                {
                    if (nexistingdatalocation == -100) datalocation = m_field.DataLocation;
                    else if ((nexistingdatalocation == 0) || (nexistingdatalocation == -1)) datalocation = nexistingdatalocation;
                }
                else if (datalocation == nfirstsidepage)
                {
                    if (nexistingdatalocation == -100) datalocation = m_field.DataLocation;
                    else if ((nexistingdatalocation == -10) || (nexistingdatalocation == -11)) datalocation = nexistingdatalocation;
                }
            }

	        // Page numbers become relative codes, tested in this order so that the first match
	        // wins when pages coincide: first page 0, last page -1, first side page -10, last side
	        // page -11; below the first page or above the last side page becomes -1. Example:
	        // first page 1, last page 3 and datalocation 3 give -1.
	        if (datalocation == nfirstpage) datalocation = 0;
	        else if (datalocation == nlastpage) datalocation = -1;
	        else if (datalocation == nfirstsidepage) datalocation = -10;
	        else if (datalocation == nlastsidepage) datalocation = -11;
	        else if ((datalocation < nfirstpage) || (datalocation > nlastsidepage)) datalocation = -1;
	        objext.DataLocation = datalocation;
	        objext.CaptionSearch = caption;
	        objext.Name = strpseudoname;
	        objext.Region = new Region();
	        objext.Region.Left = left;
	        objext.Region.Top = top;
	        objext.Region.Width = width;
	        objext.Region.Height = height;
	        m_document.Template.PseudoExtractions.Add(objext);
	        // The anchor reference is replaced, not merged, so any earlier anchor is no longer
	        // referenced by this extraction.
	        m_document.Template.Extractions[m_extractidx].AnchorRef = new AnchorRef();
	        m_document.Template.Extractions[m_extractidx].AnchorRef.Name = strpseudoname;
	        m_document.Template.UpdateToCOM_DLLMethod();
	        if(!m_document.ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg))
	        {
		        return(false);
	        }
	        m_document.SetTemplateIsDirty(true);
	        return (true);
        
        }
        /// <summary>
        /// Points this tag's extraction at an existing tag or pseudo by name, or clears the anchor
        /// when the name is empty. Tags are looked up before pseudos, and the stored name is the
        /// found object's own Name. Fails with a message if neither lookup finds anything.
        /// </summary>
        public bool SetAnchor(string name, ref string strerrmsg)
        {
            if (((m_permissions & 1) == 0) || ((m_permissions & 8) == 0) || ((m_permissions & 16) == 0))
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }

            Tag objfound = null;
	        DocumentPseudo objfoundpseudo = null;
            string strfoundname = "";
	        Extraction extractionthis = GetExtraction();
	        if (extractionthis == null)
	        {
		        strerrmsg = "Unable to find extraction to set anchor";
		        return false;
	        }
	        if(name == "")
	        {
		        m_document.Template.Extractions[m_extractidx].AnchorRef = null;
	        }
	        else
	        {
		        objfound = m_document.FindTag(name);
		        if(objfound == null) objfoundpseudo = m_document.FindPseudo(name);
		        if ((objfound == null) && (objfoundpseudo == null))
		        {
			        strerrmsg = "Unable to find anchor";
			        return false;
		        }
		        if(objfound != null)  strfoundname = objfound.Name;
		        else  strfoundname = objfoundpseudo.Name;
		        if(m_document.Template.Extractions[m_extractidx].AnchorRef == null) m_document.Template.Extractions[m_extractidx].AnchorRef = new AnchorRef();
		        m_document.Template.Extractions[m_extractidx].AnchorRef.Name = strfoundname;
	        }
	        // Only the extractions are pushed before re-extracting, and the template is marked
	        // dirty only on success.
	        m_document.Template.UpdateExtractionsToCOM_DLLMethod();
	        if(!m_document.ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg))
	        {
		        return(false);
	        }
	        m_document.SetTemplateIsDirty(true);
	        return (true);
        }
        /// <summary>
        /// Stores the type locally and in the template extraction; tags are pushed before the
        /// template. m_field must be non-null.
        /// </summary>
        public void SetDataType(int value)
        {
            if (((m_permissions & 1) == 0) || ((m_permissions & 8) == 0) || ((m_permissions & 16) == 0))
            {
                  // do not force a readonly check here, this is only triggered by a combobox onselectedvaluechanged event that happens when the combo is populated even for readonly users which would cause a false negative
                return;
            }
            m_datatype = value;
	        int nvalue;
	        // A value equal to the field's type is written to the extraction as -100, so the
	        // extraction inherits again. Example: field type 2 with value 2 stores -100, and value
	        // 100 stores 100.
	        if(value == m_field.DataType) nvalue = -100;
	        else nvalue = value;
	        m_datatype = value;
	        m_document.UpdateTagsToCOM_DLLMethod();
	        m_document.Template.Extractions[m_extractidx].DataType = nvalue;
	        m_document.Template.UpdateToCOM_DLLMethod();
	        m_document.SetTemplateIsDirty(true);
        }
        /// <summary>
        /// Returns -1 for missing permissions, 0 for a pattern the engine rejects, and 1 after
        /// storing. Pattern and mode are handled separately, and each one that equals the field's
        /// value is stored as its inherit marker.
        /// </summary>
        public int SetPattern(string pattern, int patternmode, ref string strerrmsg)
        {
            if (((m_permissions & 1) == 0) || ((m_permissions & 8) == 0) || ((m_permissions & 16) == 0))
            {
                strerrmsg = "You do not have the required permissions";
                return -1;
            }

            // The pattern is passed by ref, so the form left by the engine's validation is the one
            // stored below.
            if (EngineIf.dbcsPatternSpecificationValid(m_document.COMEngine, ref pattern) == false)
            {
                strerrmsg = "Invalid pattern specification";
                return 0;
            }
            if (pattern == m_field.Pattern) m_document.Template.Extractions[m_extractidx].Pattern = "##USE_DEFAULT_PROPERTY##";
            else m_document.Template.Extractions[m_extractidx].Pattern = pattern;
            if (patternmode == m_field.Patternmode) m_document.Template.Extractions[m_extractidx].PatternMode = -100;
            else m_document.Template.Extractions[m_extractidx].PatternMode = patternmode;
            m_document.Template.UpdateToCOM_DLLMethod();
            m_document.SetTemplateIsDirty(true);
            return 1;
        }
    }
}

/*
 * Holds one capture template as plain .NET state and keeps it in step with an engine object
 * reached through EngineIf. Property setters push each changed value to the engine at once when
 * one is attached. The Update*ToCOM methods push whole groups (root fields, extractions, pseudo
 * extractions, line data rules and conditions, table extracts, doc end marks), and the
 * Refresh*FromCOM methods rebuild fields and lists from the engine. Write and Read save and load
 * the template as a line-oriented text file whose line order and version-stamp gates must match on
 * both sides. Engine items are addressed by 1-based index, while the .NET lists are 0-based.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using DbCapCommon;

namespace RalneMex
{
    /// <summary>
    /// Overrides ExtractType from DbCapRemote.TemplateDef. Both constructors create every list
    /// field, so the methods below enumerate and Clear them without null checks; a caller must not
    /// assign null through a list property.
    /// </summary>
    public class Template : DbCapRemote.TemplateDef
    {
        /// <summary>
        /// Replacing the engine here neither copies the current field values into it nor reloads
        /// from it. Call UpdateToCOM_DLLMethod or RefreshFromCOM_DLLMethod afterwards to bring the
        /// two sides together.
        /// </summary>
        public object COMEngine
        {
            get { return m_comengine; }
            set { this.m_comengine = value; }
        }

        /// <summary>
        /// Within this class it is read only by SetDefaults during the engine constructor, so
        /// setting it later changes no field values.
        /// </summary>
        public Profile Profile
        {
            get { return m_profile; }
            set { m_profile = value; }
        }

        private Profile m_profile=null;

       //Indexed Properties

        List<Extraction> m_extractions = null;
        /// <summary>
        /// Hands out the list itself, not a copy, so a caller's edits show up in the next
        /// UpdateExtractionsToCOM_DLLMethod or Write. Those methods enumerate it without a null
        /// check.
        /// </summary>
        public List<Extraction> Extractions
        {
            get { return m_extractions; }
            set { m_extractions = value; }
        }

        /// <summary>
        /// Table extracts in list order; each one is built with a 1-based engine index that must
        /// stay equal to its list position plus one, which SynchronizeComIndexes restores after a
        /// deletion.
        /// </summary>
        List<TableExtract> m_tableextractions = null;


        /// <summary>
        /// Stored as Extraction objects, but exchanged with the engine through the separate pseudo
        /// calls, which carry no pattern, pattern mode or anchor.
        /// </summary>
        List<Extraction> m_pseudoextractions = null;
       public List<Extraction> PseudoExtractions
        {
            get { return m_pseudoextractions; }
            set { m_pseudoextractions = value; }
        }

       /// <summary>
       /// Each rule is three strings, PropagateFrom, PropagateTo and PropagateRows, passed to the
       /// engine and the file without parsing.
       /// </summary>
       List<LineDataRule> m_linedatarules = null;
       public List<LineDataRule> LineDataRules
       {
           get { return m_linedatarules; }
           set { m_linedatarules = value; }
       }

        List<Expression> m_linedataconditions = null;
        /// <summary>
        /// Backs the start condition list: Write labels it LineLevelStartExpr, and the engine side
        /// uses the LineDataCondition calls.
        /// </summary>
        public List<Expression> LineDataHdrConditions
       {
           get { return m_linedataconditions; }
           set { m_linedataconditions = value; }
       }

        /// <summary>
        /// Read fills this only from files stamped 0.931 or later; older files leave it empty.
        /// </summary>
        List<Expression> m_linedataendconditions = null;
        public List<Expression> LineDataEndConditions
       {
           get { return m_linedataendconditions; }
           set { m_linedataendconditions = value; }
       }

        /// <summary>
        /// Has no public property. RefreshLineDataRptConditionsFromCOM_DLLMethod or Read fills it,
        /// and the matching Update method and Write send it out. Files stamped below 0.933 leave it
        /// empty.
        /// </summary>
        List<Expression> m_linedatarptconditions = null;

        public List<TableExtract> TableExtractions
        {
            get { return m_tableextractions; }
            set { m_tableextractions = value; }
        }

        /// <summary>
        /// The engine calls take any number of marks, but Write saves only the first entry and Read
        /// adds at most one.
        /// </summary>
        List<AnchorRef> m_docendmarks = null;
        public List<AnchorRef> DocEndMarks
        {
            get { return m_docendmarks; }
            set { m_docendmarks = value; }
        }

        /// <summary>
        /// Has no public property and takes part in no engine call here; it only travels through
        /// Read and Write, and only files stamped 0.943 or later contain it.
        /// </summary>
        List<LineHeader> m_lineheaders = null;

        //Properties
        string m_templateidentifier = "";
        /// <summary>
        /// Every scalar property below follows the same pattern. The setter stores the value in its
        /// backing field and, when an engine is attached, writes it under one COMtdatafldtype code;
        /// the getter returns only the local field and never asks the engine. With no engine the
        /// value stays local until UpdateRootPropertiesToCOM_DLLMethod runs.
        /// </summary>
        public string TemplateIdentifier
        {
            get { return m_templateidentifier; }
            set
            {
                m_templateidentifier = value;
                if (m_comengine!=null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_NAME, value);
            }
        }

        /// <summary>
        /// Read turns an empty value from the file into "0"; a value set here is passed on as
        /// given, empty included.
        /// </summary>
        string m_templatedisambiguatedid = "";
        public string TemplateDisambiguatedID
        {
            get { return m_templatedisambiguatedid; }
            set
            {
                m_templatedisambiguatedid = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_DISAMBID, value);
            }
        }


        /// <summary>
        /// Kept as text on every path: sent and read back as a string, and saved after the
        /// TemplateIDDatumX: label.
        /// </summary>
        string m_templateiddatumx = "";
        public string TemplateIdDatumX
        {
            get { return m_templateiddatumx; }
            set
            {
                m_templateiddatumx = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_IDDATUMX, value);
            }
        }

        string m_templateiddatumy = "";
        public string TemplateIdDatumY
        {
            get { return m_templateiddatumy; }
            set
            {
                m_templateiddatumy = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_IDDATUMY, value);
            }
        }

        string m_scannerprofile = "";
        public string ScannerProfile
        {
            get { return m_scannerprofile; }
            set
            {
                m_scannerprofile = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_SCANPROF, value);
            }
        }

        string m_dbcaptureprofile = "";
        public string DbCaptureProfile
        {
            get { return m_dbcaptureprofile; }
            set
            {
                m_dbcaptureprofile = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_CAPPROF, value);
            }
        }

        string m_userdata = "";
        public string UserData
        {
            get { return m_userdata; }
            set
            {
                m_userdata = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_USERDATA, value);
            }
        }

        /// <summary>
        /// Sent on its own here, while UpdateRootPropertiesToCOM_DLLMethod sends it together with
        /// UserData through UpdateUserDataToCOM_DLLMethod.
        /// </summary>
        int m_userdataprimary = 0;
        public int UserDataPrimary
        {
            get { return m_userdataprimary; }
            set
            {
                m_userdataprimary = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_UDPRIMARY, value);
            }
        }

        int m_extracttype = 0;
        /// <summary>
        /// Reads return the local copy, which RefreshRootPropertiesFromCOM_DLLMethod reloads from
        /// the engine's CTF_EXTFLAGS field.
        /// </summary>
        public override int ExtractType
        {
            get { return m_extracttype; }
            set
            {
                m_extracttype = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_EXTFLAGS, value);
            }
        }

        int m_disambiguate = 0;
        public int Disambiguate
        {
            get { return m_disambiguate; }
            set
            {
                m_disambiguate = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_DISAMBFLAGS, value);
            }
        }

        string m_version = "";
        public string Version
        {
            get { return m_version; }
            set
            {
                m_version = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_VERSION, value);
            }
        }

        /// <summary>
        /// SetDefaults seeds FlattenDuplex, OCRPages and LineLevel from the Profile before the
        /// engine constructor refreshes from the engine.
        /// </summary>
        int m_flattenduplex = 0;
        //new version - 0.925 from here -----V
        public int FlattenDuplex
        {
            get { return m_flattenduplex; }
            set
            {
                m_flattenduplex = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_FLATTEN, value);
            }
        }

        int m_ocrpages = 0;
        public int OCRPages
        {
            get { return m_ocrpages; }
            set
            {
                m_ocrpages = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_OCRPAGES, value);
            }
        }

        int m_linelevel = 0;
        public int LineLevel
        {
            get { return m_linelevel; }
            set
            {
                m_linelevel = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_LINELEVEL, value);
            }
        }

        /// <summary>
        /// DocEndMarkInclusive, DocEndMarkSideMode and ExpectedAttachments are loaded only from
        /// files stamped 0.927 or later, and the engine constructor first seeds them from the
        /// Profile.
        /// </summary>
        int m_docendmarkinclusive = 0;
        public int DocEndMarkInclusive
        {
            get { return m_docendmarkinclusive; }
            set
            {
                m_docendmarkinclusive = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_DOCENDMARKINCLUDE, value);
            }
        }

        int m_docendmarksidemode = 0;
        public int DocEndMarkSideMode
        {
            get { return m_docendmarksidemode; }
            set
            {
                m_docendmarksidemode = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_DOCENDMARKSIDEMODE, value);
            }
        }

        /// <summary>
        /// Exchanged with the engine by the root update and refresh methods as text under
        /// CTF_LDVERTALIGNTOL.
        /// </summary>
        string m_linedatavertaligntol = "";
        public string LineDataVertAlignTol
        {
            get { return m_linedatavertaligntol; }
            set
            {
                m_linedatavertaligntol = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_LDVERTALIGNTOL, value);
            }
        }

        string m_username = "";
        public string UserName
        {
            get { return m_username; }
            set
            {
                m_username = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_USERNAME, value);
            }
        }

        /// <summary>
        /// Stored as free text; nothing here parses or formats a time, and Read loads it only from
        /// files stamped 0.937 or later.
        /// </summary>
        string m_timelastmodified = "";
        public string TimeLastModified
        {
            get { return m_timelastmodified; }
            set
            {
                m_timelastmodified = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_LASTMOD, m_timelastmodified);
            }
        }

        int m_expectedattachments = 0;
        public int ExpectedAttachments
        {
            get { return m_expectedattachments; }
            set
            {
                m_expectedattachments = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_EXPECTEDATTACHMENTS, value);
            }
        }

        /// <summary>
        /// Read loads it for every accepted version; Write places it right after the line level
        /// rules.
        /// </summary>
        int m_linedatapartition = 0;
        public int LineDataPartition
        {
            get { return m_linedatapartition; }
            set
            {
                m_linedatapartition = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_LDPARTITION, value);
            }
        }

        /// <summary>
        /// Discard start and end are loaded together, and only from files stamped 0.932 or later.
        /// </summary>
        int m_linedatadiscardstart = 0;
        public int LineDataDiscardStart
        {
            get { return m_linedatadiscardstart; }
            set
            {
                m_linedatadiscardstart = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_LDDISCARDSTART, value);
            }
        }

        int m_linedatadiscardend = 0;
        public int LineDataDiscardEnd
        {
            get { return m_linedatadiscardend; }
            set
            {
                m_linedatadiscardend = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_LDDISCARDEND, value);
            }
        }

        /// <summary>
        /// Kept as a string. Read loads it only from 0.934 on, after the entity space value (which
        /// needs 0.935), matching Write's order of entity first, then row.
        /// </summary>
        string m_linedatarowspacemax = "";
        public string LineDataRowSpaceMax
        {
            get { return m_linedatarowspacemax; }
            set
            {
                m_linedatarowspacemax = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_LDROWSPACEMAX, value);
            }
        }

        /// <summary>
        /// Sent and fetched under the CTF_LDSPACEMAX code.
        /// </summary>
        string m_linedataentityspacemax = "";
        public string LineDataEntitySpaceMax
        {
            get { return m_linedataentityspacemax; }
            set
            {
                m_linedataentityspacemax = value;
                if (m_comengine != null)
                    EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_LDSPACEMAX, value);
            }
        }

        /// <summary>
        /// Opaque handle passed as the first argument of each EngineIf call. Null means detached:
        /// the setters and the group Update and Refresh methods then touch only local state.
        /// </summary>
        object m_comengine=null;

        /// <summary>
        /// Creates a detached template with empty lists and the field initial values. No Profile
        /// defaults are applied, and nothing is loaded until Read runs or an engine is attached and
        /// refreshed.
        /// </summary>
        public Template()
        {
            m_extractions = new List<Extraction>();
            m_tableextractions = new List<TableExtract>();
            m_pseudoextractions = new List<Extraction>();
            m_linedatarules = new List<LineDataRule>();
            m_linedataconditions = new List<Expression>();
            m_linedataendconditions = new List<Expression>();
            m_linedatarptconditions = new List<Expression>();
            m_tableextractions = new List<TableExtract>();
            m_docendmarks = new List<AnchorRef>();
            m_lineheaders = new List<LineHeader>();
        }

        /// <summary>
        /// Order matters: SetDefaults copies Profile values into the fields first, then
        /// COMToDotNetCreate reloads from the engine. With a non-null engine the root refresh
        /// overwrites every root field, Profile values included, so those defaults stand only when
        /// comengine is null. A null profile skips the defaults.
        /// </summary>
        public Template(Object comengine, Profile profile)
        {
            m_extractions = new List<Extraction>();
            m_tableextractions = new List<TableExtract>();
            m_pseudoextractions = new List<Extraction>();
            m_linedatarules = new List<LineDataRule>();
            m_linedataconditions = new List<Expression>();
            m_linedataendconditions = new List<Expression>();
            m_linedatarptconditions = new List<Expression>();
            m_docendmarks = new List<AnchorRef>();
            m_lineheaders = new List<LineHeader>();
            m_comengine = comengine;
            m_profile = profile;
            SetDefaults();
            COMToDotNetCreate();
        }

        /// <summary>
        /// Writes the backing fields directly rather than through the setters, so no engine call is
        /// made. Note that the Profile's OCRAllPages feeds OCRPages.
        /// </summary>
        void SetDefaults()
        {
            if (m_profile != null)
            {
                m_docendmarkinclusive = m_profile.DocEndMarkInclusive;
                m_docendmarksidemode = m_profile.DocEndMarkSideMode;
                m_expectedattachments = m_profile.ExpectedAttachments;
                m_flattenduplex = m_profile.FlattenDuplex;
                m_ocrpages = m_profile.OCRAllPages;
                m_linelevel = m_profile.LineLevel;
                m_linedatarowspacemax = m_profile.LineDataRowSpaceMax;
                m_linedataentityspacemax = m_profile.LineDataEntitySpaceMax;
            }
        }

        /// <summary>
        /// Each refresh returns at once when there is no engine, so on a detached template this
        /// changes nothing.
        /// </summary>
        void COMToDotNetCreate()
        {
            RefreshRootPropertiesFromCOM_DLLMethod();
            RefreshExtractionsFromCOM_DLLMethod();
            RefreshPseudoExtractionsFromCOM_DLLMethod();
            RefreshLineDataRulesFromCOM_DLLMethod();
            RefreshDocEndMarksFromCOM_DLLMethod();
            RefreshLineDataConditionsFromCOM_DLLMethod();
            RefreshLineDataEndConditionsFromCOM_DLLMethod();
            RefreshLineDataRptConditionsFromCOM_DLLMethod();
            RefreshTableExtractsFromCOM_DLLMethod();
        }

        /// <summary>
        /// Pushes the whole template: root fields first, then each list group. Each group call
        /// begins with that group's engine init call and then re-adds every entry from the current
        /// .NET list in list order.
        /// </summary>
        public void UpdateToCOM_DLLMethod()
        {
            UpdateRootPropertiesToCOM_DLLMethod();
            UpdateExtractionsToCOM_DLLMethod();
            UpdatePseudoExtractionsToCOM_DLLMethod();
            UpdateLineDataRulesToCOM_DLLMethod();
            UpdateLineDataConditionsToCOM_DLLMethod();
            UpdateLineDataEndConditionsToCOM_DLLMethod();
            UpdateLineDataRptConditionsToCOM_DLLMethod();
            UpdateTableExtractsToCOM_DLLMethod();
            UpdateDocEndMarksToCOM_DLLMethod();
        }


        /// <summary>
        /// comid starts at 1 and rises with each COMCreateExtraction, so list entry n-1 is filled
        /// as engine extraction n. With an empty list only the init call is made.
        /// </summary>
        public void UpdateExtractionsToCOM_DLLMethod()
        {
            if (m_comengine == null)
                return;
            EngineIf.COMInitExtractions(m_comengine);
            int comid = 1;
            foreach (Extraction e in m_extractions)
            {
                EngineIf.COMCreateExtraction(m_comengine);
                UpdateExtractionToCOM_DLLMethod(e, comid);
                comid++;
            }
        }


        /// <summary>
        /// Writes the eight scalar fields at engine index comextridx (1-based), then the zone and
        /// the anchor only when present. A null Region or AnchorRef means no zone or anchor call is
        /// made at all.
        /// </summary>
        public void UpdateExtractionToCOM_DLLMethod(Extraction objextraction, int comextridx)
        {
            if (m_comengine == null)
                return;
 
            EngineIf.COMSetExtractString(m_comengine, comextridx, (int)COMextractionfldtype.CFD_FIELDNAME, objextraction.Name);
            EngineIf.COMSetExtractInt(m_comengine, comextridx, (int)COMextractionfldtype.CFD_LOCATION, objextraction.DataLocation);
            EngineIf.COMSetExtractInt(m_comengine, comextridx, (int)COMextractionfldtype.CFD_TYPE, objextraction.DataType);
            EngineIf.COMSetExtractString(m_comengine, comextridx, (int)COMextractionfldtype.CFD_CAPTIONSEARCH, objextraction.CaptionSearch);
            EngineIf.COMSetExtractInt(m_comengine, comextridx, (int)COMextractionfldtype.CFD_CATEGORY, objextraction.Catagory);
            EngineIf.COMSetExtractInt(m_comengine, comextridx, (int)COMextractionfldtype.CFD_AUTOTEMPLATE, objextraction.AutoTemplate);
            EngineIf.COMSetExtractString(m_comengine, comextridx, (int)COMextractionfldtype.CFD_PATTERN, objextraction.Pattern);
            EngineIf.COMSetExtractInt(m_comengine, comextridx, (int)COMextractionfldtype.CFD_PATTERNMODE, objextraction.PatternMode);

            // The engine takes the zone as four strings, so the integer coordinates go through
            // ToString; for example, Left 120 is sent as "120". RefreshExtractionFromCOM_DLLMethod
            // parses them back with Int32.TryParse.
            if (objextraction.Region != null)
            {
                EngineIf.COMSetExtractZoneData(m_comengine, comextridx, objextraction.Region.Left.ToString(),
                    objextraction.Region.Top.ToString(), objextraction.Region.Width.ToString(),
                   objextraction.Region.Height.ToString());
            }

            if (objextraction.AnchorRef != null)
            {
                EngineIf.COMSetExtractAnchorData(m_comengine, comextridx, objextraction.AnchorRef.Name,
                    objextraction.AnchorRef.XOffset, objextraction.AnchorRef.YOffset);
            }
        }

        /// <summary>
        /// Uses the same 1-based create-then-fill sequence as regular extractions, filled inline
        /// through the pseudo calls. These carry name, location, type, caption search, category,
        /// auto template and an optional zone only.
        /// </summary>
        public void UpdatePseudoExtractionsToCOM_DLLMethod()
        {
            int comid = 1;

            if (m_comengine == null)
                return;
            EngineIf.COMInitTemplatePseudos(m_comengine);
            foreach (Extraction e in m_pseudoextractions)
            {
                EngineIf.COMCreateTemplatePseudo(m_comengine);
                EngineIf.COMSetTemplatePseudoString(m_comengine, comid, (int)COMpseudofldtype.CPF_FIELDNAME, e.Name);
                EngineIf.COMSetTemplatePseudoInt(m_comengine, comid, (int)COMpseudofldtype.CPF_LOCATION, e.DataLocation);
                EngineIf.COMSetTemplatePseudoInt(m_comengine, comid, (int)COMpseudofldtype.CPF_TYPE, e.DataType);
                EngineIf.COMSetTemplatePseudoString(m_comengine, comid, (int)COMpseudofldtype.CPF_CAPTIONSEARCH, e.CaptionSearch);
                EngineIf.COMSetTemplatePseudoInt(m_comengine, comid, (int)COMpseudofldtype.CPF_CATEGORY, e.Catagory);
                EngineIf.COMSetTemplatePseudoInt(m_comengine, comid, (int)COMpseudofldtype.CPF_AUTOTEMPLATE, e.AutoTemplate);
                if (e.Region != null)
                {
                    EngineIf.COMSetTemplatePseudoZoneData(m_comengine, comid, e.Region.Left.ToString(), e.Region.Top.ToString(),
                        e.Region.Width.ToString(), e.Region.Height.ToString());
                }
                comid++;
            }
        }
        /// <summary>
        /// Each Expression becomes one add call carrying name, operation and value, issued in list
        /// order; no index is passed.
        /// </summary>
        public void UpdateLineDataEndConditionsToCOM_DLLMethod()
        {
            if (m_comengine == null)
                return;
            EngineIf.COMInitLineDataEndConditions(m_comengine);
            foreach (Expression e in m_linedataendconditions)
            {
                EngineIf.COMAddLineDataEndCondition(m_comengine, e.Name, e.Operation, e.Value);
            }
        }

        public void UpdateLineDataRptConditionsToCOM_DLLMethod()
        {
            if (m_comengine == null)
                return;

            EngineIf.COMInitLineDataRptConditions(m_comengine);
            foreach (Expression e in m_linedatarptconditions)
            {
                EngineIf.COMAddLineDataRptCondition(m_comengine, e.Name, e.Operation, e.Value);
            }
        }

        /// <summary>
        /// Start conditions go through the LineDataCondition calls; LineDataHdrConditions is the
        /// list behind them.
        /// </summary>
        public void UpdateLineDataConditionsToCOM_DLLMethod()
        {
            if (m_comengine == null)
                return;

            EngineIf.COMInitLineDataConditions(m_comengine);
            foreach(Expression e in m_linedataconditions)
            {
                EngineIf.COMAddLineDataCondition(m_comengine, e.Name, e.Operation, e.Value);
            }
        }

        /// <summary>
        /// Each rule's three strings go to the engine as they are, one add call per rule in list
        /// order.
        /// </summary>
        public void UpdateLineDataRulesToCOM_DLLMethod()
        {
            if (m_comengine == null)
                return;

            EngineIf.COMInitLineDataRules(m_comengine);
            foreach (LineDataRule r in m_linedatarules)
            {
                EngineIf.COMAddLineDataRuleData(m_comengine, r.PropagateFrom, r.PropagateTo, r.PropagateRows);
            }
        }

        /// <summary>
        /// Sends every mark in the list, whereas Write keeps only the first.
        /// </summary>
        public void UpdateDocEndMarksToCOM_DLLMethod()
        {
            if (m_comengine == null)
                return;

            EngineIf.COMInitTemplateDocEndMarks(m_comengine);
            foreach (AnchorRef a in m_docendmarks)
            {
                EngineIf.COMAddTemplateDocEndMark(m_comengine, a.Name, a.XOffset, a.YOffset);
            }
        }

        /// <summary>
        /// After each COMCreateTableExtraction, the TableExtract writes itself through its own
        /// UpdateToCOM_DLLMethod with no index passed from here. Each table was built with its
        /// 1-based position (see RefreshTableExtractsFromCOM_DLLMethod and Read), and
        /// DeleteTableExtract renumbers the tables through SynchronizeComIndexes.
        /// </summary>
        public void UpdateTableExtractsToCOM_DLLMethod()
        {
            if (m_comengine == null)
                return;

            EngineIf.COMInitTableExtractions(m_comengine);
            foreach(TableExtract t in m_tableextractions)
            {
                EngineIf.COMCreateTableExtraction(m_comengine);
                t.UpdateToCOM_DLLMethod();
            }
        }

        /// <summary>
        /// Removes by reference; an object not in the list is simply not removed, but renumbering
        /// still runs. Renumbering is needed because every table after the removed one moves down a
        /// position. The engine is not touched until UpdateTableExtractsToCOM_DLLMethod rebuilds
        /// it.
        /// </summary>
        public void DeleteTableExtract(TableExtract objtableextract)
        {
            m_tableextractions.Remove(objtableextract);
            SynchronizeComIndexes();
        }

        /// <summary>
        /// Assigns 1-based indexes in list order. With tables A, B and C and B deleted, A keeps 1
        /// and C goes from 3 to 2.
        /// </summary>
        void SynchronizeComIndexes()
        {
            int i = 0;
            foreach (TableExtract t in m_tableextractions)
            {
                t.ComTableExtractIdx = i+1;
                i++;
            }
        }

        /// <summary>
        /// Sends the user data text and its primary flag together. The local fields are not changed
        /// here, so passed values that differ from UserData and UserDataPrimary exist only in the
        /// engine until the next refresh.
        /// </summary>
        public void UpdateUserDataToCOM_DLLMethod(string userdatavalue, int unserdataprimary)
        {
            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_USERDATA, userdatavalue);
            EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_UDPRIMARY, unserdataprimary);
        }

        /// <summary>
        /// Sends all 25 root fields from the backing fields, using the same codes that
        /// RefreshRootPropertiesFromCOM_DLLMethod reads.
        /// </summary>
        public void UpdateRootPropertiesToCOM_DLLMethod()
        {
            if (m_comengine == null)
                return;

            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_NAME, m_templateidentifier);
            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_DISAMBID, m_templatedisambiguatedid);
            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_IDDATUMX, m_templateiddatumx);
            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_IDDATUMY, m_templateiddatumy);
            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_SCANPROF, m_scannerprofile);
            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_CAPPROF, m_dbcaptureprofile);
            UpdateUserDataToCOM_DLLMethod(m_userdata, m_userdataprimary);
            EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_EXTFLAGS, m_extracttype);
            EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_DISAMBFLAGS, m_disambiguate);
            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_VERSION, m_version);
            EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_FLATTEN, m_flattenduplex);
            EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_OCRPAGES, m_ocrpages);
            EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_LINELEVEL, m_linelevel);
            EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_DOCENDMARKINCLUDE, m_docendmarkinclusive);
            EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_DOCENDMARKSIDEMODE, m_docendmarksidemode);
            EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_EXPECTEDATTACHMENTS, m_expectedattachments);
            EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_LDPARTITION, m_linedatapartition);
            EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_LDDISCARDSTART, m_linedatadiscardstart);
            EngineIf.COMSetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_LDDISCARDEND, m_linedatadiscardend);
            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_LDROWSPACEMAX, m_linedatarowspacemax);
            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_LDSPACEMAX, m_linedataentityspacemax);
            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_LDVERTALIGNTOL, m_linedatavertaligntol);
            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_USERNAME, m_username);
            EngineIf.COMSetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_LASTMOD, m_timelastmodified);
        }

        /// <summary>
        /// Returns a blank Extraction that is not added to PseudoExtractions; the caller adds it,
        /// and GetPseudoExtractionName can supply an unused PSEUDOn name.
        /// </summary>
        public Extraction CreatePseudoExtraction_DLLMethod()
        {
            return new Extraction();
        }

        /// <summary>
        /// Rebuilds every group from the engine. Each list refresh clears its list first, so
        /// entries added locally but not yet pushed with UpdateToCOM_DLLMethod are dropped. Without
        /// an engine nothing changes.
        /// </summary>
        public void RefreshFromCOM_DLLMethod()
        {
            RefreshRootPropertiesFromCOM_DLLMethod();
            RefreshExtractionsFromCOM_DLLMethod();
            RefreshPseudoExtractionsFromCOM_DLLMethod();
            RefreshLineDataRulesFromCOM_DLLMethod();
            RefreshLineDataConditionsFromCOM_DLLMethod();
            RefreshLineDataEndConditionsFromCOM_DLLMethod();
            RefreshLineDataRptConditionsFromCOM_DLLMethod();
            RefreshDocEndMarksFromCOM_DLLMethod();
            RefreshTableExtractsFromCOM_DLLMethod();
        }

        /// <summary>
        /// Assigns backing fields directly, bypassing the setters, so nothing is written back to
        /// the engine while reading.
        /// </summary>
        public void RefreshRootPropertiesFromCOM_DLLMethod()
        {
            if (m_comengine == null)
                return;

            m_templateidentifier = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_NAME);
            m_templatedisambiguatedid = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_DISAMBID);
            m_templateiddatumx = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_IDDATUMX);
            m_templateiddatumy = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_IDDATUMY);
            m_scannerprofile = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_SCANPROF);
            m_dbcaptureprofile = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_CAPPROF);
            m_userdata = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_USERDATA);
            m_userdataprimary = EngineIf.COMGetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_UDPRIMARY);
            m_extracttype = EngineIf.COMGetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_EXTFLAGS);
            m_disambiguate = EngineIf.COMGetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_DISAMBFLAGS);
            m_version = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_VERSION);
            m_flattenduplex = EngineIf.COMGetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_FLATTEN);
            m_ocrpages = EngineIf.COMGetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_OCRPAGES);
            m_linelevel = EngineIf.COMGetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_LINELEVEL);
            m_docendmarkinclusive = EngineIf.COMGetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_DOCENDMARKINCLUDE);
            m_docendmarksidemode = EngineIf.COMGetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_DOCENDMARKSIDEMODE);
            m_expectedattachments = EngineIf.COMGetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_EXPECTEDATTACHMENTS);
            m_linedatapartition = EngineIf.COMGetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_LDPARTITION);
            m_linedatadiscardstart = EngineIf.COMGetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_LDDISCARDSTART);
            m_linedatadiscardend = EngineIf.COMGetTemplateDataInt(m_comengine, (int)COMtdatafldtype.CTF_LDDISCARDEND);
            m_linedatarowspacemax = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_LDROWSPACEMAX);
            m_linedataentityspacemax = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_LDSPACEMAX);
            m_linedatavertaligntol = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_LDVERTALIGNTOL);
            m_username = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_USERNAME);
            m_timelastmodified = EngineIf.COMGetTemplateDataString(m_comengine, (int)COMtdatafldtype.CTF_LASTMOD);
        }

        /// <summary>
        /// Discards the current list and builds new Extraction objects for engine indexes 1 through
        /// COMGetNumExtractions. A count of 0 or less leaves the list empty, and objects a caller
        /// still holds from the old list are no longer part of the template.
        /// </summary>
        public void RefreshExtractionsFromCOM_DLLMethod()
        {
            if (m_comengine == null)
                return;

            int numextractions = 0;
            m_extractions.Clear();

            
            numextractions = EngineIf.COMGetNumExtractions(m_comengine);
            for (int i = 1; i <= numextractions; i++)
            {
                Extraction e = new Extraction();
                RefreshExtractionFromCOM_DLLMethod(e,i);
                m_extractions.Add(e);
            }
        }
        /// <summary>
        /// Fills an existing object in place from engine index comextridx, which is 1-based.
        /// </summary>
        public void RefreshExtractionFromCOM_DLLMethod(Extraction objextraction, int comextridx)
        {
            bool bret = false;
            int iret = 0;
            if (m_comengine == null)
                return;

            objextraction.Name = EngineIf.COMGetExtractString(m_comengine, comextridx, (int)COMextractionfldtype.CFD_FIELDNAME);
            objextraction.DataLocation = EngineIf.COMGetExtractInt(m_comengine, comextridx, (int)COMextractionfldtype.CFD_LOCATION);
            objextraction.DataType = EngineIf.COMGetExtractInt(m_comengine, comextridx, (int)COMextractionfldtype.CFD_TYPE);
            objextraction.CaptionSearch = EngineIf.COMGetExtractString(m_comengine, comextridx, (int)COMextractionfldtype.CFD_CAPTIONSEARCH);
            objextraction.Catagory = EngineIf.COMGetExtractInt(m_comengine, comextridx, (int)COMextractionfldtype.CFD_CATEGORY);
            objextraction.AutoTemplate = EngineIf.COMGetExtractInt(m_comengine, comextridx, (int)COMextractionfldtype.CFD_AUTOTEMPLATE);
            objextraction.Pattern = EngineIf.COMGetExtractString(m_comengine, comextridx, (int)COMextractionfldtype.CFD_PATTERN);
            objextraction.PatternMode = EngineIf.COMGetExtractInt(m_comengine, comextridx, (int)COMextractionfldtype.CFD_PATTERNMODE);

            // Region and AnchorRef are cleared first, so an entry with no zone or anchor data in
            // the engine ends up with null there instead of keeping earlier values.
            objextraction.AnchorRef = null;
            objextraction.Region = null;
            String left = "";
            String top = "";
            String width = "";
            String height = "";
            // Each coordinate is parsed on its own, and a text that is not an integer leaves that
            // coordinate at the new Region's default. For example, "10", "20", "x", "40" sets Left
            // 10, Top 20 and Height 40, and Width is not assigned.
            if (EngineIf.COMGetExtractZoneData(m_comengine, comextridx, ref left, ref top, ref width, ref height))
            {
                objextraction.Region = new Region();
                bret = Int32.TryParse(left, out iret);
                if (bret) objextraction.Region.Left = iret;
                bret = Int32.TryParse(top, out iret);
                if (bret) objextraction.Region.Top = iret;
                bret = Int32.TryParse(width, out iret);
                if (bret) objextraction.Region.Width = iret;
                bret = Int32.TryParse(height, out iret);
                if (bret) objextraction.Region.Height = iret;
            }

            String anchorname = "";
            int anchorxoffset = 0;
            int anchoryoffset = 0;
            // An AnchorRef with the returned name and two integer offsets is created only when the
            // call returns true.
            if (EngineIf.COMGetExtractAnchorData(m_comengine, comextridx, ref anchorname, ref anchorxoffset, ref anchoryoffset))
            {
                objextraction.AnchorRef = new AnchorRef();
                objextraction.AnchorRef.Name = anchorname;
                objextraction.AnchorRef.XOffset = anchorxoffset;
                objextraction.AnchorRef.YOffset = anchoryoffset;
            }

        }

        /// <summary>
        /// Builds pseudo extractions for indexes 1 through the engine count. Pattern, pattern mode
        /// and anchor are not read for them, and zone strings are parsed the same way as for
        /// regular extractions.
        /// </summary>
        public void RefreshPseudoExtractionsFromCOM_DLLMethod()
        {
            int numpseudos = 0;
            if (m_comengine == null)
                return;
            m_pseudoextractions.Clear();

            numpseudos = EngineIf.COMGetNumTemplatePseudos(m_comengine);
            for (int i = 1; i <= numpseudos; i++)
            {
                Extraction e = new Extraction();
                e.Name = EngineIf.COMGetTemplatePseudoString(m_comengine, i, (int)COMpseudofldtype.CPF_FIELDNAME);
                e.DataLocation = EngineIf.COMGetTemplatePseudoInt(m_comengine, i, (int)COMpseudofldtype.CPF_LOCATION);
                e.DataType = EngineIf.COMGetTemplatePseudoInt(m_comengine, i, (int)COMpseudofldtype.CPF_TYPE);
                e.CaptionSearch = EngineIf.COMGetTemplatePseudoString(m_comengine, i, (int)COMpseudofldtype.CPF_CAPTIONSEARCH);
                e.Catagory = EngineIf.COMGetTemplatePseudoInt(m_comengine, i, (int)COMpseudofldtype.CPF_CATEGORY);
                e.AutoTemplate = EngineIf.COMGetTemplatePseudoInt(m_comengine, i, (int)COMpseudofldtype.CPF_AUTOTEMPLATE);
                String left = "";
                String top = "";
                String width = "";
                String height = "";
                bool bret = false;
                int iret = 0;
                if (EngineIf.COMGetTemplatePseudoZoneData(m_comengine, i, ref left, ref top, ref width, ref height))
                {
                    e.Region = new Region();
                    bret = Int32.TryParse(left, out iret);
                    if (bret) e.Region.Left = iret;
                    bret = Int32.TryParse(top, out iret);
                    if (bret) e.Region.Top = iret;
                    bret = Int32.TryParse(width, out iret);
                    if (bret) e.Region.Width = iret;
                    bret = Int32.TryParse(height, out iret);
                    if (bret) e.Region.Height = iret;
                }
                m_pseudoextractions.Add(e);
            }
        }

        /// <summary>
        /// Rebuilt from engine indexes 1 through the count, with each rule's three strings taken as
        /// returned.
        /// </summary>
        public void RefreshLineDataRulesFromCOM_DLLMethod()
        {
            int numlinedatarules = 0;
            if (m_comengine == null)
                return;

            m_linedatarules.Clear();

            numlinedatarules = EngineIf.COMGetNumLineDataRules(m_comengine);
            for (int i = 1; i <= numlinedatarules; i++)
            {
                String strpropagatefrom = "";
                String strpropagateto = "";
                String strpropagaterows = "";
                LineDataRule r = new LineDataRule();
                EngineIf.COMGetLineDataRuleData(m_comengine, i, ref strpropagatefrom, ref strpropagateto, ref strpropagaterows);
                r.PropagateFrom = strpropagatefrom;
                r.PropagateTo = strpropagateto;
                r.PropagateRows = strpropagaterows;
                m_linedatarules.Add(r);
            }
        }

        /// <summary>
        /// Loads every engine mark in engine index order into fresh AnchorRef objects.
        /// </summary>
        public void RefreshDocEndMarksFromCOM_DLLMethod()
        {
            int numparms = 0;
            if (m_comengine == null)
                return;

            m_docendmarks.Clear();
            numparms = EngineIf.COMGetNumTemplateDocEndMarks(m_comengine);
            for (int i = 1; i <= numparms; i++)
            {
                string anchorname = "";
                int xoffset = 0;
                int yoffset = 0;
                AnchorRef a = new AnchorRef();
                EngineIf.COMGetTemplateDocEndMarks(m_comengine, i, ref anchorname, ref xoffset, ref yoffset);
                a.Name = anchorname;
                a.XOffset = xoffset;
                a.YOffset = yoffset;
                m_docendmarks.Add(a);
            }

        }

        /// <summary>
        /// The three condition refreshes share one shape: clear the list, then read name, operation
        /// and value for indexes 1 through the engine count into new Expression objects.
        /// </summary>
        public void RefreshLineDataRptConditionsFromCOM_DLLMethod()
        {
            int numparms = 0;
            if (m_comengine == null)
                return;

            m_linedatarptconditions.Clear();
            numparms = EngineIf.COMGetNumLineDataRptConditions(m_comengine);
            for (int i = 1; i <= numparms; i++)
            {
                string name = "";
                string op = "";
                string value = "";
                Expression e = new Expression();
                EngineIf.COMGetLineDataRptCondition(m_comengine, i, ref name, ref op, ref value);
                e.Name = name;
                e.Operation = op;
                e.Value = value;
                m_linedatarptconditions.Add(e);
            }
        }

        public void RefreshLineDataEndConditionsFromCOM_DLLMethod()
        {
            int numparms = 0;
            if (m_comengine == null)
                return;

            m_linedataendconditions.Clear();

            numparms = EngineIf.COMGetNumLineDataEndConditions(m_comengine);
            for (int i = 1; i <= numparms; i++)
            {
                string name = "";
                string op = "";
                string value = "";
                Expression e = new Expression();
                EngineIf.COMGetLineDataEndCondition(m_comengine, i, ref name, ref op, ref value);
                e.Name = name;
                e.Operation = op;
                e.Value = value;
                m_linedataendconditions.Add(e);
            }

        }

        public void RefreshLineDataConditionsFromCOM_DLLMethod()
        {
            int numparms = 0;
            if (m_comengine == null)
                return;

            m_linedataconditions.Clear();

            numparms = EngineIf.COMGetNumLineDataConditions(m_comengine);
            for (int i = 1; i <= numparms; i++)
            {
                string name = "";
                string op = "";
                string value = "";
                Expression e = new Expression();
                EngineIf.COMGetLineDataCondition(m_comengine, i, ref name, ref op, ref value);
                e.Name = name;
                e.Operation = op;
                e.Value = value;
                m_linedataconditions.Add(e);
            }

        }

        /// <summary>
        /// Each TableExtract is built with this template and its 1-based engine index i before it
        /// loads its own data, so it sits at list index i-1, as SynchronizeComIndexes expects.
        /// </summary>
        public void RefreshTableExtractsFromCOM_DLLMethod()
        {
            int numtableextracts = 0;
            if (m_comengine == null)
                return;

            m_tableextractions.Clear();

            numtableextracts = EngineIf.COMGetNumTableExtractions(m_comengine);
            for (int i = 1; i <= numtableextracts; i++)
            {
                TableExtract t = new TableExtract(this,i);
                t.RefreshFromCOM_DLLMethod();
                m_tableextractions.Add(t);
            }
        }


        /// <summary>
        /// Compares names without regard to case through ToUpper and returns the first match. idx
        /// comes back as the 0-based position of the match, or as the list count when nothing
        /// matches. name and every entry's Name must be non-null, since ToUpper is called on both.
        /// </summary>
        public Extraction FindPseudoExtraction(string name, ref int idx)
        {
            idx = 0;
            foreach(Extraction e in m_pseudoextractions)
            {
                if (e.Name.ToUpper() == name.ToUpper())
                {
                    return e;
                }
                idx++;
            }
            return null;
        }

        /// <summary>
        /// Finds the largest n among names of the form PSEUDOn (prefix in any case, n a parsable
        /// integer) and returns PSEUDO followed by n+1. With PSEUDO3, pseudo10 and PSEUDOX the
        /// maximum is 10 and the result is PSEUDO11; an empty list or no numbered names gives
        /// PSEUDO1. A name of exactly PSEUDO fails the length test and is skipped.
        /// </summary>
        public string GetPseudoExtractionName()
        {
            int maxpseudonum=0;
            string pseudonum;
            int ipseudonum;
            foreach (Extraction e in m_pseudoextractions)
            {
                if (e.Name.Length > 6)
                {
                    if (e.Name.Substring(0, 6).ToUpper() == "PSEUDO")
                    {
                        pseudonum = e.Name.Substring(6);
                        ipseudonum = 0;
                        if (Int32.TryParse(pseudonum, out ipseudonum))
                            if (ipseudonum > maxpseudonum)
                                maxpseudonum = ipseudonum;
                    }
                }
            }
            maxpseudonum++;
            return "PSEUDO" + maxpseudonum.ToString();
        }

        /// <summary>
        /// Writes a fixed sequence of lines that Read consumes in the same order, starting with the
        /// stamp ver0.945. The next four values carry no label, and most later lines are a label, a
        /// colon and the value. Each list is preceded by a count line so Read knows how many
        /// entries follow. Any exception is caught, its message goes to strerrmsg and false is
        /// returned; finally closes the writer in both cases.
        /// </summary>
        public bool Write(String filename, ref string strerrmsg)
        {
            StreamWriter sw = null;
            try
            {
                // Overwrites any existing file (append is false) and uses Encoding.Default, the
                // same encoding Read opens with.
                sw = new StreamWriter(filename, false, Encoding.Default);
                sw.WriteLine("ver0.945");//fileversion marker
                sw.WriteLine(m_templateidentifier);
                sw.WriteLine(m_templatedisambiguatedid);
                sw.WriteLine(m_scannerprofile);
                sw.WriteLine(m_dbcaptureprofile);
                sw.WriteLine("TemplateIDDatumX:" + m_templateiddatumx);
                sw.WriteLine("TemplateIDDatumY:" + m_templateiddatumy);
                sw.WriteLine("UserData:" + m_userdata);
                sw.WriteLine("UserDataPrimary:" + m_userdataprimary);
                sw.WriteLine("ExtractType:" + m_extracttype);
                sw.WriteLine("Disambiguate:" + m_disambiguate);
                sw.WriteLine("LineLevel:" + m_linelevel);
                sw.WriteLine("OCRAllPages:" + m_ocrpages);
                sw.WriteLine("FlattenDuplex:" + m_flattenduplex);
                // Only the first doc end mark is saved, as name:x:y after the label. With no marks
                // the label is written with an empty value, and ReadAnchor then returns 0 and adds
                // nothing.
                string strdocendmark = "";
                if (m_docendmarks.Count > 0)
                    strdocendmark = m_docendmarks[0].Name + ":" + m_docendmarks[0].XOffset + ":" + m_docendmarks[0].YOffset;
                sw.WriteLine("DocEndMark:" + strdocendmark);
                sw.WriteLine("DocEndMarkInclusive:" + m_docendmarkinclusive);
                sw.WriteLine("DocEndMarkSideMode:" + m_docendmarksidemode);
                sw.WriteLine("ExpectedAttachments:" + m_expectedattachments);
                sw.WriteLine("User:" + m_username);
                sw.WriteLine("LastModified:" + m_timelastmodified);

                // The field count comes first, then each extraction's block, with fields numbered
                // from 1 by WriteExtraction.
                sw.WriteLine("FieldCount:" + m_extractions.Count);
                for (int i = 0; i < m_extractions.Count; i++)
                {
                    WriteExtraction(sw, m_extractions[i], i);
                }
           

                // Pseudo fields reuse FieldN labels numbered from 1 again; Read keeps them apart
                // by reading them after the PseudoFieldCount line.
                sw.WriteLine("PseudoFieldCount:" + m_pseudoextractions.Count);
                for (int i = 0; i < m_pseudoextractions.Count; i++)
                {
                    WritePseudoExtraction(sw, m_pseudoextractions[i], i);
                }
                
                sw.WriteLine("LineTableCount:" + m_tableextractions.Count);
                for (int i = 0; i < m_tableextractions.Count; i++)
                {
                    WriteTableExtraction(sw, m_tableextractions[i], i);
                }

                // Each rule takes three lines numbered from 1, matching the three ReadSingleString
                // calls per rule in Read.
                sw.WriteLine("LineLevelRules:" + m_linedatarules.Count);
                for (int i = 0; i < m_linedatarules.Count; i++)
                {
                    sw.WriteLine("DataPropagateFrom" + (i + 1) + ":" + m_linedatarules[i].PropagateFrom);
                    sw.WriteLine("DataPropagateTo" + (i + 1) + ":" + m_linedatarules[i].PropagateTo);
                    sw.WriteLine("DataPropagateRows" + (i + 1) + ":" + m_linedatarules[i].PropagateRows);
                }

                sw.WriteLine("LineDataPartition:" + m_linedatapartition);
                sw.WriteLine("LineDataDiscardStart:" + m_linedatadiscardstart);
                sw.WriteLine("LineDataDiscardEnd:" + m_linedatadiscardend);
                sw.WriteLine("LineDataEntitySpaceMax:" + m_linedataentityspacemax);
                sw.WriteLine("LineDataRowSpaceMax:" + m_linedatarowspacemax);

                // The start, end and repeat condition lists each get a count line, then one ExprN
                // line per entry, numbered from 1 within each list.
                sw.WriteLine("LineLevelStartExpr:" + m_linedataconditions.Count);
                for (int i = 0; i < m_linedataconditions.Count; i++)
                {
                    WriteCondition(sw, m_linedataconditions[i], i);
                }
                sw.WriteLine("LineLevelEndExpr:" + m_linedataendconditions.Count);
                for (int i = 0; i < m_linedataendconditions.Count; i++)
                {
                    WriteCondition(sw, m_linedataendconditions[i], i);
                }

                sw.WriteLine("LineLevelRptExpr:" + m_linedatarptconditions.Count);
                for (int i = 0; i < m_linedatarptconditions.Count; i++)
                {
                    WriteCondition(sw, m_linedatarptconditions[i], i);
                }

                // For each header, OverrideCount tells Read how many of the optional lines to
                // consume, and LineOverrideCount applies the same three tests that decide which
                // lines are written.
                sw.WriteLine("LineHeaderCount:" + m_lineheaders.Count);
                for (int i = 0; i < m_lineheaders.Count; i++)
                {
                    sw.WriteLine("LineHeader" + (i + 1) + "Name:" + m_lineheaders[i].Name);
                    sw.WriteLine("LineHeader" + (i + 1) + "OverrideCount:" + LineOverrideCount(m_lineheaders[i]));
                    if (m_lineheaders[i].DataType != -100)
                        sw.WriteLine("LineHeader" + (i + 1) + "DataType:" + m_lineheaders[i].DataType);
                    if (m_lineheaders[i].Pattern != "##USE_DEFAULT_PROPERTY##")
                        sw.WriteLine("LineHeader" + (i + 1) + "Pattern:" + m_lineheaders[i].Pattern);
                    if (m_lineheaders[i].PatternMode != -100)
                        sw.WriteLine("LineHeader" + (i + 1) + "PatternMode:" + m_lineheaders[i].PatternMode);
                }

                return true;
            }
            catch(Exception e)
            {
                strerrmsg = e.Message;
                return false;
            }
            finally
            {
                if (sw != null)
                    sw.Close();
            }
        }

        /// <summary>
        /// Counts the properties that differ from the markers ReadLineHeader also uses as starting
        /// values (-100 for the numbers, ##USE_DEFAULT_PROPERTY## for the pattern). A header with
        /// DataType 4, the default pattern and PatternMode -100 gives 1, and only its DataType line
        /// is written.
        /// </summary>
        int LineOverrideCount(DbCapCommon.LineHeader objlineheader)
        {
            int count=0;
            if (objlineheader.DataType != -100)
                count++;
            if (objlineheader.PatternMode != -100)
                count++;
            if (objlineheader.Pattern != "##USE_DEFAULT_PROPERTY##")
                count++;
            return count;
        }

        /// <summary>
        /// Builds name:operation and adds :value unless the operation is EMPTY or NOT EMPTY. For
        /// example, Qty, &gt;, 0 at index 0 gives Expr1:Qty:&gt;:0, and Desc with EMPTY gives
        /// Expr1:Desc:EMPTY. ReadCondition splits on colons and accepts only two or three parts, so
        /// name, operation and value must not contain a colon.
        /// </summary>
        void WriteCondition(StreamWriter sw, Expression objcondition, int idx)
        {
            string str="";
            str = objcondition.Name + ":" + objcondition.Operation;
            if ((objcondition.Operation != "EMPTY") && (objcondition.Operation != "NOT EMPTY"))
                str = str + ":" + objcondition.Value;
            sw.WriteLine("Expr" + (idx + 1) + ":" + str);
        }

        /// <summary>
        /// Writes the rectangle, the two anchors as name:x:y (empty when absent), location, page
        /// extract, an ignore-pages count fixed at 0, the sheet number, then three lines per
        /// column, all numbered from 1.
        /// </summary>
        void WriteTableExtraction(StreamWriter sw, TableExtract objtableextraction,
            int tableextractionidx)
        {
            sw.WriteLine("Table" + (tableextractionidx + 1) + "Left:" + objtableextraction.Left);
            sw.WriteLine("Table" + (tableextractionidx + 1) + "Top:" + objtableextraction.Top);
            sw.WriteLine("Table" + (tableextractionidx + 1) + "Width:" + objtableextraction.Width);
            sw.WriteLine("Table" + (tableextractionidx + 1) + "Height:" + objtableextraction.Height);
            string sztopanc = "";
            string szbottomanc = "";
            if (objtableextraction.TopAnchorRef != null)
            {
                sztopanc = objtableextraction.TopAnchorRef.Name + ":"
                    + objtableextraction.TopAnchorRef.XOffset + ":" + objtableextraction.TopAnchorRef.YOffset;
            }
            if (objtableextraction.BottomAnchorRef != null)
            {
                szbottomanc = objtableextraction.BottomAnchorRef.Name + ":"
                    + objtableextraction.BottomAnchorRef.XOffset + ":" + objtableextraction.BottomAnchorRef.YOffset;
            }
            sw.WriteLine("Table" + (tableextractionidx + 1) + "TopAnchorRef:" + sztopanc);
            sw.WriteLine("Table" + (tableextractionidx + 1) + "BottomAnchorRef:" + szbottomanc);
            string strlocation="";
            // Four location codes are saved as words and any other value as its number: 0 is
            // FRONT, -1 BACK, -6 ALL and -7 MID, while -3 stays -3. ReadTableExtraction maps the
            // same words back, trying a number first.
            if (objtableextraction.DataLocation == 0)
                strlocation="FRONT";
            else if (objtableextraction.DataLocation == -1)
                strlocation="BACK";
            else if (objtableextraction.DataLocation == -6)
                strlocation = "ALL";
            else if (objtableextraction.DataLocation == -7)
                strlocation = "MID";
            else
                strlocation = ""+objtableextraction.DataLocation;
            sw.WriteLine("Table" + (tableextractionidx + 1) + "Location:" + strlocation);
            sw.WriteLine("Table" + (tableextractionidx + 1) + "PageExtract:" + objtableextraction.PageExtract);
            // Read takes this count and discards that many numbers, so with 0 nothing follows.
            sw.WriteLine("Table" + (tableextractionidx + 1) + "IgnorePagesCount:0");

            sw.WriteLine("Table" + (tableextractionidx + 1) + "SheetNo:" + objtableextraction.SheetNo);
            sw.WriteLine("Table" + (tableextractionidx + 1) + "ColsCount:" + objtableextraction.Columns.Count);
            for (int i = 0; i < objtableextraction.Columns.Count; i++)
            {
                sw.WriteLine("Table" + (tableextractionidx + 1) + "Col" + (i + 1) + "Left:" 
                    + objtableextraction.Columns[i].Left);
                sw.WriteLine("Table" + (tableextractionidx + 1) + "Col" + (i + 1) + "Width:" 
                    + objtableextraction.Columns[i].Width);
                sw.WriteLine("Table" + (tableextractionidx + 1) + "Col" + (i + 1) + "Name:" 
                    + objtableextraction.Columns[i].Name);
            }
        }

        /// <summary>
        /// Saves name, caption search, location and zone lines only; data type, category and auto
        /// template are not written for pseudo fields. ZoneCount is 1 with a Region and 0 without.
        /// </summary>
        void WritePseudoExtraction(StreamWriter sw, Extraction objextraction, int extractionidx)
        {
            int zonecount;
            sw.WriteLine("Field" + (extractionidx + 1) + "FieldName:" + objextraction.Name);
            sw.WriteLine("Field" + (extractionidx + 1) + "CaptionSearch:" + objextraction.CaptionSearch);
            sw.WriteLine("Field" + (extractionidx + 1) + "Location:" + objextraction.DataLocation);
            zonecount = 0;
            if (objextraction.Region != null)
                zonecount = 1;
            sw.WriteLine("Field" + (extractionidx + 1) + "ZoneCount:" + zonecount);
            if (objextraction.Region != null)
            {
                sw.WriteLine("Field" + (extractionidx + 1) + "Zone1Left:" + objextraction.Region.Left);
                sw.WriteLine("Field" + (extractionidx + 1) + "Zone1Top:" + objextraction.Region.Top);
                sw.WriteLine("Field" + (extractionidx + 1) + "Zone1Width:" + objextraction.Region.Width);
                sw.WriteLine("Field" + (extractionidx + 1) + "Zone1Height:" + objextraction.Region.Height);
            }
        }

        /// <summary>
        /// Saves only the anchor name, not its offsets; ReadExtraction rebuilds the offsets from
        /// the zone's Left and Top. Read consumes exactly OverrideCount lines after the count, so
        /// Extraction.OverridesCount must equal how many of the four conditional lines below are
        /// written.
        /// </summary>
        void WriteExtraction(StreamWriter sw, Extraction objextraction, int extractionidx)
        {
            int zonecount;
            sw.WriteLine("Field" + (extractionidx + 1) + "FieldName:" + objextraction.Name);
            string str = "";
            if(objextraction.AnchorRef!=null)
                str = objextraction.AnchorRef.Name;
            sw.WriteLine("Field" + (extractionidx + 1) + "AnchorRef:" + str);
            sw.WriteLine("Field" + (extractionidx + 1) + "OverrideCount:" + objextraction.OverridesCount());
            if (objextraction.DataType != -100)
                sw.WriteLine("Field" + (extractionidx + 1) + "Type:" + objextraction.DataType);
            if (objextraction.DataLocation != -100)
                sw.WriteLine("Field" + (extractionidx + 1) + "Location:" + objextraction.DataLocation);
            if (objextraction.Pattern != "##USE_DEFAULT_PROPERTY##")
                sw.WriteLine("Field" + (extractionidx + 1) + "Pattern:" + objextraction.Pattern);
            if (objextraction.PatternMode != -100)
                sw.WriteLine("Field" + (extractionidx + 1) + "PatternMode:" + objextraction.PatternMode);
            // Always written; ReadExtraction reads it only when the stamp is 0.939 or later, which
            // ver0.945 meets.
            sw.WriteLine("Field" + (extractionidx + 1) + "AutoTemplate:" + objextraction.AutoTemplate);
            
            zonecount = 0;
            if (objextraction.Region != null)
                zonecount = 1;
            sw.WriteLine("Field" + (extractionidx + 1) + "ZoneCount:" + zonecount);
            if (objextraction.Region != null)
            {
                sw.WriteLine("Field" + (extractionidx + 1) + "Zone1Left:" + objextraction.Region.Left);
                sw.WriteLine("Field" + (extractionidx + 1) + "Zone1Top:" + objextraction.Region.Top);
                sw.WriteLine("Field" + (extractionidx + 1) + "Zone1Width:" + objextraction.Region.Width);
                sw.WriteLine("Field" + (extractionidx + 1) + "Zone1Height:" + objextraction.Region.Height);
            }
        }

        /// <summary>
        /// Clears every list, then reads lines in Write's order, skipping blocks the version stamp
        /// says are absent. Fields are set directly, bypassing the setters, so nothing reaches the
        /// engine until UpdateToCOM_DLLMethod is called. A missing file, an unparsable stamp or any
        /// exception returns false with strerrmsg set; a stamp below 0.920 is logged through
        /// Globals.LogServerEvent and returns false. The lists are already cleared on every false
        /// return.
        /// </summary>
        public bool Read(string filename, ref string strerrmsg)
        {
            double version=0;
            StreamReader sr=null;
            string templatestampver = "";
            int numextracts=0;
            int numpseudoextracts = 0;
            int numtableextracts = 0;

            m_extractions.Clear();
            m_pseudoextractions.Clear();
            m_docendmarks.Clear();
            m_linedatarules.Clear();
            m_tableextractions.Clear();
            m_linedataconditions.Clear();
            m_linedataendconditions.Clear();
            m_linedatarptconditions.Clear();
            m_lineheaders.Clear();
                
            if(!File.Exists(filename))
            {
                strerrmsg = "Template does not exist";
                return false;
            }
            try
            {
                sr = new StreamReader(filename, Encoding.Default);

                // Globals.TryGetFileStampVer turns the stamp line, such as ver0.945, into a number
                // for the gates below, and the raw stamp text becomes m_version.
                templatestampver = Common.ReadLine(sr);
                if (!Globals.TryGetFileStampVer(templatestampver, ref version))
                {
                    strerrmsg = "Illegal version stamp.";
                    return false;
                }
                m_version = templatestampver;
                if (version < 0.920)
                {
                    Globals.LogServerEvent("Invalid file stamp version.",true,1);
                    return false;
                }

                m_templateidentifier = Common.ReadLine(sr);
                m_templatedisambiguatedid = Common.ReadLine(sr);
                // An empty disambiguated id is stored as "0".
                if (string.IsNullOrEmpty(m_templatedisambiguatedid))
                    m_templatedisambiguatedid = "0";
                m_scannerprofile = Common.ReadLine(sr);
                m_dbcaptureprofile = Common.ReadLine(sr);
                m_templateiddatumx = Common.ReadSingleString(sr);
                m_templateiddatumy = Common.ReadSingleString(sr);
                m_userdata = Common.ReadSingleString(sr);
                m_userdataprimary = Common.ReadExpectedSingleNumber(sr);
                m_extracttype = Common.ReadExpectedSingleNumber(sr);
                m_disambiguate = Common.ReadExpectedSingleNumber(sr);


                // Each version gate below guards a block that files stamped below that value do
                // not contain, and reading it anyway would shift every later line. For example, a
                // 0.926 file has the LineLevel, OCRAllPages and FlattenDuplex lines but no
                // DocEndMark block.
                if (version >= 0.925)
                {
                    m_linelevel = Common.ReadExpectedSingleNumber(sr);
                    m_ocrpages = Common.ReadExpectedSingleNumber(sr);
                    m_flattenduplex = Common.ReadExpectedSingleNumber(sr);
                }


                if (version >= 0.927)
                {
                    AnchorRef anc = new AnchorRef();
                    // ReadAnchor returns 1 only when the DocEndMark line holds a name, so an empty
                    // mark leaves DocEndMarks empty.
                    if(ReadAnchor(sr,anc)>0)
                        m_docendmarks.Add(anc);
                    m_docendmarkinclusive = Common.ReadExpectedSingleNumber(sr);
                    m_docendmarksidemode = Common.ReadExpectedSingleNumber(sr);
                    m_expectedattachments = Common.ReadExpectedSingleNumber(sr);
                }

                if (version >= 0.937)
                {
                    m_username = Common.ReadSingleString(sr);
                    m_timelastmodified = Common.ReadSingleString(sr);
                }

                numextracts = Common.ReadExpectedSingleNumber(sr);
                for (int i = 0; i < numextracts; i++)
                {
                    Extraction extn = new Extraction();
                    ReadExtraction(sr, extn, version);
                    m_extractions.Add(extn);
                }


                numpseudoextracts = Common.ReadExpectedSingleNumber(sr);
                for (int i = 0; i < numpseudoextracts; i++)
                {
                    Extraction extn = new Extraction();
                    ReadPseudoExtraction(sr, extn, version);
                    m_pseudoextractions.Add(extn);
                }

                // Tables are numbered 1..n as they are built, giving each the same 1-based index
                // RefreshTableExtractsFromCOM_DLLMethod would.
                if (version >= 0.921)
                {
                    numtableextracts = Common.ReadExpectedSingleNumber(sr);
                    for (int i = 0; i < numtableextracts; i++)
                    {
                        TableExtract tbl = new TableExtract(this, i + 1);
                        ReadTableExtraction(sr, tbl, version);
                        m_tableextractions.Add(tbl);
                    }
                }

                if (version >= 0.929)
                {
                    int numlinedatarules = Common.ReadExpectedSingleNumber(sr);
                    for (int i = 0; i < numlinedatarules; i++)
                    {
                        LineDataRule r = new LineDataRule();
                        r.PropagateFrom = Common.ReadSingleString(sr);
                        r.PropagateTo = Common.ReadSingleString(sr);
                        r.PropagateRows = Common.ReadSingleString(sr);
                        m_linedatarules.Add(r);
                    }
                }

                // Has no version gate, so it is read from every accepted file.
                m_linedatapartition = Common.ReadExpectedSingleNumber(sr);

               
                if (version >= 0.932)
                {
                    m_linedatadiscardstart = Common.ReadExpectedSingleNumber(sr);
                    m_linedatadiscardend = Common.ReadExpectedSingleNumber(sr);
                }

                // Entity space before row space is the order Write uses. The gates differ (0.935
                // and 0.934), so a 0.934 file carries only the row value.
                if (version >= 0.935)
                    m_linedataentityspacemax = Common.ReadSingleString(sr);

                if (version >= 0.934)
                    m_linedatarowspacemax = Common.ReadSingleString(sr);

                // Start conditions are read for every version; ReadCondition handles the one-name
                // form of files stamped below 0.931.
                int numconditions = Common.ReadExpectedSingleNumber(sr);
                for (int i = 0; i < numconditions; i++)
                {
                    Expression e = new Expression();
                    ReadCondition(sr, e,version);
                    m_linedataconditions.Add(e);
                }

                if (version >= 0.931)
                {
                    int numendconditions = Common.ReadExpectedSingleNumber(sr);
                    for (int i = 0; i < numendconditions; i++)
                    {
                        Expression e = new Expression();
                        ReadCondition(sr, e,version);
                        m_linedataendconditions.Add(e);
                    }
                }

                if (version >= 0.933)
                {
                    int numrptconditions = Common.ReadExpectedSingleNumber(sr);
                    for (int i = 0; i < numrptconditions; i++)
                    {
                        Expression e = new Expression();
                        ReadCondition(sr, e, version);
                        m_linedatarptconditions.Add(e);
                    }
                }

                // Line headers exist only in files stamped 0.943 or later, and each is read by
                // ReadLineHeader.
                if (version >= 0.943)
                {
                    int numlineheaders = Common.ReadExpectedSingleNumber(sr);
                    for (int i = 0; i < numlineheaders; i++)
                    {
                        LineHeader e = new LineHeader();
                        ReadLineHeader(sr, e, version);
                        m_lineheaders.Add(e);
                    }
                }
                return true;
            }
            catch(Exception e)
            {
                strerrmsg = e.Message;
                return false;
            }
            finally
            {
                if (sr != null)
                    sr.Close();
            }
        }


        /// <summary>
        /// Starts the three overridable properties at their markers so that absent override lines
        /// leave them there. It then reads the name and OverrideCount lines, followed by that many
        /// override lines, each picked out by a keyword in its label.
        /// </summary>
        void ReadLineHeader(StreamReader sr, LineHeader objlineheader, double dblver)
        {
            objlineheader.DataType = -100;
            objlineheader.Pattern = "##USE_DEFAULT_PROPERTY##";
            objlineheader.PatternMode = -100;
            string cur;
            objlineheader.Name = Common.ReadExpectedSingleString(sr);
            int overridecount = Common.ReadExpectedSingleNumber(sr);
            for (int i = 0; i < overridecount; i++)
            {
                cur = Common.ReadLine(sr);
                // PatternMode is tested before Pattern because every PatternMode label also
                // contains Pattern. IndexOf > 0 requires the keyword after the LineHeaderN prefix,
                // which is how Write builds the labels.
                if (cur.IndexOf("Type") > 0)
                    objlineheader.DataType = Common.ParseExpectedSingleNumber(cur);
                else  if (cur.IndexOf("PatternMode") > 0)
                    objlineheader.PatternMode = Common.ParseExpectedSingleNumber(cur);
                else if(cur.IndexOf("Pattern") > 0)
                    objlineheader.Pattern = Common.ParseSingleString(cur);
            }
        }
        /// <summary>
        /// From 0.931 on, the text holds name:operation or name:operation:value. For example,
        /// Qty:&gt;:0 gives Name Qty, Operation &gt; and Value 0, while Desc:EMPTY leaves Value as
        /// the new Expression has it. Any other number of parts throws, which Read turns into a
        /// false return. Older files hold only a name, read as a NOT EMPTY test.
        /// </summary>
        void ReadCondition(StreamReader sr, Expression objexpression, double dblver)
        {
            string szcondexpr = Common.ReadSingleString(sr);
            if (dblver >= 0.931)
            {
                string[] arrstrings = szcondexpr.Split(new char[] { ':' });
                int numelements = arrstrings.Length;
                if (numelements != 2 && numelements != 3)
                    throw new Exception("Data format error in line data condition parse.");
                objexpression.Name = arrstrings[0];
                objexpression.Operation = arrstrings[1];
                if (numelements == 3)
                    objexpression.Value = arrstrings[2];
            }
            else
            {
                objexpression.Name = szcondexpr;
                objexpression.Operation = "NOT EMPTY";
            }
        }

        void ReadLineLevelConditions(StreamReader sr, Expression objexpression)
        {
            string linelevel = Common.ReadSingleString(sr);
        }

        /// <summary>
        /// Reads the name, the anchor name, the override count and that many override lines, then
        /// auto template for 0.939 and later, then the zone count and zones. An empty anchor name
        /// leaves AnchorRef as the new Extraction has it.
        /// </summary>
        void ReadExtraction(StreamReader sr, Extraction objextraction, double dblver)
        {
            string str = "";
            objextraction.Name = Common.ReadExpectedSingleString(sr);
            str = Common.ReadSingleString(sr);
            if (!string.IsNullOrEmpty(str))
            {
                objextraction.AnchorRef = new AnchorRef();
                objextraction.AnchorRef.Name = str;
            }

            int overridecount = Common.ReadExpectedSingleNumber(sr);
            int i=0;
            for (; i < overridecount; i++)
            {
                str = Common.ReadLine(sr);
                // Tests run in the order Type, Location, PatternMode, Pattern, and PatternMode
                // must come before Pattern because it contains that word. A line matching none of
                // them is read and ignored.
                if (str.IndexOf("Type") > 0)
                    objextraction.DataType = Common.ParseExpectedSingleNumber(str);
                else if (str.IndexOf("Location") > 0)
                    objextraction.DataLocation = Common.ParseExpectedSingleNumber(str);
                else if (str.IndexOf("PatternMode") > 0)
                    objextraction.PatternMode = Common.ParseExpectedSingleNumber(str);
                else if (str.IndexOf("Pattern") > 0)
                    objextraction.Pattern = Common.ParseSingleString(str);
            }
            if (dblver >= 0.939)
                objextraction.AutoTemplate = Common.ReadExpectedSingleNumber(sr);

            int zonecount = Common.ReadExpectedSingleNumber(sr);
            i = 0;
            for (; i < zonecount; i++)
            {
                // Each zone replaces Region, so with a count above one only the last zone's values
                // remain; Write always emits 0 or 1.
                objextraction.Region = new Region();
                objextraction.Region.Left = Common.ReadExpectedSingleNumber(sr);
                objextraction.Region.Top = Common.ReadExpectedSingleNumber(sr);
                objextraction.Region.Width = Common.ReadExpectedSingleNumber(sr);
                objextraction.Region.Height = Common.ReadExpectedSingleNumber(sr);
            }

            // Anchor offsets are not in the file and are taken from the zone, so Left 120 and Top
            // 40 give XOffset 120 and YOffset 40. Without a zone the offsets stay as the new
            // AnchorRef has them.
            if (objextraction.Region != null && objextraction.AnchorRef != null)
            {
                objextraction.AnchorRef.XOffset = objextraction.Region.Left;
                objextraction.AnchorRef.YOffset = objextraction.Region.Top;
            }
        }

        /// <summary>
        /// Mirrors WritePseudoExtraction (name, caption search, location, zone count, zones), and
        /// as in ReadExtraction each zone replaces Region.
        /// </summary>
        void ReadPseudoExtraction(StreamReader sr, Extraction objextraction, double dblver)
        {
            int numzones=0;
            objextraction.Name = Common.ReadExpectedSingleString(sr);
            objextraction.CaptionSearch = Common.ReadSingleString(sr);
            objextraction.DataLocation = Common.ReadExpectedSingleNumber(sr);
            numzones = Common.ReadExpectedSingleNumber(sr);
            for (int i = 0; i < numzones; i++)
            {
                objextraction.Region = new Region();
                objextraction.Region.Left = Common.ReadExpectedSingleNumber(sr);
                objextraction.Region.Top = Common.ReadExpectedSingleNumber(sr);
                objextraction.Region.Width = Common.ReadExpectedSingleNumber(sr);
                objextraction.Region.Height = Common.ReadExpectedSingleNumber(sr);
            }
        }

        /// <summary>
        /// Reads fields in WriteTableExtraction's order. The page extract and ignore-pages block
        /// needs 0.923 or later, and the sheet number needs 0.924 or later.
        /// </summary>
        void ReadTableExtraction(StreamReader sr, TableExtract objtableextraction, double dblver)
        {
            string szvalue="";
            int locationvalue=0;

            objtableextraction.Left = Common.ReadExpectedSingleNumber(sr);
            objtableextraction.Top = Common.ReadExpectedSingleNumber(sr);
            objtableextraction.Width = Common.ReadExpectedSingleNumber(sr);
            objtableextraction.Height = Common.ReadExpectedSingleNumber(sr);

            AnchorRef topanchor = new AnchorRef();
            if( ReadAnchor(sr,topanchor)>0)
                objtableextraction.TopAnchorRef = topanchor;
            AnchorRef botanchor = new AnchorRef();
            if (ReadAnchor(sr, botanchor) > 0)
                objtableextraction.BottomAnchorRef = botanchor;

            szvalue = Common.ReadSingleString(sr);
            
            // A plain integer is taken first, so 3 or -3 load as numbers. Otherwise FRONT, BACK,
            // ALL and MID are matched in any case and map back to 0, -1, -6 and -7; anything else
            // throws and makes Read return false.
            if (Int32.TryParse(szvalue, out locationvalue))
                objtableextraction.DataLocation = locationvalue;
            else if (szvalue.ToUpper() == "FRONT")
                objtableextraction.DataLocation = 0;
            else if (szvalue.ToUpper() == "BACK")
                objtableextraction.DataLocation = -1;
            else if (szvalue.ToUpper() == "ALL")
                objtableextraction.DataLocation = -6;
            else if (szvalue.ToUpper() == "MID")
                objtableextraction.DataLocation = -7;
            else
                throw new Exception("Illegal table extract data location.");

            if (dblver >= 0.923)
            {
                objtableextraction.PageExtract = Common.ReadExpectedSingleNumber(sr);

                int ignorecount = Common.ReadExpectedSingleNumber(sr);
                // Ignored page numbers are read only to move past them; locationvalue is reused as
                // scratch and the values are dropped.
                for (int i = 0; i < ignorecount; i++)
                {
                    locationvalue = Common.ReadExpectedSingleNumber(sr);
                }
            }
            if (dblver >= 0.924)
            {
                objtableextraction.SheetNo = Common.ReadExpectedSingleNumber(sr);
            }

            int numcols = Common.ReadExpectedSingleNumber(sr);
            for (int i = 0; i < numcols; i++)
            {
                ColumnExtract colext = new ColumnExtract();
                ReadTableExtractionColumn(sr, colext);
                objtableextraction.Columns.Add(colext);
            }
        }

        /// <summary>
        /// Reads the three lines per column in Write's order: left, width, then name.
        /// </summary>
        void ReadTableExtractionColumn(StreamReader sr, ColumnExtract objcolumnextraction)
        {
            objcolumnextraction.Left = Common.ReadExpectedSingleNumber(sr);
            objcolumnextraction.Width = Common.ReadExpectedSingleNumber(sr);
            objcolumnextraction.Name = Common.ReadExpectedSingleString(sr);
        }

        /// <summary>
        /// Reads one line and returns 0, leaving objanchor untouched, when its parsed value is
        /// empty. Otherwise it splits the value into name, x and y, so TOTAL:15:-20 gives Name
        /// TOTAL, XOffset 15 and YOffset -20, and returns 1. Non-integer offsets throw, and Read
        /// catches that and returns false.
        /// </summary>
        int ReadAnchor(StreamReader sr, AnchorRef objanchor)
        {
            int iret = 0;
            string szline = Common.ReadLine(sr);
            string szanc = Common.ParseSingleString(szline);
            if (string.IsNullOrEmpty(szanc))
                return 0;
            string[] szvars = new string[3];
            Common.ParseExpectedMultipleStrings(szline, ref szvars, 3);
            objanchor.Name = szvars[0];
            if (!Int32.TryParse(szvars[1], out iret))
                throw new Exception("Data format error on multi-number parse.");
            objanchor.XOffset = iret;
            if (!Int32.TryParse(szvars[2], out iret))
                throw new Exception("Data format error on multi-number parse.");
            objanchor.YOffset = iret;
            return 1;
        }
    }
}

using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.ServiceModel;
using DbCapRemote;
using DbCapCommon;

namespace RalneMex
{
    public class Document : DocumentDef
    {
        /// <summary>
        /// Session reference from the full constructor; _ProcessOCRData refuses to run while it is
        /// null, and no other method here reads it.
        /// </summary>
        private ClientInteractive m_clientsession = null;

        // statuses
        int m_status = 0;
        string m_statusmessage = "";
        /// <summary>
        /// Used as a 1-based sheet count: the last sheet is m_pages.Pages[m_lastsheetindex - 1] in
        /// GetDocPage callers, and GetTableExtract compares 1-based sheet numbers against it.
        /// Refreshed from engine document slot 3 and written back by
        /// UpdateRootPropertiesToCOM_DLLMethod.
        /// </summary>
        int m_lastsheetindex = 0;
        /// <summary>
        /// Read from engine document slot 4 (message from slot 5) but never written back to the
        /// engine by UpdateRootPropertiesToCOM_DLLMethod; clients of version 103 or later receive
        /// it in root slots 4 and 5.
        /// </summary>
        int m_primaryfieldstatus = 0;
        string m_primaryfieldstatusmessage = "";

        // profile reference
        Profile m_profile = null;

        // template reference
        Template m_template = null;

        // queue entry header
        QueueEntry m_queueentry = null;

        // engine row reference
        LineEntryRow m_lineentryrow = null;
        /// <summary>
        /// Declared as object but filled with Tag instances, which callers cast back. Position i
        /// here pairs with engine tag i + 1, profile field i and template extraction i, which is
        /// why the client addresses tags by list position.
        /// </summary>
        List<object> m_tags = null;
        /// <summary>
        /// Free-standing named regions (anchors and filter marks) with a caption value and
        /// rectangle; names follow the PSEUDOn pattern when created by GetPseudoName.
        /// </summary>
        List<DocumentPseudo> m_pseudos = null;
        /// <summary>
        /// Line level anchor pseudos; one name can appear on several pages, so lookups can also key
        /// on DataLocation.
        /// </summary>
        List<DocumentPseudo> m_linepseudos = null;
        /// <summary>
        /// End mark pseudos loaded from the engine; DocEndMark returns the first, and
        /// GetExtractTableAvailableAnchors excludes pseudos whose name appears here.
        /// </summary>
        List<DocumentPseudo> m_docendmarks = null;
        /// <summary>
        /// Extracted line rows rebuilt wholesale from the engine by RefreshLineDataBulk_DLLMethod;
        /// position in this list is the row index used by the grid accessors.
        /// </summary>
        List<LineData> m_linedata = null;
        /// <summary>
        /// Column definitions read from the engine ten strings per header; sent to clients of
        /// version 102 or later at the end of GetDataEx.
        /// </summary>
        List<LineHeader> m_lineheaders = null;

        // user data tag alternative
        Tag m_userdata = null;

        //identifiers
        PrimaryIdentifier m_primaryid = new PrimaryIdentifier();
        /// <summary>
        /// Both identifiers are rebuilt from the queue entry by CreatePrimaryID and
        /// CreateSecondaryID after refreshes and OCR processing, so a value set directly on them is
        /// overwritten unless it also reaches the queue entry.
        /// </summary>
        SecondaryIdentifier m_secondaryid = new SecondaryIdentifier();

        // dirty/persist flags
        bool m_templateisdirty = false;
        /// <summary>
        /// Set after a client-driven primary or secondary extraction; SaveTemplate hands them to
        /// the engine save call and clears them afterwards.
        /// </summary>
        bool m_primaryisdirty = false;
        /// <summary>
        /// Written through SetSecondaryIsDirty, which forces false unless permission bits 1 and 8
        /// are set; _ProcessOCRData may also force it true before a save.
        /// </summary>
        bool m_secondaryisdirty = false;

        // permission flags
        int m_permissions = 0;

        // candidates
        CandidateGroups m_candidates = new CandidateGroups();

        // COM engine
        object m_comengine = null;

        // client background agent version
        int m_clientversion = 100;

        // for logging
        string m_username = "";
        /// <summary>
        /// Sheet list of the document, indexed by 0-based sheet; the page lookups (GetDocPage,
        /// GetTableExtract, TableExtractConflictions and others) dereference it directly, so it
        /// must be assigned before those run.
        /// </summary>
        DocumentPageList m_pages = null;

        /// <summary>
        /// Name stamped on each log event written by this document.
        /// </summary>
        public string UserName
        {
            get { return m_username; }
            set { m_username = value; }
        }
        public int PrimaryFieldStatus
        {
            get { return m_primaryfieldstatus; }
            set { m_primaryfieldstatus = value; }
        }
        public string PrimaryFieldStatusMessage
        {
            get { return m_primaryfieldstatusmessage; }
            set { m_primaryfieldstatusmessage = value; }
        }
        /// <summary>
        /// Client agent version, defaulting to 100; it chooses reply shapes: below 103 GetRootData
        /// sends 4 strings instead of 9, and below 102 GetDataEx leaves out line header data. Tags
        /// receive their own copy when created.
        /// </summary>
        public int ClientVersion
        {
            get { return m_clientversion; }
            set { m_clientversion = value; }
        }
        /// <summary>
        /// Replacing this list changes what GetDataEx sends and what Copy duplicates;
        /// SetLineHeadersProperties clears and refills the list held here.
        /// </summary>
        public List<LineHeader> LineHeaders
        {
            get { return m_lineheaders; }
            set { m_lineheaders = value; }
        }
        /// <summary>
        /// Bit mask tested throughout: bits 1 and 8 gate the dirty flags, 1 and 4 gate OCR
        /// processing and line or tag extraction, 1, 8 and 16 gate zone and header edits, and 1, 8
        /// and 128 gate property saves. Tags receive a copy when created, so changing it later does
        /// not reach existing tags.
        /// </summary>
        public int Permissions
        {
            get { return m_permissions; }
            set { m_permissions = value; }
        }
        /// <summary>
        /// Must be set by the owner after construction; neither constructor assigns it.
        /// </summary>
        public DocumentPageList Pages
        {
            get { return m_pages; }
            set { m_pages = value; }
        }
        /// <summary>
        /// Returns the first engine end mark, or null when the engine reported none.
        /// </summary>
        public DocumentPseudo DocEndMark()
        {
            if (m_docendmarks.Count == 0) return null;
            else return m_docendmarks[0];
        }
        public PrimaryIdentifier PrimaryId
        {
            get { return m_primaryid; }
            set { m_primaryid = value; }
        }
        public SecondaryIdentifier SecondaryId
        {
            get { return m_secondaryid; }
            set { m_secondaryid = value; }
        }
        /// <summary>
        /// Unlike SetTemplateIsDirty, this setter stores the value without checking permission
        /// bits.
        /// </summary>
        public bool TemplateIsDirty
        {
            get { return m_templateisdirty; }
            set { m_templateisdirty = value; }
        }
        /// <summary>
        /// The engine object handed to every EngineIf call; most engine-backed methods return early
        /// or report an error when it is null.
        /// </summary>
        public object COMEngine
        {
            get { return m_comengine; }
            set { m_comengine = value; }
        }

        // get document data for remote redefinition
        private string[] GetRootData()
        {
            // Builds the leading block of GetDataEx: 0 profile name, 1 profile display name (both
            // left null without a profile), 2 status, 3 status message, and for clients of version
            // 103 or later 4 primary field status, 5 its message, 6 last sheet index, 7 queue
            // entry state, 8 reject flag. A version 102 client therefore receives 4 strings here
            // and a version 103 client 9, so the client must parse with the same version rule.
            int asize;
            if (m_clientversion < 103) asize = 4;
            else asize = 9;

            string[] arrdata = new string[asize];
            
            // 0-1 (profile)
            if (m_profile != null) arrdata[0] = m_profile.Name;
            if (m_profile != null) arrdata[1] = m_profile.DisplayName;

            // 2-3 (status)
            arrdata[2] = m_status.ToString();                   // 2 
            arrdata[3] = m_statusmessage;                       // 3

            // 4-8 (status)
            if (m_clientversion >= 103)
            {
                arrdata[4] = m_primaryfieldstatus.ToString();         // 4
                arrdata[5] = m_primaryfieldstatusmessage;             // 5
                arrdata[6] = m_lastsheetindex.ToString();             // 6
                arrdata[7] = m_queueentry.DBCState.ToString();        // 7
                arrdata[8] = m_queueentry.Reject.ToString();          // 8
            }
            
            return arrdata;
        }
        public override string[] GetDataEx()
        {
            // The reply is one flat array parsed by position: root block (4 or 9 strings), primary
            // block (11), secondary block (10), the tag count followed by each tag's own strings,
            // then line header data for version 102 and later. Example: a version 103 client with
            // 2 tags receives 9 + 11 + 10 + 1 = 31 strings before the first tag's data.
            Globals.LogServerEvent(m_username, "DocumentDef.GetDataEx", true);

            // Writes the document and queue entry state to the log before serialising, so the log
            // shows what was sent.
            Common.LogDocumentState(m_username, m_queueentry, this);
            List<string> daggr = new List<string>();

            // add document root data
            string[] docdata = this.GetRootData();
            daggr.AddRange(docdata);

            // add primary identifier data
            string[] primarydata = _GetPrimaryData();
            daggr.AddRange(primarydata);

            // add secondary identifier data
            string[] seconddata = _GetSecondaryData();
            daggr.AddRange(seconddata);           

            // add tag data
            daggr.Add(m_tags.Count.ToString());
            foreach (Tag tag in m_tags)
            {
                tag.GetData(ref daggr);
            }

            // Older clients would misread the extra trailing strings, so header data is added only
            // from version 102.
            if (m_clientversion >= 102)
            {
                daggr.AddRange(DataProcessing.GetLineHeaderData(m_lineheaders));
            }

            Globals.LogServerEvent(m_username, "DocumentDef.GetDataEx successfully completed", true);
            return daggr.ToArray();
        }

        private void RefreshLineHeaderDataFromCOM_DLLMethod()
        {
            // The engine replaces this empty array through the ref argument with one flat string
            // array holding 10 consecutive strings per header, and returns the header count. idx
            // walks the array, so header n occupies positions 10n to 10n + 9; a slot that fails to
            // parse leaves the header's default for that property.
            Array strarrdata = Array.CreateInstance(typeof(string), 0);
            int numheaders = EngineIf.COMGetDocumentLineHeaders(m_comengine, ref strarrdata);
            int idx = 0;
            int comval = 0;

            // Cleared before rebuilding so the list mirrors exactly what the engine reported this
            // time.
            m_lineheaders.Clear();

            // The cast requires the engine to have returned a string array; the order below is
            // name, display name, data type, flags, validation level, hidden, read only, pattern
            // override, pattern, pattern mode.
            string[] headerdata = (string[])strarrdata;
            for (int x = 0; x < numheaders; x++)
            {
                LineHeader lineheader = new LineHeader();
                lineheader.Name = headerdata[idx++];        // 1
                lineheader.DisplayName = headerdata[idx++]; // 2
                if (int.TryParse(headerdata[idx++], out comval)) 
                    lineheader.DataType = comval;           // 3
                if (int.TryParse(headerdata[idx++], out comval))
                    lineheader.Flags = comval;              // 4
                if (int.TryParse(headerdata[idx++], out comval))
                    lineheader.InternalValidationLevel = comval;    // 5
                if (int.TryParse(headerdata[idx++], out comval))
                    lineheader.Hidden = comval;             // 6
                if (int.TryParse(headerdata[idx++], out comval))
                    lineheader.ReadOnlyData = comval;       // 7
                if (int.TryParse(headerdata[idx++], out comval))
                    lineheader.PatternAllowOverride = comval;   // 8
                // Pattern is stored as text without parsing, unlike its neighbouring numeric
                // slots.
                lineheader.Pattern = headerdata[idx++];     // 9
                if (int.TryParse(headerdata[idx++], out comval))
                    lineheader.PatternMode = comval;        // 10

                m_lineheaders.Add(lineheader);
            }
        }

        public override void SetLineHeadersProperties(string[] lineheadersdata)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.SetLineHeadersProperties", true);
            // Returns silently unless bits 1, 8 and 16 are all set; the caller gets no error and
            // the headers stay unchanged.
            if ((m_permissions & 1) == 0) return;
            if ((m_permissions & 8) == 0) return;
            if ((m_permissions & 16) == 0) return;

            // The engine is updated first and the local list rebuilt from it, so local headers
            // reflect what the engine accepted rather than the raw client strings.
            EngineIf.COMSetDocumentLineHeaders(m_comengine, lineheadersdata);
            this.RefreshLineHeaderDataFromCOM_DLLMethod();
            // Marks the template for the next save; the checks above already guarantee the bits
            // SetTemplateIsDirty requires.
            this.SetTemplateIsDirty(true);
        }
        private void CreatePrimaryID()
        {
            // Copies the primary identifier from the queue entry's string fields. Coordinates that
            // fail to parse become 0, but an unparsable page or template type leaves the previous
            // DataLocation or DataType in place. Without a queue entry the identifier keeps its
            // current values.
            int num = 0;
            if (m_queueentry == null) return;

            // set field value
            m_primaryid.Value = m_queueentry.TemplateIdentifier;
            if (Int32.TryParse(m_queueentry.PrimaryLeft, out num))
                m_primaryid.Left = num;
            else m_primaryid.Left = 0;
            if (Int32.TryParse(m_queueentry.PrimaryTop, out num))
                m_primaryid.Top = num;
            else m_primaryid.Top = 0;
            if (Int32.TryParse(m_queueentry.PrimaryWidth, out num))
                m_primaryid.Width = num;
            else m_primaryid.Width = 0;
            if (Int32.TryParse(m_queueentry.PrimaryHeight, out num))
                m_primaryid.Height = num;
            else m_primaryid.Height = 0;
            // The queue entry's page field becomes DataLocation, which ExtractDocumentIdentifiers
            // later resolves (0, -1, -10, -11 or a page position).
            if (Int32.TryParse(m_queueentry.PrimaryPage, out num))
                m_primaryid.DataLocation = num;
            if (Int32.TryParse(m_queueentry.TemplateType, out num))
                m_primaryid.DataType = num;

            m_primaryid.Format = m_queueentry.TemplateIdFormat;
            m_primaryid.Country = m_queueentry.TemplateCountry;
            m_primaryid.DisplayName = m_queueentry.TemplateDisplayName;
            // Name is fixed here rather than read from the queue entry; it becomes slot 0 of the
            // primary block sent to the client.
            m_primaryid.Name = "Primary Identifier";
            m_primaryid.Text = m_queueentry.PrimaryText;
        }
        private void CreateSecondaryID()
        {
            // Same approach as CreatePrimaryID for the subtype fields; Value holds the queue
            // entry's TemplateSubType text, which SecondaryConfigurationAllowed later parses.
            int num = 0;
            if (m_queueentry == null) return;

            // set field value
            m_secondaryid.Value = m_queueentry.TemplateSubType;

            // Name and display name are fixed strings rather than queue entry data.
            m_secondaryid.Name = "Secondary Identifier";
            m_secondaryid.DisplayName = "Secondary Identification";
            if (Int32.TryParse(m_queueentry.SecondaryLeft, out num))
                m_secondaryid.Left = num;
            else m_secondaryid.Left = 0;
            if (Int32.TryParse(m_queueentry.SecondaryTop, out num))
                m_secondaryid.Top = num;
            else m_secondaryid.Top = 0;
            if (Int32.TryParse(m_queueentry.SecondaryWidth, out num))
                m_secondaryid.Width = num;
            else m_secondaryid.Width = 0;
            if (Int32.TryParse(m_queueentry.SecondaryHeight, out num))
                m_secondaryid.Height = num;
            else m_secondaryid.Height = 0;
            if (Int32.TryParse(m_queueentry.SecondaryPage, out num))
                m_secondaryid.DataLocation = num;

            m_secondaryid.Text = m_queueentry.SecondaryText;

            // Enabled follows the template's Disambiguate flag (1 enables); with no template
            // attached it keeps its previous value.
            if (m_template == null) return;
            if (m_template.Disambiguate == 1) m_secondaryid.Enabled = true;
            else m_secondaryid.Enabled = false;
        }
        /// <summary>
        /// The tag whose engine DataLocation was -3 or -4 during tag creation (the last such tag if
        /// several match), or null; Accept and SetUserData copy its value into the template user
        /// data.
        /// </summary>
        public Tag UserData
        {
            get { return m_userdata; }
        }
        public Template Template
        {
            get { return m_template; }
            set { m_template = value; }
        }
        /// <summary>
        /// Hands the client the template object held by this document.
        /// </summary>
        public override TemplateDef GetTemplateRemote()
        {
            Globals.LogServerEvent(m_username, "DocumentDef.GetTemplateRemote", true);
            return m_template;
        }
        public int LastSheetIndex
        {
            get { return m_lastsheetindex; }
            set { m_lastsheetindex = value; }
        }
        public int Status
        {
            get { return m_status; }
            set { m_status = value; }
        }
        public string StatusMessage
        {
            get { return m_statusmessage; }
            set { m_statusmessage = value; }
        }
        public List<object> Tags
        {
            get { return m_tags; }
            set { m_tags = value; }
        }
        public List<DocumentPseudo> Pseudos
        {
            get { return m_pseudos; }
            set { m_pseudos = value; }
        }
        public List<DocumentPseudo> LinePseudos
        {
            get { return m_linepseudos; }
            set { m_linepseudos = value; }
        }
        public List<DocumentPseudo> DocEndMarks
        {
            get { return m_docendmarks; }
            set { m_docendmarks = value; }
        }
        public List<LineData> LineData
        {
            get { return m_linedata; }
            set { m_linedata = value; }
        }
        public LineEntryRow LineEntryRow
        {
            get { return m_lineentryrow; }
            set { m_lineentryrow = value; }
        }
        public Profile Profile
        {
            get { return m_profile; }
            set { m_profile = value; }
        }

        // profile constructor
        public Document(Profile objprofile)
        {
            // Lightweight constructor used by Copy: it creates empty lists but leaves the engine,
            // queue entry, template and session null, so engine-backed methods return early or
            // fail their availability checks.
            m_profile = objprofile;
            m_tags = new List<object>();
            m_pseudos = new List<DocumentPseudo>();
            m_linepseudos = new List<DocumentPseudo>();
            m_docendmarks = new List<DocumentPseudo>();
            m_linedata = new List<LineData>();
            m_lineheaders = new List<LineHeader>();
        }
        // queueentry, profile, template contructor
        public Document(object comengine, ClientInteractive clientsession, QueueEntry objqueueentry, Profile profile, Template template, int permissions, int clientversion)
        {
            // Lists are created before COMToDotNetCreate_DLLMethod fills them, and the identifiers
            // are built last because CreateSecondaryID reads the template and queue entry assigned
            // just above.
            m_permissions = permissions;
            m_tags = new List<object>();
            m_pseudos = new List<DocumentPseudo>();
            m_linepseudos = new List<DocumentPseudo>();
            m_docendmarks = new List<DocumentPseudo>();
            m_linedata = new List<LineData>();
            m_lineheaders = new List<LineHeader>();

            m_comengine = comengine;
            m_profile = profile;
            m_template = template;
            m_queueentry = objqueueentry;
            m_clientsession = clientsession;
            m_clientversion = clientversion;
            // Loads the whole document from the engine; with a null engine every step returns
            // early and the lists stay empty.
            COMToDotNetCreate_DLLMethod(m_profile, m_template);

            // Run after the engine load, since identifier fields come from the queue entry rather
            // than the engine document.
            CreatePrimaryID();
            CreateSecondaryID();
        }
        private void COMToDotNetCreate_DLLMethod(Profile objprofile, Template objtemplate)
        {
            // Initial load in a fixed order: root values, then new tags, pseudos, line pseudos,
            // end marks, line rows, entry row and headers. Tags are created here, while
            // RefreshFromCOM_DLLMethod only refreshes existing tags, so this load must come first.
            this.RefreshRootPropertiesFromCOM_DLLMethod();
            COMToDotNetCreateFields_DLLMethod(objprofile, objtemplate);
            this.RefreshPseudosFromCOM_DLLMethod();
            this.RefreshLinePseudosFromCOM_DLLMethod();
            this.RefreshDocEndMarksFromCOM_DLLMethod();
            this.RefreshLineDataFromCOM_DLLMethod();
            this.RefreshLineEntryRowFromCOM_DLLMethod();
            this.RefreshLineHeaderDataFromCOM_DLLMethod();
        }
        private void COMToDotNetCreateFields_DLLMethod(Profile objprofile, Template objtemplate)
        {
            // Creates one Tag per engine tag, pairing engine tag x (1-based) with profile field x
            // - 1 and template extraction x - 1; the profile field list and template extraction
            // list therefore need at least as many entries as the engine reports.
            int x = 0;
            int numtags = 0;
            if (m_comengine == null) return;

            m_tags.Clear();
            // The engine count decides how many tags exist; profile and template lists are indexed
            // by it, not the other way round.
            numtags = EngineIf.COMGetNumTags(m_comengine);
            for (x = 1; x <= numtags; x++)
            {
                object objfield = objprofile.Fields[x - 1];
                Extraction objex = objtemplate.Extractions[x - 1];
                Tag objtag = new Tag(this, (Field)objfield, x - 1, objex);
                objtag.ClientVersion = m_clientversion;
                objtag.Permissions = m_permissions;
                // Engine tag slots 1 to 10 are, in order: name, value, status, status message,
                // left, top, width, height, data type and data location.
                objtag.Name = EngineIf.COMGetTagDataString(m_comengine, x, 1);
                objtag.Value = EngineIf.COMGetTagDataString(m_comengine, x, 2);
                objtag.Status = EngineIf.COMGetTagDataInt(m_comengine, x, 3);
                objtag.StatusMessage = EngineIf.COMGetTagDataString(m_comengine, x, 4);
                objtag.Left = EngineIf.COMGetTagDataInt(m_comengine, x, 5);
                objtag.Top = EngineIf.COMGetTagDataInt(m_comengine, x, 6);
                objtag.Width = EngineIf.COMGetTagDataInt(m_comengine, x, 7);
                objtag.Height = EngineIf.COMGetTagDataInt(m_comengine, x, 8);
                objtag.DataType = EngineIf.COMGetTagDataInt(m_comengine, x, 9);
                objtag.DataLocation = EngineIf.COMGetTagDataInt(m_comengine, x, 10);
                // Tags reporting -3 or -4 are remembered as the user data tag;
                // UserDataAssignFromDocument later treats -4 as forcing the value onto the
                // primary.
                if (objtag.DataLocation == -3 || objtag.DataLocation == -4)
                {
                    m_userdata = objtag;
                }

                int numitems = 0;
                numitems = EngineIf.COMGetNumTagOptionItems(m_comengine, x);
                // Option items are numbered from 1 on the engine side; name and value come back
                // through the two ref strings.
                for (int y = 1; y <= numitems; y++)
                {
                    KeyPair pr = new KeyPair();
                    string strname = "";
                    string strval = "";
                    EngineIf.COMGetTagOptionItemData(m_comengine, x, y, ref strname, ref strval);
                    pr.Name = strname;
                    pr.Value = strval;
                    objtag.OptionItems.Add(pr);
                }
                // add tag
                m_tags.Add(objtag);
            }
        }

        /// <summary>
        /// Returns a blank pseudo; nothing reaches the engine until the owning list is pushed by
        /// the matching Update method.
        /// </summary>
        public DocumentPseudo COMCreateDocEndMark_DLLMethod()
        {
            return new DocumentPseudo();
        }
        /// <summary>
        /// Used by the anchor and filter mark editors to create pseudos before they are added to
        /// m_pseudos and pushed.
        /// </summary>
        public DocumentPseudo COMCreatePseudo_DLLMethod()
        {
            return new DocumentPseudo();
        }
        public DocumentPseudo COMCreateLinePseudo_DLLMethod()
        {
            return new DocumentPseudo();
        }
        public void RefreshFromCOM_DLLMethod(bool bincludelinedata)
        {
            // Full resync from the engine. Tags are refreshed in place, so m_tags must already be
            // populated; line rows and the entry row are reloaded only when bincludelinedata is
            // true, while headers, pseudos and end marks are reloaded on each call.
            this.RefreshRootPropertiesFromCOM_DLLMethod();
            this.RefreshTagsFromCOM_DLLMethod();

            if (bincludelinedata)
            {
                this.RefreshLineDataFromCOM_DLLMethod();
                this.RefreshLineEntryRowFromCOM_DLLMethod();
            }
            // Headers are reloaded unconditionally, unlike the row data above.
            RefreshLineHeaderDataFromCOM_DLLMethod();

            this.RefreshPseudosFromCOM_DLLMethod();
            this.RefreshLinePseudosFromCOM_DLLMethod();
            this.RefreshDocEndMarksFromCOM_DLLMethod();

            // The queue entry is refreshed before the identifiers are rebuilt, because
            // CreatePrimaryID and CreateSecondaryID read its fields.
            if (m_queueentry != null)
            {
                m_queueentry.RefreshFromCOM_DLLMethod();
                CreatePrimaryID();
                CreateSecondaryID();
            }
            // The template is refreshed last so its own engine state is current for the next edit.
            if (m_template != null)
            {
                m_template.RefreshFromCOM_DLLMethod();
            }
        }
        public void RefreshRootPropertiesFromCOM_DLLMethod()
        {
            // Reads engine document slots 1 to 5; UpdateRootPropertiesToCOM_DLLMethod writes back
            // slots 1 to 3 only, so the primary field status values flow one way.
            if (m_comengine == null) return;

            m_status = EngineIf.COMGetDocumentDataInt(m_comengine, 1);
            m_statusmessage = EngineIf.COMGetDocumentDataString(m_comengine, 2);
            m_lastsheetindex = EngineIf.COMGetDocumentDataInt(m_comengine, 3);
            m_primaryfieldstatus = EngineIf.COMGetDocumentDataInt(m_comengine, 4);
            m_primaryfieldstatusmessage = EngineIf.COMGetDocumentDataString(m_comengine, 5);
        }

        public void RefreshTagsFromCOM_DLLMethod()
        {
            int numtags = 0;
            if (m_comengine == null) return;

            // Tags are refreshed in place; the list is not resized to match the engine count, so a
            // tag added or removed in the engine needs the full creation path.
            numtags = EngineIf.COMGetNumTags(m_comengine);

            foreach (Tag objtag in m_tags)
            {
                objtag.RefreshFromCOM_DLLMethod();
            }
        }
        public void RefreshDocEndMarksFromCOM_DLLMethod()
        {
            int numendmarks = 0;
            if (m_comengine == null) return;

            // End marks use the same seven-slot engine layout as pseudos: name, value, left, top,
            // width, height, data location, with items numbered from 1.
            m_docendmarks.Clear();
            numendmarks = EngineIf.COMGetNumDocDocEndMarks(m_comengine);
            for (int x = 1; x <= numendmarks; x++)
            {
                DocumentPseudo objpseudo = new DocumentPseudo();
                objpseudo.Name = EngineIf.COMGetDocDocEndMarkDataString(m_comengine, x, 1);
                objpseudo.Value = EngineIf.COMGetDocDocEndMarkDataString(m_comengine, x, 2);
                objpseudo.Left = EngineIf.COMGetDocDocEndMarkDataInt(m_comengine, x, 3);
                objpseudo.Top = EngineIf.COMGetDocDocEndMarkDataInt(m_comengine, x, 4);
                objpseudo.Width = EngineIf.COMGetDocDocEndMarkDataInt(m_comengine, x, 5);
                objpseudo.Height = EngineIf.COMGetDocDocEndMarkDataInt(m_comengine, x, 6);
                objpseudo.DataLocation = EngineIf.COMGetDocDocEndMarkDataInt(m_comengine, x, 7);
                m_docendmarks.Add(objpseudo);
            }
        }
        public void RefreshPseudosFromCOM_DLLMethod()
        {
            int numpseudos = 0;
            if (m_comengine == null) return;

            // Rebuilt wholesale, which discards local pseudos not yet pushed with
            // UpdatePseudosToCOM_DLLMethod; anchor editors therefore push before any refresh.
            m_pseudos.Clear();
            numpseudos = EngineIf.COMGetNumDocPseudos(m_comengine);
            for (int x = 1; x <= numpseudos; x++)
            {
                DocumentPseudo objpseudo = new DocumentPseudo();
                objpseudo.Name = EngineIf.COMGetDocPseuodoDataString(m_comengine, x, 1);
                objpseudo.Value = EngineIf.COMGetDocPseuodoDataString(m_comengine, x, 2);
                objpseudo.Left = EngineIf.COMGetDocPseuodoDataInt(m_comengine, x, 3);
                objpseudo.Top = EngineIf.COMGetDocPseuodoDataInt(m_comengine, x, 4);
                objpseudo.Width = EngineIf.COMGetDocPseuodoDataInt(m_comengine, x, 5);
                objpseudo.Height = EngineIf.COMGetDocPseuodoDataInt(m_comengine, x, 6);
                objpseudo.DataLocation = EngineIf.COMGetDocPseuodoDataInt(m_comengine, x, 7);
                m_pseudos.Add(objpseudo);
            }
        }
        public void RefreshLinePseudosFromCOM_DLLMethod()
        {
            int numlinepseudos = 0;
            if (m_comengine == null) return;

            // Rebuilt wholesale from the engine's line pseudo list with the same seven slots as
            // ordinary pseudos.
            m_linepseudos.Clear();
            numlinepseudos = EngineIf.COMGetNumDocLinePseudos(m_comengine);
            for (int x = 1; x <= numlinepseudos; x++)
            {
                DocumentPseudo objlinepseudo = new DocumentPseudo();
                objlinepseudo.Name = EngineIf.COMGetDocLinePseuodoDataString(m_comengine, x, 1);
                objlinepseudo.Value = EngineIf.COMGetDocLinePseuodoDataString(m_comengine, x, 2);
                objlinepseudo.Left = EngineIf.COMGetDocLinePseuodoDataInt(m_comengine, x, 3);
                objlinepseudo.Top = EngineIf.COMGetDocLinePseuodoDataInt(m_comengine, x, 4);
                objlinepseudo.Width = EngineIf.COMGetDocLinePseuodoDataInt(m_comengine, x, 5);
                objlinepseudo.Height = EngineIf.COMGetDocLinePseuodoDataInt(m_comengine, x, 6);
                objlinepseudo.DataLocation = EngineIf.COMGetDocLinePseuodoDataInt(m_comengine, x, 7);
                m_linepseudos.Add(objlinepseudo);
            }
        }
        public void UpdateRootPropertiesToCOM_DLLMethod()
        {
            // Writes back status, status message and last sheet index; nothing happens without an
            // engine.
            if (m_comengine == null) return;
            
            EngineIf.COMSetDocumentDataInt(m_comengine, 1, m_status);
            EngineIf.COMSetDocumentDataString(m_comengine, 2, m_statusmessage);
            EngineIf.COMSetDocumentDataInt(m_comengine, 3, m_lastsheetindex);
        }
        public void UpdateTagsToCOM_DLLMethod()
        {
            // Each tag writes its own values; a tag value changed locally is invisible to engine
            // scripts until this runs.
            if (m_comengine == null) return;
            foreach (Tag objtag in m_tags)
            {
                objtag.UpdateToCOM_DLLMethod();
            }
        }
        public void UpdatePseudosToCOM_DLLMethod()
        {
            if (m_comengine == null) return;
            // The engine list is reset, then rebuilt in local order: each create call appends an
            // empty engine entry which nidx (starting at 1) addresses, so the create must precede
            // the setters. Local position i ends up as engine entry i + 1.
            EngineIf.COMInitDocPseudos(m_comengine);
            int nidx = 1;
            foreach (DocumentPseudo objpseudo in m_pseudos)
            {
                // Appends the engine entry that the setters below fill in.
                EngineIf.COMCreateDocPseudoData(m_comengine);
                EngineIf.COMSetDocPseuodoDataString(m_comengine, nidx, 1, objpseudo.Name);
                EngineIf.COMSetDocPseuodoDataString(m_comengine, nidx, 2, objpseudo.Value);
                EngineIf.COMSetDocPseuodoDataInt(m_comengine, nidx, 3, objpseudo.Left);
                EngineIf.COMSetDocPseuodoDataInt(m_comengine, nidx, 4, objpseudo.Top);
                EngineIf.COMSetDocPseuodoDataInt(m_comengine, nidx, 5, objpseudo.Width);
                EngineIf.COMSetDocPseuodoDataInt(m_comengine, nidx, 6, objpseudo.Height);
                EngineIf.COMSetDocPseuodoDataInt(m_comengine, nidx, 7, objpseudo.DataLocation);
                nidx++;
            }
        }
        public void UpdateLinePseudosToCOM_DLLMethod()
        {
            if (m_comengine == null) return;
            // Same reset-and-append scheme as UpdatePseudosToCOM_DLLMethod, applied to the line
            // pseudo list.
            EngineIf.COMInitDocLinePseudos(m_comengine);
            int nidx = 1;
            foreach (DocumentPseudo objlinepseudo in m_linepseudos)
            {
                EngineIf.COMCreateDocLinePseudoData(m_comengine);
                EngineIf.COMSetDocLinePseuodoDataString(m_comengine, nidx, 1, objlinepseudo.Name);
                EngineIf.COMSetDocLinePseuodoDataString(m_comengine, nidx, 2, objlinepseudo.Value);
                EngineIf.COMSetDocLinePseuodoDataInt(m_comengine, nidx, 3, objlinepseudo.Left);
                EngineIf.COMSetDocLinePseuodoDataInt(m_comengine, nidx, 4, objlinepseudo.Top);
                EngineIf.COMSetDocLinePseuodoDataInt(m_comengine, nidx, 5, objlinepseudo.Width);
                EngineIf.COMSetDocLinePseuodoDataInt(m_comengine, nidx, 6, objlinepseudo.Height);
                EngineIf.COMSetDocLinePseuodoDataInt(m_comengine, nidx, 7, objlinepseudo.DataLocation);
                nidx++;
            }
        }
        public void UpdateDocEndMarksToCOM_DLLMethod()
        {
            if (m_comengine == null) return;
            // Same reset-and-append scheme, applied to the end mark list.
            EngineIf.COMInitDocDocEndMarks(m_comengine);
            int nidx = 1;
            foreach (DocumentPseudo objpseudo in m_docendmarks)
            {
                EngineIf.COMCreateDocDocEndMarks(m_comengine);
                EngineIf.COMSetDocDocEndMarkDataString(m_comengine, nidx, 1, objpseudo.Name);
                EngineIf.COMSetDocDocEndMarkDataString(m_comengine, nidx, 2, objpseudo.Value);
                EngineIf.COMSetDocDocEndMarkDataInt(m_comengine, nidx, 3, objpseudo.Left);
                EngineIf.COMSetDocDocEndMarkDataInt(m_comengine, nidx, 4, objpseudo.Top);
                EngineIf.COMSetDocDocEndMarkDataInt(m_comengine, nidx, 5, objpseudo.Width);
                EngineIf.COMSetDocDocEndMarkDataInt(m_comengine, nidx, 6, objpseudo.Height);
                EngineIf.COMSetDocDocEndMarkDataInt(m_comengine, nidx, 7, objpseudo.DataLocation);
                nidx++;
            }
        }
        public void UpdateToCOM_DLLMethod(bool bincludelinedata)
        {
            // Pushes local state to the engine. Line headers, the entry row and the identifiers
            // are not sent here, and line rows only when bincludelinedata is true.
            this.UpdateRootPropertiesToCOM_DLLMethod();
            this.UpdateTagsToCOM_DLLMethod();
            this.UpdatePseudosToCOM_DLLMethod();
            this.UpdateLinePseudosToCOM_DLLMethod();

            // Line rows are optional because table edits call this with false, leaving engine rows
            // for CalculateLineLevelData to regenerate.
            if (bincludelinedata)
                this.UpdateLineDataToCOM_DLLMethod();

            this.UpdateDocEndMarksToCOM_DLLMethod();
        }
        public int StatusAbsolute()
        {
            // Returns the document status when it is positive; otherwise the highest tag status,
            // stopping at the first 3. Example: tag statuses 1, 2, 0 give 2; statuses 1, 3, 2
            // return 3 without reaching the last tag. No tags with document status 0 give 0.
            // Accept maps 0 to success, 1 to state 3 and higher values to state 4.
            int istate = 0;
            if (m_status > 0)
                return m_status;
            else
            {
                istate = 0;
                foreach (Tag objtag in m_tags)
                {
                    if (objtag.Status == 3) return objtag.Status;
                    if (objtag.Status > istate)
                        istate = objtag.Status;
                }
                return istate;
            }
        }
        private void LineItemDataCellInMostError(LineData objlinedata, out int state, out int colidx, out string name)
        {
            // Scans one row's cells for the highest status and returns its column position and
            // name. A status of 3 ends the scan at once; among equal statuses the first cell is
            // kept. No cells, or all statuses 0, give state 0, column 0 and an empty name.
            int idx = 0;
            int retstate = 0;
            int retcolidx = 0;
            int tststate = 0;
            string retname = "";

            foreach (LineItemData lnobj in objlinedata.LineItems)
            {
                if (lnobj.Status == 3)
                {
                    colidx = idx;
                    state = lnobj.Status;
                    name = lnobj.Name;
                    return;
                }
                // Strictly greater, so a later cell with the same status does not replace the
                // earlier one.
                if (lnobj.Status > tststate)
                {
                    retstate = lnobj.Status;
                    retcolidx = idx;
                    retname = lnobj.Name;
                    tststate = retstate;
                }
                idx++;

            }
            state = retstate;
            colidx = retcolidx;
            name = retname;
        }
        public override void LineDataCellInMostError(int rowidxin, int colidxin, out int state, out int rowidx, out int colidx, out string name)
        {
            // Combines the document-wide search with a search of row rowidxin. An out-of-range row
            // index falls back to the document-wide answer.
            Globals.LogServerEvent(m_username, "DocumentDef.LineDataCellInMostError", true);
            int indstate;
            int indrowidx;
            int indcolidx;
            string indname;
            // Computed first because it is the fallback in both branches below.
            LineDataCellInMostError(out indstate, out indrowidx, out indcolidx, out indname);

            if (rowidxin < 0 || rowidxin >= m_linedata.Count)
            {
                state = indstate;
                rowidx = indrowidx;
                colidx = indcolidx;
                name = indname;
                return;
            }

            string nindname;
            int nindcolidx;
            int nindstate;
            LineItemDataCellInMostError(m_linedata[rowidxin], out nindstate, out nindcolidx, out nindname);

            // The row's worst cell wins when it is nonzero and either is a 3 or the document-wide
            // worst is not a 3. Example: document worst 2 at row 5 and row 1 worst 1 give row 1;
            // document worst 3 at row 5 and row 1 worst 2 give row 5; row 1 worst 3 wins over
            // everything.
            if (nindstate != 0 && (nindstate == 3 || indstate != 3))
            {
                state = nindstate;
                rowidx = rowidxin;
                colidx = nindcolidx;
                name = nindname;
                return;
            }
            else
            {
                state = indstate;
                rowidx = indrowidx;
                colidx = indcolidx;
                name = indname;
                return;
            }
        }
        public override void LineDataCellInMostError(out int state, out int rowidx, out int colidx, out string name)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.LineDataCellInMostError", true);

            // Document-wide scan in row order then column order: the first cell with status 3 is
            // returned at once, otherwise the first cell holding the highest status. With no rows,
            // or only zero statuses, the result is state 0 at row 0, column 0 with an empty name,
            // so callers should look at state before trusting the indexes.
            int idx = 0;
            int retstate = 0;
            int retrowidx = 0;
            int retcolidx = 0;
            string retname = "";
            int ertstate = 0;
            int cld_idx = 0;

            foreach (LineData line_data_obj in m_linedata)
            {
                // Column position restarts per row; rows are counted by idx in the outer loop.
                cld_idx = 0;
                foreach (LineItemData line_item_data_obj in line_data_obj.LineItems)
                {
                    if (line_item_data_obj.Status == 3)
                    {
                        colidx = cld_idx;
                        rowidx = idx;
                        state = line_item_data_obj.Status;
                        name = line_item_data_obj.Name;
                        return;
                    }
                    if (line_item_data_obj.Status > ertstate)
                    {
                        retstate = line_item_data_obj.Status;
                        retcolidx = cld_idx;
                        retrowidx = idx;
                        retname = line_item_data_obj.Name;
                        ertstate = retstate;
                    }
                    cld_idx++;
                }
                idx++;
            }
            state = retstate;
            colidx = retcolidx;
            rowidx = retrowidx;
            name = retname;
        }

        public override int TagInMostError(bool bincludereadonly, out int state, out string name)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.TagInMostError", true);
            // Returns the list position of the first tag with status 3, else of the first tag with
            // the highest positive status; -1 when the list is empty or holds only zero statuses.
            // Example: statuses 0, 2, 1, 2 give position 1 with state 2.
            int nidx = -1;
            int nstate = 0;
            int idx = 0;
            string strname = "";
            int retstate = 0;

            foreach (Tag objtag in m_tags)
            {
                // A status 3 tag stops the scan, so later tags are not examined.
                if (objtag.Status == 3)
                {
                    nidx = idx;
                    strname = objtag.Name;
                    retstate = objtag.Status;
                    break;
                }
                else if (objtag.Status > nstate)
                {
                    nidx = idx;
                    strname = objtag.Name;
                    retstate = objtag.Status;
                    nstate = objtag.Status;
                }
                idx++;
            }
            name = strname;
            state = retstate;
            Globals.LogServerEvent(m_username, "DocumentDef.TagInMostError successfully completed", true);
            return nidx;
        }

        // GetLineData (old version)
        public override void GetLineData(ref List<string[]> rownames, ref List<string[]> rowvalues, ref List<int[]> rowcellstatus, ref List<int> rowstatus)
        {
            // Older row format: four parallel lists with one entry per line row, reset at the
            // start so the caller's lists are replaced.
            Globals.LogServerEvent(m_username, "DocumentDef.GetLineData", true);
            rownames = new List<string[]>();
            rowvalues = new List<string[]>();
            rowcellstatus = new List<int[]>();
            rowstatus = new List<int>();

            foreach (LineData lndata in m_linedata)
            {
                int idx = 0;

                // Arrays are sized to the full cell count while cells without a matching profile
                // header are skipped below, so their slots at the end stay null or 0. Example: 5
                // cells with 1 unknown name fill slots 0 to 3 and leave slot 4 unset.
                string[] names = new string[lndata.LineItems.Count];
                string[] values = new string[lndata.LineItems.Count];
                int[] cellstatuses = new int[lndata.LineItems.Count];

                foreach(LineItemData objlineitem in lndata.LineItems)
                {
                    int index = 0;
                    // Only the match matters; FindLineHeader also reports a column position
                    // through index, which is not used here.
                    if (m_profile.FindLineHeader(objlineitem.Name, ref index) != null)
                    {
                        names[idx] = objlineitem.Name;
                        values[idx] = objlineitem.Value;
                        cellstatuses[idx] = objlineitem.Status;
                        idx++;
                    }
                }
                rownames.Add(names);
                rowvalues.Add(values);
                rowcellstatus.Add(cellstatuses);
                rowstatus.Add(lndata.Status);
            }
            Globals.LogServerEvent(m_username, "DocumentDef.GetLineData successfully completed", true);
        }
        public override void GetLineData(
                                ref List<string[]> rownames,
                                ref List<string[]> rowvalues,
                                ref List<int[]> rowcellstatus,
                                ref List<string[]> rowcellstatusmessage,
                                ref List<int[]> rowcelldataentrytype,
                                ref List<int> rowstatus,
                                ref List<string> rowstatusmessage,
                                ref List<int> rowlocation,
                                ref List<int> rowleft,
                                ref List<int> rowtop,
                                ref List<int> rowwidth,
                                ref List<int> rowheight,
                                ref List<int> rowindex,
                                ref List<int[]> rowcelloptionsfrom,
                                ref List<int[]> rowcelloptionsto,
                                ref List<string> optionnames,
                                ref List<string> optionvalues)
        {
            // Newer row format with per-row and per-cell parallel lists. The entry row, if
            // present, is emitted first tagged with row index 0; extracted rows follow tagged 1, 2
            // and so on, so clients should identify rows by rowindex rather than list position.
            Globals.LogServerEvent(m_username, "DocumentDef.GetLineData", true);

            // Starts at 1 whether or not an entry row exists, keeping extracted row numbers
            // stable.
            int idx = 1;
            rownames = new List<string[]>();
            rowvalues = new List<string[]>();
            rowcellstatus = new List<int[]>();
            rowcellstatusmessage = new List<string[]>();
            rowstatus = new List<int>();
            rowstatusmessage = new List<string>();
            rowlocation = new List<int>();
            rowleft = new List<int>();
            rowtop = new List<int>();
            rowwidth = new List<int>();
            rowheight = new List<int>();

            // rowindex, rowcelldataentrytype, rowcelloptionsfrom, rowcelloptionsto, optionnames
            // and optionvalues are not recreated above; rows are appended to whatever lists the
            // caller passes, so these must be non-null and normally empty.
            if (m_lineentryrow != null)
                GetLineRow(m_lineentryrow, 0, ref rownames, ref rowvalues, ref rowcellstatus,
                                                        ref rowcellstatusmessage, ref rowcelldataentrytype,
                                                        ref rowstatus, ref rowstatusmessage,
                                                        ref rowlocation,
                                                        ref rowleft, ref rowtop, ref rowwidth, ref rowheight,
                                                        ref rowindex,
                                                        ref rowcelloptionsfrom, ref rowcelloptionsto,
                                                        ref optionnames, ref optionvalues);

            // Rows are emitted in m_linedata order, matching the positions used by
            // GetLineItemData.
            foreach (LineData lndata in m_linedata)
            {
                GetLineRow(lndata, idx, ref rownames, ref rowvalues, ref rowcellstatus,
                                                ref rowcellstatusmessage, ref rowcelldataentrytype,
                                                ref rowstatus, ref rowstatusmessage,
                                                ref rowlocation,
                                                ref rowleft, ref rowtop, ref rowwidth, ref rowheight,
                                                ref rowindex,
                                                ref rowcelloptionsfrom, ref rowcelloptionsto,
                                                ref optionnames, ref optionvalues);
                idx++;
            }

            Globals.LogServerEvent(m_username, "DocumentDef.GetLineData successfully completed", true);
        }
        private LineItemData FindLineItem(List<LineItemData> objlineitems, string name)
        {
            // Case-insensitive comparison by upper-casing both names; the first match is returned,
            // null when absent.
            foreach (LineItemData objlineitem in objlineitems)
            {
                if (objlineitem.Name.ToUpper() == name.ToUpper())
                    return objlineitem;
            }
            return null;
        }
        private void GetLineRow(object objlinedata, int rowidx, ref List<string[]> rownames, ref List<string[]> rowvalues, ref List<int[]> rowcellstatus,
                                        ref List<string[]> rowcellstatusmessage, ref List<int[]> rowcelldataentrytype,
                                        ref List<int> rowstatus, ref List<string> rowstatusmessage, 
                                        ref List<int> rowlocation, ref List<int> rowleft, ref List<int> rowtop, ref List<int> rowwidth, ref List<int> rowheight,
                                        ref List<int> rowindex, 
                                        ref List<int[]> rowcelloptionsfrom, ref List<int[]> rowcelloptionsto,
                                        ref List<string> optionnames, ref List<string> optionvalues)
        {
            // Flattens one row into the parallel lists. objlinedata is read as a LineData when it
            // is one and otherwise cast to LineEntryRow, so another type fails on that cast.
            int lnstatus = 0;
            string lnmessage = "";
            int location = 0;
            int left = 0;
            int top = 0;
            int width = 0;
            int height = 0;
            List<LineItemData> objlineitems = null;
            if (objlinedata is LineData)
            {
                lnstatus = ((LineData)objlinedata).Status;
                lnmessage = ((LineData)objlinedata).StatusMessage;
                objlineitems = ((LineData)objlinedata).LineItems;
                location = ((LineData)objlinedata).Location;
                left = ((LineData)objlinedata).Left;
                top = ((LineData)objlinedata).Top;
                width = ((LineData)objlinedata).Width;
                height = ((LineData)objlinedata).Height;
            }
            else
            {
                lnstatus = ((LineEntryRow)objlinedata).Status;
                lnmessage = ((LineEntryRow)objlinedata).StatusMessage;
                objlineitems = ((LineEntryRow)objlinedata).LineItems;
                location = ((LineEntryRow)objlinedata).Location;
                left = ((LineEntryRow)objlinedata).Left;
                top = ((LineEntryRow)objlinedata).Top;
                width = ((LineEntryRow)objlinedata).Width;
                height = ((LineEntryRow)objlinedata).Height;
            }
            
            // Per-cell arrays share one index, so names[i], values[i] and statuses[i] describe the
            // same cell.
            string[] names = new string[objlineitems.Count];
            string[] values = new string[objlineitems.Count];
            int[] statuses = new int[objlineitems.Count];
            string[] cellstatusmessage = new string[objlineitems.Count];
            int[] celldataentrytype = new int[objlineitems.Count];
            int[] optionsfrom = new int[objlineitems.Count];
            int[] optionsto = new int[objlineitems.Count];

            int idx = 0;
            foreach(LineItemData objlineitem in objlineitems)
            {
                names[idx] = objlineitem.Name;
                values[idx] = objlineitem.Value;
                statuses[idx] = objlineitem.Status;
                cellstatusmessage[idx] = objlineitem.StatusMessage;
                celldataentrytype[idx] = objlineitem.LineEntryType;

                // Options for every cell of every row share the flat optionnames and optionvalues
                // lists; a cell records the inclusive range it owns, or -1 and -1 when it has
                // none. Example: with 4 options already listed, a cell with 3 options gets from 4
                // and to 6.
                if (objlineitem.OptionItems.Count == 0)
                {
                    optionsfrom[idx] = -1;
                    optionsto[idx] = -1;
                }
                else
                {
                    optionsfrom[idx] = optionnames.Count;
                    optionsto[idx] = optionnames.Count + objlineitem.OptionItems.Count - 1;
                }

                // Appended after the range is computed, so the range points at exactly these
                // entries.
                foreach (KeyPair opitem in objlineitem.OptionItems)
                {
                    optionnames.Add(opitem.Name);
                    optionvalues.Add(opitem.Value);
                }

                idx++;
            }
            rownames.Add(names);
            rowvalues.Add(values);
            rowcellstatus.Add(statuses);
            rowstatus.Add(lnstatus);
            rowstatusmessage.Add(lnmessage);
            rowlocation.Add(location);
            rowleft.Add(left);
            rowtop.Add(top);
            rowwidth.Add(width);
            rowheight.Add(height);
            rowindex.Add(rowidx);
            rowcellstatusmessage.Add(cellstatusmessage);
            rowcelldataentrytype.Add(celldataentrytype);
            rowcelloptionsfrom.Add(optionsfrom);
            rowcelloptionsto.Add(optionsto);
        }

        public override void SetLineDataCOMSupport(bool bsyncdotnet, List<string[]> rownames, List<string[]> rowvalues, List<int[]> rowcellstatuses, List<string[]> rowcellstatusmessages, List<int> rowstates, List<string> rowstatusmessages, List<int> rowlocations, List<int> rowlefts, List<int> rowtops, List<int> rowwidths, List<int> rowheights)
        {
            // Thin logging wrapper; the bulk method does the validation and the engine write.
            Globals.LogServerEvent(m_username, "DocumentDef.SetLineDataCOMSupport", true);
            UpdateLineDataBulk_DLLMethod(bsyncdotnet, rownames, rowvalues, rowcellstatuses, rowcellstatusmessages, rowstates, rowstatusmessages, rowlocations, rowlefts, rowtops, rowwidths, rowheights);
            Globals.LogServerEvent(m_username, "DocumentDef.SetLineDataCOMSupport successfully completed", true);
        }
        private void UpdateLineDataBulk_DLLMethod(bool bsyncdotnet, List<string[]> lstarrnames, List<string[]> lstarrvalues, 
                                                    List<int[]> lstarrcellstatuses, List<string[]> lstarrcellstatusmessages,
                                                    List<int> lstarrstates, List<string> lstarrstatemessages,
                                                    List<int> lstarrlocations, List<int> lstarrlefts, List<int> lstarrtops,List<int> lstarrwidths, List<int> lstarrheights)
        {

            // All eleven lists must have the same length, one entry per row; any mismatch returns
            // without touching the engine or reporting an error to the caller.
            if (lstarrnames.Count != lstarrvalues.Count
                    || lstarrnames.Count != lstarrcellstatuses.Count
                    || lstarrnames.Count != lstarrcellstatusmessages.Count
                    || lstarrnames.Count != lstarrstates.Count
                    || lstarrnames.Count != lstarrstatemessages.Count
                    || lstarrnames.Count != lstarrlocations.Count
                    || lstarrnames.Count != lstarrlefts.Count
                    || lstarrnames.Count != lstarrtops.Count
                    || lstarrnames.Count != lstarrwidths.Count
                    || lstarrnames.Count != lstarrheights.Count) return;

            // Cells of a row are joined into one string per property with form feed separators,
            // the same format RefreshLineDataBulk_DLLMethod splits when reading rows back.
            string[] strarrnames = new string[lstarrnames.Count];
            string[] strarrvalues = new string[lstarrnames.Count];
            string[] strarrstatuses = new string[lstarrnames.Count];
            string[] strarrstatusmessages = new string[lstarrnames.Count];
            
            for (int i = 0; i < lstarrnames.Count; i++)
            {
                string[] names = lstarrnames[i];
                string[] values = lstarrvalues[i];
                int[] cellstatuses = lstarrcellstatuses[i];
                string[] cellstatusmessages = lstarrcellstatusmessages[i];

                // A row whose cell arrays differ in length is skipped, leaving its joined strings
                // null in the arrays sent to the engine while its row-level values are still sent.
                if (names.Length != values.Length
                             || names.Length != cellstatuses.Length
                             || names.Length != cellstatusmessages.Length) continue;
                for(int j = 0; j < names.Length; j++)
                {
                    // The separator goes before each cell after the first, so cells a, b and c
                    // become a, form feed, b, form feed, c; statuses are appended as decimal text.
                    if(j>0)
                    {
                        strarrnames[i] += '\f';
                        strarrvalues[i] += '\f';
                        strarrstatuses[i] += '\f';
                        strarrstatusmessages[i] += '\f';
                    }
                    strarrnames[i] += names[j];
                    strarrvalues[i] += values[j];
                    strarrstatuses[i] += cellstatuses[j];
                    strarrstatusmessages[i] += cellstatusmessages[j];
                }
            }

            // The engine interface takes System.Array references, so the typed arrays are passed
            // through Array variables by ref.
            Array objarrnames = strarrnames;
            Array objarrvalues = strarrvalues;
            Array objarrstatuses = strarrstatuses;
            Array objarrstatusmessages = strarrstatusmessages;
            Array objarrstates = lstarrstates.ToArray();
            Array objarrstatemessages = lstarrstatemessages.ToArray();
            Array objarrlocations = lstarrlocations.ToArray();
            Array objarrlefts = lstarrlefts.ToArray();
            Array objarrtops = lstarrtops.ToArray();
            Array objarrwidths = lstarrwidths.ToArray();
            Array objarrheights = lstarrheights.ToArray();
            EngineIf.COMSetLineRows(m_comengine, ref objarrnames, ref objarrvalues, ref objarrstatuses, ref objarrstatusmessages, ref objarrstates, ref objarrstatemessages, ref objarrlocations, ref objarrlefts, ref objarrtops, ref objarrwidths, ref objarrheights);
            // With bsyncdotnet the local rows are reloaded from the engine, picking up anything it
            // recalculated; without it m_linedata still holds the earlier rows.
            if(bsyncdotnet)
                RefreshLineDataFromCOM_DLLMethod();
        }

        public override void SetLineDataCOMSupport(List<string[]> rownames, List<string[]> rowvalues)
        {
            // Thin logging wrapper around the name and value synchroniser below.
            Globals.LogServerEvent(m_username, "DocumentDef.SetLineDataCOMSupport", true);
            SyncLineDataWithDotNetAndCOM_DLLMethod(rownames, rowvalues);
            Globals.LogServerEvent(m_username, "DocumentDef.SetLineDataCOMSupport successfully completed", true);
        }
        private void SyncLineDataWithDotNetAndCOM_DLLMethod(List<string[]> rownames, List<string[]> rowvalues)
        {
            // Replaces engine rows using names and values only. Local rows are cleared but not
            // rebuilt, so m_linedata stays empty until a later refresh.
            int i = 0;
            int colidx = 0;
            if (m_comengine == null) return;
            m_linedata.Clear();
            EngineIf.COMInitLineData(m_comengine);
            // rowvalues is indexed in step with rownames, so it needs at least as many rows, and
            // each values array at least as many items as its names array.
            foreach (string[] row in rownames)
            {
                int itemidx = 0;
                EngineIf.COMCreateLineData(m_comengine);
                string[] values = rowvalues[i];
                foreach (string item in row)
                {
                    // The cell's column comes from the profile header position, not its place in
                    // the row; unknown names are skipped.
                    LineHeader objheader = m_profile.FindLineHeader(item, ref colidx);
                    if (objheader != null)
                    {
                        // Engine rows and columns are 1-based, so profile column colidx becomes
                        // colidx + 1; slot 2 holds the cell value.
                        EngineIf.COMSetLineItemDataString(m_comengine, i + 1, colidx + 1, 2, values[itemidx]);
                    }
                    itemidx++;
                }
                i++;
            }
        }

        public bool COMAvailable(ref string strerrmsg)
        {
            // Shared precondition for engine calls; it sets the message only when failing and
            // leaves strerrmsg alone otherwise.
            if (m_comengine == null)
            {
                strerrmsg = "Unable to reference server object, check DbCapture installation";
                return false;
            }
            else return true;
        }
        private bool QueueEntryAvailable(ref string strerrmsg)
        {
            if (m_queueentry == null)
            {
                strerrmsg = "Cannot set property, no queue entry header is assigned.";
                return false;
            }
            else return true;
        }

        private bool TemplateAvailable(ref string strerrmsg)
        {
            if (m_template == null)
            {
                strerrmsg = "Cannot set property, document does not have template assigned.";
                return false;
            }
            else return true;
        }
        public override bool Validate(ref string strerrmsg)
        {
            // Runs the engine's validation script, then reloads everything including line rows so
            // statuses set by the script are visible locally. A script failure returns false with
            // its message and skips the reload.
            Globals.LogServerEvent(m_username, "DocumentDef.Validate", true);
            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;

            Common.LogDocumentState(m_username, m_queueentry, this);

            Globals.LogServerEvent("About to execute COM EngineIf.dbcsDbFormValidationScript");
            bsuccess = EngineIf.dbcsDbFormValidationScript(m_comengine, ref strerrmsg);
            Globals.LogServerEvent("Sucessfully executed EngineIf.dbcsDbFormValidationScript");

            if (bsuccess == false) return false;

            Globals.LogServerEvent("About to execute RefreshFromCOM_DLLMethod");

            // Line data is included because validation rules can change row and cell statuses.
            this.RefreshFromCOM_DLLMethod(true);

            Globals.LogServerEvent("Sucessfully executed RefreshFromCOM_DLLMethod");

            Common.LogDocumentState(m_username, m_queueentry, this);
            Globals.LogServerEvent(m_username, "DocumentDef.Validate successfully completed", true);
            return true;
        }
        public override bool ProcessOCRData(ref string strerrmsg)
        {
            // Same as the two-argument overload with bpresavetemplate true.
            bool bsuccess = false;
            Globals.LogServerEvent(m_username, "DocumentDef.ProcessOCRData", true);
            bsuccess = this._ProcessOCRData(true, ref strerrmsg);
            Globals.LogServerEvent(m_username, "DocumentDef.ProcessOCRData completed", true);
            return bsuccess;
        }
        public override bool ProcessOCRData(bool bpresavetemplate, ref string strerrmsg)
        {
            bool bsuccess = false;
            Globals.LogServerEvent(m_username, "DocumentDef.ProcessOCRData", true);
            bsuccess = this._ProcessOCRData(bpresavetemplate, ref strerrmsg);
            Globals.LogServerEvent(m_username, "DocumentDef.ProcessOCRData completed", true);
            return bsuccess;
        }
        private bool _ProcessOCRData(bool bpresavetemplate, ref string strerrmsg)
        {
            // Order matters: pending template edits are saved first so OCR processing sees them,
            // then OCR runs, local state is reloaded, identifiers are rebuilt from the refreshed
            // queue entry, identifier zones are re-extracted and tags re-extracted.
            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;
            if (this.TemplateAvailable(ref strerrmsg) == false) return false;

            Common.LogDocumentState(m_username, m_queueentry, this);
            if (m_templateisdirty)
            {
                // When an identifier was re-extracted and the queue entry carries a subtype other
                // than empty or 0, the secondary flag is forced on and the template switched to
                // Disambiguate 1 before saving.
                if (m_primaryisdirty || m_secondaryisdirty)
                {
                    if (!String.IsNullOrEmpty(m_queueentry.TemplateSubType) && m_queueentry.TemplateSubType != "0")
                    {
                        m_secondaryisdirty = true;
                        m_template.Disambiguate = 1;
                    }
                }

                // A failed save stops processing, leaving the dirty flags as they were.
                if (!SaveTemplate(ref strerrmsg)) return false;
            }
            // Flags are cleared even when no save was needed, so the next call starts clean.
            SetTemplateIsDirty(false);
            SetPrimaryIsDirty(false);
            SetSecondaryIsDirty(false);

            if(m_comengine == null)
            {
                strerrmsg = "Unable perform operation, missing COM reference";
                return false;
            }
            if (m_clientsession == null)
            {
                strerrmsg = "Unable perform operation, missing session reference";
                return false;
            }
            // Requires bits 1 and 4; these checks run after the template save above.
            if((m_permissions & 1) == 0 || (m_permissions & 4) == 0)
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }

            Globals.LogServerEvent(m_username, "about to COM:dbcsProcessOCRData", false);
            bsuccess = EngineIf.dbcsProcessOCRData(m_comengine, ref strerrmsg);
            Globals.LogServerEvent(m_username, "COM:dbcsProcessOCRData complete", false);
            if (bsuccess == false) return false;

            // Line rows are included because OCR processing produces new row data.
            this.RefreshFromCOM_DLLMethod(true);

            // Rebuilt after the refresh, which already rebuilt them once; this keeps them in step
            // with the queue entry state left by OCR.
            CreatePrimaryID();
            CreateSecondaryID();

            // A false result with an empty message means extraction was skipped rather than
            // failed, and ExtractDocumentIdentifiers does not pass that case up.
            bool bvalid = ExtractDocumentIdentifiers(ref strerrmsg);
            if (bvalid == false) return false;

            // #~NONE~# is the field name used when no particular tag is targeted; ExtractTagData
            // also skips its permission checks for this name.
            bvalid = ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg);
            if (bvalid == false) return false;

            Common.LogDocumentState(m_username, m_queueentry, this);
            return bsuccess;
        }
        public bool ExtractDocumentIdentifiers(ref string strerrmsg)
        {
            // Resolves each identifier's DataLocation to a page position: 0 first front, -1 last
            // front, -10 first back, -11 last back; other values are used as given. Example: three
            // sheets and DataLocation -1 resolve to GetDocPage(2, false), the front of sheet 3.
            int datalocation = 0;
            int lastfrontpage = GetDocPage(m_lastsheetindex - 1, false);
            int lastbackpage = GetDocPage(m_lastsheetindex - 1, true);
            int firstfrontpage = GetDocPage(0, false);
            int firstbackpage = GetDocPage(0, true);
            // primary ID
            if (m_primaryid.DataLocation == 0)
                datalocation = firstfrontpage;
            else if (m_primaryid.DataLocation == -1)
                datalocation = lastfrontpage;
            else if (m_primaryid.DataLocation == -10)
                datalocation = firstbackpage;
            else if (m_primaryid.DataLocation == -11)
                datalocation = lastbackpage;
            else datalocation = m_primaryid.DataLocation;

            // False with an empty message means the step was skipped (FloatingTextIdRequired or
            // SecondaryConfigurationAllowed said no), which is not treated as an error; a message
            // means a real failure.
            if (!ExtractPrimaryData(datalocation, ref strerrmsg))
            {
                if(strerrmsg != "")
                {
                    return false;
                }
            }

            // secondary ID
            if (m_secondaryid.DataLocation == 0)
                datalocation = firstfrontpage;
            else if (m_secondaryid.DataLocation == -1)
                datalocation = lastfrontpage;
            else if (m_secondaryid.DataLocation == -10)
                datalocation = firstbackpage;
            else if (m_secondaryid.DataLocation == -11)
                datalocation = lastbackpage;
            else
                datalocation = m_secondaryid.DataLocation;

            // The secondary step follows the same rule, so a skipped primary does not prevent the
            // secondary extraction.
            if (!ExtractSecondaryData(datalocation, ref strerrmsg))
            {
                if(strerrmsg != "")
                {
                    return false;
                }
            }
            return true;
        }
        public override bool OnHold(string message, ref string strerrmsg)
        {
            // Puts the document on hold in the engine with the client's message, then refreshes
            // only the queue entry.
            Globals.LogServerEvent(m_username, "DocumentDef.OnHold", true);
            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;

            Common.LogDocumentState(m_username, m_queueentry, this);
            Globals.LogServerEvent(m_username, "about to COM:dbcsOnHoldUnlockedDocument", false);
            bsuccess = EngineIf.dbcsOnHoldUnlockedDocument(m_comengine, ref message, ref strerrmsg);
            Globals.LogServerEvent(m_username, "COM:dbcsOnHoldUnlockedDocument complete", false);

            // Refreshed before the result is checked, so the queue entry reflects whatever the
            // engine recorded even when the call failed.
            m_queueentry.RefreshFromCOM_DLLMethod();
            if (bsuccess == false) return false;
            Common.LogDocumentState(m_username, m_queueentry, this);
            Globals.LogServerEvent(m_username, "DocumentDef.OnHold successfully completed", true);
            return true;
        }

        public override bool Reinstate(ref string strerrmsg)
        {
            // Same shape as OnHold: the engine call, a queue entry refresh regardless of outcome,
            // then the result check.
            Globals.LogServerEvent(m_username, "DocumentDef.Reinstate", true);
            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;

            Common.LogDocumentState(m_username, m_queueentry, this);
            Globals.LogServerEvent(m_username, "about to COM:dbcsReinstateUnlockedDocument", false);
            bsuccess = EngineIf.dbcsReinstateUnlockedDocument(m_comengine, ref strerrmsg);
            Globals.LogServerEvent(m_username, "COM:dbcsReinstateUnlockedDocument complete", false);
            m_queueentry.RefreshFromCOM_DLLMethod();
            if (bsuccess == false) return false;
            Common.LogDocumentState(m_username, m_queueentry, this);
            Globals.LogServerEvent(m_username, "DocumentDef.Reinstate successfully completed", true);
            return true;
        }

        // IDocument
        public override bool Delete(string message, ref int deletestatus, ref string deletestatusmsg, ref string strerrmsg)
        {
            // Success needs the engine call to return true and the refreshed queue entry to show
            // DBCState -1. Script warnings (deletestatus 1), script errors (2) and any status
            // message are appended to strerrmsg one per line without changing the result on their
            // own.
            Globals.LogServerEvent(m_username, "DocumentDef.Delete", true);
            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;

            Common.LogDocumentState(m_username, m_queueentry, this);
            Globals.LogServerEvent(m_username, "about to COM:dbcsDeleteUnlockedDocument", false);
            // The engine may rewrite message and fills deletestatus and deletestatusmsg through
            // ref.
            bsuccess = EngineIf.dbcsDeleteUnlockedDocument(m_comengine, ref message, ref strerrmsg, ref deletestatus, ref deletestatusmsg);
            Globals.LogServerEvent(m_username, "about to COM:dbcsDeleteUnlockedDocument", false);
            m_queueentry.RefreshFromCOM_DLLMethod();

            if (bsuccess == false)
            {
                return false;
            }
            else if (deletestatus == 1)
            {
                if(strerrmsg != "") strerrmsg += "\n";
                strerrmsg += "Delete script warning";
            }

            else if (deletestatus == 2)
            {
                if(strerrmsg != "") strerrmsg += "\n";
                strerrmsg += "Delete script error";
            }

            // The script's own message follows the warning or error notice, separated by a newline
            // when text is already present.
            if(deletestatusmsg != "")
            {
                if(strerrmsg != "") strerrmsg += "\n";
                strerrmsg += deletestatusmsg;
            }

            // Even after a successful call, a queue entry state other than -1 turns the result
            // into failure, with this notice placed before any earlier messages.
            if (m_queueentry.DBCState != -1)
            {
                string s = strerrmsg;
                strerrmsg = "DbCapture state has not been set to delete status";
                if (s != "") strerrmsg += "\n" + s;
                return false;
            }
            Common.LogDocumentState(m_username, m_queueentry, this);
            Globals.LogServerEvent(m_username, "DocumentDef.Delete successfully completed", true);
            return true;
        }
        // IDocument
        public override int Accept(ref string strrejectmsg, int nstate, ref string strerrmsg)
        {
            // Returns a state code: 0 when engine, queue entry or template is missing; 1 engine
            // validation failure; 2 engine reject; 3 highest remaining status is 1; 4 it is
            // higher; 5 accepted. A caller passing exactly 5 skips the engine accept and goes
            // straight to the accept bookkeeping; a value above 5 is returned unchanged.
            Globals.LogServerEvent(m_username, "DocumentDef.Accept", true);
            bool bsuccess = false;
            bool breject = false;
            bool bclearuserdata = false;
            if (COMAvailable(ref strerrmsg) == false) return 0;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return 0;
            if (this.TemplateAvailable(ref strerrmsg) == false) return 0;

            Common.LogDocumentState(m_username, m_queueentry, this);
            // The template user data is saved so it can be restored whenever acceptance does not
            // complete.
            string saveusrdata = m_template.UserData;
            int saveusrdataprim = m_template.UserDataPrimary;

            // May copy the user data tag into the template and set bclearuserdata, which decides
            // below whether the template is marked dirty.
            UserDataAssignFromDocument(ref bclearuserdata);

            if(nstate < 5)
            {
                // The possibly updated user data is pushed before the accept so engine scripts see
                // it.
                m_template.UpdateUserDataToCOM_DLLMethod(m_template.UserData, m_template.UserDataPrimary);
                bsuccess = EngineIf.dbcsManualAccept(m_comengine, ref breject, ref strrejectmsg, ref strerrmsg);
                // Reload happens before the result is examined, so StatusAbsolute reads the
                // statuses left by this accept run.
                this.RefreshFromCOM_DLLMethod(true);
                if (bsuccess == false)       // validation error
                    nstate = 1;
                else if (breject == true)   // document reject
                    nstate = 2;
                else
                {
                    // see if not enough absolute type
                    int nstat = StatusAbsolute();
                    // Example: a document status of 0 with tag statuses 0, 1, 0 gives 1 and so
                    // state 3; a tag at 2 gives state 4; all zeros give state 5.
                    if (nstat != 0)
                    {
                        if (nstat == 1)
                            nstate = 3;
                        else
                            nstate = 4;
                    }
                    else nstate = 5;
                }
            }

            // Any outcome other than 5 restores the saved user data, undoing the assignment above.
            if (nstate != 5)
            {
                m_template.UserData = saveusrdata;
                m_template.UserDataPrimary = saveusrdataprim;

                Common.LogDocumentState(m_username, m_queueentry, this);
                return nstate;
            }

            // Accepted: the queue entry is marked manually accepted, not rejected, with state 3,
            // and written back to the engine.
            m_queueentry.ManuallyAccepted = true;
            m_queueentry.Reject = false;
            m_queueentry.DBCState = 3;
            m_queueentry.UpdateToCOM_DLLMethod();

            // Dirty only when the user data changed; SetTemplateIsDirty still needs permission
            // bits 1 and 8.
            if (bclearuserdata) SetTemplateIsDirty(true);
            // Runs after acceptance so zones learned from candidates become part of the template.
            CandidatesToTemplateZones();

            Common.LogDocumentState(m_username, m_queueentry, this);
            Globals.LogServerEvent(m_username, "DocumentDef.Accept successfully completed", true);
            return 5;
        }
        private void CandidatesToTemplateZones()
        {
            // Requires bits 1, 8 and 16. Gives each tag with AutoTemplate 1, a DataType other than
            // 500 and no region the rectangle of its best candidate; m_candidates is filled by
            // GetCandidates, so without that call no group is found and nothing changes.
            string strerrmsg = "";
            if ((m_permissions & 1) == 0) return;
            if ((m_permissions & 8) == 0) return;
            if ((m_permissions & 16) == 0) return;

            foreach (Tag objtag in m_tags)
            {
                if (objtag.Extraction != null)
                {
                    if (objtag.Extraction.AutoTemplate == 1)
                    {
                        if (objtag.DataType != 500 && objtag.Extraction.Region == null)
                        {
                            OCRText candidate = this.FindBestCandidate(objtag);
                            if (candidate != null)
                            {
                                // Any error message from _AddTagExtraction is discarded here; the
                                // loop continues with the next tag.
                                _AddTagExtraction(objtag, objtag.DataLocation, candidate.Left, candidate.Top, candidate.Width, candidate.Height, ref strerrmsg);
                            }
                        }
                    }
                }
            }
        }
        // find closest found candidate for
        // for given doc object
        private OCRText FindBestCandidate(Tag objtag)
        {
            // Looks up the candidate group by the tag name and takes its first entry as the best;
            // null when there is no group or it is empty.
            OCRText objret = null;
            CandidatesGroup group = m_candidates.FindByRef(objtag.Name);
            if (group == null) return null;
            if (group.Count > 0)
                objret = group[0];
            return objret;
        }

        // extraction related functions
        public bool FilterDocument(ref string strerrmsg)
        {
            // Returns true once the engine and queue entry exist, whatever the filter call
            // reports; the refresh leaves line rows alone.
            bool bvalid = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;
            bvalid = EngineIf.dbcsFilterDocument(m_comengine);
            this.RefreshFromCOM_DLLMethod(false);
            return true;
        }

        public override bool ExtractLineLevelData(ref string strerrmsg)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.ExtractLineLevelData", true);

            // Requires bits 1 and 4 in addition to engine and queue entry. Runs line extraction
            // with re-evaluation requested, then validation (which reloads everything) and one
            // more full reload.
            bool bsuccess = false;
            bool breevaluate = true;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;
            if ((m_permissions & 1) == 0)
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }
            if ((m_permissions & 4) == 0)
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }

            // breevaluate is passed by ref, so the engine can change it.
            bsuccess = EngineIf.dbcsExtractOCRRegionsLineLevel(m_comengine, ref breevaluate, ref strerrmsg);
            if (bsuccess == false) return false;
            if (Validate(ref strerrmsg) == false) return false;
            this.RefreshFromCOM_DLLMethod(true);
            return true;
        }
        private bool CalculateLineLevelData(ref string strerrmsg)
        {
            // Internal variant used after table and anchor edits: no permission checks,
            // re-evaluation off, no validation, and the reload passes false so local line rows are
            // not reloaded here.
            bool bsuccess = false;
            bool breevaluate = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;
            bsuccess = EngineIf.dbcsExtractOCRRegionsLineLevel(m_comengine, ref breevaluate, ref strerrmsg);
            if (bsuccess == false) return false;
            this.RefreshFromCOM_DLLMethod(false);
            return true;
        }

        public bool FloatingTextIdRequired()
        {
            // True unless the queue entry's TemplateType parses to 1 to 255. Example: 12 gives
            // false; 0, 300 or non-numeric text give true. Primary extraction runs only when this
            // is true.
            int num = 0;
            bool breq = true;
            if (Int32.TryParse(m_queueentry.TemplateType, out num))
            {
                if (num > 0 && num < 256) breq = false;
            }
            return breq;
        }

        // Specific to identification
        public bool ExtractSecondaryData(int datalocation, ref string strerrmsg)
        {
            // Re-extracts the secondary zone at the stored coordinates on the given page. When the
            // registry setting QueueTable2250 under the server's default key is 1 and secondary
            // text already exists, extraction is skipped and true returned, keeping the existing
            // text.
            string value = "";
            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;
            // Returns false without setting strerrmsg, which ExtractDocumentIdentifiers reads as a
            // skip.
            if (SecondaryConfigurationAllowed() == false) return false;

            int left = m_secondaryid.Left;
            int top = m_secondaryid.Top;
            int width = m_secondaryid.Width;
            int height = m_secondaryid.Height;

            /* display text can be changed w/o click-extraction
             */
             string freeform_2250 = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "QueueTable2250", "0");
             // Any setting value other than 1, or missing text, forces a fresh extraction; the
             // reload afterwards rebuilds the identifiers from the updated queue entry.
             if (freeform_2250 != "1" || String.IsNullOrEmpty(m_secondaryid.Text))
             {
                 bsuccess = EngineIf.dbcsExtractSecondaryData(m_comengine, ref datalocation, ref left, ref top, ref width, ref height, ref value, ref strerrmsg);
                 if (bsuccess == false)
                 {
                     return false;
                 }

                 this.RefreshFromCOM_DLLMethod(false);
             }
            return true;
        }
        public override bool ExtractSecondaryData(int datalocation, int left, int top, int width, int height, ref string value, ref string strerrmsg)
        {
            // Client-driven secondary extraction at new coordinates: after the engine call the
            // document is reloaded without line rows, tags are re-extracted, and the template and
            // secondary dirty flags are set so the next save stores the new zone.
            Globals.LogServerEvent(m_username, "DocumentDef.ExtractSecondaryData", true);

            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;
            if (SecondaryConfigurationAllowed() == false) return false;

            bsuccess = EngineIf.dbcsExtractSecondaryData(m_comengine, ref datalocation, ref left, ref top, ref width, ref height, ref value, ref strerrmsg);
            if (bsuccess == false)
            {
                return false;
            }
            this.RefreshFromCOM_DLLMethod(false);

            // Tags are re-extracted because table and tag zones can depend on the identified
            // template.
            bool tvalid = ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg);
            if (tvalid == false) return false;

            this.SetTemplateIsDirty(true);
            this.SetSecondaryIsDirty(true);
            return true;
        }

        private bool SecondaryConfigurationAllowed()
        {
            // Allowed when the secondary identifier is enabled, or when its Value parses to a
            // positive integer; 0, empty or non-numeric values are refused.
            int num = 0;
            if (m_secondaryid.Enabled) return true;
            if (Int32.TryParse(m_secondaryid.Value, out num))
            {
                if (num > 0) return true;
            }
            return false;
        }

        public bool ExtractPrimaryData(int datalocation, ref string strerrmsg)
        {
            // Primary counterpart of ExtractSecondaryData: skipped with false and no message when
            // FloatingTextIdRequired is false, and skipped with true when setting QueueTable2250
            // is 1 and primary text exists.
            string value = "";
            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;
            if (this.FloatingTextIdRequired() == false) return false;

            int left = m_primaryid.Left;
            int top = m_primaryid.Top;
            int width = m_primaryid.Width;
            int height = m_primaryid.Height;

            /* text readable from client and can be changed without
             * requiring a repeat click-extraction unless DB thinks necessary
             * via data entry rules triggering 2250
             */
            string freeform_2250 = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "QueueTable2250", "0");
            // Text set by the client survives unless the setting is not 1 or no text exists yet.
            if (freeform_2250 != "1" || String.IsNullOrEmpty(m_primaryid.Text))
            {
                bsuccess = EngineIf.dbcsExtractPrimaryData(m_comengine, ref datalocation, ref left, ref top, ref width, ref height, ref value, ref strerrmsg);
                if (bsuccess == false)
                {
                    return false;
                }
                this.RefreshFromCOM_DLLMethod(false);
            }
            return true;
        }

        public override bool ExtractGenericData(int datalocation, int left, int top, int width, int height, ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value, ref string strerrmsg)
        {
            // Reads text from an arbitrary region with extraction type 1; the text and the found
            // rectangle come back through ref parameters, and no local state changes.
            Globals.LogServerEvent(m_username, "DocumentDef.ExtractGenericData", true);
            bool bsuccess = false;
            int type = 1;
            if (COMAvailable(ref strerrmsg) == false) return false;

            // The engine fills iceptleft to iceptheight with the rectangle where text was found,
            // which may differ from the requested region.
            bsuccess = EngineIf.dbcsExtractData(m_comengine, ref datalocation, ref type, ref left, ref top, ref width, ref height, ref iceptleft, ref icepttop, ref iceptwidth, ref iceptheight, ref value, ref strerrmsg);
            if (bsuccess == false)
            {
                return false;
            }
            return true;
        }
        public override bool ExtractToNonZonalTag(string name, int datalocation, int left, int top, int width, int height, ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value, ref string strerrmsg)
        {
            // Like ExtractGenericData but uses the named tag's data type, stores the text in that
            // tag and pushes the values of all tags to the engine.
            Globals.LogServerEvent(m_username, "DocumentDef.ExtractToNoneZonalTag", true);
            bool bsuccess = false;
            int odvtype = 1;
            if (COMAvailable(ref strerrmsg) == false) return false;

            Tag objtag = this.FindTag(name);
            if (objtag == null)
            {
                strerrmsg = "Unexpected error, unable to find keyed in/external field";
                return false;
            }

            // The tag's own type replaces the default 1, so the engine reads the region the way
            // the field expects.
            odvtype = objtag.DataType;

            bsuccess = EngineIf.dbcsExtractData(m_comengine, ref datalocation, ref odvtype, ref left, ref top, ref width, ref height, ref iceptleft, ref icepttop, ref iceptwidth, ref iceptheight, ref value, ref strerrmsg);
            if (bsuccess == false)
            {
                return false;
            }
            // Only the value is stored; the tag's rectangle is not updated from the intercept
            // values.
            objtag.Value = value;
            this.UpdateTagsToCOM_DLLMethod();
            return true;
        }
        public override bool ExtractPrimaryData(int datalocation, int left, int top, int width, int height, ref string value, ref string strerrmsg)
        {
            // Same flow as the client secondary extraction: engine call, reload without line rows,
            // tag re-extraction, then template and primary dirty flags.
            Globals.LogServerEvent(m_username, "DocumentDef.ExtractPrimaryData", true);
            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;
            if (this.FloatingTextIdRequired() == false) return false;

            bsuccess = EngineIf.dbcsExtractPrimaryData(m_comengine, ref datalocation, ref left, ref top, ref width, ref height, ref value, ref strerrmsg);
            if (bsuccess == false)
            {
                return false;
            }
            this.RefreshFromCOM_DLLMethod(false);

            bool tvalid = ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg);
            if (tvalid == false) return false;

            this.SetTemplateIsDirty(true);
            this.SetPrimaryIsDirty(true);
            return true;
        }
        public bool ExtractDocumentTags(string fieldname, bool validate, bool reset, ref string strerrmsg)
        {
            // Shared tag extraction step used after identifier changes. With validate true the
            // validation script also runs, which already reloads everything; a reload without line
            // rows follows on each successful path.
            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;
            if (this.TemplateAvailable(ref strerrmsg) == false) return false;
            // All four arguments go by ref, so the engine may change fieldname, validate and
            // reset; the validate test below sees the returned value.
            bsuccess = EngineIf.dbcsExtractDocumentTags(m_comengine, ref fieldname, ref validate, ref reset, ref strerrmsg);
            if (bsuccess == false)
                return false;

            if (validate)
            {
                if (Validate(ref strerrmsg) == false) return false;
            }
            this.RefreshFromCOM_DLLMethod(false);
            return true;
        }
      
        // extract a not specific tag
        // i.e. a non-standard extraction process
        // executed on server
        public override bool ExtractTagData(string fieldname, bool validate, bool reset, ref string strerrmsg)
        {
            // Permission bits 1 and 4 are checked only when a specific field is named; the
            // #~NONE~# pass is allowed without them.
            Globals.LogServerEvent(m_username, "DocumentDef.ExtractTagData", true);
            if (fieldname != "#~NONE~#")
            {
                if ((m_permissions & 1) == 0)
                {
                    strerrmsg = "You do not have the required permissions.";
                    return false;
                }
                if ((m_permissions & 4) == 0)
                {
                    strerrmsg = "You do not have the required permissions.";
                    return false;
                }
            }
            return this.ExtractDocumentTags(fieldname, validate, reset, ref strerrmsg);
        }
        private void UserDataAssignFromDocument()
        {
            // Overload for callers that do not need to know whether the template user data
            // changed.
            bool bdummy = false;
            UserDataAssignFromDocument(ref bdummy);
        }
        private void UserDataAssignFromDocument(ref bool dirtyset)
        {
            // Copies the user data tag's value into the template with UserDataPrimary 1 in three
            // cases, tested in order: the queue entry has secondary text, the tag's DataLocation
            // is -4, or FloatingTextIdRequired is true. Otherwise the template is untouched and
            // dirtyset keeps the value passed in.
            if (m_userdata == null) return;

            // Needs a queue entry and template; Accept checks both before calling.
            if (!String.IsNullOrEmpty(m_queueentry.SecondaryText))  // must be on primary
            {
                m_template.UserDataPrimary = 1;
                m_template.UserData = m_userdata.Value;
                dirtyset = true;
                return;
            }

            int datalocation = m_userdata.DataLocation;
            if (datalocation == -4)
            {
                m_template.UserDataPrimary = 1;
                m_template.UserData = m_userdata.Value;
                dirtyset = true;
                return;
            }
            // non conditional item!
            if (FloatingTextIdRequired())
            {
                // Reached when neither earlier case applied; a template type outside 1 to 255 also
                // sends user data to the primary.
                m_template.UserDataPrimary = 1;
                m_template.UserData = m_userdata.Value;
                dirtyset = true;
                return;
            }
        }
        public override bool SetDotMatrix(bool value, ref string strerrmsg)
        {
            // Sets template ExtractType to 1 for true or 0 for false, saves the template at once
            // instead of waiting for the dirty flag, then reinitialises document status in the
            // engine and refreshes the queue entry.
            Globals.LogServerEvent(m_username, "DocumentDef.SetDotMatrix", true);
            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;
            if (this.TemplateAvailable(ref strerrmsg) == false) return false;
            Common.LogDocumentState(m_username, m_queueentry, this);
            if (value)
                m_template.ExtractType = 1;
            else
                m_template.ExtractType = 0;

            // A save failure stops here, before the status reinitialisation.
            if (!SaveTemplate(ref strerrmsg)) return false;

            SetTemplateIsDirty(false);

            Globals.LogServerEvent(m_username, "about to COM:dbcsDocumentStatusInitialize", false);
            // Reinitialising makes the engine re-evaluate the document under the new extraction
            // type.
            bsuccess = EngineIf.dbcsDocumentStatusInitialize(m_comengine, ref strerrmsg);
            Globals.LogServerEvent(m_username, "COM:dbcsDocumentStatusInitialize complete", false);
            if (bsuccess == false)
            {
                return false;
            }

            m_queueentry.RefreshFromCOM_DLLMethod();
            Common.LogDocumentState(m_username, m_queueentry, this);
            return true;
        }

        public override bool SetDisambiguateFlag(bool enabled, ref string strerrmsg)
        {
            // Enabling only sets Disambiguate 1 and enables the secondary. Disabling also wipes
            // the secondary zone, value and text locally and in the queue entry and writes the
            // queue entry back; both paths then save the template immediately.
            Globals.LogServerEvent(m_username, "DocumentDef.SetDisambiguateFlag", true);
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.TemplateAvailable(ref strerrmsg) == false) return false;

            if (enabled)
            {
                m_template.Disambiguate = 1;
                m_secondaryid.Enabled = true;
            }
            else
            {
                m_template.Disambiguate = 0;
                m_secondaryid.Enabled = false;
                m_secondaryid.Left = 0;
                m_secondaryid.Top = 0;
                m_secondaryid.Width = 0;
                m_secondaryid.Height = 0;
                m_secondaryid.Value = "0";
                m_secondaryid.Text = "";
                SetSecondaryIsDirty(false);
                // Subtype 0 and empty coordinates in the queue entry stop CreateSecondaryID from
                // restoring the old zone on the next refresh.
                m_queueentry.TemplateSubType = "0";
                m_queueentry.SecondaryText = "";
                m_queueentry.SecondaryLeft = "";
                m_queueentry.SecondaryTop = "";
                m_queueentry.SecondaryWidth = "";
                m_queueentry.SecondaryHeight = "";
                m_queueentry.UpdateToCOM_DLLMethod();
            }

            // Saved at once so the change is persisted before any further processing; the flags
            // are cleared afterwards.
            if (!SaveTemplate(ref strerrmsg)) return false;

            SetTemplateIsDirty(false);
            SetPrimaryIsDirty(false);
            SetSecondaryIsDirty(false);

            return true;
        }
        public override bool RefreshOCR(ref string strerrmsg)
        {
            // Saves a dirty template, reinitialises document status in the engine and refreshes
            // only the queue entry; tags and rows are not reloaded here.
            Globals.LogServerEvent(m_username, "DocumentDef.RefreshOCR", true);
            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;
            Common.LogDocumentState(m_username, m_queueentry, this);

            if (m_templateisdirty)
            {
                if (!SaveTemplate(ref strerrmsg)) return false;
            }
            SetTemplateIsDirty(false);

            bsuccess = EngineIf.dbcsDocumentStatusInitialize(m_comengine, ref strerrmsg);
            if (bsuccess == false) return false;

            Common.LogDocumentState(m_username, m_queueentry, this);
            m_queueentry.RefreshFromCOM_DLLMethod();
            return true;
        }
        public bool SaveTemplate(ref string strerrmsg)
        {
            // Copies the queue entry's capture and scanner profiles onto the template, pushes the
            // template to the engine and saves it; requires both template and queue entry.
            m_template.DbCaptureProfile = m_queueentry.DbCaptureProfile;
            m_template.ScannerProfile = m_queueentry.ScannerProfile;
            // The identifier flags are captured before the call because the engine takes them by
            // ref.
            bool bprimary = m_primaryisdirty;
            bool bsecondary = m_secondaryisdirty;
            m_template.UpdateToCOM_DLLMethod();
            Globals.LogServerEvent(m_username, "about to COM:dbcsSaveTemplate", false);
            bool bsuccess = EngineIf.dbcsSaveTemplate(m_comengine, ref bprimary, ref bsecondary, ref strerrmsg);
            Globals.LogServerEvent(m_username, "COM:dbcsSaveTemplate complete", false);

            // Cleared whether or not the save succeeded; m_templateisdirty is left for callers to
            // clear.
            SetPrimaryIsDirty(false);
            SetSecondaryIsDirty(false);
            return bsuccess;
        }

        // user data
        public override bool SetUserData(ref string strerrmsg)
        {
            // The value ##CLEAR## clears the template user data and sets UserDataPrimary 0; any
            // other value becomes the user data with UserDataPrimary 1. Without a user data tag
            // nothing changes and true is still returned.
            Globals.LogServerEvent(m_username, "DocumentDef.SetUserData", true);
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.TemplateAvailable(ref strerrmsg) == false) return false;

            if (m_userdata != null)
            {
                if (m_userdata.Value == "##CLEAR##")
                {
                    m_template.UserDataPrimary = 0;
                    m_template.UserData = "";
                }
                else
                {
                    m_template.UserDataPrimary = 1;
                    m_template.UserData = m_userdata.Value;
                }
                this.SetTemplateIsDirty(true);
            }
            return true;
        }

        public Tag FindTag(string name)
        {
            // Case-insensitive match on tag name by upper-casing; first match wins, null when
            // absent.
            foreach (Tag objtag in m_tags)
            {
                if (objtag.Name.ToUpper() == name.ToUpper())
                {
                    return objtag;
                }
            }
            return null;
        }
        public DocumentPseudo FindPseudo(string name, ref int idx)
        {
            // idx ends at the match position; when nothing matches it equals the list count.
            idx = 0;
            foreach (DocumentPseudo objpseudo in m_pseudos)
            {
                if (objpseudo.Name.ToUpper() == name.ToUpper())
                {
                    return objpseudo;
                }
                idx = idx + 1;
            }
            return null;
        }
        public DocumentPseudo FindPseudo(string name)
        {
            // Collects every match and returns the first, the same pseudo the indexed overload
            // finds.
            List<DocumentPseudo> plst = m_pseudos.FindAll(
            delegate(DocumentPseudo pseudotest)
            {
                return pseudotest.Name.ToUpper() == name.ToUpper();
            });
            if (plst.Count == 0) return null;   //not found
            else return plst[0];                //found
        }
        public DocumentPseudo FindLinePseudo(string name)
        {
            List<DocumentPseudo> plst = m_linepseudos.FindAll(
            delegate(DocumentPseudo pseudotest)
            {
                return pseudotest.Name.ToUpper() == name.ToUpper();
            });
            if (plst.Count == 0) return null;   //not found
            else return plst[0];                //found
        }
        public DocumentPseudo FindLinePseudo(string name, int datalocation)
        {
            // Line pseudos can share a name across pages, so the page position is part of the key;
            // used when anchoring tables on a specific page.
            List<DocumentPseudo> plst = m_linepseudos.FindAll(
            delegate(DocumentPseudo pseudotest)
            {
                return pseudotest.Name.ToUpper() == name.ToUpper()
                        && pseudotest.DataLocation == datalocation;
            });
            if (plst.Count == 0) return null;   //not found
            else return plst[0];                //found
        }
        public DocumentPseudo FindDocEndMarkPseudo(string name)
        {
            // Searches the local end mark list, not the template's DocEndMarks references.
            List<DocumentPseudo> plst = m_docendmarks.FindAll(
            delegate(DocumentPseudo pseudotest)
            {
                return pseudotest.Name.ToUpper() == name.ToUpper();
            });
            if (plst.Count == 0) return null;   //not found
            else return plst[0];                //found
        }
        public override string[] GetPrimaryData()
        {
            Globals.LogServerEvent(m_username, "DocumentDef.GetPrimaryData", true);
            return _GetPrimaryData();
        }
        private string[] _GetPrimaryData()
        {
            // Eleven slots: name, value, display name, format, left, top, width, height, data
            // location, data type, text (null text sent as empty).
            int size = 11;
            
            string[] arrdata = new string[size];
            arrdata[0] = m_primaryid.Name;
            arrdata[1] = m_primaryid.Value;
            arrdata[2] = m_primaryid.DisplayName;
            arrdata[3] = m_primaryid.Format;

            arrdata[4] = m_primaryid.Left.ToString();
            arrdata[5] = m_primaryid.Top.ToString();
            arrdata[6] = m_primaryid.Width.ToString();
            arrdata[7] = m_primaryid.Height.ToString();
            arrdata[8] = m_primaryid.DataLocation.ToString();

            arrdata[9] = m_primaryid.DataType.ToString();
            if (m_primaryid.Text == null) arrdata[10] = "";
            else arrdata[10] = m_primaryid.Text;

            return arrdata;
        }
        public override string[] GetSecondaryData()
        {
            Globals.LogServerEvent(m_username, "DocumentDef.GetSecondaryData", true);
            return _GetSecondaryData();
        }
        private string[] _GetSecondaryData()
        {
            // Ten slots: name, value, display name, left, top, width, height, data location,
            // Enabled as True or False, text (null sent as empty). There is no format or data
            // type, so this block is one shorter than the primary block.
            string[] arrdata = new string[10];
            arrdata[0] = m_secondaryid.Name;
            arrdata[1] = m_secondaryid.Value;
            arrdata[2] = m_secondaryid.DisplayName;

            arrdata[3] = m_secondaryid.Left.ToString();
            arrdata[4] = m_secondaryid.Top.ToString();
            arrdata[5] = m_secondaryid.Width.ToString();
            arrdata[6] = m_secondaryid.Height.ToString();
            arrdata[7] = m_secondaryid.DataLocation.ToString();
            arrdata[8] = m_secondaryid.Enabled.ToString();
            if (m_secondaryid.Text == null) arrdata[9] = "";
            else arrdata[9] = m_secondaryid.Text;
            return arrdata;
        }

        public string GetPseudoName()
        {
            // Generates the next PSEUDOn name: names longer than 6 characters starting with PSEUDO
            // in any case have their suffix parsed, and the result is one above the largest.
            // Example: PSEUDO2, pseudo7 and PSEUDOX give PSEUDO8; no matches give PSEUDO1. Names
            // in line pseudos and end marks are not scanned.
            int nmax = 0;
            foreach (DocumentPseudo pseudo in m_pseudos)
            {
                // The length test excludes a bare PSEUDO, whose empty suffix would not parse
                // anyway.
                if (pseudo.Name.Length > 6 && pseudo.Name.Substring(0,6).ToUpper() == "PSEUDO")
                {
                    string sub = pseudo.Name.Substring(6);
                    int n = 0;
                    if (int.TryParse(sub, out n))
                        if (n > nmax) nmax = n;
                }
            }
            nmax++;
            return ("PSEUDO" + nmax.ToString());
        }

        public override bool AddTagExtraction(string fieldname, int datalocation, int left, int top, int width, int height, ref string strerrmsg)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.AddTagExtraction", true);
            return _AddTagExtraction(fieldname, datalocation, left, top, width, height, ref strerrmsg);
        }
        private bool _AddTagExtraction(string fieldname, int datalocation, int left, int top, int width, int height, ref string strerrmsg)
        {
            // Resolves the client's field name case-insensitively before attaching the zone.
            Tag objtag = this.FindTag(fieldname);
            if (objtag == null)
            {
                strerrmsg = "Fundamental system error, unable to attach extraction zone, tag not found";
                return false;
            }
            return _AddTagExtraction(objtag, datalocation, left, top, width, height, ref strerrmsg);
        }
        private bool _AddTagExtraction(Tag objtag, int datalocation, int left, int top, int width, int height, ref string strerrmsg)
        {
            // A tag without an extraction object cannot hold a zone, so the call fails with a
            // message.
            if (objtag.Extraction == null)
            {
                strerrmsg = "Fundamental system error, unable to attach extraction zone, tag extraction is null";
                return false;
            }

            int pagelocation = 0;
            // The clicked page is stored only when EvaluateGeneralExtractionPage accepts it;
            // otherwise the extraction keeps its existing page while the region below is still
            // replaced.
            if (this.EvaluateGeneralExtractionPage(datalocation, objtag, m_lastsheetindex, ref pagelocation))
                objtag.SetExtractionDataLocation(pagelocation);
            // Marks the template dirty; the zone reaches the engine and disk only through later
            // update and save calls.
            objtag.SetExtractionRegion(left, top, width, height);
            this.SetTemplateIsDirty(true);
            return true;
        }
        public int GetDocPage(int shtidx, bool bback)
        {
            // shtidx is 0-based. The back position is returned when requested and the sheet has a
            // back name; otherwise the front position, so a one-sided sheet answers with its front
            // for both.
            V1DocumentList.Page page = m_pages.Pages[shtidx];
            if (bback && !String.IsNullOrEmpty(page.BackName))
                return page.BackPosition;
            return page.FrontPosition;
        }
        public int GetLastFrontPage()
        {
            // Returns 0 with no pages; m_lastsheetindex is treated as 1-based, with 0 or less
            // falling back to the first sheet.
            int pagelocation = 1;
            if (m_pages.Pages.Count == 0) return 0;

            int idx = 0;
            if (m_lastsheetindex > 0) idx = m_lastsheetindex - 1;
            V1DocumentList.Page page = m_pages.Pages[idx];
            pagelocation = page.FrontPosition;
            return pagelocation;
        }
        public int GetLastPage()
        {
            // Like GetLastFrontPage but prefers the back side when BackName is not null; an empty
            // back name counts as present here, whereas GetDocPage also treats an empty name as no
            // back.
            int pagelocation = 1;
            if (m_pages.Pages.Count == 0) return 0;

            int idx = 0;
            if (m_lastsheetindex > 0) idx = m_lastsheetindex - 1;
            V1DocumentList.Page page = m_pages.Pages[idx];
            if (page.BackName != null)
                pagelocation = page.BackPosition;
            else
                pagelocation = page.FrontPosition;

            return pagelocation;
        }
        public override string[] GetAnchoredTableExtractData(int pos)
        {
            // Returns the single string 0 when no table covers page pos. Otherwise: 0 to 6 table
            // left, top, width, height, data location, page extract and sheet number; 7 to 14 top
            // anchor (name, display name, left, top, width, height, value, category); 15 to 22
            // bottom anchor in the same layout; 23 column count; then name, left and width per
            // column.
            Globals.LogServerEvent(m_username, "DocumentDef.GetAnchoredTableExtractionData", true);
            string[] arrdata;
            TableExtract tableextract = this.GetAnchoredTableExtract(pos);
            string name = "";
            string displayname = "";
            int iceptleft = 0;
            int icepttop = 0;
            int iceptwidth = 0;
            int iceptheight = 0;
            int catagory = -1;
            string value = "";
            int extractleft = 0;
            int extracttop = 0;
            int extractwidth = 0;
            int extractheight = 0;
            int datatype = 0;
            // A lone 0 tells the client no table applies to this page.
            if (tableextract == null)
            {
                arrdata = new string[1];
                arrdata[0] = "0";
                return arrdata;
            }
            // Size example: 2 columns need 7 + 8 + 8 + 1 + 2 * 3 = 30 strings, indexes 0 to 29.
            int constantsize = 7;
            int topanchorsize = 8;
            int bottomanchorsize = 8;// dname + (val, left, top, width, height, location, category)
            int pagederived = 1;
            int colinfosize = 3;
            int n = constantsize + topanchorsize + bottomanchorsize + pagederived + (tableextract.Columns.Count * colinfosize);
            arrdata = new string[n];
            arrdata[0] = tableextract.Left.ToString();
            arrdata[1] = tableextract.Top.ToString();
            arrdata[2] = tableextract.Width.ToString();
            arrdata[3] = tableextract.Height.ToString();
            arrdata[4] = tableextract.DataLocation.ToString();
            arrdata[5] = tableextract.PageExtract.ToString();
            arrdata[6] = tableextract.SheetNo.ToString();
            
            
            // With no anchor on a side, GetTableExtractAnchorData reports the secondary or primary
            // identifier instead, so these slots are filled even for an unanchored side; the
            // category tells them apart.
            GetTableExtractAnchorData(pos, tableextract, true, ref name, ref displayname, ref datatype, ref extractleft, ref extracttop, ref extractwidth, ref extractheight, ref iceptleft, ref icepttop, ref iceptwidth, ref iceptheight, ref value, ref catagory);
            arrdata[7] = name;
            arrdata[8] = displayname;            
            arrdata[9] = iceptleft.ToString();
            arrdata[10] = icepttop.ToString();
            arrdata[11] = iceptwidth.ToString();
            arrdata[12] = iceptheight.ToString();
            arrdata[13] = value;
            arrdata[14] = catagory.ToString();
            GetTableExtractAnchorData(pos, tableextract, false, ref name, ref displayname, ref datatype, ref extractleft, ref extracttop, ref extractwidth, ref extractheight, ref iceptleft, ref icepttop, ref iceptwidth, ref iceptheight, ref value, ref catagory);
            arrdata[15] = name;
            arrdata[16] = displayname;
            arrdata[17] = iceptleft.ToString();
            arrdata[18] = icepttop.ToString();
            arrdata[19] = iceptwidth.ToString();
            arrdata[20] = iceptheight.ToString();
            arrdata[21] = value;
            arrdata[22] = catagory.ToString();
            arrdata[23] = tableextract.Columns.Count.ToString();
            
            // idx is incremented before each write, so the first column name lands at 24.
            int idx = 23;
            foreach(ColumnExtract colex in tableextract.Columns)
            {
                idx++;
                arrdata[idx] = colex.Name;
                idx++;
                arrdata[idx] = colex.Left.ToString();
                idx++;
                arrdata[idx] = colex.Width.ToString();
            }
            idx++;
            return arrdata;
        }

        public override bool SaveTableExtractionColumnBoundary(int pageidx, string name, int left, int top, int width, int height, ref string strerrmsg)
        {
            // Creates a table for the page when none covers it, seeding its rectangle from the
            // column; then adds or updates the named column, widens the table to span its columns,
            // recomputes anchor offsets, pushes template and document and recalculates line data.
            Globals.LogServerEvent(m_username, "DocumentDef.SaveTableExtractionColumnBoundary", true);

            //find the extraction table extract
            TableExtract tableextract = this.GetTableExtract(pageidx);
            if (tableextract == null)
            {
                int pageextract = 1;
                int sheetnumber = 0;
                bool bback = false;
                // GetPageBySidePosition returns a 0-based sheet number and whether the position is
                // a back side.
                V1DocumentList.Page objpage = m_pages.GetPageBySidePosition(pageidx, ref bback, ref sheetnumber);
                if (objpage == null)
                {
                    strerrmsg = "Unexpected extraction table creation error, page reference error";
                    return false;
                }
                // Converted to a 1-based sheet; a back side gives page extract 2, a front side 1.
                sheetnumber++;
                if (bback)
                    pageextract = 2;
                tableextract = this.CreateNewExtractTable(pageidx, sheetnumber, pageextract, ref strerrmsg);
                if (tableextract == null)
                {
                    return false;
                }                
                tableextract.Left = left;
                tableextract.Top = top;
                tableextract.Width = width;
                tableextract.Height = height;
            }
            // Columns are matched by name; an unknown name adds a new column.
            ColumnExtract cx = tableextract.FindColumn(name);
            if (cx == null)
            {
                cx = new ColumnExtract();
                cx.Name = name;
                tableextract.Columns.Add(cx);
            }
            cx.Left = left;
            cx.Width = width;
            // Widening comes before the offset recalculation so offsets are measured from the
            // final rectangle.
            AdjustTableBoundaryToColumns(tableextract);
            RecalculateGridOffsets(pageidx, tableextract);
            m_template.UpdateToCOM_DLLMethod();
            UpdateToCOM_DLLMethod(false);
            // Line data is recalculated from the updated template before the dirty flag is set; a
            // failure leaves the flag unchanged.
            if (!CalculateLineLevelData(ref strerrmsg)) return false; 
            SetTemplateIsDirty(true);
            return true;
        }
        private TableExtract CreateNewExtractTable(int pageidx, int sheetidx, int pageextract, ref string strerrmsg)
        {
            // Picks the broadest location that does not clash with an existing table: first -6
            // (any page); failing that, 0 for sheet 1, -1 for the last sheet or -7 for a middle
            // sheet; failing those, -11 tied to this sheet, which reports an error if it also
            // clashes. Example: with no tables yet, -6 succeeds at once.
            TableExtract objtableextract = null;
            bool bpgavail = false;
            int idx = 1;
            // The new table number is the engine's current table count plus one.
            idx = EngineIf.COMGetNumTableExtractions(m_comengine);
            idx++;
            // TableExtractConflictions returns true on a clash, so !bok means the location is
            // free.
            bool bok = this.TableExtractConflictions(-6, sheetidx, pageextract, ref bpgavail, null);
            if (!bok)
            {
                objtableextract = new TableExtract(m_template, idx);
                objtableextract.DataLocation = -6;
            }
            else
            {
                // A one-sheet document takes this branch, because sheet 1 is tested before the
                // last-sheet case.
                if (sheetidx == 1)  // must be the front of first page
                {
                    bok = this.TableExtractConflictions(0, sheetidx, pageextract, ref bpgavail, null);
                    if (!bok)
                    {
                        objtableextract = new TableExtract(m_template, idx);
                        objtableextract.DataLocation = 0;
                    }
                }
                else if (sheetidx == this.m_lastsheetindex)
                {
                    bok = this.TableExtractConflictions(-1, sheetidx, pageextract, ref bpgavail, null);
                    if (!bok)
                    {
                        objtableextract = new TableExtract(m_template, idx);
                        objtableextract.DataLocation = -1;
                    }
                }
                else if (sheetidx > 1 && sheetidx < m_lastsheetindex)
                {
                    bok = this.TableExtractConflictions(-7, sheetidx, pageextract, ref bpgavail, null);
                    if (!bok)
                    {
                        objtableextract = new TableExtract(m_template, idx);
                        objtableextract.DataLocation = -7;
                    }
                }
            }
            // Fallback when the broader locations clash or the sheet fits none of the cases above.
            if (objtableextract == null)
            {
                bok = this.TableExtractConflictions(-11, sheetidx, pageextract, ref bpgavail, null);
                if (bok)
                {
                    strerrmsg = "Unable to create extract table, conflict with existing table";
                    return null;
                }
                objtableextract = new TableExtract(m_template, idx);
                objtableextract.DataLocation = -11;
            }
            if (objtableextract != null)
            {
                objtableextract.SheetNo = sheetidx;
                objtableextract.PageExtract = pageextract;
            }
            // Appended to the template locally; callers push it to the engine afterwards.
            m_template.TableExtractions.Add(objtableextract);
            return objtableextract;
        }
        public override string[] GetExtractTableAvailableAnchors(int pageidx, ref string strerrmsg)
        {
            // Concatenates the top anchor list and the bottom anchor list, each with its own
            // counts, as built by the private overload.
            Globals.LogServerEvent(m_username, "DocumentDef.GetExtractTableAvailableAnchors", true);
            TableExtract tableextract = null;
            tableextract = this.GetTableExtract(pageidx);
            if (tableextract == null)
            {
                strerrmsg = "Unexpected error, unable to obtain table extract";
                return null;
            }
            string[] sarr1 = GetExtractTableAvailableAnchors(tableextract, true);
            string[] sarr2 = GetExtractTableAvailableAnchors(tableextract, false);
            string[] res = new string[sarr1.Length + sarr2.Length];
            sarr1.CopyTo(res, 0);
            sarr2.CopyTo(res, sarr1.Length);
            return res;
        }
        public override string[] GetExtractTableAvailableAnchors(int pageidx, bool btop, ref string strerrmsg)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.GetExtractTableAvailableAnchors", true);
            TableExtract tableextract = null;
            tableextract = this.GetTableExtract(pageidx);
            if (tableextract == null)
            {
                strerrmsg = "Unexpected error, unable to obtain table extract";
                return null;
            }
            return GetExtractTableAvailableAnchors(tableextract, btop);
        }
        private string[] GetExtractTableAvailableAnchors(TableExtract objtableextract, bool btop)
        {
            // Candidates are tags with DataLocation -1 or higher, -10 or -11, and pseudos not
            // named by an end mark. Layout: tag count, then 8 strings per tag (name, value, left,
            // top, width, height, data location, selected as True or False), then pseudo count and
            // 8 strings per pseudo.
            int idx = 0;
            List<Tag> taglist = new List<Tag>();
            List<DocumentPseudo> pseudolist = new List<DocumentPseudo>();
            string sel = "";
            if (btop)
            {
                if (objtableextract.TopAnchorRef != null)
                    sel = objtableextract.TopAnchorRef.Name;
            }
            else
            {
                if (objtableextract.BottomAnchorRef != null)
                    sel = objtableextract.BottomAnchorRef.Name;
            }
            foreach (object oitem in m_tags)
            {
                Tag tag = (Tag)oitem;
                // The location filter keeps tags tied to a page side (first, last, back or a page
                // position) and leaves out other negative locations.
                if (tag.DataLocation >= -1 || tag.DataLocation == -10 || tag.DataLocation == -11)
                {
                    taglist.Add(tag);
                }
            }
            foreach (object oitem in m_pseudos)
            {
                DocumentPseudo psdo = (DocumentPseudo)oitem;
                // End mark pseudos are left out so the document filter mark cannot be offered as a
                // table anchor.
                if (this.FindDocEndMarkPseudo(psdo.Name) == null)
                    pseudolist.Add(psdo);
            }

            // Two count slots plus eight per entry. Example: 3 tags and 1 pseudo give 3 * 8 + 1 *
            // 8 + 2 = 34 strings.
            int nremsz = taglist.Count * 8 + pseudolist.Count * 8 + 2;
            string[] ret = new string[nremsz];
            ret[idx] = taglist.Count.ToString();
            idx++;
            foreach (object oitem in taglist)
            {
                Tag tag = (Tag)oitem;
                ret[idx] = tag.Name;
                idx++;
                ret[idx] = tag.Value;
                idx++;
                ret[idx] = tag.Left.ToString();
                idx++;
                ret[idx] = tag.Top.ToString();
                idx++;
                ret[idx] = tag.Width.ToString();
                idx++;
                ret[idx] = tag.Height.ToString();
                idx++;
                ret[idx] = tag.DataLocation.ToString();
                idx++;
                // Selected when the entry's name matches the current anchor of the requested side,
                // ignoring case.
                bool bsel = false;
                if (sel != "")
                {
                    if (sel.ToUpper() == tag.Name.ToUpper()) bsel = true;
                }
                ret[idx] = bsel.ToString();
                idx++;
            }
            ret[idx] = pseudolist.Count.ToString();
            idx++;
            foreach (object oitem in pseudolist)
            {
                DocumentPseudo pseudo = (DocumentPseudo)oitem;
                ret[idx] = pseudo.Name;
                idx++;
                ret[idx] = pseudo.Value;
                idx++;
                ret[idx] = pseudo.Left.ToString();
                idx++;
                ret[idx] = pseudo.Top.ToString();
                idx++;
                ret[idx] = pseudo.Width.ToString();
                idx++;
                ret[idx] = pseudo.Height.ToString();
                idx++;
                ret[idx] = pseudo.DataLocation.ToString();
                idx++;
                bool bsel = false;
                if (sel != "")
                {
                    if (sel.ToUpper() == pseudo.Name.ToUpper()) bsel = true;
                }
                ret[idx] = bsel.ToString();
                idx++;
            }
            return ret;
        }

        public override bool SetTableAnchor(int pageidx, bool btop, string name, ref string strerrmsg)
        {
            // Points the top or bottom anchor at an existing tag or pseudo by name, or removes it
            // when name is empty, then records offsets from the anchor: top stores table left and
            // top minus anchor left and top, bottom stores table bottom minus anchor top. Example:
            // table top 500, height 200 and a tag at top 650 give a bottom YOffset of 50.
            Globals.LogServerEvent(m_username, "DocumentDef.SetTableAnchor", true);
            Tag objtag = null;
            DocumentPseudo objpseudo = null;
            string txt = "";
            TableExtract tableextract = this.GetTableExtract(pageidx);
            if (tableextract == null)
            {
                strerrmsg = "Unable to set table extract location";
                return false;
            }
            if (name != "")
            {
                objtag = this.FindTag(name);
                // Tags are searched first; pseudos only when no tag matches, so a tag shadows a
                // pseudo of the same name.
                if (objtag == null) objpseudo = this.FindPseudo(name);
                if (objtag == null && objpseudo == null)
                {
                    strerrmsg = "Unable to find anchor";
                    return false;
                }
            }
            // An existing AnchorRef object is reused so other settings on it survive a change of
            // name.
            if (btop)
            {
                if (name == "")
                    tableextract.TopAnchorRef = null;
                else
                {
                    if (objtag != null) txt = objtag.Name;
                    else txt = objpseudo.Name;
                    if (tableextract.TopAnchorRef == null)
                        tableextract.TopAnchorRef = new AnchorRef();
                    tableextract.TopAnchorRef.Name = name;
                }
            }
            else
            {
                if (name == "")
                    tableextract.BottomAnchorRef = null;
                else
                {
                    if (objtag != null) txt = objtag.Name;
                    else txt = objpseudo.Name;
                    if (tableextract.BottomAnchorRef == null)
                        tableextract.BottomAnchorRef = new AnchorRef();
                    tableextract.BottomAnchorRef.Name = name;
                }
            }
            // With name empty neither lookup ran, so these offset blocks are skipped.
            if (objtag != null)
            {
                if (btop)
                {
                    if (tableextract.TopAnchorRef != null)
                    {
                        tableextract.TopAnchorRef.XOffset = tableextract.Left - objtag.Left;
                        tableextract.TopAnchorRef.YOffset = tableextract.Top - objtag.Top;
                    }
                }
                else
                {
                    if (tableextract.BottomAnchorRef != null)
                    {
                        tableextract.BottomAnchorRef.YOffset = tableextract.Top + tableextract.Height - objtag.Top;
                    }
                }
            }
            if (objpseudo != null)
            {
                if (btop)
                {
                    if (tableextract.TopAnchorRef != null)
                    {
                        tableextract.TopAnchorRef.XOffset = tableextract.Left - objpseudo.Left;
                        tableextract.TopAnchorRef.YOffset = tableextract.Top - objpseudo.Top;
                    }
                }
                else
                {
                    if (tableextract.BottomAnchorRef != null)
                    {
                        tableextract.BottomAnchorRef.YOffset = tableextract.Top + tableextract.Height - objpseudo.Top;
                    }
                }
            }
            // Extractions are pushed before RecalculateGridOffsets, which replaces the offsets
            // just set when a line pseudo of that name with a nonzero rectangle exists on this
            // page.
            m_template.UpdateExtractionsToCOM_DLLMethod();
            RecalculateGridOffsets(pageidx, tableextract);
            m_template.UpdateToCOM_DLLMethod();
            UpdateToCOM_DLLMethod(false);
            if (!CalculateLineLevelData(ref strerrmsg)) return false;
            SetTemplateIsDirty(true);
            return true;
        }
        public override string[] GetTableAnchorData(int pageidx, bool btop, ref string strerrmsg)
        {
            // Returns null when no table covers the page; otherwise 13 strings: name, value,
            // display name, extract region left, top, width and height, intercept left, top, width
            // and height, data location, category.
            Globals.LogServerEvent(m_username, "DocumentDef.GetTableAnchorData", true);
            string name="";
            string displayname="";
            int left=0;
            int top=0;
            int width=0;
            int height=0;
            int extractleft=0;
            int extracttop=0;
            int extractwidth=0;
            int extractheight=0;
            string value="";
            int catagory=-1;
            int datatype=0;

            string[] ret = new string[13];
            // The datatype variable is passed in the data location position of the private
            // overload, so slot 11 carries the anchor's data location.
            if (!this.GetTableAnchorData(pageidx, btop, ref name, ref displayname, ref datatype, ref extractleft, ref extracttop, ref extractwidth, ref extractheight, ref left, ref top, ref width, ref height, ref value, ref catagory, ref strerrmsg))
            {
                return null;
            }
            ret[0] = name;
            ret[1] = value;
            ret[2] = displayname;
            ret[3] = extractleft.ToString();
            ret[4] = extracttop.ToString();
            ret[5] = extractwidth.ToString();
            ret[6] = extractheight.ToString();
            ret[7] = left.ToString();
            ret[8] = top.ToString();
            ret[9] = width.ToString();
            ret[10] = height.ToString();
            ret[11] = datatype.ToString();
            ret[12] = catagory.ToString();
            return ret;
        }
        private bool GetTableAnchorData(int pageidx, bool btop, ref string name, ref string displayname, ref int datalocation,
                                            ref int extractleft, ref int extracttop, ref int extractwidth, ref int extractheight,
                                            ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value,
                                            ref int catagory,
                                            ref string strerrmsg)
        {
            // Resets each output, finds the table covering pageidx and delegates; it fails only
            // when no table covers the page.
            TableExtract tableextract = this.GetTableExtract(pageidx);
            AnchorRef anchorref = null;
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
            if (tableextract == null)
            {
                strerrmsg = "Unable to set table extract location";
                return false;
            }
            if (btop) anchorref = tableextract.TopAnchorRef;
            else anchorref = tableextract.BottomAnchorRef;
            this.GetTableExtractAnchorData(pageidx, tableextract, btop, ref name, ref displayname, ref datalocation, ref extractleft, ref extracttop, ref extractwidth, ref extractheight, ref iceptleft, ref icepttop, ref iceptwidth, ref iceptheight, ref value, ref catagory);
            return true;
        }

        // Document Filter
        public override bool DeleteDocumentFilterMark(ref int lastsheetidx, ref string strerrmsg)
        {
            // Removes the template's first end mark, drops its pseudo and pseudo extraction if
            // nothing else refers to the name, pushes the template, reruns the document filter and
            // tag extraction, and reports the resulting last sheet index. Returns false with no
            // message when no mark is set.
            Globals.LogServerEvent(m_username, "DocumentDef.DeleteDocumentFilterMark", true);
            string name = "";
            if (m_template.DocEndMarks.Count == 0) return false;       //no margin set
            name = m_template.DocEndMarks[0].Name;
            m_template.DocEndMarks.Clear();
            // Purge happens after the end mark is cleared, so AnchorReferenced no longer counts
            // the mark itself.
            this.PurgeAnchorIfNotUsed(name);

            // The template is pushed before filtering so the engine filters without the removed
            // mark.
            m_template.UpdateToCOM_DLLMethod();
            if (!FilterDocument(ref strerrmsg))
            {
                return false;
            }
            // FilterDocument has just reloaded from the engine, so this pushes the reloaded values
            // back, including the reduced pseudo list.
            UpdateToCOM_DLLMethod(false);
            bool tvalid = ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg);
            if (tvalid == false) return false;
            // Filtering can change the sheet count; the client receives the new value.
            lastsheetidx = m_lastsheetindex;
            this.SetTemplateIsDirty(true);
            return true;
        }
        public void PurgeAnchorIfNotUsed(string name)
        {
            // Removes a named pseudo and its template pseudo extraction only when AnchorReferenced
            // finds no end mark, table anchor or tag anchor using the name. The removal is local;
            // callers push the changes to the engine afterwards.
            int foundidx = 0;
            if (this.AnchorReferenced(name)) return;
            
            DocumentPseudo objpseudo = this.FindPseudo(name);
            if (objpseudo != null) m_pseudos.Remove(objpseudo);

            // foundidx comes back from the lookup and positions the removal in PseudoExtractions.
            Extraction objextraction = m_template.FindPseudoExtraction(name, ref foundidx);
            if (objextraction != null) m_template.PseudoExtractions.RemoveAt(foundidx);
        }

        public override bool UpdateDocumentFilterMark(int pageidx, string caption, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, int docinclusive, int pageextract, ref int lastsheetidx, ref string strerrmsg)
        {
            // Creates or updates the single document end mark: reuses the template's first end
            // mark name or generates a new PSEUDOn, stores the found caption rectangle on a pseudo
            // and the search region on a pseudo extraction, then reruns the filter and tag
            // extraction.
            Globals.LogServerEvent(m_username, "DocumentDef.UpdateDocumentFilterMark", true);
            DocumentPseudo objpseudo = null;
            Extraction objextract = null;
            string name = "";
            // The template reference is created first, so the pseudo and extraction below share
            // its name.
            if (m_template.DocEndMarks.Count > 0) name = m_template.DocEndMarks[0].Name;
            else
            {
                name = GetPseudoName();
                AnchorRef obj = new AnchorRef();
                obj.Name = name;
                m_template.DocEndMarks.Add(obj);
            }
            // A pseudo of that name is reused if present, otherwise created and added.
            objpseudo = this.FindPseudo(name);
            if (objpseudo == null)
            {
                objpseudo = this.COMCreatePseudo_DLLMethod();
                objpseudo.Name = name;
                m_pseudos.Add(objpseudo);
            }
            // The pseudo records where the caption was actually found (intercept values) on the
            // given page position.
            objpseudo.DataLocation = pageidx;
            objpseudo.Left = iceptleft;
            objpseudo.Top = icepttop;
            objpseudo.Width = iceptwidth;
            objpseudo.Height = iceptheight;
            objpseudo.Value = caption;
            // Pseudos are pushed before the template so the engine holds both the pseudo and its
            // extraction before filtering.
            this.UpdatePseudosToCOM_DLLMethod();

            int foundidx = 0;
            objextract = m_template.FindPseudoExtraction(name, ref foundidx);
            if (objextract == null)
            {
                objextract = m_template.CreatePseudoExtraction_DLLMethod();
                m_template.PseudoExtractions.Add(objextract);
            }
            // Requires a valid last sheet index, since the page lookups index m_pages directly.
            int lastfrontpage = GetDocPage(m_lastsheetindex-1, false);
            int lastbackpage = GetDocPage(m_lastsheetindex-1, true);
            int tmp = -1; //1st pager
            if (pageidx == 1)
                tmp = 0;    //front of sheet
            else if (pageidx == lastfrontpage)
                tmp = -1;   //last page
            else if (pageidx < 1 || pageidx > lastbackpage)
                tmp = -1;   //default to any
            // As the branches above resolve, the stored location is 0 when the mark was set on
            // page 1 and -1 otherwise.
            objextract.DataLocation = tmp;
            objextract.CaptionSearch = caption;
            objextract.Name = name;
            objextract.Region = new Region();
            objextract.Region.Left = left;
            objextract.Region.Top = top;
            objextract.Region.Width = width;
            objextract.Region.Height = height;
            // Side mode and inclusive flag come straight from the client and are stored on the
            // template.
            m_template.DocEndMarkSideMode = pageextract; 
            m_template.DocEndMarkInclusive = docinclusive; 
            // Document then template are pushed so the filter below runs on the new mark.
            UpdateToCOM_DLLMethod(false);
            m_template.UpdateToCOM_DLLMethod();
            if (!FilterDocument(ref strerrmsg))
            {
                return false;
            }
            bool tvalid = ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg);
            if (tvalid == false) return false;
            lastsheetidx = m_lastsheetindex;
            SetTemplateIsDirty(true);
            return true;
        }

        private void SetEmptyDEM(string[] arrdata)
        {
            // Default filter mark reply: empty name, caption and display name, zero rectangles and
            // location, category 2, and the template's current inclusive flag and side mode so the
            // client can still show those.
            arrdata[0] = "";
            arrdata[1] = "";
            arrdata[2] = "";
            arrdata[3] = "0";
            arrdata[4] = "0";
            arrdata[5] = "0";
            arrdata[6] = "0";
            arrdata[7] = "0";
            arrdata[8] = "0";
            arrdata[9] = "0";
            arrdata[10] = "0";
            arrdata[11] = "0";
            arrdata[12] = "2";
            arrdata[13] = m_template.DocEndMarkInclusive.ToString();
            arrdata[14] = m_template.DocEndMarkSideMode.ToString();
        }
        public override string[] GetDocumentFilterMark()
        {
            // Fifteen slots: name, caption, display name, extract region (4), intercept rectangle
            // (4), data location, category 2, inclusive flag, side mode.
            Globals.LogServerEvent(m_username, "DocumentDef.GetDocumentFilterMark", true);
            string[] arrdata;
            string name = "";
            string displayname = "Document Filter";
            int extractleft = 0;
            int extracttop = 0;
            int extractwidth = 0;
            int extractheight = 0;
            int iceptleft = 0;
            int icepttop = 0;
            int iceptwidth = 0;
            int iceptheight = 0;
            int datalocation = 0;
            int catagory = 2;
            int pageextract = 0;
            int inclusive = 0;
            string caption = "";

            // No end mark or no matching pseudo extraction gives the default reply.
            if (m_template.DocEndMarks.Count == 0)
            {
                arrdata = new string[15];
                SetEmptyDEM(arrdata);
                return arrdata;
            }
            int tidx = 0;
            AnchorRef objanchref = m_template.DocEndMarks[0];
            name = objanchref.Name;
            Extraction objextract = m_template.FindPseudoExtraction(name, ref tidx);
            if (objextract == null)
            {
                arrdata = new string[15];
                SetEmptyDEM(arrdata);
                return arrdata;
            }
            caption = objextract.CaptionSearch;
            name = objextract.Name;
            datalocation = objextract.DataLocation;
            if (objextract.Region != null)
            {
                extractleft = objextract.Region.Left;
                extracttop = objextract.Region.Top;
                extractwidth = objextract.Region.Width;
                extractheight =objextract.Region.Height;
            }
            // When an end mark pseudo of that name exists, its page position replaces the
            // extraction's location value.
            DocumentPseudo objpseudo = this.FindDocEndMarkPseudo(name);
            if (objpseudo != null)
            {
                iceptleft = objpseudo.Left;
                icepttop = objpseudo.Top;
                iceptheight  = objpseudo.Height;
                iceptwidth = objpseudo.Width;
                datalocation = objpseudo.DataLocation;
            }
            pageextract = m_template.DocEndMarkSideMode;
            inclusive = m_template.DocEndMarkInclusive;

            arrdata = new string[15];
            arrdata[0] = name;
            arrdata[1] = caption;
            arrdata[2] = displayname;
            arrdata[3] = extractleft.ToString();
            arrdata[4] = extracttop.ToString();
            arrdata[5] = extractwidth.ToString();
            arrdata[6] = extractheight.ToString();
            arrdata[7] = iceptleft.ToString();
            arrdata[8] = icepttop.ToString();
            arrdata[9] = iceptwidth.ToString();
            arrdata[10] = iceptheight.ToString();
            arrdata[11] = datalocation.ToString();
            arrdata[12] = catagory.ToString();
            arrdata[13] = m_template.DocEndMarkInclusive.ToString();
            arrdata[14] = m_template.DocEndMarkSideMode.ToString();
            return arrdata;
        }
        public override bool UpdateTableAnchor(int pageidx, bool btop, string caption, 
                int left, int top, int width, int height, 
                int iceptleft, int icepttop, int iceptwidth, int iceptheight,
                ref string strerrmsg)
        {
            // Returns true without change for an empty caption or when left, width and height are
            // all 0. When the side has no anchor yet it delegates to CreateTableAnchor. An anchor
            // naming a tag is refused; otherwise its pseudo and pseudo extraction are created if
            // missing and refilled from the new caption and rectangles.
            Globals.LogServerEvent(m_username, "DocumentDef.UpdateTableAnchor", true);

            AnchorRef anchoref=null;
            bool addpseudo = false;
            bool addext = false;
            int foundidx = 0;

            // don't create anchor with no selections
            if (caption == "") return true;
            if (left == 0 && height == 0 && width == 0  && height == 0) return true;

            TableExtract tableextract = this.GetTableExtract(pageidx);
            if (tableextract == null)
            {
                strerrmsg = "Unable to set table extract location";
                return false;
            }
            if (btop) anchoref = tableextract.TopAnchorRef;
            else anchoref = tableextract.BottomAnchorRef;
            // Creating a missing anchor goes through the same validation and push steps as a
            // direct create.
            if (anchoref == null) return this.CreateTableAnchor(pageidx, btop, caption, left, top, width, height, iceptleft, icepttop, iceptwidth, iceptheight, ref strerrmsg);
            string name = anchoref.Name;

            // if is this tag reference - don't permit change
            if (this.FindTag(name) != null)
            {
                // Tag anchors take their position from the tag itself, so their caption and region
                // cannot be edited here.
                strerrmsg = "Anchor is read-only, possibly a tag field anchor";
                return false;
            }

            //find anchor pseudo
            DocumentPseudo anchorpseudo = null;
            // foundidx is filled by this lookup and overwritten by the extraction lookup below;
            // neither result is used afterwards.
            anchorpseudo = this.FindPseudo(name, ref foundidx);
            if (anchorpseudo == null)
            {
                addpseudo = true;
                anchorpseudo = COMCreatePseudo_DLLMethod();
            }

            //find anchor template reference
            Extraction anchorextraction = m_template.FindPseudoExtraction(name, ref foundidx);
            // Missing pieces are created but added to their lists only after being filled, below.
            if (anchorextraction == null)
            {
                addext = true;
                anchorextraction = m_template.CreatePseudoExtraction_DLLMethod();
            }
            anchorpseudo.Name = name;
            anchorpseudo.DataLocation = pageidx;
            anchorpseudo.Left = iceptleft;
            anchorpseudo.Top = icepttop;
            anchorpseudo.Width = iceptwidth;
            anchorpseudo.Height = iceptheight;
            anchorpseudo.Value = caption;

            // Same page mapping as the filter mark: 0 for page 1, -1 for other pages.
            int lastfrontpage = GetDocPage(m_lastsheetindex - 1, false);
            int lastbackpage = GetDocPage(m_lastsheetindex - 1, true);
            int tmp = -1; //1st pager
            if (pageidx == 1)
                tmp = 0;    //front of sheet
            else if (pageidx == lastfrontpage)
                tmp = -1;   //last page
            else if (pageidx < 1 || pageidx > lastbackpage)
                tmp = -1;   //default to any
            anchorextraction.DataLocation = tmp;
            anchorextraction.CaptionSearch = caption;
            anchorextraction.Name = name;
            anchorextraction.Region = new Region();
            anchorextraction.Region.Left = left;
            anchorextraction.Region.Top = top;
            anchorextraction.Region.Width = width;
            anchorextraction.Region.Height = height;

            if (btop)
            {
                // Offsets come from the intercept position. Example: table left 100, top 400 with
                // intercept at 80, 350 give XOffset 20 and YOffset 50.
                if (tableextract.TopAnchorRef != null)
                {
                    tableextract.TopAnchorRef.XOffset = tableextract.Left - iceptleft;
                    tableextract.TopAnchorRef.YOffset = tableextract.Top - icepttop;
                }
            }
            else
            {
                if (tableextract.BottomAnchorRef != null)
                {
                    tableextract.BottomAnchorRef.YOffset = tableextract.Top + tableextract.Height - icepttop;
                }
            }
            if (addpseudo)
                m_pseudos.Add(anchorpseudo);
            if (addext)
                m_template.PseudoExtractions.Add(anchorextraction);

            // Pseudos are pushed before the offset recalculation reads line pseudos on the page.
            UpdatePseudosToCOM_DLLMethod();
            RecalculateGridOffsets(pageidx, tableextract);
            m_template.UpdateToCOM_DLLMethod();
            UpdateToCOM_DLLMethod(false);
            if (!CalculateLineLevelData(ref strerrmsg)) return false;
            SetTemplateIsDirty(true);
            return true;
        }

        public override bool DeleteTableAnchor(int pageidx, bool btop, ref string strerrmsg)
        {
            // Clears one anchor of the table on pageidx (true when it was already absent), purges
            // the named pseudo if unused, pushes, recomputes offsets for the remaining anchor and
            // recalculates line data.
            Globals.LogServerEvent(m_username, "DocumentDef.DeleteTableAnchor", true);

            TableExtract tableextract = this.GetTableExtract(pageidx);
            if (tableextract == null)
            {
                strerrmsg = "Unable to set table extract location";
                return false;
            }
            string name = "";
            if (btop)
            {
                if (tableextract.TopAnchorRef == null) return true;
                name = tableextract.TopAnchorRef.Name;
                tableextract.TopAnchorRef = null;
            }
            else
            {
                if (tableextract.BottomAnchorRef == null) return true;
                name = tableextract.BottomAnchorRef.Name;
                tableextract.BottomAnchorRef = null;
            }
            // Purge runs after the reference is cleared, so this table no longer counts as a user
            // of the name.
            this.PurgeAnchorIfNotUsed(name);
            m_template.UpdateToCOM_DLLMethod();
            UpdateToCOM_DLLMethod(false);
            // The remaining anchor's offset is recomputed and the template and document are pushed
            // once more with the result.
            RecalculateGridOffsets(pageidx, tableextract);
            m_template.UpdateToCOM_DLLMethod();
            UpdateToCOM_DLLMethod(false);
            if (!CalculateLineLevelData(ref strerrmsg)) return false;
            SetTemplateIsDirty(true);
            return true;
        }
        public bool AnchorReferenced(string name)
        {
            // A name counts as referenced by the template's first end mark, by a top or bottom
            // anchor of a table, or by a tag extraction's anchor, compared ignoring case.
            if (m_template.DocEndMarks.Count > 0)
            {
                if (m_template.DocEndMarks[0].Name.ToUpper() == name.ToUpper())
                    return true;
            }
            foreach (TableExtract tableextract in m_template.TableExtractions)
            {
                if (tableextract.TopAnchorRef != null)
                {
                    if (tableextract.TopAnchorRef.Name.ToUpper() == name.ToUpper())
                        return true;
                }
                if (tableextract.BottomAnchorRef != null)
                {
                    if (tableextract.BottomAnchorRef.Name.ToUpper() == name.ToUpper())
                        return true;
                }
            }
            // Tag extractions are reached through the tags, not through m_template.Extractions.
            foreach (Tag objtag in m_tags)
            {
                if (objtag.Extraction != null)
                {
                    Extraction objex = objtag.Extraction;
                    if (objex != null)
                    {
                        if (objtag.Extraction.AnchorRef != null)
                        {
                            if (objtag.Extraction.AnchorRef.Name.ToUpper() == name.ToUpper())
                                return true;
                        }
                    }
                }
            }
            return false;
        }
        public override bool CreateTableAnchor(int pageidx, bool btop, string caption, 
                        int left, int top, int width, int height, 
                        int iceptleft, int icepttop, int iceptwidth, int iceptheight,
                        ref string strerrmsg)
        {
            // Creates a new PSEUDOn anchor: a pseudo with the intercept rectangle and caption on
            // pageidx, and a pseudo extraction with the search region, then attaches it to the top
            // or bottom of the table on that page. An empty caption, or intercept or region with
            // zero left, width and height, returns true with no change.
            Globals.LogServerEvent(m_username, "DocumentDef.CreateTableAnchor", true);

            // don't create anchor with no selections
            if (caption == "") return true;
            if (iceptleft == 0 && iceptheight == 0 && iceptwidth == 0 && iceptheight == 0)
                    return true;
            if (left == 0 && height == 0 && width == 0 && height == 0)
                    return true;

            TableExtract tableextract = this.GetTableExtract(pageidx);
            if (tableextract == null)
            {
                strerrmsg = "Unable to set table extract location";
                return false;
            }
            // A fresh name is generated for each call, so repeated creates do not reuse an earlier
            // pseudo.
            string name = this.GetPseudoName();

            //create anchor pseudo
            DocumentPseudo anchorpseudo = COMCreatePseudo_DLLMethod();
            anchorpseudo.Name = name;
            anchorpseudo.DataLocation = pageidx;
            anchorpseudo.Left = iceptleft;
            anchorpseudo.Top = icepttop;
            anchorpseudo.Width = iceptwidth;
            anchorpseudo.Height = iceptheight;
            anchorpseudo.Value = caption;
            m_pseudos.Add(anchorpseudo);
            // Pseudos are pushed at once so the engine knows the anchor before the template
            // references it.
            this.UpdatePseudosToCOM_DLLMethod();

            //set anchor and anchor template reference
            Extraction anchorextraction = m_template.CreatePseudoExtraction_DLLMethod();

            // Same page mapping as UpdateTableAnchor: 0 for page 1, -1 otherwise.
            int lastfrontpage = GetDocPage(m_lastsheetindex - 1, false);
            int lastbackpage = GetDocPage(m_lastsheetindex - 1, true);
            int tmp = -1; //1st pager
            if (pageidx == 1)
                tmp = 0;    //front of sheet
            else if (pageidx == lastfrontpage)
                tmp = -1;   //last page
            else if (pageidx < 1 || pageidx > lastbackpage)
                tmp = -1;   //default to any
            anchorextraction.DataLocation = tmp;
            anchorextraction.CaptionSearch = caption;
            anchorextraction.Name = name;
            anchorextraction.Region = new Region();
            anchorextraction.Region.Left = left;
            anchorextraction.Region.Top = top;
            anchorextraction.Region.Width = width;
            anchorextraction.Region.Height = height;
            m_template.PseudoExtractions.Add(anchorextraction);

            if (btop)
            {
                // A new AnchorRef replaces the side's reference; top anchors get both offsets,
                // bottom anchors only a vertical one.
                tableextract.TopAnchorRef = new AnchorRef();
                tableextract.TopAnchorRef.Name = name;
                tableextract.TopAnchorRef.XOffset = tableextract.Left - iceptleft;
                tableextract.TopAnchorRef.YOffset = tableextract.Top - icepttop;
            }
            else
            {
                tableextract.BottomAnchorRef = new AnchorRef();
                tableextract.BottomAnchorRef.Name = name;
                tableextract.BottomAnchorRef.YOffset = tableextract.Top + tableextract.Height - icepttop;
            }
            // May replace the offsets just set when a line pseudo of the new name with a nonzero
            // rectangle exists on this page.
            RecalculateGridOffsets(pageidx, tableextract);

            m_template.UpdateToCOM_DLLMethod();
            UpdateToCOM_DLLMethod(false);
            if (!CalculateLineLevelData(ref strerrmsg)) return false;
            SetTemplateIsDirty(true);
            return true;
        }

        // Table Extraction
        public override bool DeleteTableExtractionBoundaryColumn(int pageidx, string name, ref string strerrmsg)
        {
            // Removes a column by name from the table covering pageidx; unlike the other table
            // edits it neither recomputes anchor offsets nor recalculates line data.
            Globals.LogServerEvent(m_username, "DocumentDef.DeleteTableExtractionBoundaryColumn", true);
            TableExtract tableextract = this.GetTableExtract(pageidx);
            if (tableextract == null)
            {
                strerrmsg = "Unable to set table extract location";
                return false;
            }
            ColumnExtract ccx = tableextract.FindColumn(name);
            if (ccx == null)
            {
                strerrmsg = "Cannot find specified column name";
                return false;
            }
            // The table rectangle keeps any width it gained from this column.
            tableextract.Columns.Remove(ccx);
            m_template.UpdateToCOM_DLLMethod();
            UpdateToCOM_DLLMethod(false);
            SetTemplateIsDirty(true);
            return true;
        }
        public override bool DeleteTableExtractionBoundary(int pageidx, ref string strerrmsg)
        {
            // Removes the table covering pageidx from the template. A table with a broad location
            // such as -6 covers many pages, so removing it from one page removes it from all of
            // them.
            Globals.LogServerEvent(m_username, "DocumentDef.DeleteTableExtractionBoundary", true);
            int foundidx = 1;
            TableExtract tableextract = this.GetTableExtract(pageidx, ref foundidx);
            if (tableextract == null)
            {
                strerrmsg = "Unable to set table extract location";
                return false;
            }
            m_template.DeleteTableExtract(tableextract);
            m_template.UpdateToCOM_DLLMethod();
            UpdateToCOM_DLLMethod(false);
            if (!CalculateLineLevelData(ref strerrmsg)) return false;
            SetTemplateIsDirty(true);
            return true;
        }

        public override string[] GetMainProperties()
        {
            // Three slots: OCR pages, flatten duplex, line level.
            Globals.LogServerEvent(m_username, "DocumentDef.GetMainProperties", true);
            string[] arr = new string[3];
            arr[0] = m_template.OCRPages.ToString();
            arr[1] = m_template.FlattenDuplex.ToString();
            arr[2] = m_template.LineLevel.ToString();
            Globals.LogServerEvent(m_username, "DocumentDef.GetMainProperties successfully completed", true);
            return arr;
        }

        public override string[] GetLineLevelProperties(ref string strerrmsg)
        {
            // Layout: 0 partition, 1 discard start, 2 discard end, 3 entity space max, 4 row space
            // max, 5 header condition count, then name, operation and value per header condition;
            // then end condition count and triples; then rule count and from, to and rows triples.
            Globals.LogServerEvent(m_username, "DocumentDef.GetLineLevelProperties", true);
            
            int numhdrs = m_template.LineDataHdrConditions.Count;
            int numftrs = m_template.LineDataEndConditions.Count;
            int numrls = m_template.LineDataRules.Count;
            // Example: 2 header conditions, 1 end condition and no rules need 6 + 6 + 1 + 3 + 1 +
            // 0 = 17 strings.
            int nremsz = 6 + (numhdrs * 3) + 1 + (numftrs * 3) + 1 + (numrls * 3);
            string[] ret = new string[nremsz];
            // nidx is incremented before each write, so starting at 5 puts the first condition
            // name at 6.
            int nidx = 5;

            ret[0] = m_template.LineDataPartition.ToString();
            ret[1] = m_template.LineDataDiscardStart.ToString();
            ret[2] = m_template.LineDataDiscardEnd.ToString();
            ret[3] = m_template.LineDataEntitySpaceMax;
            ret[4] = m_template.LineDataRowSpaceMax;
            ret[5] = m_template.LineDataHdrConditions.Count.ToString();
            foreach(Expression expr in m_template.LineDataHdrConditions)
            {
                nidx++;
                ret[nidx] = expr.Name;
                nidx++;
                ret[nidx] = expr.Operation;
                nidx++;
                ret[nidx] = expr.Value;
            }
            nidx++;
            ret[nidx] = m_template.LineDataEndConditions.Count.ToString();
            foreach (Expression expr in m_template.LineDataEndConditions)
            {
                nidx++;
                ret[nidx] = expr.Name;
                nidx++;
                ret[nidx] = expr.Operation;
                nidx++;
                ret[nidx] = expr.Value;
            }
            nidx++;
            ret[nidx] = m_template.LineDataRules.Count.ToString();
            foreach (LineDataRule expr in m_template.LineDataRules)
            {
                nidx++;
                ret[nidx] = expr.PropagateFrom;
                nidx++;
                ret[nidx] = expr.PropagateTo;
                nidx++;
                ret[nidx] = expr.PropagateRows;
            }
            return ret;
        }

        public override bool SaveMainProperties(int ocrpages, int flattenduplex, int linelevel, ref string strerrmsg)
        {
            // Requires bits 1, 8 and 128; values go straight into the template and the engine, and
            // the template is marked for saving.
            Globals.LogServerEvent(m_username, "DocumentDef.SaveMainProperties", true);
            if ((m_permissions & 1) == 0)
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }
            if ((m_permissions & 8) == 0)
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }
            if ((m_permissions & 128) == 0)
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }

            m_template.OCRPages = ocrpages;
            m_template.FlattenDuplex = flattenduplex;
            m_template.LineLevel = linelevel;

            // Pushed to the engine at once; saving to disk waits for the dirty flag.
            m_template.UpdateToCOM_DLLMethod();
            SetTemplateIsDirty(true);
            return true;
        }

        public override bool SaveLineLevelProperties(int rowpartitionmode, int discardheader, int discardfooter, string entityspacemax, 
                                        string subrowspacemax, List<string[]> headerconditions, List<string[]> footerconditions, List<string[]>rules, ref string strerrmsg)
        {
            // Same permission rule as SaveMainProperties. Each condition and rule list is cleared
            // and rebuilt from the client's triples.
            Globals.LogServerEvent(m_username, "DocumentDef.SaveLineLevelProperties", true);
            if ((m_permissions & 1) == 0)
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }
            if ((m_permissions & 8) == 0)
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }
            if ((m_permissions & 128) == 0)
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }
            m_template.LineDataPartition = rowpartitionmode;
            m_template.LineDataDiscardStart = discardheader;
            m_template.LineDataDiscardEnd = discardfooter;
            m_template.LineDataEntitySpaceMax = entityspacemax;
            m_template.LineDataRowSpaceMax = subrowspacemax;

            // Assign conditions
            m_template.LineDataHdrConditions.Clear();
            foreach (string[] arr in headerconditions)
            {
                // Entries that are not exactly three strings are dropped without an error.
                if (arr.Length != 3) continue;
                Expression expr = new Expression();
                expr.Name = arr[0];
                expr.Operation = arr[1];
                expr.Value = arr[2];
                m_template.LineDataHdrConditions.Add(expr);
            }

            // Assign footer
            m_template.LineDataEndConditions.Clear();

            foreach (string[] arr in footerconditions)
            {
                if (arr.Length != 3) continue;
                Expression expr = new Expression();
                expr.Name = arr[0];
                expr.Operation = arr[1];
                expr.Value = arr[2];
                m_template.LineDataEndConditions.Add(expr);
            }

            // Rules use the same triple layout: propagate from, propagate to, rows.
            m_template.LineDataRules.Clear();
            foreach (string[] arr in rules)
            {
                if (arr.Length != 3) continue;
                LineDataRule expr = new LineDataRule();
                expr.PropagateFrom = arr[0];
                expr.PropagateTo = arr[1];
                expr.PropagateRows = arr[2];
                m_template.LineDataRules.Add(expr);
            }

            // Save template
            m_template.UpdateToCOM_DLLMethod();
            SetTemplateIsDirty(true);
            return true;
        }

        public override bool SaveTableExtractionBoundary(int pageidx, int left, int top, int width, int height, ref string strerrmsg)
        {
            // Creates a table for the page when none covers it, sets its rectangle, widens it to
            // span its columns, recomputes anchor offsets, pushes changes and recalculates line
            // data.
            Globals.LogServerEvent(m_username, "DocumentDef.SaveTableExtractionBoundary", true);
            bool bback = false;

            // find an appropriate extract
            TableExtract tableextract = null;
            // The table found may be one with a broad location, so the new rectangle applies to
            // the other pages it covers too.
            tableextract = this.GetTableExtract(pageidx);
            if (tableextract == null)
            {
                int pageextract = 1;
                int sheetnumber = 0;
                V1DocumentList.Page objpage = m_pages.GetPageBySidePosition(pageidx, ref bback, ref sheetnumber);
                if (objpage == null)
                {
                    strerrmsg = "Unexpected extraction table creation error, page reference error";
                    return false;
                }
                sheetnumber++;
                if (bback)
                    pageextract = 2;
                tableextract = this.CreateNewExtractTable(pageidx, sheetnumber, pageextract, ref strerrmsg);
                if (tableextract == null)
                {
                    return false;
                }                
            }
            tableextract.Left = left;
            tableextract.Top = top;
            tableextract.Width = width;
            tableextract.Height = height;
            // Columns win over the client's rectangle: the table is widened, never narrowed, to
            // keep them inside.
            AdjustTableBoundaryToColumns(tableextract);
            RecalculateGridOffsets(pageidx, tableextract);
            m_template.UpdateToCOM_DLLMethod();
            UpdateToCOM_DLLMethod(false);
            if (!CalculateLineLevelData(ref strerrmsg)) return false;
            SetTemplateIsDirty(true);
            return true;
        }

        private void AdjustTableBoundaryToColumns(TableExtract objextract)
        {
            // Grows the table so it spans its columns; it never shrinks. Example: table left 100,
            // width 300 (right 400) with columns 80 to 180 and 350 to 450 becomes left 80, width
            // 370 (right 450).
            int left = 0;
            int right = 0;
            int idx = 0;
            // With no columns the rectangle is left as given.
            if (objextract.Columns.Count == 0) return;
            int tableright = objextract.Left + objextract.Width;
            foreach (ColumnExtract col in objextract.Columns)
            {
                int c_right = col.Left + col.Width;
                if (idx == 0)
                {
                    left = col.Left;
                    right = c_right;
                }
                else
                {
                    if (col.Left < left) left = col.Left;
                    if (c_right > right) right = c_right;
                }
                idx++;
            }
            // Moving the left edge keeps the right edge in place by adding the difference to the
            // width.
            if (objextract.Left > left)
            {
                int diff = objextract.Left - left;
                objextract.Left = left;
                objextract.Width = objextract.Width + diff;
                tableright = objextract.Left + objextract.Width;
            }
            // Then the right edge is pushed out to the rightmost column if needed.
            if (tableright < right)
                objextract.Width = right - objextract.Left;
        }
        private void GetTableExtractAnchorData(int pos, TableExtract objtableextract, bool btop,
                ref string name, ref string displayname, ref int datalocation,
                ref int extractleft, ref int extracttop, ref int extractwidth, ref int extractheight,
                ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value,
                ref int catagory)
        {
            // Resolves the anchor on one side into display data, trying a tag of that name first
            // (category 1), then a template pseudo extraction (category 2). With no anchor, or a
            // name matching neither, the secondary identifier is reported (category 3) when all
            // four of its coordinates are nonzero, else the primary (category 0).
            int idx = 0;
            name = "";
            displayname="";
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

            Extraction objextraction = null;
            AnchorRef anchorref = null;
            if (btop) anchorref = objtableextract.TopAnchorRef;
            else anchorref = objtableextract.BottomAnchorRef;

            if (anchorref != null)
            {
                // A tag anchor reports its own rectangle as the intercept and its extraction
                // region, if any, as the search region.
                Tag objtag = this.FindTag(anchorref.Name);
                if (objtag != null)
                {
                    objextraction = objtag.Extraction;
                    if (objextraction != null)
                    {
                        if (objextraction.Region != null)
                        {
                            extractleft = objextraction.Region.Left;
                            extracttop = objextraction.Region.Top;
                            extractwidth = objextraction.Region.Width;
                            extractheight= objextraction.Region.Height;
                        }
                    }
                    name = objtag.Name;
                    if (objtag.Field != null)
                        displayname = objtag.Field.DisplayName;
                    else
                        displayname = name;
                    iceptleft = objtag.Left;
                    icepttop = objtag.Top;
                    iceptwidth = objtag.Width;
                    iceptheight = objtag.Height;
                    datalocation = objtag.DataLocation;
                    value = objtag.Value;
                    catagory = 1;
                    return;
                }
                // The pseudo extraction gives region, caption and name; the found rectangle comes
                // from the line pseudo of that name on page pos, if one exists.
                objextraction = m_template.FindPseudoExtraction(anchorref.Name, ref idx);
                if (objextraction != null)
                {
                    if (objextraction.Region != null)
                    {
                        extractleft = objextraction.Region.Left;
                        extracttop = objextraction.Region.Top;
                        extractwidth = objextraction.Region.Width;
                        extractheight = objextraction.Region.Height;
                    }
                    value = objextraction.CaptionSearch;
                    name = objextraction.Name;

                    DocumentPseudo pseudo = this.FindLinePseudo(anchorref.Name, pos);
                    if (pseudo != null)
                    {
                        displayname = pseudo.Value;
                        iceptleft = pseudo.Left;
                        icepttop = pseudo.Top;
                        iceptwidth = pseudo.Width;
                        iceptheight = pseudo.Height;
                    }
                    // The extraction location is mapped to a page: 0 becomes page 1, -1 the last
                    // front page, values below 1 or beyond the last back page become -1, and
                    // others stay.
                    int lastfrontpage = GetDocPage(m_lastsheetindex - 1, false);
                    int lastbackpage = GetDocPage(m_lastsheetindex - 1, true);
                    datalocation = objextraction.DataLocation;
                    if (datalocation == 0)
                        datalocation = 1;
                    else if (datalocation == -1)
                        datalocation = lastfrontpage;
                    else if (datalocation < 1 || datalocation > lastbackpage)
                        datalocation = -1;
                    catagory = 2;
                    return;
                }
            }
            // Identifier fallback: the identifier rectangle serves as both intercept and region.
            if(m_secondaryid.Left != 0 && m_secondaryid.Top != 0 && m_secondaryid.Width != 0 && m_secondaryid.Height != 0)
            {
                name = "Secondary_Identification";
                displayname = "Secondary_Identification";
                iceptleft = m_secondaryid.Left;
                icepttop = m_secondaryid.Top;
                iceptwidth = m_secondaryid.Width;
                iceptheight = m_secondaryid.Height;
                extractleft = iceptleft;
                extracttop = icepttop;
                extractwidth = iceptwidth;
                extractheight = iceptheight;
                // An empty Text falls back to Value.
                if(m_secondaryid.Text != "") value = m_secondaryid.Text;
                else value = m_secondaryid.Value;
                datalocation = m_secondaryid.DataLocation;
                catagory = 3;
            }
            else
            {
                name = "Primary_Identification";
                displayname = "Primary_Identification";
                iceptleft = m_primaryid.Left;
                icepttop = m_primaryid.Top;
                iceptwidth = m_primaryid.Width;
                iceptheight = m_primaryid.Height;
                extractleft = iceptleft;
                extracttop = icepttop;
                extractwidth = iceptwidth;
                extractheight = iceptheight;

                if (m_primaryid.Text != "") value = m_primaryid.Text;
                else value = m_primaryid.Value;
                datalocation = m_primaryid.DataLocation;
                catagory = 0;
            }
        }
        public TableExtract GetAnchoredTableExtract(int pos)
        {
            // Moves the table covering pos onto its anchors' current positions on that page. The
            // template's table object is changed in place.
            TableExtract objtableextract = this.GetTableExtract(pos);
            if (objtableextract == null) return null;

            // Unanchored tables keep their stored rectangle.
            if (objtableextract.TopAnchorRef != null || objtableextract.BottomAnchorRef != null)
            {
                AnchorTableExtract(ref objtableextract, pos);
            }
            return objtableextract;
        }
        public override bool SetTableExtractLocation(int pos, int newdatalocation, int newsheetidx, int newpageextract, ref string strerrmsg)
        {
            // Requires bits 1, 8 and 16. Moving the table to a new location, sheet and side is
            // refused when another table already covers a target page, or when no page of this
            // document would be covered.
            Globals.LogServerEvent(m_username, "DocumentDef.SetTableExtractLocation", true);
            bool bconflict = false;
            bool bpagesavail = false;

            // find an appropriate extract
            TableExtract tableextract = GetTableExtract(pos);
            // The table is looked up before the permission checks but used only after them.
            if ((m_permissions & 1) == 0)
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }
            if ((m_permissions & 8) == 0)
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }
            if ((m_permissions & 16) == 0)
            {
                strerrmsg = "You do not have the required permissions";
                return false;
            }
            if (tableextract == null)
            {
                strerrmsg = "Unable to set table extract location";

                return false;
            }

            // The table being moved is passed so its own current pages do not count as a clash.
            bconflict = TableExtractConflictions(newdatalocation, newsheetidx, newpageextract, ref bpagesavail, tableextract);
            if (bconflict) 
            {
                strerrmsg = "Unable to set extraction table location, confliction with another table";
                return false;
            }
            // bpagesavail was raised during the conflict walk if any page matched the new
            // location.
            if (!bpagesavail)
            {
                strerrmsg = "Unable to set table extract location, current document does not contain page range";

                return false;
            }

            tableextract.DataLocation = newdatalocation;
            tableextract.PageExtract = newpageextract;
            tableextract.SheetNo = newsheetidx;
            // Only table extracts are pushed to the engine; line data is not recalculated here.
            m_template.UpdateTableExtractsToCOM_DLLMethod();

            this.SetTemplateIsDirty(true);
            return true;
        }
        private bool TableExtractionsEqual(TableExtract obj1, TableExtract obj2)
        {
            // Reference identity only; a null on either side gives false.
            if (obj1 == null || obj2 == null) return false;
            if ((object)obj1 == (object)obj2) return true;
            return false;
        }
        private bool TableExtractConflictions(int newdatalocation, int newsheetidx, int newdataextract, ref bool bpagesavailable, TableExtract objactivetableextract)
        {
            // Walks each sheet's front, and its back where BackName is not null, checking whether
            // the proposed location would cover the page and whether a covered page already holds
            // a table other than objactivetableextract. bpagesavailable is only ever raised, so
            // callers pass it false; passing null as the active table treats any covering table as
            // a clash.
            bool bconflict = false;
            bool bpgasbl = false;
            bool bexistext = false;
            TableExtract curtableextract = null;
            for (int i = 1; i <= m_lastsheetindex; i++)
            {
                V1DocumentList.Page objpage = m_pages.Pages[i-1];
                curtableextract = GetTableExtract(objpage.FrontPosition);
                bexistext = false;
                // A page already covered by the active table is skipped in the clash test, since
                // moving a table cannot clash with itself.
                if(!TableExtractionsEqual(objactivetableextract, curtableextract))
                    bexistext = true;
                bpgasbl = PageAvailableForProposedExtractTable(objpage.FrontPosition, i, false, 
                            newdatalocation, newsheetidx, newdataextract);
                // Availability is recorded before the clash test, so a walk that stops early still
                // reports pages found up to that point.
                if(bpagesavailable == false) bpagesavailable = bpgasbl;
                if (bexistext) bconflict = TableExtractConflictionOnPage(objpage.FrontPosition, i, false,
                                             newdatalocation, newsheetidx, newdataextract);
                if (bconflict)
                {
                    break;
                }
                // Back sides are tested with sheet index i and bback true, so side mode 2 can
                // match them.
                if (objpage.BackName != null)
                {
                    curtableextract = GetTableExtract(objpage.BackPosition);
                    bexistext = false;
                    if (!TableExtractionsEqual(objactivetableextract, curtableextract))
                        bexistext = true;
                    bpgasbl = PageAvailableForProposedExtractTable(objpage.BackPosition, i, true,
                                newdatalocation, newsheetidx, newdataextract);
                    if (bpagesavailable == false) bpagesavailable = bpgasbl;
                    if (bexistext) bconflict = TableExtractConflictionOnPage(objpage.BackPosition, i, true,
                                                    newdatalocation, newsheetidx, newdataextract);
                    if (bconflict)
                        break;
                }
            }
            return bconflict;
        }
        private bool PageAvailableForProposedExtractTable(int pageidx, int sheetidx, bool bback, 
                                int newdatalocation, int newsheetidx, int newdataextract)
        {
            // Decides whether a page would fall under a table at newdatalocation with side mode
            // newdataextract, where 0 means both sides, 1 front only and 2 back only. -11 compares
            // the sheet with newsheetidx, and a positive location matches that page position
            // alone. Example: -7 with side 1 covers the front of sheet 2 in a three-sheet document
            // but neither side of sheet 1.
            if (newdatalocation == 0) // front of first
            {
                if (sheetidx == 1)
                {
                    if (!bback)
                    {
                        if (newdataextract == 0 || newdataextract == 1)
                            return true;
                    }
                    else
                    {
                        if (newdataextract == 0 || newdataextract == 2)
                            return true;
                    }
                }
            }
            else if (newdatalocation == -1) // front of last
            {
                if (sheetidx == this.m_lastsheetindex)
                {
                    if (!bback)
                    {
                        if (newdataextract == 0 || newdataextract == 1)
                            return true;
                    }
                    else
                    {
                        if (newdataextract == 0 || newdataextract == 2)
                            return true;
                    }
                }
            }
            else
            {
                // specific reference page
                if (newdatalocation == pageidx)
                {
                    // A positive location is a page position, so it matches regardless of side
                    // mode.
                    return true;
                }
                else if (newdatalocation == -6) // any page
                {
                    if (!bback)
                    {
                        if (newdataextract == 0 || newdataextract == 1)
                            return true;
                    }
                    else
                    {
                        if (newdataextract == 0 || newdataextract == 2)
                            return true;
                    }
                }
                else if (newdatalocation == -7) // any middle
                {
                    if (sheetidx > 1 && sheetidx < m_lastsheetindex)
                    {
                        if (!bback)
                        {
                            if (newdataextract == 0 || newdataextract == 1)
                                return true;
                        }
                        else
                        {
                            if (newdataextract == 0 || newdataextract == 2)
                                return true;
                        }
                    }
                }
                else if (newdatalocation == -8) // any non-last
                {
                    if (sheetidx == 1 || (sheetidx > 1 && sheetidx < m_lastsheetindex))
                    {
                        if (!bback)
                        {
                            if (newdataextract == 0 || newdataextract == 1)
                                return true;
                        }
                        else
                        {
                            if (newdataextract == 0 || newdataextract == 2)
                                return true;
                        }
                    }
                }
                else if (newdatalocation == -9) // any non-first
                {
                    if (sheetidx == m_lastsheetindex || (sheetidx > 1 && sheetidx < m_lastsheetindex))
                    {
                        if (!bback)
                        {
                            if (newdataextract == 0 || newdataextract == 1)
                                return true;
                        }
                        else
                        {
                            if (newdataextract == 0 || newdataextract == 2)
                                return true;
                        }
                    }
                }
                else if (newdatalocation == -10) // first or last page 
                {
                    if (sheetidx == 1 || sheetidx == m_lastsheetindex)
                    {
                        if (!bback)
                        {
                            if (newdataextract == 0 || newdataextract == 1)
                                return true;
                        }
                        else
                        {
                            if (newdataextract == 0 || newdataextract == 2)
                                return true;
                        }
                    }
                }
                else if (newdatalocation == -11) // any page in specific sheet
                {
                    // -11 ties the table to one sheet, given by newsheetidx rather than by a page
                    // position.
                    if (newsheetidx == sheetidx)
                    {
                        if (!bback)
                        {
                            if (newdataextract == 0 || newdataextract == 1)
                                return true;
                        }
                        else
                        {
                            if (newdataextract == 0 || newdataextract == 2)
                                return true;
                        }
                    }
                }
            }
            return false;
        }

        private bool TableExtractConflictionOnPage(int pageidx, int sheetidx, bool bback, 
                                int newdatalocation, int newsheetidx, int newdataextract)
        {
            // Same coverage rules as PageAvailableForProposedExtractTable, but reports true only
            // where a covered page already has a table covering it; for a positive page location a
            // match is reported without looking at objextract.
            TableExtract objextract = GetTableExtract(pageidx);
            if (newdatalocation == 0) // front of first
            {
                if (sheetidx == 1)
                {
                    if (!bback)
                    {
                        if (newdataextract == 0 || newdataextract == 1)
                        { if (objextract != null) return true; }
                    }
                    else
                    {
                        if (newdataextract == 0 || newdataextract == 2)
                        { if (objextract != null) return true; }     
                    }
                }
            }
            else if (newdatalocation == -1) // front of last
            {
                if (sheetidx == this.m_lastsheetindex)
                {
                    if (!bback)
                    {
                        if (newdataextract == 0 || newdataextract == 1)
                        { if (objextract != null) return true; }
                    }
                    else
                    {
                        if (newdataextract == 0 || newdataextract == 2)
                        { if (objextract != null) return true; }    
                    }
                }
            }
            else
            {
                // specific reference page also applies
                // to any page type (switch)
                if (newdatalocation == pageidx)
                {
                    return true;
                }
                else if (newdatalocation == -6) // any page
                {
                    if (!bback)
                    {
                        if (newdataextract == 0 || newdataextract == 1)
                        { if (objextract != null) return true; }
                    }
                    else
                    {
                        if (newdataextract == 0 || newdataextract == 2)
                        { if (objextract != null) return true; }
                    }
                }
                else if (newdatalocation == -7) // any middle
                {
                    if (sheetidx > 1 && sheetidx < m_lastsheetindex)
                    {
                        if (!bback)
                        {
                            if (newdataextract == 0 || newdataextract == 1)
                            { if (objextract != null) return true; }
                        }
                        else
                        {
                            if (newdataextract == 0 || newdataextract == 2)
                            { if (objextract != null) return true; }
                        }
                    }
                }
                else if (newdatalocation == -8) // any non-last
                {
                    if (sheetidx == 1 || (sheetidx > 1 && sheetidx < m_lastsheetindex))
                    {
                        if (!bback)
                        {
                            if (newdataextract == 0 || newdataextract == 1)
                            { if (objextract != null) return true; }
                        }
                        else
                        {
                            if (newdataextract == 0 || newdataextract == 2)
                            { if (objextract != null) return true; }
                        }
                    }
                }
                else if (newdatalocation == -9) // any non-first
                {
                    if (sheetidx == m_lastsheetindex || (sheetidx > 1 && sheetidx < m_lastsheetindex))
                    {
                        if (!bback)
                        {
                            if (newdataextract == 0 || newdataextract == 1)
                            { if (objextract != null) return true; }
                        }
                        else
                        {
                            if (newdataextract == 0 || newdataextract == 2)
                            { if (objextract != null) return true; }
                        }
                    }
                }
                else if (newdatalocation == -10) // first or last page
                {
                    if (sheetidx == 1 || sheetidx == m_lastsheetindex)
                    {
                        if (!bback)
                        {
                            if (newdataextract == 0 || newdataextract == 1)
                            { if (objextract != null) return true; }
                        }
                        else
                        {
                            if (newdataextract == 0 || newdataextract == 2)
                            { if (objextract != null) return true; }
                        }
                    }
                }
                else if (newdatalocation == -11) // any page in specific sheet
                {
                    if (newsheetidx == sheetidx)
                    {
                        if (!bback)
                        {
                            if (newdataextract == 0 || newdataextract == 1)
                            { if (objextract != null) return true; }
                        }
                        else
                        {
                            if (newdataextract == 0 || newdataextract == 2)
                            { if (objextract != null) return true; }
                        }
                    }
                }
            }
            return false;
        }

        private bool ExtractionExistsOnCurrentPage(int pageidx, bool bback, TableExtract objactivetableextract)
        {
            // True when the table covering pageidx is a different object from
            // objactivetableextract, including when exactly one of them is null.
            TableExtract objextract = GetTableExtract(pageidx);
            if (objextract != objactivetableextract) return true;
            return false;
        }

        public TableExtract GetTableExtract(int pos)
        {
            // Convenience overload that discards the template index.
            int foundidx = 0;
            return GetTableExtract(pos, ref foundidx);
        }
        public TableExtract GetTableExtract(int pos, ref int foundidx)
        {
            // Finds the template table covering page position pos. The page's 0-based sheet number
            // is made 1-based and matched against each table's DataLocation and PageExtract (0
            // both sides, 1 front, 2 back). Tables are scanned in template order and the first
            // match is kept, except that a table located exactly at pos, or a -11 table for this
            // sheet, ends the scan at once.
            TableExtract retobj = null;
            int sheetnumber = 0;
            V1DocumentList.Page objpage = null;
            bool bback = false;
            int idx = 0;
            // An unknown position returns null and leaves foundidx as the caller passed it.
            objpage = m_pages.GetPageBySidePosition(pos, ref bback, ref sheetnumber);
            sheetnumber++;
            if (objpage == null) return null;

            // -1 means no table matched; otherwise the template index of the table returned.
            foundidx = -1;
            foreach (TableExtract objtableextract in m_template.TableExtractions)
            {
                // The retobj == null test makes earlier matches win over later broad ones.
                if (objtableextract.DataLocation == 0 && retobj == null)
                {
                    if (sheetnumber == 1)
                    {
                        if (objtableextract.PageExtract == 0) retobj = objtableextract;
                        else if (objtableextract.PageExtract == 1)
                        {
                            if (!bback) retobj = objtableextract;
                        }
                        else if (objtableextract.PageExtract == 2)
                        {
                            if (bback) retobj = objtableextract;
                        }
                        if (retobj != null)
                            foundidx = idx;
                    }
                }
                else if (objtableextract.DataLocation == -1 && retobj == null)
                {
                    if (sheetnumber == m_lastsheetindex)
                    {
                        if (objtableextract.PageExtract == 0) retobj = objtableextract;
                        else if (objtableextract.PageExtract == 1)
                        {
                            if (!bback) retobj = objtableextract;
                        }
                        else if (objtableextract.PageExtract == 2)
                        {
                            if (bback) retobj = objtableextract;
                        }
                        if (retobj != null)
                            foundidx = idx;
                    }
                }
                else
                {
                    // should almost never happen:
                    if (objtableextract.DataLocation == pos)
                    {
                        retobj = objtableextract;
                        foundidx = idx;
                        return retobj;
                    }
                    // most common (any page)
                    if (objtableextract.DataLocation == -6 && retobj == null)
                    {
                        // For -6 the sheet only needs to be within the document, so the side mode
                        // decides coverage.
                        if (sheetnumber >= 1 && sheetnumber <= m_lastsheetindex)
                        {
                            if (objtableextract.PageExtract == 0) retobj = objtableextract;
                            else if (objtableextract.PageExtract == 1)
                            {
                                if (!bback) retobj = objtableextract;
                            }
                            else if (objtableextract.PageExtract == 2)
                            {
                                if (bback) retobj = objtableextract;
                            }
                            if (retobj != null)
                                foundidx = idx;
                        }
                    }
                    //or any page except front or last:
                    else if (objtableextract.DataLocation == -7 && retobj == null)
                    {
                        if (sheetnumber > 1 && sheetnumber < m_lastsheetindex)
                        {
                            if (objtableextract.PageExtract == 0) retobj = objtableextract;
                            else if (objtableextract.PageExtract == 1)
                            {
                                if (!bback) retobj = objtableextract;
                            }
                            else if (objtableextract.PageExtract == 2)
                            {
                                if (bback) retobj = objtableextract;
                            }
                        }
                        if (retobj != null)
                            foundidx = idx;
                    }
                    // or any page except last
                    else if (objtableextract.DataLocation == -8 && retobj == null)
                    {
                        if (sheetnumber == 1 || (sheetnumber > 1 && sheetnumber < m_lastsheetindex))
                        {
                            if (objtableextract.PageExtract == 0) retobj = objtableextract;
                            else if (objtableextract.PageExtract == 1)
                            {
                                if (!bback) retobj = objtableextract;
                            }
                            else if (objtableextract.PageExtract == 2)
                            {
                                if (bback) retobj = objtableextract;
                            }
                        }
                        if (retobj != null)
                            foundidx = idx;
                    }
                    // or any page except first
                    else if (objtableextract.DataLocation == -9 && retobj == null)
                    {
                        if (sheetnumber == m_lastsheetindex || (sheetnumber > 1 && sheetnumber < m_lastsheetindex))
                        {
                            if (objtableextract.PageExtract == 0) retobj = objtableextract;
                            else if (objtableextract.PageExtract == 1)
                            {
                                if (!bback) retobj = objtableextract;
                            }
                            else if (objtableextract.PageExtract == 2)
                            {
                                if (bback) retobj = objtableextract;
                            }
                        }
                        if (retobj != null)
                            foundidx = idx;
                    }
                    // or first page or last (if doc size greater than 1)
                    // 'first' is always true for single page/sheet/side documents
                    else if (objtableextract.DataLocation == -10 && retobj == null)
                    {
                        if (sheetnumber == 1 || sheetnumber == m_lastsheetindex)
                        {
                            if (objtableextract.PageExtract == 0) retobj = objtableextract;
                            else if (objtableextract.PageExtract == 1)
                            {
                                if (!bback) retobj = objtableextract;
                            }
                            else if (objtableextract.PageExtract == 2)
                            {
                                if (bback) retobj = objtableextract;
                            }
                        }
                        if (retobj != null)
                            foundidx = idx;
                    }
                    // or any page in given sheet
                    else if (objtableextract.DataLocation == -11)
                    {
                        // A -11 table for the matching sheet returns immediately, even when an
                        // earlier broad table had already matched.
                        if (objtableextract.SheetNo == sheetnumber)
                        {
                            if (objtableextract.PageExtract == 0) retobj = objtableextract;
                            else if (objtableextract.PageExtract == 1)
                            {
                                if (!bback) retobj = objtableextract;
                            }
                            else if (objtableextract.PageExtract == 2)
                            {
                                if (bback) retobj = objtableextract;
                            }
                            if (retobj != null)
                                foundidx = idx;
                            return retobj;
                        }
                    }

                }
                idx++;
            }
            return retobj;
        }
        private void RecalculateGridOffsets(int datalocation, TableExtract objtableextract)
        {
            // Re-derives anchor offsets from the table's current rectangle, the inverse of
            // AnchorTableExtract. Top anchor: XOffset is table left minus anchor left and YOffset
            // table top minus anchor top. Bottom anchor: YOffset is table bottom minus anchor top.
            // Example: table top 300, height 200 and a bottom anchor at top 520 give YOffset -20.
            DocumentPseudo objpseudo = null;
            Tag objtag = null;
            if (objtableextract.TopAnchorRef != null)
            {
                // A line pseudo of the anchor's name on this page is preferred; a tag of that name
                // is used only when no such line pseudo exists.
                objpseudo = this.FindLinePseudo(objtableextract.TopAnchorRef.Name, datalocation);
                if (objpseudo != null)
                {

                    // A line pseudo with an all-zero rectangle leaves the offsets unchanged, and
                    // the tag is not tried in that case.
                    if (objpseudo.Left != 0 || objpseudo.Top != 0 || objpseudo.Width != 0 || objpseudo.Height != 0)
                    {
                        objtableextract.TopAnchorRef.XOffset = objtableextract.Left - objpseudo.Left;
                        objtableextract.TopAnchorRef.YOffset = objtableextract.Top - objpseudo.Top;
                    }
                }
                else
                {
                    objtag = this.FindTag(objtableextract.TopAnchorRef.Name);
                    if (objtag != null)
                    {
                        objtableextract.TopAnchorRef.XOffset = objtableextract.Left - objtag.Left;
                        objtableextract.TopAnchorRef.YOffset = objtableextract.Top - objtag.Top;
                    }

                }
            }
            // Bottom offsets are measured from the table's lower edge.
            int table_bottomline = objtableextract.Top + objtableextract.Height;
            if (objtableextract.BottomAnchorRef != null)
            {
                objpseudo = this.FindLinePseudo(objtableextract.BottomAnchorRef.Name, datalocation);
                if (objpseudo != null)
                {

                    if (objpseudo.Left != 0 || objpseudo.Top != 0 || objpseudo.Width != 0 || objpseudo.Height != 0)
                    {
                        objtableextract.BottomAnchorRef.YOffset = table_bottomline - objpseudo.Top;
                    }
                }
                else
                {
                    objtag = this.FindTag(objtableextract.BottomAnchorRef.Name);
                    if (objtag != null)
                    {
                        objtableextract.BottomAnchorRef.YOffset = table_bottomline - objtag.Top;
                    }

                }
            }
        }
        public void AnchorTableExtract(ref TableExtract objtableextract, int datalocation)
        {
            // Moves the table onto this page's anchors: the top anchor gives left as anchor left
            // plus XOffset and top as anchor top plus YOffset; the bottom anchor gives height as
            // anchor top plus YOffset minus the new top. Anchors found as line pseudos with an
            // all-zero rectangle are ignored.
            DocumentPseudo objpseudo = null;
            Tag objtag = null;
            // The old left is kept so columns can be shifted by the same horizontal move.
            int currvalleft = objtableextract.Left;
            int newleft = objtableextract.Left;
            int newtop = objtableextract.Top;
            int newheight = objtableextract.Height;
            int newbottom = 0;

            if (objtableextract.TopAnchorRef != null)
            {
                // Same lookup order as RecalculateGridOffsets: line pseudo on this page first, tag
                // only when no line pseudo exists.
                objpseudo = this.FindLinePseudo(objtableextract.TopAnchorRef.Name, datalocation);
                if (objpseudo != null)
                {
                    if (objpseudo.Left != 0 || objpseudo.Top != 0 || objpseudo.Width != 0 || objpseudo.Height != 0)
                    {
                        newleft = objpseudo.Left + objtableextract.TopAnchorRef.XOffset;
                        newtop = objpseudo.Top + objtableextract.TopAnchorRef.YOffset;
                    }
                }
                else
                {
                    objtag = this.FindTag(objtableextract.TopAnchorRef.Name);
                    if (objtag != null)
                    {
                        newleft = objtag.Left + objtableextract.TopAnchorRef.XOffset;
                        newtop = objtag.Top + objtableextract.TopAnchorRef.YOffset;
                    }
                }
            }
            if (objtableextract.BottomAnchorRef != null)
            {
                objpseudo = this.FindLinePseudo(objtableextract.BottomAnchorRef.Name, datalocation);
                if (objpseudo != null)
                {

                    if (objpseudo.Left != 0 || objpseudo.Top != 0 || objpseudo.Width != 0 || objpseudo.Height != 0)
                    {
                        newbottom = objpseudo.Top + objtableextract.BottomAnchorRef.YOffset;
                        // Height is taken from newtop, so a moved top anchor and a bottom anchor
                        // combine to give the new span.
                        newheight = newbottom - newtop;
                    }
                }
                else
                {
                    objtag = this.FindTag(objtableextract.BottomAnchorRef.Name);
                    if (objtag != null)
                    {
                        newbottom = objtag.Top + objtableextract.BottomAnchorRef.YOffset;
                        newheight = newbottom - newtop;
                    }
                }
            }
            // Without a bottom anchor the height is unchanged, so the table slides with its top
            // anchor.
            objtableextract.Left = newleft;
            objtableextract.Top = newtop;
            objtableextract.Height = newheight;
            //adjust columns
            int offset;
            // Example: a table moving from left 100 to 170 shifts a column at left 130 to 200,
            // keeping it 30 right of the table edge.
            foreach (ColumnExtract col in objtableextract.Columns)
            {
                offset = col.Left - currvalleft;
                col.Left = objtableextract.Left + offset;
            }
        }

        public bool EvaluateGeneralExtractionPage(int ndatalocationin, Tag objtag, int lastsheetindex, ref int npagelocation)
        {
            // Translates a clicked page position into the location stored on a tag extraction.
            // Returns false, leaving npagelocation unchanged, when the click is on the first or
            // last sheet, the tag's DefaultDataLocation targets that sheet, and the sheet has no
            // back side.
            int firstfrontpage = GetDocPage(0, false);
            int firstbackpage = GetDocPage(0, true);
            int lastfrontpage = GetDocPage(m_lastsheetindex-1, false);
            int lastbackpage = GetDocPage(m_lastsheetindex-1, true);
            int nsides = m_pages.GetSidesCount();
            int npages = m_pages.Pages.Count; 
            
            V1DocumentList.Page firstpage = m_pages.Pages[0];
            bool bfirsthasback = !String.IsNullOrEmpty(firstpage.BackName);
            V1DocumentList.Page lastpage = m_pages.Pages[m_lastsheetindex -1];
            bool blasthasback = !String.IsNullOrEmpty(lastpage.BackName);
            // The first and last sheet tests use the tag's default location, while the mapping
            // below uses the profile field's location.
            if ((ndatalocationin == firstfrontpage || ndatalocationin == firstbackpage)
                     && (objtag.DefaultDataLocation == 0 || objtag.DefaultDataLocation == -10)
                     && !bfirsthasback)
            {
                return false;
            }
            if ((ndatalocationin == lastfrontpage || ndatalocationin == lastbackpage) 
                    && (objtag.DefaultDataLocation == -1 || objtag.DefaultDataLocation == -11)
                    && !blasthasback)
            {
                return false;
            }
            
            int ntaglocation = objtag.Field.DataLocation;
            // The raw page position is the result unless one of the cases below applies.
            npagelocation = ndatalocationin; // assume requested location is okay
            // A single-sheet document yields -100 or the raw position and none of the symbolic
            // first or last values.
            if (npages == 1)
            {
                if (ndatalocationin == firstfrontpage && (ntaglocation == 0 || ntaglocation == -1))
                    npagelocation = -100; //specific request valid on all counts!
                else if (ndatalocationin == firstbackpage && (ntaglocation == -10 || ntaglocation == -11))
                    npagelocation = -100; //specific request valid on all counts!
                return true;
            }
            
            // -100 means the click matches the field's own location; otherwise the first front,
            // last front, first back and last back pages map to 0, -1, -10 and -11. Example: a
            // click on the last front page of a three-sheet document for a field located at 0 is
            // stored as -1.
            if (ndatalocationin == firstfrontpage && ntaglocation == 0)
                npagelocation = -100;   //specific request valid on all counts!
            else if (ndatalocationin == lastfrontpage && ntaglocation == -1)
                npagelocation = -100;   //specific request valid on all counts!
            else if (ndatalocationin == firstbackpage && ntaglocation == -10)
                npagelocation = -100;   //specific request valid on all counts!
            else if (ndatalocationin == lastbackpage && ntaglocation == -11)
                npagelocation = -100;   //specific request valid on all counts!
            else
            {
                // A field located at a specific page position gets -100 when clicked on that same
                // page.
                if (ndatalocationin == ntaglocation)    //specific request valid on all counts!
                    npagelocation = -100;
                else if (ndatalocationin == firstfrontpage)
                    npagelocation = 0;
                else if (ndatalocationin == lastfrontpage)
                    npagelocation = -1;
                else if (ndatalocationin == firstbackpage)
                    npagelocation = -10;
                else if (ndatalocationin == lastbackpage)
                    npagelocation = -11;
            }
            return true;
        }
        public override bool SetRotation(int posidx, int value, ref string strerrmsg)
        {
            // Stores the rotation on the front or back of the sheet holding posidx, locally only;
            // nothing is sent to the engine here.
            Globals.LogServerEvent(m_username, "DocumentDef.SetRotation", true);
            bool backref = false;
            V1DocumentList.Page objpage = m_pages.GetPageBySidePosition(posidx, ref backref);
            if (objpage == null)
            {
                strerrmsg = "Unable to set page rotation, invalid page index";
                return false;
            }
            if (backref)
                objpage.BackRotation = value;
            else
                objpage.FrontRotation = value;
            Globals.LogServerEvent(m_username, "DocumentDef.SetRotation successfully completed", true);
            return true;
        }

        // row based access for grid
        public override string[] GetLineItemData(int colidx, int rowidx)
        {
            // Returns the single string 0 for an out-of-range row or column; otherwise 7 strings:
            // cell name, header display name, value, status, message, row status, row message.
            Globals.LogServerEvent(m_username, "DocumentDef.GetLineItemData", true);
            string[] strret;
            if (rowidx < 0 || rowidx >= m_linedata.Count)
            {
                strret = new string[1];
                strret[0] = "0";
                return strret;
            }
            LineData lndata = m_linedata[rowidx];
            if (colidx < 0 || colidx >= lndata.LineItems.Count)
            {
                strret = new string[1];
                strret[0] = "0";
                return strret;
            }
            LineItemData lnitem = lndata.LineItems[colidx];
            strret = new string[7];
            strret[0] = lnitem.Name;
            // The display name comes from the profile header at the same column position, so cells
            // are expected in profile header order.
            LineHeader objheader = m_profile.LineHeaders[colidx];
            strret[1] = objheader.DisplayName;
            strret[2] = lnitem.Value;
            strret[3] = lnitem.Status.ToString();
            strret[4] = lnitem.StatusMessage;
            strret[5] = lndata.Status.ToString();
            strret[6] = lndata.StatusMessage;
            return strret;
        }

        public override bool ResetExtractions(ref string strerrmsg)
        {
            // Requires bits 1, 8 and 16; clears the tag extraction zones and the table
            // extractions, then pushes template and document.
            Globals.LogServerEvent(m_username, "DocumentDef.ResetExtractions", true);
            if ((m_permissions & 1) == 0)
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }
            if ((m_permissions & 8) == 0)
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }
            if ((m_permissions & 16) == 0)
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }
            RemoveAllExtractionZones();
            m_template.TableExtractions.Clear();
            this.SetTemplateIsDirty(true);
            m_template.UpdateToCOM_DLLMethod();
            UpdateToCOM_DLLMethod(false);
            return true;
        }
        private void RemoveAllExtractionZones()
        {
            // Resets each template extraction to DataType and DataLocation -100 with no region or
            // anchor, purging a removed anchor name once nothing else refers to it.
            string purgename = "";
            foreach (Extraction objextraction in m_template.Extractions)
            {
                if (objextraction.AnchorRef != null)
                {
                    purgename = objextraction.AnchorRef.Name;
                    // The reference is cleared before the purge check so this extraction no longer
                    // counts as a user of the name.
                    objextraction.AnchorRef = null;
                }
                objextraction.AnchorRef = null;
                objextraction.DataType = -100;
                objextraction.DataLocation = -100;
                objextraction.Region = null;
                // purgename keeps the last name seen across iterations, so later extractions
                // without an anchor repeat the purge check for it.
                if(!String.IsNullOrEmpty(purgename))
                    this.PurgeAnchorIfNotUsed(purgename);
            }
        }
        public override bool ResetLineLevelExtractions(ref string strerrmsg)
        {
            // Same permission rule; clears table extractions only and pushes the template, leaving
            // document state as is.
            Globals.LogServerEvent(m_username, "DocumentDef.ResetLineLevelExtractions", true);
            if ((m_permissions & 1) == 0)
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }
            if ((m_permissions & 8) == 0)
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }
            if ((m_permissions & 16) == 0)
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }
            m_template.TableExtractions.Clear();
            this.SetTemplateIsDirty(true);
            m_template.UpdateToCOM_DLLMethod();
            return true;
        }

        public override bool ResetTagExtractions(ref string strerrmsg)
        {
            // Same permission rule; clears tag extraction zones but keeps the table extractions.
            Globals.LogServerEvent(m_username, "DocumentDef.ResetTagExtractions", true);
            if ((m_permissions & 1) == 0)
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }
            if ((m_permissions & 8) == 0)
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }
            if ((m_permissions & 16) == 0)
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }
            RemoveAllExtractionZones();
            this.SetTemplateIsDirty(true);
            m_template.UpdateToCOM_DLLMethod();
            UpdateToCOM_DLLMethod(false);
            return true;
        }

        public override bool RollBackTemplate(ref string strerrmsg)
        {
            // Asks the engine to restore the previously saved template, reloads everything and
            // reruns tag extraction against it.
            Globals.LogServerEvent(m_username, "DocumentDef.RollBackTemplate", true);
            bool bsuccess = false;
            if (COMAvailable(ref strerrmsg) == false) return false;
            if (this.QueueEntryAvailable(ref strerrmsg) == false) return false;
            if (this.TemplateAvailable(ref strerrmsg) == false) return false;

            bsuccess = EngineIf.dbcsRollBackTemplate(m_comengine, ref strerrmsg);
            if (bsuccess == false) return false;

            this.RefreshFromCOM_DLLMethod(true);

            bool tvalid = ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg);
            if (tvalid == false) return false;

            return true;
        }
        public void SetTemplateIsDirty(bool bval)
        {
            // Without both bits 1 and 8 the flag is forced false, so such users cannot trigger a
            // save through the dirty flag.
            if ((m_permissions & 1) != 0
                && (m_permissions & 8) != 0)
                m_templateisdirty = bval;
            else m_templateisdirty = false;
        }
        public void SetPrimaryIsDirty(bool bval)
        {
            // Same permission rule as SetTemplateIsDirty, applied to the primary identifier flag.
            if ((m_permissions & 1) != 0
                && (m_permissions & 8) != 0)
                m_primaryisdirty = bval;
            else m_primaryisdirty = false;
        }
        public void SetSecondaryIsDirty(bool bval)
        {
            // Same permission rule, applied to the secondary identifier flag.
            if ((m_permissions & 1) != 0
                && (m_permissions & 8) != 0)
                m_secondaryisdirty = bval;
            else m_secondaryisdirty = false;
        }

        public override bool GetCandidates(ref string[] arrcandidates, ref string strerrmsg)
        {
            // Loads OCR candidates into m_candidates and returns them flattened. With registry
            // setting oldcdtmethod equal to 1 the engine searches and the groups are read through
            // EngineIf; otherwise a candidate file for the document is parsed, and a missing file
            // simply yields no groups.
            if (COMAvailable(ref strerrmsg) == false)
            {
                return false;
            }
            // Cleared first so candidates from an earlier call do not mix with this load.
            m_candidates.Clear();

            string strpath = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "QueueDir", "");
            Globals.AppendTrailingDirSeparators(ref strpath);
            // The candidate file is DocId followed by cdt.dat inside the DocId folder under the
            // queue directory; example: queue directory Q and DocId 42 give Q\42\42cdt.dat once
            // the trailing separator is ensured.
            string filename = strpath + m_queueentry.DocId + "\\" + m_queueentry.DocId + "cdt.dat";
            
            string val = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "oldcdtmethod", "0");
            if (val == "1")     // use old COM stuff
            {
                EngineIf.dbcsCandidatesSearch(m_comengine);
                RefreshCandidatesFromCOM_DLLMethod(ref m_candidates);
            }
            else                // use cdt file on server
            {
                if (File.Exists(filename))
                {
                    if (!ReadCdt(filename, ref m_candidates, ref strerrmsg))
                    {
                        Globals.LogServerEvent("Failed to read candidate extaction.", true);
                        Globals.LogServerEvent(strerrmsg);
                        return false;
                    }
                }
            }
            // With no groups the reply is the single string 0.
            arrcandidates = CandidatesToStringArray(m_candidates);
            if (arrcandidates == null)
            {
                strerrmsg = "Unexpected error occurred during candidates retrieval";
                return false;
            }
            return true;
        }
        private string[] CandidatesToStringArray(CandidateGroups objcandidates)
        {
            // Layout: group count, then per group its reference, data location and candidate count
            // followed by value, left, top, width and height per candidate. Example: one group
            // with two candidates gives 1 + 3 + 10 = 14 strings.
            string[] retarr = null;
            if (objcandidates == null) return null;
            List<string> lst = new List<string>();
            lst.Add(objcandidates.Count.ToString());

            foreach (CandidatesGroup candgroup in objcandidates)
            {
                lst.Add(candgroup.Reference);
                lst.Add(candgroup.DataLocation.ToString());
                lst.Add(candgroup.Count.ToString());
                foreach (OCRText ocrtext in candgroup)
                {
                    lst.Add(ocrtext.Value);
                    lst.Add(ocrtext.Left.ToString());
                    lst.Add(ocrtext.Top.ToString());
                    lst.Add(ocrtext.Width.ToString());
                    lst.Add(ocrtext.Height.ToString());
                }
            }
            retarr = lst.ToArray();
            return retarr;
        }
        public bool ReadCdt(string filename, ref CandidateGroups objcandidates, ref string strerrmsg)
        {
            // File layout, one value per line: a version line, the group count, then per group a
            // reference line and a candidate count, then five lines per candidate: text, left,
            // top, width, height.
            int value = 0;
            int candvalue = 0;
            int numgroups = 0;
            string strdata = "";
            StreamReader sr=null;
            if (!File.Exists(filename))
            {
                strerrmsg = "File does not exist";
                return false;
            }
            try
            {
                sr = new StreamReader(filename, Encoding.Default);
                // The version line is read to advance the reader; its content is not checked.
                string versionstamp = Common.ReadLine(sr);
                strdata = Common.ReadLine(sr);
                if (!Int32.TryParse(strdata, out numgroups))
                {
                    strerrmsg = "Illegal candidate data file format";
                    return false;
                }
                for (int i = 0; i < numgroups; i++)
                {
                    CandidatesGroup candgroup = new CandidatesGroup();
                    candgroup.Reference = Common.ReadLine(sr);
                    strdata = Common.ReadLine(sr);
                    if (!Int32.TryParse(strdata, out value))
                    {
                        strerrmsg = "Illegal candidate data file format";
                        return false;
                    }
                    for (int j = 0; j < value; j++)
                    {
                        OCRText ocrtxt = new OCRText();
                        ocrtxt.Value = Common.ReadLine(sr);
                        strdata = Common.ReadLine(sr);
                        if (!Int32.TryParse(strdata, out candvalue))
                        {
                            strerrmsg = "Illegal candidate data file format";
                            return false;
                        }
                        ocrtxt.Left = candvalue;
                        strdata = Common.ReadLine(sr);
                        if (!Int32.TryParse(strdata, out candvalue))
                        {
                            strerrmsg = "Illegal candidate data file format";
                            return false;
                        }
                        ocrtxt.Top = candvalue;
                        strdata = Common.ReadLine(sr);
                        if (!Int32.TryParse(strdata, out candvalue))
                        {
                            strerrmsg = "Illegal candidate data file format";
                            return false;
                        }
                        ocrtxt.Width = candvalue;
                        strdata = Common.ReadLine(sr);
                        if (!Int32.TryParse(strdata, out candvalue))
                        {
                            strerrmsg = "Illegal candidate data file format";
                            return false;
                        }
                        ocrtxt.Height = candvalue;
                        candgroup.Add(ocrtxt);
                    }
                    // Groups are appended as they complete, so groups read before a format error
                    // remain in objcandidates.
                    objcandidates.Add(candgroup);
                }
                return true;
            }
            catch (Exception ex)
            {
                // Read or open errors are returned as the exception message instead of
                // propagating.
                strerrmsg=ex.Message;
                return false;
            }
            finally
            {
                // The reader is closed on success, format error and exception alike.
                if (sr != null) sr.Close();
            }
        }
        private void RefreshCandidatesFromCOM_DLLMethod(ref CandidateGroups objcandidates)
        {
            // Replaces the caller's collection with a new object, so the caller's reference
            // (m_candidates here) now points at a fresh collection.
            objcandidates = new CandidateGroups();
            if (m_comengine == null) return;

            int numgroups = 0;
            numgroups = EngineIf.COMGetNumCandidateGroups(m_comengine);
            // Groups and candidates are 1-based on the engine side; candidate slots 1 to 5 are
            // value, left, top, width and height.
            for (int x = 1; x <= numgroups; x++)
            {
                CandidatesGroup objgroup = new CandidatesGroup();
                objgroup.Reference = EngineIf.COMGetCandidateGroupsDataString(m_comengine, x, 1);
                int numcandidates = 0;
                numcandidates = EngineIf.COMGetNumGroupCandidates(m_comengine, x);
                for (int y = 1; y <= numcandidates; y++)
                {
                    OCRText objtext = new OCRText();
                    objtext.Value = EngineIf.COMGetCandidateDataString(m_comengine, x, y, 1);
                    objtext.Left = EngineIf.COMGetCandidateDataInt(m_comengine, x, y, 2);
                    objtext.Top = EngineIf.COMGetCandidateDataInt(m_comengine, x, y, 3);
                    objtext.Width = EngineIf.COMGetCandidateDataInt(m_comengine, x, y, 4);
                    objtext.Height = EngineIf.COMGetCandidateDataInt(m_comengine, x, y, 5);
                    objgroup.Add(objtext);
                }
                objcandidates.Add(objgroup);
            }
        }
        
        public void RefreshLineEntryRowFromCOM_DLLMethod()
        {
            // The row is cleared before loading and stays null when the engine reports no entry
            // row.
            if (m_comengine == null) return;

            m_lineentryrow = null;
            RefreshLineEntryRowBulk_DLLMethod();
        }
        private void RefreshLineEntryRowBulk_DLLMethod()
        {
            // The engine fills these arrays by ref; only element 0 is used here. Each cell
            // property arrives as one form feed separated string, split below into parallel arrays
            // indexed by cell. Unparsable status, position, size or type values keep the cell's
            // defaults.
            int comval = 0;     

            Array objstrnames = Array.CreateInstance(typeof(string), 0);
            Array objstrvalues = Array.CreateInstance(typeof(string), 0);
            Array objstrstatus = Array.CreateInstance(typeof(string), 0);
            Array objstrmessages = Array.CreateInstance(typeof(string), 0);
            Array objstrlefts = Array.CreateInstance(typeof(string), 0);
            Array objstrtops = Array.CreateInstance(typeof(string), 0);
            Array objstrwidths = Array.CreateInstance(typeof(string), 0);
            Array objstrheights = Array.CreateInstance(typeof(string), 0);
            Array objstrreserved = Array.CreateInstance(typeof(string), 0);
            Array objstrtypes = Array.CreateInstance(typeof(string), 0);
            Array objstroptionsfrom = Array.CreateInstance(typeof(string), 0);
            Array objstroptionsto = Array.CreateInstance(typeof(string), 0);
            Array objstroptionnames = Array.CreateInstance(typeof(string), 0);
            Array objstroptionvalues = Array.CreateInstance(typeof(string), 0);

            Array objnrstates = Array.CreateInstance(typeof(int), 0);
            Array objstrstatemessages = Array.CreateInstance(typeof(string), 0);
            Array objnrlocations = Array.CreateInstance(typeof(int), 0);
            Array objnrlefts = Array.CreateInstance(typeof(int), 0);
            Array objnrtops = Array.CreateInstance(typeof(int), 0);
            Array objnrwidths = Array.CreateInstance(typeof(int), 0);
            Array objnrheights = Array.CreateInstance(typeof(int), 0);

            EngineIf.COMGetLineEntryRow(m_comengine, ref objstrnames, ref objstrvalues, ref objstrstatus, ref objstrmessages,
                    ref objstrlefts, ref objstrtops, ref objstrwidths, ref objstrheights, ref objstrreserved,
                    ref objstrtypes, ref objstroptionsfrom, ref objstroptionsto, ref objstroptionnames, ref objstroptionvalues,
                    ref objnrstates, ref objstrstatemessages, ref objnrlocations, ref objnrlefts, ref objnrtops, ref objnrwidths, ref objnrheights);
            // An empty names array means the engine has no entry row, leaving m_lineentryrow null.
            if (objstrnames.Length == 0) return;

            m_lineentryrow = new LineEntryRow(this);
            string strnames = (string)objstrnames.GetValue(0);
            string strvalues = (string)objstrvalues.GetValue(0);
            string strstatus = (string)objstrstatus.GetValue(0);
            string strmessages = (string)objstrmessages.GetValue(0);
            string strlefts = (string)objstrlefts.GetValue(0);
            string strwidths = (string)objstrwidths.GetValue(0);
            string strtops = (string)objstrtops.GetValue(0);
            string strheights = (string)objstrheights.GetValue(0);
            string strtypes = (string)objstrtypes.GetValue(0);
            string stroptionsfrom = (string)objstroptionsfrom.GetValue(0);
            string stroptionsto = (string)objstroptionsto.GetValue(0);
            // Example: names A, form feed, B with values 1, form feed, 2 give two cells, A = 1 and
            // B = 2; the names string sets the cell count.
            string[] itnames = strnames.Split('\f');
            string[] itvalues = strvalues.Split('\f');
            string[] itstatus = strstatus.Split('\f');
            string[] itmesssages = strmessages.Split('\f');
            string[] itlefts = strlefts.Split('\f');
            string[] itwidths = strwidths.Split('\f');
            string[] ittops = strtops.Split('\f');
            string[] itheights = strheights.Split('\f');
            string[] ittypes = strtypes.Split('\f');
            string[] itoptionsfrom = stroptionsfrom.Split('\f');
            string[] itoptionsto = stroptionsto.Split('\f');
            
            // Row-level values come from the integer and string arrays element 0, not from the
            // split strings.
            m_lineentryrow.Status = (int)objnrstates.GetValue(0);
            m_lineentryrow.StatusMessage = (string)objstrstatemessages.GetValue(0);
            m_lineentryrow.Location = (int)objnrlocations.GetValue(0);
            m_lineentryrow.Left = (int)objnrlefts.GetValue(0);
            m_lineentryrow.Top = (int)objnrtops.GetValue(0);
            m_lineentryrow.Width = (int)objnrwidths.GetValue(0);
            m_lineentryrow.Height = (int)objnrheights.GetValue(0);

            for (int x=0; x < itnames.Length; x++)
            {
                int optionsfrom = 0;
                int optionsto = 0;
                LineItemData objlineitem = new LineItemData();
                objlineitem.Name = itnames[x];
                objlineitem.Value = itvalues[x];

                if (Int32.TryParse(itstatus[x], out comval))
                    objlineitem.Status = comval;
                objlineitem.StatusMessage = itmesssages[x];
                if (Int32.TryParse(itlefts[x], out comval))
                    objlineitem.Left = comval;
                if (Int32.TryParse(ittops[x], out comval))
                    objlineitem.Top = comval;
                if (Int32.TryParse(itwidths[x], out comval))
                    objlineitem.Width = comval;
                if (Int32.TryParse(itheights[x], out comval))
                    objlineitem.Height = comval;
                if (Int32.TryParse(ittypes[x], out comval))
                    objlineitem.LineEntryType = comval;
                if (Int32.TryParse(itoptionsfrom[x], out comval))
                    optionsfrom = comval;
                if (Int32.TryParse(itoptionsto[x], out comval))
                    optionsto = comval;
                // Options for the entire row share the flat option arrays; a cell's from and to
                // give an inclusive range, and a negative from means the cell has none.
                if (optionsfrom >= 0)
                {
                    for (int i = optionsfrom; i <= optionsto; i++)
                    {
                        KeyPair objpair = new KeyPair();
                        objpair.Name = (string)objstroptionnames.GetValue(i);
                        objpair.Value = (string)objstroptionvalues.GetValue(i);
                        objlineitem.OptionItems.Add(objpair);
                    }
                }
                m_lineentryrow.LineItems.Add(objlineitem);
            }
        }
        
        public void RefreshLineDataFromCOM_DLLMethod()
        {
            if (m_comengine == null) return;
            RefreshLineDataBulk_DLLMethod();
        }
        private void RefreshLineDataBulk_DLLMethod()
        {
            // Same encoding as the entry row, but element i of each array is row i; m_linedata is
            // cleared and rebuilt with each LineData given its position i.
            int comval = 0;
            Array objstrnames = Array.CreateInstance(typeof(string), 0);
            Array objstrvalues = Array.CreateInstance(typeof(string), 0);
            Array objstrstatus = Array.CreateInstance(typeof(string), 0);
            Array objstrmessages = Array.CreateInstance(typeof(string), 0);
            Array objstrlefts = Array.CreateInstance(typeof(string), 0);
            Array objstrtops = Array.CreateInstance(typeof(string), 0);
            Array objstrwidths = Array.CreateInstance(typeof(string), 0);
            Array objstrheights = Array.CreateInstance(typeof(string), 0);
            Array objstrreserved = Array.CreateInstance(typeof(string), 0);
            Array objstrtypes = Array.CreateInstance(typeof(string), 0);
            Array objstroptionsfrom = Array.CreateInstance(typeof(string), 0);
            Array objstroptionsto = Array.CreateInstance(typeof(string), 0);
            Array objstroptionnames = Array.CreateInstance(typeof(string), 0);
            Array objstroptionvalues = Array.CreateInstance(typeof(string), 0);

            Array objnrstates = Array.CreateInstance(typeof(int), 0);
            Array objstrstatemessages = Array.CreateInstance(typeof(string), 0);
            Array objnrlocations = Array.CreateInstance(typeof(int), 0);
            Array objnrlefts = Array.CreateInstance(typeof(int), 0);
            Array objnrtops = Array.CreateInstance(typeof(int), 0);
            Array objnrwidths = Array.CreateInstance(typeof(int), 0);
            Array objnrheights = Array.CreateInstance(typeof(int), 0);

            EngineIf.COMGetLineRows(m_comengine, ref objstrnames, ref objstrvalues, ref objstrstatus, ref objstrmessages,
                    ref objstrlefts, ref objstrtops, ref objstrwidths, ref objstrheights, ref objstrreserved,
                    ref objstrtypes, ref objstroptionsfrom, ref objstroptionsto, ref objstroptionnames, ref objstroptionvalues,
                    ref objnrstates, ref objstrstatemessages, ref objnrlocations, ref objnrlefts, ref objnrtops, ref objnrwidths,
                    ref objnrheights);

            // Cleared after the engine call, so local rows are replaced by exactly what the engine
            // returned.
            m_linedata.Clear();

            for (int i = 0; i < objstrnames.Length - 1; i++)
            {
                string strnames = (string)objstrnames.GetValue(i);
                string strvalues = (string)objstrvalues.GetValue(i);
                string strstatus = (string)objstrstatus.GetValue(i);
                string strmessages = (string)objstrmessages.GetValue(i);
                string strlefts = (string)objstrlefts.GetValue(i);
                string strwidths = (string)objstrwidths.GetValue(i);
                string strtops = (string)objstrtops.GetValue(i);
                string strheights = (string)objstrheights.GetValue(i);
                string strtypes = (string)objstrtypes.GetValue(i);
                string stroptionsfrom = (string)objstroptionsfrom.GetValue(i);
                string stroptionsto = (string)objstroptionsto.GetValue(i);
                string[] itnames = strnames.Split('\f');
                string[] itvalues = strvalues.Split('\f');
                string[] itstatus = strstatus.Split('\f');
                string[] itmesssages = strmessages.Split('\f');
                string[] itlefts = strlefts.Split('\f');
                string[] itwidths = strwidths.Split('\f');
                string[] ittops = strtops.Split('\f');
                string[] itheights = strheights.Split('\f');
                string[] ittypes = strtypes.Split('\f');
                string[] itoptionsfrom = stroptionsfrom.Split('\f');
                string[] itoptionsto = stroptionsto.Split('\f');
                // Each row is created with its list position, which is the row index the grid
                // accessors use.
                LineData lndata = new LineData(this, i);
                lndata.Status = (int)objnrstates.GetValue(i);
                lndata.StatusMessage = (string)objstrstatemessages.GetValue(i);
                lndata.Location = (int)objnrlocations.GetValue(i);
                lndata.Left = (int)objnrlefts.GetValue(i);
                lndata.Top = (int)objnrtops.GetValue(i);
                lndata.Width = (int)objnrwidths.GetValue(i);
                lndata.Height = (int)objnrheights.GetValue(i);
                for (int x = 0; x < itnames.Length; x++)
                {
                    int optionsfrom = 0;
                    int optionsto = 0;
                    LineItemData lnitdata = new LineItemData();
                    lnitdata.Name = itnames[x];
                    lnitdata.Value = itvalues[x];

                    if (Int32.TryParse(itstatus[x], out comval))
                        lnitdata.Status = comval;
                    lnitdata.StatusMessage = itmesssages[x];
                    if (Int32.TryParse(itlefts[x], out comval))
                        lnitdata.Left = comval;
                    if (Int32.TryParse(ittops[x], out comval))
                        lnitdata.Top = comval;
                    if (Int32.TryParse(itwidths[x], out comval))
                        lnitdata.Width = comval;
                    if (Int32.TryParse(itheights[x], out comval))
                        lnitdata.Height = comval;
                    if (Int32.TryParse(ittypes[x], out comval))
                        lnitdata.LineEntryType = comval;
                    if (Int32.TryParse(itoptionsfrom[x], out comval))
                        optionsfrom = comval;
                    if (Int32.TryParse(itoptionsto[x], out comval))
                        optionsto = comval;
                    // Same inclusive option range rule as the entry row.
                    if (optionsfrom >= 0)
                    {
                        for (int j = optionsfrom; j <= optionsto; j++)
                        {
                            KeyPair objpair = new KeyPair();
                            objpair.Name = (string)objstroptionnames.GetValue(j);
                            objpair.Value = (string)objstroptionvalues.GetValue(j);
                            lnitdata.OptionItems.Add(objpair);
                        }
                    }
                    lndata.LineItems.Add(lnitdata);
                }
                m_linedata.Add(lndata);
            }
            
        }
        
        public void UpdateLineDataToCOM_DLLMethod()
        {
            // Resets engine line data and appends one engine row per local row in order; each
            // COMCreateLineData call appends a row before that LineData writes its own content.
            int idx = 1;
            if (m_comengine == null) return;

            EngineIf.COMInitLineData(m_comengine);
            foreach (LineData lndata in m_linedata)
            {
                EngineIf.COMCreateLineData(m_comengine);
                lndata.UpdateToCOM_DLLMethod();
                idx++;
            }
        }

        // tag access from client
        public override void TagSetValue(int tagidx, string strvalue)
        {
            // tagidx is the position in m_tags, the same order in which GetDataEx sent the tags.
            Globals.LogServerEvent(m_username, "DocumentDef.TagSetValue", true);
            Tag objtag = (Tag)m_tags[tagidx];
            objtag.SetValue(strvalue);
        }

        public override void TagsSetValues(string[] strdata)
        {
            // strdata holds triples of name, index and value; a length not divisible by 3 is
            // ignored entirely. Only the index picks the tag, the name is not compared, and
            // triples with an unparsable or out-of-range index are skipped. Example: Total, 2,
            // 9.50 sets tag 2 to 9.50.
            int i = 0;
            string namestr = "";
            string idxstr = "";
            string valstr = "";
            int idxnum = 0;
            Globals.LogServerEvent(m_username, "DocumentDef.TagsSetValues", true);
            Common.LogDocumentState(m_username, m_queueentry, this);
            if (strdata.Length % 3 != 0) return;
            for (i = 0; i < strdata.Length; i++)
            {
                if (i % 3 == 0)
                    namestr = strdata[i];
                else if (i % 3 == 1)
                    idxstr = strdata[i];
                else
                {
                    valstr = strdata[i];
                    if (int.TryParse(idxstr, out idxnum))
                    {
                        if (idxnum >= 0 && idxnum < m_tags.Count)
                        {
                            Tag objtag = (Tag)m_tags[idxnum];
                            objtag.SetValue(valstr);
                        }
                    }
                    // Reset after each triple so values cannot carry over into the next one.
                    namestr = "";
                    idxstr = "";
                    valstr = "";                    
                }
                
            }
            Globals.LogServerEvent(m_username, "DocumentDef.TagsSetValues successfully completed", true);
        }

        public override List<string[]> TagGetOptionItems(int tagidx)
        {
            // Like the other tag passthroughs below, this forwards to the tag at list position
            // tagidx.
            Globals.LogServerEvent(m_username, "DocumentDef.TagGetOptionItems", true);
            Tag objtag = (Tag)m_tags[tagidx];
            return objtag.GetOptionItems();
        }
        public override string[] TagGetData(int tagidx)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.TagGetData", true);
            Tag objtag = (Tag)m_tags[tagidx];
            return objtag.GetData();
        }
        public override string[] TagGetAvailableAnchors(int tagidx)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.TagGetAvailableAnchors", true);
            Tag objtag = (Tag)m_tags[tagidx];
            return objtag.GetAvailableAnchors();
        }

        public override bool TagApplyAutoTemplate(int tagidx, int value, ref string strerrmsg)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.TagApplyAutoTemplate", true);
            Tag objtag = (Tag)m_tags[tagidx];
            return objtag.ApplyAutoTemplate(value, ref strerrmsg);
        }
        public override bool TagDeleteExtraction(int tagidx, ref string strerrmsg)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.TagDeleteExtraction", true);
            Tag objtag = (Tag)m_tags[tagidx];
            return objtag.DeleteExtraction(ref strerrmsg);
        }

        public override bool TagSetAnchor(int tagidx, string name, ref string strerrmsg)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.TagSetAnchor", true);

            Tag objtag = (Tag)m_tags[tagidx];
            return objtag.SetAnchor(name, ref strerrmsg);
        }
        public override bool TagCreateAnchor(int tagidx, string caption, int datalocation, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.TagCreateAnchor", true);
            Tag objtag = (Tag)m_tags[tagidx];
            return objtag.CreateAnchor(caption, datalocation, left, top, width, height, iceptleft, icepttop, iceptwidth, iceptheight, ref strerrmsg);
        }
        public override bool TagUpdateAnchor(int tagidx, string caption, int datalocation, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.TagUpdateAnchor", true);
            Tag objtag = (Tag)m_tags[tagidx];
            return objtag.UpdateAnchor(caption, datalocation, left, top, width, height, iceptleft, icepttop, iceptwidth, iceptheight, ref strerrmsg);
        }
        public override bool TagDeleteAnchor(int tagidx, ref string strerrmsg)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.TagDeleteAnchor", true);
            Tag objtag = (Tag)m_tags[tagidx];
            return objtag.DeleteAnchor(ref strerrmsg);
        }
        public override string[] TagGetAnchorData(int tagidx)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.TagGetAnchorData", true);
            Tag objtag = (Tag)m_tags[tagidx];
            return objtag.GetAnchorData();
        }
        
        public override void TagSetDataType(int tagidx, int value)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.TagSetDataType", true);
            Tag objtag = (Tag)m_tags[tagidx];
            objtag.SetDataType(value);
        }
        public override int TagSetPattern(int tagidx, string pattern, int patternmode, ref string strerrmsg)
        {
            Globals.LogServerEvent(m_username, "DocumentDef.TagSetPattern", true);
            Tag objtag = (Tag)m_tags[tagidx];
            return objtag.SetPattern(pattern, patternmode, ref strerrmsg);
        }
        // streaming functions 
        // mostly used for debugging (specific to version)

        public bool Write(string filename, ref string strerrmsg)
        {
            // Writes a text snapshot stamped ver0.945: header lines for status, message, profile
            // name and last sheet index, then counted sections for tags, pseudos, line pseudos,
            // end marks and line rows. Read expects the same order and stamp rules, so a change
            // here needs a matching change there.
            StreamWriter sw = null;
            try
            {
                sw = new StreamWriter(filename, false, Encoding.Default);
                sw.WriteLine("ver0.945");
                sw.WriteLine("DocStatus:" + m_status);
                sw.WriteLine("DocMessage:" + m_statusmessage);
                // Written as a bare line without a label; Read takes the whole line.
                sw.WriteLine(m_profile.Name);
                sw.WriteLine("LastSheetIndex:" + m_lastsheetindex);

                this.WriteTags(sw);
                this.WritePseudos(sw);
                this.WriteLinePseudos(sw);
                this.WriteDocEndMarks(sw);
                this.WriteLineData(sw);
                // The stream is closed in the finally block on success and on failure.
                return true;
            }
            catch (Exception ex)
            {
                strerrmsg=ex.Message;
                return false;
            }
            finally
            {
                if (sw != null)
                    sw.Close();
            }
        }
        private void WriteTags(StreamWriter sw)
        {
            int i = 1;
            sw.WriteLine("FieldsCount:" + m_tags.Count);
            foreach (Tag tag in m_tags)
            {
                sw.WriteLine(String.Format("Field{0}Name:{1}", i, tag.Name));
                sw.WriteLine(String.Format("Field{0}Value:{1}", i, tag.Value));
                sw.WriteLine(String.Format("Field{0}Status:{1}", i, tag.Status));
                sw.WriteLine(String.Format("Field{0}Message:{1}", i, tag.StatusMessage));
                sw.WriteLine(String.Format("Field{0}DataLocation:{1}", i, tag.DataLocation));
                sw.WriteLine(String.Format("Field{0}DataType:{1}", i, tag.DataType));
                // Coordinates share one line separated by colons; Read parses them as four
                // numbers.
                sw.WriteLine(String.Format("Field{0}Coords:{1}:{2}:{3}:{4}", i, tag.Left, tag.Top, tag.Width, tag.Height));
                i++;
            }

        }
        private void WritePseudos(StreamWriter sw)
        {
            int i = 1;
            // Pseudos write a value line; line pseudos and end marks below do not, matching what
            // Read expects for each section.
            sw.WriteLine("PseudoFieldsCount:" + m_pseudos.Count);
            foreach (DocumentPseudo pseudo in m_pseudos)
            {
                sw.WriteLine(String.Format("Field{0}Name:{1}", i, pseudo.Name));
                sw.WriteLine(String.Format("Field{0}Value:{1}", i, pseudo.Value));
                sw.WriteLine(String.Format("Field{0}DataLocation:{1}", i, pseudo.DataLocation));
                sw.WriteLine(String.Format("Field{0}Coords:{1}:{2}:{3}:{4}", i, pseudo.Left, pseudo.Top, pseudo.Width, pseudo.Height));
                i++;
            }
        }
        private void WriteLinePseudos(StreamWriter sw)
        {
            int i = 1;
            sw.WriteLine("LLAnchorCount:" + m_linepseudos.Count);
            foreach (DocumentPseudo pseudo in m_linepseudos)
            {
                sw.WriteLine(String.Format("LLAnchor{0}Name:{1}", i, pseudo.Name));
                sw.WriteLine(String.Format("LLAnchor{0}DataLocation:{1}", i, pseudo.DataLocation));
                sw.WriteLine(String.Format("LLAnchor{0}Coords:{1}:{2}:{3}:{4}", i, pseudo.Left, pseudo.Top, pseudo.Width, pseudo.Height));
                i++;
            }
        }
        private void WriteDocEndMarks(StreamWriter sw)
        {
            int i = 1;
            sw.WriteLine("DocEndMarksCount:" + m_docendmarks.Count);
            foreach (DocumentPseudo docendmark in m_docendmarks)
            {
                sw.WriteLine(String.Format("DocEndMark{0}Name:{1}", i, docendmark.Name));
                sw.WriteLine(String.Format("DocEndMark{0}DataLocation:{1}", i, docendmark.DataLocation));
                sw.WriteLine(String.Format("DocEndMark{0}Coords:{1}:{2}:{3}:{4}", i, docendmark.Left, docendmark.Top, docendmark.Width, docendmark.Height));
                i++;
            }
        }
        private void WriteLineData(StreamWriter sw)
        {
            // ColumnCount comes from the first row; Read uses that one count for every row.
            if (m_linedata.Count == 0)
            {
                sw.WriteLine("LineCount:0");
                sw.WriteLine("ColumnCount:0");
            }
            else 
            {
                sw.WriteLine(String.Format("LineCount:{0}", m_linedata.Count));
                sw.WriteLine(String.Format("ColumnCount:{0}", m_linedata[0].LineItems.Count));
                for (int i = 0; i < m_linedata.Count; i++)
                {
                    sw.WriteLine(String.Format("Line{0}Status:{1}", i + 1, m_linedata[i].Status));
                    sw.WriteLine(String.Format("Line{0}Message:{1}", i + 1, m_linedata[i].StatusMessage));
                    sw.WriteLine(String.Format("Line{0}Coords:{1}:{2}:{3}:{4}", i + 1, m_linedata[i].Left, m_linedata[i].Top, m_linedata[i].Width, m_linedata[i].Height));
                    sw.WriteLine(String.Format("Line{0}DataLocation:{1}", i + 1, m_linedata[i].Location));
                    for (int j = 0; j < m_linedata[i].LineItems.Count; j++)
                    {
                        sw.WriteLine(String.Format("Line{0}Col{1}Name:{2}", i + 1, j + 1, m_linedata[i].LineItems[j].Name));
                        sw.WriteLine(String.Format("Line{0}Col{1}Value:{2}", i + 1, j + 1, m_linedata[i].LineItems[j].Value));
                        sw.WriteLine(String.Format("Line{0}Col{1}Status:{2}", i + 1, j + 1, m_linedata[i].LineItems[j].Status));
                        sw.WriteLine(String.Format("Line{0}Col{1}Message:{2}", i + 1, j + 1, m_linedata[i].LineItems[j].StatusMessage));
                    }
                }
            }
        }
        
        public bool Read(string filename, ref string strerrmsg)
        {
            // Appends to the existing lists instead of replacing them, and needs the lists created
            // by a constructor. Stamps below 0.92 are refused; later stamps add fields: 0.922 line
            // pseudos, 0.926 last sheet index, 0.928 end marks, 0.936 tag data type, 0.944 row
            // rectangles, 0.945 row location.
            StreamReader sr = null;
            string strstamp = "";
            string strprofile = "";
            double version = 0;
            if (!File.Exists(filename))
            {
                strerrmsg = "File does not exist";
                return false;
            }
            try
            {
                sr = new StreamReader(filename, Encoding.Default);
                strstamp = Common.ReadLine(sr);

                // The stamp must parse to a number before any content is read.
                if (!Globals.TryGetFileStampVer(strstamp, ref version)) { strerrmsg = "Illegal version stamp."; return false; }
                if (version < 0.92) { strerrmsg = "Invalid file stamp version."; Globals.LogServerEvent(strerrmsg, true); return false; }
                

                m_status = Common.ReadExpectedSingleNumber(sr);
                m_statusmessage = Common.ReadSingleString(sr);
                // The profile line is read to keep the reader aligned with the Write layout.
                strprofile = Common.ReadLine(sr);
                if (version >= 0.926)
                    m_lastsheetindex = Common.ReadExpectedSingleNumber(sr);

                // Tags read here are not tied to profile fields or template extractions and get no
                // permissions.
                int numtags = Common.ReadExpectedSingleNumber(sr);
                for (int i = 1; i <= numtags; i++)
                {
                    Tag objtag = new Tag();
                    objtag.ClientVersion = m_clientversion;
                    objtag.Document = this;
                    this.ReadTagSettings(sr, objtag, version);
                    this.m_tags.Add(objtag);
                }

                int numpseudos = Common.ReadExpectedSingleNumber(sr);
                for (int i = 1; i <= numpseudos; i++)
                {
                    DocumentPseudo objpseudo = new DocumentPseudo();
                    this.ReadPseudos(sr, objpseudo);
                    this.m_pseudos.Add(objpseudo);
                }
                if (version >= 0.922)
                {
                    int numlinepseudos = Common.ReadExpectedSingleNumber(sr);
                    for (int i = 1; i <= numlinepseudos; i++)
                    {
                        DocumentPseudo objlinepseudo = new DocumentPseudo();
                        this.ReadLinePseudos(sr, objlinepseudo);
                        this.m_linepseudos.Add(objlinepseudo);
                    }
                }
                if (version >= 0.928)
                {
                    int numdocendmarks = Common.ReadExpectedSingleNumber(sr);
                    for (int i = 1; i <= numdocendmarks; i++)
                    {
                        DocumentPseudo objdocendmark = new DocumentPseudo();
                        this.ReadDocEndMarks(sr, objdocendmark);
                        this.m_docendmarks.Add(objdocendmark);
                    }
                }
                // Both counts are read even when zero, matching the two lines Write emits for an
                // empty row list.
                int numrows = Common.ReadExpectedSingleNumber(sr);
                int numcols = Common.ReadExpectedSingleNumber(sr);
                for (int i = 1; i <= numrows; i++)
                {
                    LineData lndata = new LineData();
                    lndata.Document = this;
                    this.ReadLineData(sr, numcols, lndata, version);
                    this.m_linedata.Add(lndata);
                }
                return true;
            }
            catch (Exception ex)
            {
                strerrmsg=ex.Message;
                return false;
            }
            finally
            {
                if (sr != null)
                    sr.Close();
            }
        }

        private void ReadPseudos(StreamReader sr, DocumentPseudo objpseudo)
        {
            // Pseudo records are name, value, page position and a four-number coordinate line.
            objpseudo.Name = Common.ReadExpectedSingleString(sr);
            objpseudo.Value = Common.ReadSingleString(sr);
            objpseudo.DataLocation = Common.ReadExpectedSingleNumber(sr);
            int[] ret = new int[4];
            Common.ReadExpectedMultipleNumbers(sr, ref ret, 4);
            objpseudo.Left = ret[0];
            objpseudo.Top = ret[1];
            objpseudo.Width = ret[2];
            objpseudo.Height = ret[3];
        }
        private void ReadLinePseudos(StreamReader sr, DocumentPseudo objlinepseudo)
        {
            // Line pseudos carry no value in the snapshot, matching WriteLinePseudos.
            objlinepseudo.Name = Common.ReadExpectedSingleString(sr);
            objlinepseudo.DataLocation = Common.ReadExpectedSingleNumber(sr);
            int[] ret = new int[4];
            Common.ReadExpectedMultipleNumbers(sr, ref ret, 4);
            objlinepseudo.Left = ret[0];
            objlinepseudo.Top = ret[1];
            objlinepseudo.Width = ret[2];
            objlinepseudo.Height = ret[3];
        }

        private void ReadDocEndMarks(StreamReader sr, DocumentPseudo objdocendmark)
        {
            // End marks carry no value either, matching WriteDocEndMarks.
            objdocendmark.Name = Common.ReadExpectedSingleString(sr);
            objdocendmark.DataLocation = Common.ReadExpectedSingleNumber(sr);
            int[] ret = new int[4];
            Common.ReadExpectedMultipleNumbers(sr, ref ret, 4);
            objdocendmark.Left = ret[0];
            objdocendmark.Top = ret[1];
            objdocendmark.Width = ret[2];
            objdocendmark.Height = ret[3];
        }

        private void ReadLineData(StreamReader sr, int nnumcols, LineData objlinedata, double dblver)
        {
            objlinedata.Status = Common.ReadExpectedSingleNumber(sr);
            objlinedata.StatusMessage = Common.ReadSingleString(sr);
            // Row rectangles and locations are read only for stamps that wrote them; older files
            // leave the defaults.
            if (dblver >= 0.944)
            {
                int[] ret = new int[4];
                Common.ReadExpectedMultipleNumbers(sr, ref ret, 4);
                objlinedata.Left = ret[0];
                objlinedata.Top = ret[1];
                objlinedata.Width = ret[2];
                objlinedata.Height = ret[3];
            }
            if (dblver >= 0.945)
                objlinedata.Location = Common.ReadExpectedSingleNumber(sr);
            // Each row holds nnumcols cells, the count taken from the file header.
            for (int j = 1; j <= nnumcols; j++)
            {
                LineItemData objlineitdata = new LineItemData();
                this.ReadLineItemData(sr, objlineitdata);
                objlinedata.LineItems.Add(objlineitdata);
            }
        }
        private void ReadLineItemData(StreamReader sr, LineItemData objlineitdata)
        {
            // Cell records are name, value, status and message, the four lines WriteLineData emits
            // per cell.
            objlineitdata.Name = Common.ReadExpectedSingleString(sr);
            objlineitdata.Value = Common.ReadSingleString(sr);
            objlineitdata.Status = Common.ReadExpectedSingleNumber(sr);
            objlineitdata.StatusMessage = Common.ReadSingleString(sr);
        }

        private void ReadTagSettings(StreamReader sr, Tag objtag, double dblver)
        {
            objtag.Name = Common.ReadExpectedSingleString(sr);
            objtag.Value = Common.ReadSingleString(sr);
            objtag.Status = Common.ReadExpectedSingleNumber(sr);
            objtag.StatusMessage = Common.ReadSingleString(sr);
            objtag.DataLocation = Common.ReadExpectedSingleNumber(sr);
            // The data type line exists only from stamp 0.936.
            if (dblver >= 0.936)
                objtag.DataType = Common.ReadExpectedSingleNumber(sr);
            int[] ret = new int[4];
            Common.ReadExpectedMultipleNumbers(sr, ref ret, 4);
            objtag.Left = ret[0];
            objtag.Top = ret[1];
            objtag.Width = ret[2];
            objtag.Height = ret[3];
        }


        // Duplicate Document
        public Document Copy(Profile objprofile)
        {
            // Builds a detached document for another profile: no engine, queue entry, template or
            // pages are attached, so only the local lists and root values are meaningful on the
            // copy.
            Document retdoc = new Document(objprofile);

            // copy document root properties
            retdoc.Status = m_status;
            // Root status values are copied directly; primary field status and identifiers keep
            // their defaults.
            retdoc.StatusMessage = m_statusmessage;
            retdoc.LastSheetIndex = m_lastsheetindex;
            retdoc.ClientVersion = m_clientversion;

            // copy tags
            foreach (Field objfield in objprofile.Fields)
            {
                // Tags follow the new profile's field order, taking name, location and type from
                // the field.
                Tag objnewtag = new Tag();
                objnewtag.ClientVersion = m_clientversion;
                objnewtag.Document = retdoc;
                objnewtag.Name = objfield.Name;
                objnewtag.DataLocation = objfield.DataLocation;
                objnewtag.DataType = objfield.DataType;

                // Matching by name lets the copy follow a profile whose field order differs;
                // fields with no counterpart keep default values.
                Tag objolderrefobj = this.FindTag(objfield.Name);
                objnewtag.Field = objfield;

                if (objolderrefobj != null)
                {
                    objnewtag.Value = objolderrefobj.Value;
                    objnewtag.Status = objolderrefobj.Status;
                    objnewtag.StatusMessage = objolderrefobj.StatusMessage;
                    objnewtag.Permissions = objolderrefobj.Permissions;
                    objnewtag.Left = objolderrefobj.Left;
                    objnewtag.Top = objolderrefobj.Top;
                    objnewtag.Width = objolderrefobj.Width;
                    objnewtag.Height = objolderrefobj.Height;
                }
                retdoc.Tags.Add(objnewtag);
            }

            // copy pseudos
            foreach (DocumentPseudo objpseudo in this.m_pseudos)
            {
                // Pseudos, line pseudos and end marks are copied field by field into new objects,
                // so edits on the copy do not touch this document.
                DocumentPseudo objnewpseudo = new DocumentPseudo();
                objnewpseudo.Name = objpseudo.Name;
                objnewpseudo.Value = objpseudo.Value;
                objnewpseudo.DataLocation = objpseudo.DataLocation;
                objnewpseudo.Left = objpseudo.Left;
                objnewpseudo.Top = objpseudo.Top;
                objnewpseudo.Width = objpseudo.Width;
                objnewpseudo.Height = objpseudo.Height;
                retdoc.Pseudos.Add(objnewpseudo);
            }

            // copy linepseudos and docendmarks
            foreach (DocumentPseudo objlinepseudo in this.m_linepseudos)
            {
                DocumentPseudo objnewlinepseudo = new DocumentPseudo();
                objnewlinepseudo.Name = objlinepseudo.Name;
                objnewlinepseudo.Value = objlinepseudo.Value;
                objnewlinepseudo.DataLocation = objlinepseudo.DataLocation;
                objnewlinepseudo.Left = objlinepseudo.Left;
                objnewlinepseudo.Top = objlinepseudo.Top;
                objnewlinepseudo.Width = objlinepseudo.Width;
                objnewlinepseudo.Height = objlinepseudo.Height;
                retdoc.LinePseudos.Add(objnewlinepseudo);
            }
            foreach (DocumentPseudo objdocendmark in this.m_docendmarks)
            {
                DocumentPseudo objnewdocendmark = new DocumentPseudo();
                objnewdocendmark.Name = objdocendmark.Name;
                objnewdocendmark.Value = objdocendmark.Value;
                objnewdocendmark.DataLocation = objdocendmark.DataLocation;
                objnewdocendmark.Left = objdocendmark.Left;
                objnewdocendmark.Top = objdocendmark.Top;
                objnewdocendmark.Width = objdocendmark.Width;
                objnewdocendmark.Height = objdocendmark.Height;
                retdoc.DocEndMarks.Add(objnewdocendmark);
            }
            // Rows copy status, message and cells; each cell copies name, value, status, message,
            // rectangle, flags and type.
            foreach (LineData lndata in this.m_linedata)
            {
                LineData newlndata = new LineData();
                newlndata.Document = retdoc;
                newlndata.Status = lndata.Status;
                newlndata.StatusMessage = lndata.StatusMessage;
                foreach (LineItemData lnitdata in lndata.LineItems)
                {
                    LineItemData objnewlnitdata = new LineItemData();
                    objnewlnitdata.Name = lnitdata.Name;
                    objnewlnitdata.Value = lnitdata.Value;
                    objnewlnitdata.Status = lnitdata.Status;
                    objnewlnitdata.StatusMessage = lnitdata.StatusMessage;
                    objnewlnitdata.Left = lnitdata.Left;
                    objnewlnitdata.Top = lnitdata.Top;
                    objnewlnitdata.Width = lnitdata.Width;
                    objnewlnitdata.Height = lnitdata.Height;
                    objnewlnitdata.Flags = lnitdata.Flags;
                    objnewlnitdata.DataType = lnitdata.DataType;
                    newlndata.LineItems.Add(objnewlnitdata);
                }
                retdoc.LineData.Add(newlndata);
            }
            // Headers copy name, display name, type, flags, validation level, hidden and read-only
            // values.
            foreach (LineHeader objheader in this.m_lineheaders)
            {
                LineHeader objnewlineheader = new LineHeader();
                objnewlineheader.Name = objheader.Name;
                objnewlineheader.DisplayName = objheader.DisplayName;
                objnewlineheader.DataType = objheader.DataType;
                objnewlineheader.Flags = objheader.Flags;
                objnewlineheader.InternalValidationLevel = objheader.InternalValidationLevel;
                objnewlineheader.Hidden = objheader.Hidden;
                objnewlineheader.ReadOnlyData = objheader.ReadOnlyData;
                // Written through the field because the copy is the same class.
                retdoc.m_lineheaders.Add(objnewlineheader);
            }

            return retdoc;
        }
        public void AuditTemplateDelete()
        {
            // Forwards to the engine's template delete audit routine with the current engine
            // object.
            EngineIf.dbcsAuditTemplateDelete(m_comengine);
        }
    }
}

/*
 * Loads, holds, saves and serializes a capture profile: top-level settings, numbered field and
 * line-header sections, document states, and hold and delete reason lists. Read parses a sectioned
 * text file into a dictionary keyed by upper-cased section header, then pulls each section into
 * the typed members. Write emits the same layout, so a profile that is written and then read back
 * keeps the settings that Write emits. GetData and GetDataForClient flatten the profile into
 * count-prefixed string arrays whose shape depends on the client version number. The DataContract
 * members and the OnDeserializing hook let the same object travel through WCF-style serialization
 * with defaults for members missing from the stream.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Runtime.Serialization;

namespace DbCapCommon
{
    /// <summary>
    /// Members marked DataMember take part in data-contract serialization; properties without it
    /// (InvalidState, Version, ExpectedAttachments, the two line-data space limits, PseudoFields,
    /// UsersAllowed) are not serialized and come back holding the values set in OnDeserializing.
    /// </summary>
    [DataContract]
    public class Profile
    {
        /// <summary>
        /// Raw parse result of the last ReadFileSettings call: the key is the upper-cased header
        /// including brackets, such as "[FIELD1]", and the value is that section's trimmed,
        /// non-empty lines in file order.
        /// </summary>
        private Dictionary<String, List<String>> m_dbcpfilesections = new Dictionary<string, List<String>>();
        private List<Field> m_fields;
        private List<Field> m_pseudofields;
        private List<LineHeader> m_lineheaders;
        private String m_name = "";
        private String m_displayname = "";
        private String m_templatedir = "";
        private String m_version = "";
        private String m_validatescript = "";
        private String m_exportscript = "";
        private String m_templateconfig = "";
        /// <summary>
        /// Numeric settings are kept as Int32 and written back as their decimal text; many act as
        /// 0/1 switches in the file.
        /// </summary>
        private Int32 m_internalvalidatelevel = 2;
        private Int32 m_flattenduplex = 1;
        private Int32 m_ocrallpages = 1;
        private Int32 m_outputpagestext = 0;
        private Int32 m_linelevel = 1;
        private Int32 m_docendmarkinclusive = 1;
        private Int32 m_docendmarksidemode = 0;
        private Int32 m_expectedattachments = 0;
        /// <summary>
        /// These two limits are kept as text rather than numbers, so whatever string the file holds
        /// is carried through unchanged.
        /// </summary>
        private String m_linedatarowspacemax = "70";
        private String m_linedataentityspacemax = "100";
        private String m_deletescript = "";
        private String m_rejectscript = "";
        private Int32 m_deleteprompt = 1;
        private String m_onentryscript = "";
        private List<String> m_usersallowed;
        /// <summary>
        /// Only states numbered 100 to 199 are added here by PopulateDbcStates, each number at most
        /// once.
        /// </summary>
        private List<dbcState> m_dbcstates = new List<dbcState>();
        private int m_invalidstate = 0;
        private String m_templatedetectpages = "";
        private int m_ocrenabled = 1;
        private int m_linelevelenabled = 1;
        /// <summary>
        /// Each entry is one raw line of the [HoldReasons] or [DeleteReasons] section, in file
        /// order.
        /// </summary>
        private List<string> m_onholdreasons = new List<string>();
        private List<string> m_deletereasons = new List<string>();

        /// <summary>
        /// With IsRequired=false a missing member does not fail deserialization; the property then
        /// keeps the default assigned in OnDeserializing.
        /// </summary>
        [DataMember(IsRequired = false)]
        public List<string> OnHoldReasons
        {
            get { return m_onholdreasons; }
            set { m_onholdreasons = value; }
        }

        [DataMember(IsRequired = false)]
        public List<string> DeleteReasons
        {
            get { return m_deletereasons; }
            set { m_deletereasons = value; }
        }

        [DataMember(IsRequired=false)]
        public Int32 OCREnabled
        {
            get { return m_ocrenabled; }
            set { m_ocrenabled = value; }
        }

        [DataMember(IsRequired = false)]
        public Int32 LineLevelEnabled
        {
            get { return m_linelevelenabled; }
            set { m_linelevelenabled = value; }
        }

        [DataMember(IsRequired = false)]
        public String TemplateDetectPages
        {
            get { return m_templatedetectpages; }
            set { m_templatedetectpages = value; }
        }

        /// <summary>
        /// Not a DataMember, so it is never sent over the wire; Copy carries it between instances.
        /// </summary>
        public Int32 InvalidState
        {
            get
            {
                return m_invalidstate;
            }
            set
            {
                m_invalidstate = value;
            }
        }

        [DataMember(IsRequired = false)]
        public List<dbcState> DbcStates
        {
            get
            {
                return m_dbcstates;
            }
            set
            {
                m_dbcstates = value;
            }
        }

        [DataMember(IsRequired = false)]
        public String OnEntryScript
        {
            get
            {
                return m_onentryscript;
            }
            set
            {
                m_onentryscript = value;
            }
        }

        /// <summary>
        /// Data-contract deserialization builds the object without running the constructor or field
        /// initializers, so every default and list is set here before the stream's members are
        /// applied; without it, absent members would be null or zero.
        /// </summary>
        [OnDeserializing]
        private void OnDeserializing(StreamingContext c)
        {
            m_name = "";
            m_displayname = "";
            m_templatedir = "";
            m_version = "";
            m_validatescript = "";
            m_exportscript = "";
            m_templateconfig = "";
            m_internalvalidatelevel = 2;
            m_flattenduplex = 1;
            m_ocrallpages = 1;
            m_outputpagestext = 0;
            m_linelevel = 1;
            m_docendmarkinclusive = 1;
            m_docendmarksidemode = 0;
            m_expectedattachments = 0;
            m_linedatarowspacemax = "70";
            m_linedataentityspacemax = "100";
            m_deletescript = "";
            m_rejectscript = "";
            m_deleteprompt = 1;
            m_lineheaders = new List<LineHeader>();
            m_fields = new List<Field>();
            m_pseudofields = new List<Field>();
            m_usersallowed = new List<string>();
            m_onentryscript = "";
            m_dbcstates = new List<dbcState>();
            m_invalidstate = 0;
            m_templatedetectpages = "";
            m_ocrenabled = 1;
            m_linelevelenabled = 1;
            m_onholdreasons = new List<string>();
            m_deletereasons = new List<string>();
        }

        [DataMember(IsRequired=false)]
        public String Name
        {
            get { return m_name; }
            set { m_name = value; }
        }

        [DataMember(IsRequired = false)]
        public String DisplayName
        {
            get { return m_displayname; }
            set { m_displayname = value; }
        }

        [DataMember(IsRequired = false)]
        public String TemplateDir
        {
            get {return m_templatedir;}
            set {m_templatedir = value;}
        }
        /// <summary>
        /// Not serialized and not written to the profile file; it only travels through Copy.
        /// </summary>
        public String Version
        {
            get { return m_version; }
            set { m_version = value; }
        }

        [DataMember(IsRequired = false)]
        public String ValidateScript
        {
            get { return m_validatescript; }
            set { m_validatescript = value; }
        }

        [DataMember(IsRequired = false)]
        public String ExportScript
        {
            get { return m_exportscript; }
            set { m_exportscript = value; }
        }

        [DataMember(IsRequired = false)]
        public String TemplateConfig
        {
            get { return m_templateconfig; }
            set { m_templateconfig = value; }
        }

        [DataMember(IsRequired = false)]
        public Int32 InternalValidateLevel
        {
            get { return m_internalvalidatelevel; }
            set { m_internalvalidatelevel = value; }
        }

        [DataMember(IsRequired = false)]
        public Int32 FlattenDuplex
        {
            get { return m_flattenduplex; }
            set { m_flattenduplex = value; }
        }

        [DataMember(IsRequired = false)]
        public Int32 OCRAllPages
        {
            get { return m_ocrallpages; }
            set { m_ocrallpages = value; }
        }

        [DataMember(IsRequired = false)]
        public Int32 OutputPagesText
        {
            get { return m_outputpagestext; }
            set { m_outputpagestext = value; }
        }

        [DataMember(IsRequired = false)]
        public Int32 LineLevel
        {
            get { return m_linelevel; }
            set { m_linelevel = value; }
        }

        [DataMember(IsRequired = false)]
        public Int32 DocEndMarkInclusive
        {
            get { return m_docendmarkinclusive; }
            set { m_docendmarkinclusive = value; }
        }

        [DataMember(IsRequired = false)]
        public Int32 DocEndMarkSideMode
        {
            get { return m_docendmarksidemode; }
            set { m_docendmarksidemode = value; }
        }

        /// <summary>
        /// Written to the file only when non-zero, and read back from the ExpectedAttachments key;
        /// not part of the data contract.
        /// </summary>
        public Int32 ExpectedAttachments
        {
            get { return m_expectedattachments; }
            set { m_expectedattachments = value; }
        }

        /// <summary>
        /// Stored in the file under the key LineDataSubRowSpaceMax, not under this property's name.
        /// </summary>
        public String LineDataRowSpaceMax
        {
            get { return m_linedatarowspacemax; }
            set { m_linedatarowspacemax = value; }
        }

        public String LineDataEntitySpaceMax
        {
            get { return m_linedataentityspacemax; }
            set { m_linedataentityspacemax = value; }
        }

        [DataMember(IsRequired = false)]
        public String DeleteScript
        {
            get { return m_deletescript; }
            set { m_deletescript = value; }
        }

        [DataMember(IsRequired = false)]
        public String RejectScript
        {
            get { return m_rejectscript; }
            set { m_rejectscript = value; }
        }

        [DataMember(IsRequired = false)]
        public Int32 DeletePrompt
        {
            get { return m_deleteprompt; }
            set { m_deleteprompt = value; }
        }

        /// <summary>
        /// GetFields returns this same list instance, so changes through either path affect the
        /// same collection.
        /// </summary>
        [DataMember(IsRequired = false)]
        public List<Field> Fields
        {
            get
            {
                return m_fields;
            }
            set
            {
                m_fields = value;
            }
        }

        /// <summary>
        /// Not serialized, not written and not filled by Read; only the constructor and
        /// OnDeserializing give it a fresh empty list.
        /// </summary>
        public List<Field> PseudoFields
        {
            get { return m_pseudofields; }
            set { m_pseudofields = value; }
        }

        [DataMember(IsRequired = false)]
        public List<LineHeader> LineHeaders
        {
            get { return m_lineheaders; }
            set { m_lineheaders = value; }
        }

        /// <summary>
        /// Not serialized or written to file; Copy assigns the list reference, so a copy shares
        /// this list with its source.
        /// </summary>
        public List<String> UsersAllowed
        {
            get { return m_usersallowed; }
            set { m_usersallowed = value; }
        }

        /// <summary>
        /// Only the four lists that have no inline initializer are created here; the remaining
        /// fields already hold their declared defaults.
        /// </summary>
        public Profile()
        {
            m_lineheaders = new List<LineHeader>();
            m_fields = new List<Field>();
            m_pseudofields = new List<Field>();
            m_usersallowed = new List<string>();
        }

        /// <summary>
        /// Flattens the profile into a string array in a fixed order: name, display name, field
        /// count then each field's own strings, state count then three strings per state, and for
        /// clients at 104 or above the two reason lists, each prefixed by its count. A receiver
        /// reads each count before the items it announces; with two fields and one state on version
        /// 103 the layout is name, display name, "2", the fields' strings, "1", state, message,
        /// hold message.
        /// </summary>
        public string[] GetData(Int32 clientversion)
        {
            List<String> objdata = new List<string>();

            objdata.AddRange(new String[] { m_name, m_displayname });

            // The count goes in before the field data so the reader knows how many field blocks
            // follow; the per-field block size is whatever Field.GetData returns for this client
            // version.
            objdata.Add(m_fields.Count.ToString());
            foreach (Field ofield in m_fields)
            {
                String[] tmpdata = ofield.GetData(clientversion);
                objdata.AddRange(tmpdata);
            }

            objdata.Add(m_dbcstates.Count.ToString());
            foreach (dbcState odbc in m_dbcstates)
            {
                objdata.AddRange(new String[] { odbc.State.ToString(), odbc.TbcDisplayMessage, odbc.OnHoldDisplayMessage });
            }

            // Older clients would not expect the reason blocks, so they are left out entirely
            // rather than sent empty.
            if (clientversion >= 104)
            {
                objdata.Add(m_onholdreasons.Count.ToString());

                foreach (String s in m_onholdreasons)
                {
                    objdata.Add(s);
                }

                objdata.Add(m_deletereasons.Count.ToString());

                foreach (String s in m_deletereasons)
                {
                    objdata.Add(s);
                }
            }

            return objdata.ToArray();
        }

        /// <summary>
        /// Same layout as GetData, with two differences: clients at 103 or above get the OCR and
        /// line-level switches right after the display name, and every client gets a trailing block
        /// of line headers, prefixed by their count.
        /// </summary>
        public string[] GetDataForClient(Int32 clientversion)
        {
            Int32 fixeddatasize = 2;

            System.Collections.Generic.List<string> objdata = new System.Collections.Generic.List<string>();

            // The fixed header is two strings for clients below 103 and four from 103 on; the
            // array size must match the indices filled below.
            if (clientversion >= 103)
                fixeddatasize = 4;
            else
                fixeddatasize = 2;

            String[] strdata = new string[fixeddatasize];

            strdata[0] = m_name;
            strdata[1] = m_displayname;

            // Int32.ToString gives the switch as decimal text, for example "1" or "0".
            if (clientversion >= 103)
            {
                strdata[2] = m_ocrenabled.ToString();
                strdata[3] = m_linelevelenabled.ToString();
            }

            // The header goes in first so the field count that follows always sits right after it.
            objdata.AddRange(strdata);

            objdata.Add(m_fields.Count.ToString());
            foreach (Field ofield in m_fields)
            {
                String[] tmpdata = ofield.GetData(clientversion);
                objdata.AddRange(tmpdata);
            }

            objdata.Add(m_dbcstates.Count.ToString());

            foreach (dbcState odbc in m_dbcstates)
            {
                objdata.AddRange(new String[] { odbc.State.ToString(), odbc.TbcDisplayMessage, odbc.OnHoldDisplayMessage });
            }

            if (clientversion >= 104)
            {
                objdata.Add(m_onholdreasons.Count.ToString());

                foreach (String s in m_onholdreasons)
                {
                    objdata.Add(s);
                }

                objdata.Add(m_deletereasons.Count.ToString());

                foreach (String s in m_deletereasons)
                {
                    objdata.Add(s);
                }
            }

            // The line-header block always comes last, after the optional reason lists, so a
            // client at 104 sees it after both reason counts and their entries.
            objdata.Add(m_lineheaders.Count.ToString());
            foreach (LineHeader olineheader in m_lineheaders)
            {
                // Each line header is five strings, or eight for clients at 102 or above; for
                // example version 101 gets name, display name, type, flags and hidden, while 102
                // adds pattern, pattern mode and the override flag.
                Int32 headersiz = 5;
                if (clientversion >= 102)
                    headersiz += 3;
                String[] tmpdata = new String[headersiz]; 
                tmpdata[0] = olineheader.Name;
                tmpdata[1] = olineheader.DisplayName;
                tmpdata[2] = olineheader.DataType.ToString();
                tmpdata[3] = olineheader.Flags.ToString();
                tmpdata[4] = olineheader.Hidden.ToString();

                if (clientversion >= 102) //1.02 Client 
                {
                    tmpdata[5] = olineheader.Pattern;
                    tmpdata[6] = olineheader.PatternMode.ToString();
                    tmpdata[7] = olineheader.PatternAllowOverride.ToString();
                }

                objdata.AddRange(tmpdata);
            }

            return objdata.ToArray();
        }

        private void RefreshPseudoFieldsFromCOM_DLLMethod()
        {
            m_fields.Clear();
        }

        public List<Field> GetFields()
        {
            return m_fields;
        }

        public List<LineHeader> GetLineHeaders()
        {
            return m_lineheaders;
        }

        /// <summary>
        /// Looks up a field by name ignoring case through ToUpper on both sides, and returns the
        /// first match. idx is set to its position in the list; when nothing matches the method
        /// returns null and idx ends equal to the field count, so with three fields and no match
        /// idx is 3.
        /// </summary>
        public Field FindField(String name, ref Int32 idx)
        {
            idx = 0;
            foreach (Field ofield in m_fields)
            {
                // Comparing upper-cased copies makes "amount" match a field named "Amount"; a null
                // name or a field with a null Name would throw here.
                if (ofield.Name.ToUpper() == name.ToUpper())
                {
                    return ofield;
                }
                idx++;
            }

            // Callers must check for null before using the result, since idx alone then points one
            // past the end.
            return null;
        }

        /// <summary>
        /// Same lookup as FindField, over the line headers: case-insensitive by name, position
        /// returned through idx, and null with idx equal to the count when nothing matches.
        /// </summary>
        public LineHeader FindLineHeader(String name, ref Int32 idx)
        {
            idx = 0;
            foreach (LineHeader olineheader in m_lineheaders)
            {
                if (olineheader.Name.ToUpper() == name.ToUpper())
                {
                    return olineheader;
                }
                idx++;
            }

            return (null);
        }

        /// <summary>
        /// Writes the [Main] entries as "Key:value" lines whose keys PopulateRoot recognises on
        /// reading. The keys that are emitted only when set are simply absent otherwise, so a later
        /// Read leaves those members at their current values.
        /// </summary>
        private void WriteRoot(StreamWriter sw)
        {
            sw.WriteLine("DisplayName:" + m_displayname);
            sw.WriteLine("ValidateScript:" + m_validatescript);
            sw.WriteLine("ExportScript:" + m_exportscript);
            sw.WriteLine("TemplatesConfig:" + m_templateconfig);
            // The three script keys are written only when non-empty; on read a missing key leaves
            // the member unchanged, so an empty value and an absent key give the same result on a
            // fresh instance.
            if (!String.IsNullOrEmpty(m_rejectscript)) sw.WriteLine("RejectScript:" + m_rejectscript);
            if (!String.IsNullOrEmpty(m_deletescript)) sw.WriteLine("DeleteScript:" + m_deletescript);
            if (!String.IsNullOrEmpty(m_onentryscript)) sw.WriteLine("OnEntryScript:" + m_onentryscript);
            sw.WriteLine("DeletePrompt:" + m_deleteprompt);
            sw.WriteLine("InternalValidateLevel:" + m_internalvalidatelevel);
            sw.WriteLine("FlattenDuplex:" + m_flattenduplex);
            sw.WriteLine("OCRAllPages:" + m_ocrallpages);
            // Only the value 1 is written; any other value leaves the key out of the file.
            if (m_outputpagestext == 1) sw.WriteLine("OutputPagesText:" + m_outputpagestext);
            sw.WriteLine("LineLevel:" + m_linelevel);
            // The row-space limit is written under LineDataSubRowSpaceMax, which is the label
            // PopulateRoot matches when reading it back.
            if (!String.IsNullOrEmpty(m_linedatarowspacemax)) sw.WriteLine("LineDataSubRowSpaceMax:" + m_linedatarowspacemax);
            if (!String.IsNullOrEmpty(m_linedataentityspacemax)) sw.WriteLine("LineDataEntitySpaceMax:" + m_linedataentityspacemax);
            sw.WriteLine("DocEndMarkInclusive:" + m_docendmarkinclusive);
            sw.WriteLine("DocEndMarkSideMode:" + m_docendmarksidemode);
            if (m_expectedattachments != 0) sw.WriteLine("ExpectedAttachments:" + m_expectedattachments);
            if (!String.IsNullOrEmpty(m_templatedir)) sw.WriteLine("TemplateDir:" + m_templatedir);
            sw.WriteLine("TemplateDetectPages:" + m_templatedetectpages);
            sw.WriteLine("OCREnabled:" + m_ocrenabled);
            sw.WriteLine("LineLevelEnabled:" + m_linelevelenabled);
        }

        /// <summary>
        /// Writes one [LineItemHdrN] body as "Key:value" lines in the form PopulateLineHeader
        /// parses.
        /// </summary>
        private void WriteLineHeader(StreamWriter sw, LineHeader objlineheader)
        {
            sw.WriteLine("Name:" + objlineheader.Name);
            sw.WriteLine("DisplayName:" + objlineheader.DisplayName);
            sw.WriteLine("Type:" + objlineheader.DataType);
            sw.WriteLine("Flags:" + objlineheader.Flags);
            sw.WriteLine("Hidden:" + objlineheader.Hidden);
            sw.WriteLine("ReadOnly:" + objlineheader.ReadOnlyData);
            sw.WriteLine("InternalValidateLevel:" + objlineheader.InternalValidationLevel);
            // Pattern mode 3 is written as ApplyPatternMatch:1, and reading "1" or "true" under
            // that key sets the mode back to 3; other modes are not recorded.
            if (objlineheader.PatternMode == 3) sw.WriteLine("ApplyPatternMatch:1");
            // The pattern and its override flag are written only for DataType 1.
            if (objlineheader.DataType == 1)
            {
                sw.WriteLine("Pattern:" + objlineheader.Pattern);
                sw.WriteLine("AllowPatternOverride:" + objlineheader.PatternAllowOverride);
            }
        }

        /// <summary>
        /// Each state becomes one "StateN:message:hold message" line, for example
        /// "State105:Waiting:On hold", which is exactly the shape PopulateDbcStates splits on its
        /// first two colons.
        /// </summary>
        private void WriteDBCStates(StreamWriter sw)
        {
            for (int i = 0; i < m_dbcstates.Count; i ++)
            {
                sw.WriteLine(@"State" + m_dbcstates[i].State + ":" + m_dbcstates[i].TbcDisplayMessage + ":" + m_dbcstates[i].OnHoldDisplayMessage);
            }
        }

        /// <summary>
        /// Writes one [FieldN] body as "Key:value" lines in the form PopulateField parses.
        /// </summary>
        private void WriteField(StreamWriter sw, Field objfield)
        {
            sw.WriteLine("Name:" + objfield.Name);
            sw.WriteLine("DisplayName:" + objfield.DisplayName);
            sw.WriteLine("Type:" + objfield.DataType);
            sw.WriteLine("Location:" + objfield.DataLocation);
            // Default is written only when non-empty; on read its absence leaves the new Field's
            // own default in place.
            if (!String.IsNullOrEmpty(objfield.DefaultValue)) sw.WriteLine("Default:" + objfield.DefaultValue);
            sw.WriteLine("Hidden:" + objfield.Hidden);
            sw.WriteLine("InternalValidateLevel:" + objfield.InternalValidateLevel);
            if (objfield.Patternmode == 3) sw.WriteLine("ApplyPatternMatch:1");
            // Candidate and pattern lines are emitted only when DataLocation is -11, -10, -1, zero
            // or positive; for example a location of -5 writes neither.
            if (objfield.DataLocation == -11 || 
                objfield.DataLocation == -10 || 
                objfield.DataLocation == -1 ||
                objfield.DataLocation == 0 ||
                objfield.DataLocation > 0)
            {
                if (!String.IsNullOrEmpty(objfield.Candidate)) sw.WriteLine("Candidate:" + objfield.Candidate);
                if (objfield.DataType == 1)
                {
                    sw.WriteLine("Pattern:" + objfield.Pattern);
                    sw.WriteLine("AllowPatternOverride:" + objfield.PatternAllowOverride);
                }
            }
        }

        /// <summary>
        /// Writes the whole profile to filename, replacing any existing file. Returns true on
        /// success; on any exception it stores the exception message in strerrmsg and returns
        /// false, and the file may then hold a partial profile.
        /// </summary>
        public Boolean Write(String filename, ref String strerrmsg)
        {
            StreamWriter sw = null;

            try
            {
                // The system default code page is used here and in ReadFileSettings, so both sides
                // decode text the same way.
                sw = new StreamWriter(filename, false, System.Text.Encoding.Default);

                // Writes a fixed header line before the first section, followed by a blank line
                // and the [Main] section.
                sw.WriteLine("ver0.945");
                sw.WriteLine("");
                sw.WriteLine("[Main]");
                WriteRoot(sw);
                sw.WriteLine("");

                // Field and line-header sections are numbered from 1 with no gaps, which matches
                // the reading loops that stop at the first missing number.
                for (int i = 0; i < m_fields.Count; i++)
                {
                    sw.WriteLine("[Field" + (i + 1) + "]");
                    WriteField(sw, m_fields[i]);
                    sw.WriteLine("");
                }

                // Line headers are written in list order, so their order and numbering survive a
                // write and read.
                for (int i = 0; i < m_lineheaders.Count; i++)
                {
                    sw.WriteLine("[LineItemHdr" + (i + 1) + "]");
                    WriteLineHeader(sw, m_lineheaders[i]);
                    sw.WriteLine("");
                }

                // Sections with no entries are skipped; ReadFileSettings would not store an empty
                // section anyway, so nothing is lost on reading.
                if (m_dbcstates.Count > 0)
                {
                    sw.WriteLine("[States]");
                    WriteDBCStates(sw);

                    sw.WriteLine("");
                }

                // Reasons are written one per line with no key, and reading takes each line of the
                // section back as a reason.
                if (m_onholdreasons.Count > 0)
                {
                    sw.WriteLine("[HoldReasons]");
                    foreach (String s in m_onholdreasons)
                        sw.WriteLine(s);
                    sw.WriteLine("");
                }

                if (m_deletereasons.Count > 0)
                {
                    sw.WriteLine("[DeleteReasons]");
                    foreach (String s in m_deletereasons)
                        sw.WriteLine(s);
                    sw.WriteLine("");
                }

                // The finally block still runs after this return, so the writer is closed and its
                // buffer flushed before the caller sees true.
                return true;
            }
            catch (Exception ex)
            {
                strerrmsg = ex.Message;
                return false;
            }
            finally
            {
                // sw stays null when the constructor itself throws, so the check avoids a second
                // exception inside finally.
                if (sw != null)
                    sw.Close();

            }
        }

        /// <summary>
        /// Fills this profile from a profile file and returns false with a message in strerrmsg at
        /// the first failure. The order matters: the file must be split into sections before any
        /// extraction, and [Main] is checked before fields and line headers. States and reason
        /// lists cannot fail the read; members already filled before a failure keep their new
        /// values.
        /// </summary>
        public Boolean Read(String filename, ref String strerrmsg)
        {
            if (String.IsNullOrEmpty(filename))
            {
                strerrmsg = "Invalid profile file name";
                return false;
            }

            // The profile name comes from the file name, not from the file contents; a path ending
            // in Invoices.ext gives the name Invoices.
            m_name = Path.GetFileNameWithoutExtension(filename);

            // Every later step reads m_dbcpfilesections, which this call rebuilds from the file.
            if (!ReadFileSettings(filename, ref strerrmsg))
                return false;

            // A missing [Main] section or a missing validate, export or template-config value
            // stops the read here, before fields are touched.
            if (!ExtractRoot(ref strerrmsg)) 
                return false;

            if (!ExtractFields(ref strerrmsg))
                return false;

            if (!ExtractLineHeaders(ref strerrmsg))
                return false;

            // These three steps swallow missing sections and leave their lists empty, so a file
            // without them still reads successfully.
            ExtractDBCStates();
            ExtractOnHoldReasons();
            ExtractDeleteReasons();

            return true;
        }

        /// <summary>
        /// Splits the file into sections: each line that is trimmed, starts with "[" and ends with
        /// "]" starts a new section keyed by its upper-cased text, and every other non-blank
        /// trimmed line belongs to the current section. A section header followed directly by
        /// another header is not stored. Returns false with a message when the file is missing or
        /// any read error occurs, including a section name that appears twice, since Dictionary.Add
        /// rejects a duplicate key.
        /// </summary>
        private bool ReadFileSettings(String filename, ref String strerrmsg)
        {
            StreamReader streader = null;
            String strline = "";
            String strsection = "";
            List<String> stlist = new List<String>();

            // Clearing first keeps sections from a previous Read of a different file from leaking
            // into this one.
            m_dbcpfilesections.Clear();

            // File.Exists also returns false for paths the process cannot access, giving the same
            // message.
            if (!File.Exists(filename))
            {
                strerrmsg = "Profile does not exist";
                return (false);
            }

            try
            {
                streader = new StreamReader(filename, System.Text.Encoding.Default);

                while ((strline = streader.ReadLine()) != null)
                {
                    // The null or empty check handles blank lines before trimming; the second
                    // check below catches lines made only of whitespace.
                    if (String.IsNullOrEmpty(strline))
                        continue;

                    strline = strline.Trim();
                    if (strline.Length == 0)
                        continue;

                    Int32 strlen = strline.Length;

                    // strline is non-empty here, so both Substring calls are in range; a
                    // one-character line "[" is not a header because it cannot both start and end
                    // with a bracket.
                    if (strline.Substring(0, 1) == "[" && strline.Substring(strlen - 1) == "]")
                    {
                        // The list collected so far is stored under the previous header only when
                        // that header exists and the list has entries; the list is replaced after
                        // storing so the next section starts empty.
                        if (!String.IsNullOrEmpty(strsection))
                        {
                            if (stlist.Count > 0)
                            {
                                m_dbcpfilesections.Add(strsection, stlist);
                                stlist = new List<String>();
                            }
                        }

                        // Upper-casing makes lookups such as "[MAIN]" match "[Main]" or "[main]"
                        // in the file.
                        strsection = strline.ToUpper();
                    }
                    else
                        stlist.Add(strline);
                }

                // The final section has no following header to trigger storing it, so it is stored
                // here after the last line.
                if (!String.IsNullOrEmpty(strsection) && stlist.Count > 0)
                    m_dbcpfilesections.Add(strsection, stlist);

                return true;
            }
            catch (Exception ex)
            {
                strerrmsg = ex.Message;
                return (false);
            }
            finally
            {
                if (streader != null)
                    streader.Close();
            }
        }

        /// <summary>
        /// Rebuilds the state list from [STATES]; when the section is absent the dictionary indexer
        /// throws, the catch swallows it and the list stays empty.
        /// </summary>
        private void ExtractDBCStates()
        {
            m_dbcstates.Clear();

            List<String> states = null;
            try
            {
                // The indexer throws KeyNotFoundException for a missing key rather than returning
                // null, so the catch below is what handles an absent section.
                states = m_dbcpfilesections["[STATES]"];
                if (states != null)
                    PopulateDbcStates(states);
            }
            catch 
            { 
                // OK - will just use default state, which is zero (empty)
            }
        }

        /// <summary>
        /// Copies each line of [HOLDREASONS] into the hold reason list unchanged; an absent section
        /// leaves the list empty.
        /// </summary>
        private void ExtractOnHoldReasons()
        {
            m_onholdreasons.Clear();

            List<String> lstonholdreasons = null;
            try
            {
                // Lines keep their original text, including any colons, since no key parsing is
                // applied.
                lstonholdreasons = m_dbcpfilesections["[HOLDREASONS]"];

                if (lstonholdreasons != null)
                {
                    foreach (String s in lstonholdreasons)
                    {
                        m_onholdreasons.Add(s);
                    }
                }
            }
            catch
            { 
                // OK - could be none there
            }
        }

        /// <summary>
        /// Same as ExtractOnHoldReasons for the [DELETEREASONS] section.
        /// </summary>
        private void ExtractDeleteReasons()
        {
            m_deletereasons.Clear();

            List<String> lstdeletereasons = null;
            try
            {
                lstdeletereasons = m_dbcpfilesections["[DELETEREASONS]"];

                if (lstdeletereasons != null)
                {
                    foreach (String s in lstdeletereasons)
                    {
                        m_deletereasons.Add(s);
                    }
                }
            }
            catch
            {
                // OK - could be none there
            }
        }

        /// <summary>
        /// Requires a [Main] section; its absence makes the indexer throw, reported as "Main
        /// section missing". Otherwise the result and message come from PopulateRoot.
        /// </summary>
        private bool ExtractRoot(ref String strerrmsg)
        {
            List<String> rootdata = null;

            try
            {
                rootdata = m_dbcpfilesections["[MAIN]"];
                // The catch also covers anything PopulateRoot throws, so such an error is reported
                // with the same "Main section missing" message.
                return PopulateRoot(rootdata, ref strerrmsg);
            }
            catch
            {
                strerrmsg = "Main section missing";
                return (false);
            }
        }

        /// <summary>
        /// Reads [LINEITEMHDR1], [LINEITEMHDR2] and so on until a number is missing; for example
        /// headers 1, 2 and 4 give two line headers and header 4 is ignored. A header without a
        /// name fails the whole read.
        /// </summary>
        private bool ExtractLineHeaders(ref String strerrmsg)
        {
            int idx = 0;
            List<String> lineheaderdata = null;

            m_lineheaders.Clear();

            while (true)
            {
                try
                {
                    // Section numbers start at 1 while idx starts at 0, so the key uses idx + 1.
                    lineheaderdata = m_dbcpfilesections["[LINEITEMHDR" + (idx + 1) + "]"];
                }
                catch
                {
                    break;
                }

                if (lineheaderdata == null)
                {
                    break;
                }

                LineHeader objlineheader = new LineHeader();

                // Returning at the first bad header leaves the headers already added in the list.
                if (!PopulateLineHeader(objlineheader, lineheaderdata, ref strerrmsg))
                    return (false);

                m_lineheaders.Add(objlineheader);
                idx++;
            }

            return (true);
        }

        /// <summary>
        /// Reads [FIELD1], [FIELD2] and so on in order, stopping at the first missing number, so
        /// fields 1, 2 and 4 give two fields. A field section without a name fails the whole read.
        /// </summary>
        private bool ExtractFields(ref String strerrmsg)
        {
            int idx = 0;
            List<String> fielddata = null;

            m_fields.Clear();

            while (true)
            {
                try
                {
                    // A missing key throws and ends the loop; the null check below covers a stored
                    // null, which ReadFileSettings never adds.
                    fielddata = m_dbcpfilesections["[FIELD" + (idx + 1) + "]"];
                }
                catch
                {
                    break;
                }

                if (fielddata == null)
                {
                    break;
                }

                Field objfield = new Field();

                // Fields are added only after a successful parse, so a failing section is not kept
                // in the list.
                if (!PopulateField(objfield, fielddata, ref strerrmsg))
                    return (false);

                m_fields.Add(objfield);
                idx++;
            }

            return (true);
        }

        /// <summary>
        /// An empty or null value falls back to the given default; any non-empty text, even spaces,
        /// is kept as it is.
        /// </summary>
        private String ApplySettingToString(String value, String strdefault)
        {
            if (String.IsNullOrEmpty(value))
                return (strdefault);

            return (value);
        }

        /// <summary>
        /// Returns the parsed integer, or the default when the text is null, empty, not an integer
        /// or outside the Int32 range; for example "abc" or "99999999999" both give the default.
        /// </summary>
        private Int32 ApplySettingToNumeric(String value, Int32 ndefault)
        {
            Int32 ivalue = 0; 

            // TryParse accepts surrounding whitespace and a leading sign, so " -3" parses to -3.
            if (!Int32.TryParse(value, out ivalue))
                return ndefault;

            return ivalue;
        }

        /// <summary>
        /// Parses "StateN:message:hold message" lines into document states. Lines with no colon, a
        /// label not starting with STATE, a non-numeric N, a missing second colon, or N outside 100
        /// to 199 are skipped. For "State105:Waiting:On hold" the result is state 105, "Waiting",
        /// "On hold". If the same number appears twice, only the first line is kept.
        /// </summary>
        private bool PopulateDbcStates(List<String> lstdbcstatesdata)
        {
            // The accepted state numbers are 100 to 199 inclusive; the dictionary below records
            // which of them have already been taken.
            int statelowerlim = 100;
            int stateupperlim = 199;
            // Prefilling every number in range with false means a later lookup by intval cannot
            // throw, because intval is range-checked before it is used as a key.
            Dictionary<int, bool> statestoadd = new Dictionary<int, bool>();

            for (int i = statelowerlim; i <= stateupperlim; i++)
            {
                statestoadd.Add(i, false);
            }

            foreach (String strdbcstate in lstdbcstatesdata)
            {
                String strstate = strdbcstate;
                // A colon at position 0 means an empty label, which is skipped just like a line
                // with no colon.
                Int32 stateidx = strstate.IndexOf(':');
                if (stateidx <= 0)
                    continue;
                else
                {
                    String strlabel = strstate.Substring(0, stateidx);
                    Int32 intval = 0;

                    strstate = strstate.Substring(stateidx + 1);

                    // Matching is case-insensitive on the first five characters, so "state105" and
                    // "STATE105" are both accepted.
                    if (strlabel.ToUpper().Substring(0, 5) != "STATE")
                    {
                        continue; // Invalid dbc state settings
                    }

                    String strvalue = strlabel.Substring(5);

                    if (!Int32.TryParse(strvalue, out intval))
                    {
                        continue; // Invalid dbc state settings
                    }

                    // The second colon separates the two messages; any further colons remain part
                    // of the hold message.
                    stateidx = strstate.IndexOf(':');
                    if (stateidx < 0)
                        continue;

                    String strtbcdisplay = strstate.Substring(0, stateidx);
                    strstate = strstate.Substring(stateidx + 1);
                    // An empty first message becomes "Unknown description", so "State110::" gives
                    // that text for both messages.
                    if (strtbcdisplay == "")
                        strtbcdisplay = "Unknown description";

                    String strholddisplay = strstate;
                    // An empty hold message reuses the first message, so "State110:Rejected:"
                    // gives "Rejected" for both.
                    if (strholddisplay == "")
                        strholddisplay = strtbcdisplay;

                    // The range check comes after parsing the messages but before the duplicate
                    // check, so out-of-range numbers never reach the dictionary lookup.
                    if (intval < statelowerlim || intval > stateupperlim)
                    {
                        continue; // Invalid dbc state
                    }

                    // First occurrence wins: a later line with the same number is ignored even if
                    // its messages differ.
                    if (statestoadd[intval])
                    {
                        continue; // Duplicate dbc state setting
                    }

                    statestoadd[intval] = true;
                    dbcState odbc = new dbcState();
                    odbc.State = intval;
                    odbc.TbcDisplayMessage = strtbcdisplay;
                    odbc.OnHoldDisplayMessage = strholddisplay;
                    m_dbcstates.Add(odbc);
                }
            }
            return true;
        }

        /// <summary>
        /// Applies each "Key:value" line of [Main] to the matching member, then requires non-empty
        /// validate, export and template-config values. Keys are matched ignoring case; unknown
        /// keys and lines without a usable colon are ignored. A key that appears twice takes its
        /// last value.
        /// </summary>
        private bool PopulateRoot(List<String> lstrootdata, ref String strerrmsg)
        {
            foreach (String stritem in lstrootdata)
            {
                // Only the first colon splits label from value, so
                // "ValidateScript:C:\scripts\v.js" gives the value "C:\scripts\v.js".
                Int32 stateidx = stritem.IndexOf(':');
                if (stateidx <= 0)
                    continue;

                String strlabel = stritem.Substring(0, stateidx);
                String strvalue = "";

                // A line ending in its colon, such as "DisplayName:", keeps the value empty and
                // avoids a Substring past the end.
                if (stateidx < stritem.Length - 1) 
                    strvalue = stritem.Substring(stateidx + 1);

                // The label is not trimmed, so "DisplayName :" with a space before the colon
                // matches nothing. Empty string values fall back to the defaults given here, for
                // example an empty TemplatesConfig becomes "template.ini", and unparseable numbers
                // fall back to the numeric defaults.
                if (strlabel.ToUpper() == "DISPLAYNAME")
                    m_displayname = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "VALIDATESCRIPT")
                    m_validatescript = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "EXPORTSCRIPT")
                    m_exportscript = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "TEMPLATESCONFIG")
                    m_templateconfig = ApplySettingToString(strvalue, @"template.ini");
                else if (strlabel.ToUpper() == "REJECTSCRIPT")
                    m_rejectscript = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "DELETESCRIPT")
                    m_deletescript = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "ONENTRYSCRIPT")
                    m_onentryscript = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "DELETEPROMPT")
                    m_deleteprompt = ApplySettingToNumeric(strvalue, 1);
                else if (strlabel.ToUpper() == "INTERNALVALIDATELEVEL")
                    m_internalvalidatelevel = ApplySettingToNumeric(strvalue, 2);
                else if (strlabel.ToUpper() == "FLATTENDUPLEX")
                    m_flattenduplex = ApplySettingToNumeric(strvalue, 1);
                else if (strlabel.ToUpper() == "OCRALLPAGES")
                    m_ocrallpages = ApplySettingToNumeric(strvalue, 1);
                else if (strlabel.ToUpper() == "OUTPUTPAGESTEXT")
                    m_outputpagestext = ApplySettingToNumeric(strvalue, 1);
                else if (strlabel.ToUpper() == "LINELEVEL")
                    m_linelevel = ApplySettingToNumeric(strvalue, 1);
                else if (strlabel.ToUpper() == "LINEDATASUBROWSPACEMAX")
                    m_linedatarowspacemax = ApplySettingToString(strvalue, "70");
                else if (strlabel.ToUpper() == "LINEDATAENTITYSPACEMAX")
                    m_linedataentityspacemax = ApplySettingToString(strvalue, "100");
                else if (strlabel.ToUpper() == "DOCENDMARKINCLUSIVE")
                    m_docendmarkinclusive = ApplySettingToNumeric(strvalue, 1);
                else if (strlabel.ToUpper() == "DOCENDMARKSIDEMODE")
                    m_docendmarksidemode = ApplySettingToNumeric(strvalue, 0);
                else if (strlabel.ToUpper() == "EXPECTEDATTACHMENTS")
                    m_expectedattachments = ApplySettingToNumeric(strvalue, 0);
                else if (strlabel.ToUpper() == "TEMPLATEDIR")
                    m_templatedir = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "TEMPLATEDETECTPAGES")
                    m_templatedetectpages = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "OCRENABLED")
                    m_ocrenabled = ApplySettingToNumeric(strvalue, 1);
                else if (strlabel.ToUpper() == "LINELEVELENABLED")
                    m_linelevelenabled = ApplySettingToNumeric(strvalue, 0);
            }

            // These three checks run on the final member values, so a key absent from the file
            // still passes if the member already held a value before this Read.
            if (String.IsNullOrEmpty(m_validatescript))
            {
                strerrmsg = "Unspecified validation script.";
                System.Console.WriteLine (strerrmsg);
                return (false);
            }

            if (String.IsNullOrEmpty(m_exportscript))
            {
                strerrmsg = "Unspecified export script.";
                System.Console.WriteLine(strerrmsg);
                return (false);
            }

            if (String.IsNullOrEmpty(m_templateconfig))
            {
                strerrmsg = "Unspecified template detection configuration.";
                System.Console.WriteLine (strerrmsg);
                return (false);
            }

            return (true);
        }

        /// <summary>
        /// Fills a line header from its section lines using the same first-colon split and
        /// case-insensitive labels as PopulateRoot. The section is rejected when no non-empty Name
        /// is set.
        /// </summary>
        private bool PopulateLineHeader(LineHeader objlineheader, List<String> lstlineheaderdata, ref String strerrmsg)
        {
            String strtemp = "";

            foreach (String stritem in lstlineheaderdata)
            {
                Int32 stateidx = stritem.IndexOf(':');
                if (stateidx <= 0)
                    continue;

                String strlabel = stritem.Substring(0, stateidx);
                String strvalue = "";

                if (stateidx < stritem.Length - 1) 
                    strvalue = stritem.Substring(stateidx + 1);

                // An unparseable InternalValidateLevel becomes -100; other numeric keys fall back
                // to 0.
                if (strlabel.ToUpper() == "NAME")
                    objlineheader.Name = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "DISPLAYNAME")
                    objlineheader.DisplayName = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "TYPE")
                    objlineheader.DataType = ApplySettingToNumeric(strvalue, 0);
                else if (strlabel.ToUpper() == "FLAGS")
                    objlineheader.Flags = ApplySettingToNumeric(strvalue, 0);
                else if (strlabel.ToUpper() == "HIDDEN")
                    objlineheader.Hidden = ApplySettingToNumeric(strvalue, 0);
                else if (strlabel.ToUpper() == "READONLY")
                    objlineheader.ReadOnlyData = ApplySettingToNumeric(strvalue, 0);
                else if (strlabel.ToUpper() == "INTERNALVALIDATELEVEL")
                    objlineheader.InternalValidationLevel = ApplySettingToNumeric(strvalue, -100);
                else if (strlabel.ToUpper() == "PATTERN")
                    objlineheader.Pattern = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "ALLOWPATTERNOVERRIDE")
                {
                    // Only "true" in any case or "1" sets the override to 1; any other value
                    // leaves the property unchanged.
                    strtemp = ApplySettingToString(strvalue, "0");
                    if (strtemp.ToUpper() == "TRUE" || strtemp == "1")
                        objlineheader.PatternAllowOverride = 1;
                }
                else if (strlabel.ToUpper() == "APPLYPATTERNMATCH")
                {
                    strtemp = ApplySettingToString(strvalue, "0");
                    if (strtemp.ToUpper() == "TRUE" || strtemp == "1")
                        objlineheader.PatternMode = 3;
                }
            }

            // Name is the only required entry, and it is what FindLineHeader searches on.
            if (String.IsNullOrEmpty(objlineheader.Name))
            {
                strerrmsg = "Data format error in line header section.";
                System.Console.WriteLine (strerrmsg);
                return (false);
            }
            
            return (true);
        }

        /// <summary>
        /// Fills a field from its section lines with the same parsing rules as PopulateLineHeader,
        /// plus Location, Default and Candidate. The section is rejected when no non-empty Name is
        /// set.
        /// </summary>
        private bool PopulateField(Field objfield, List<String> lstfielddata, ref String strerrmsg)
        {
            String strtemp = "";

            foreach (String stritem in lstfielddata)
            {
                Int32 stateidx = stritem.IndexOf(':');
                if (stateidx <= 0)
                    continue;

                String strlabel = stritem.Substring(0, stateidx);
                String strvalue = "";

                if (stateidx < stritem.Length - 1) 
                    strvalue = stritem.Substring(stateidx + 1);

                // Unknown labels are ignored, and an unparseable Location becomes 0, which
                // WriteField treats as a location that carries Candidate and pattern lines.
                if (strlabel.ToUpper() == "NAME")
                    objfield.Name = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "DISPLAYNAME")
                    objfield.DisplayName = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "TYPE")
                    objfield.DataType = ApplySettingToNumeric(strvalue, 0);
                else if (strlabel.ToUpper() == "LOCATION")
                    objfield.DataLocation = ApplySettingToNumeric(strvalue, 0);
                else if (strlabel.ToUpper() == "DEFAULT")
                    objfield.DefaultValue = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "HIDDEN")
                    objfield.Hidden = ApplySettingToNumeric(strvalue, 0);
                else if (strlabel.ToUpper() == "CANDIDATE")
                    objfield.Candidate = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "INTERNALVALIDATELEVEL")
                    objfield.InternalValidateLevel = ApplySettingToNumeric(strvalue, -100);
                else if (strlabel.ToUpper() == "PATTERN")
                    objfield.Pattern = ApplySettingToString(strvalue, "");
                else if (strlabel.ToUpper() == "ALLOWPATTERNOVERRIDE")
                {
                    // Only "true" in any case or "1" sets the override; "0", "false" or other text
                    // leave it as the new Field was created.
                    strtemp = ApplySettingToString(strvalue, "0");
                    if (strtemp.ToUpper() == "TRUE" || strtemp == "1")
                        objfield.PatternAllowOverride = 1;
                }
                else if (strlabel.ToUpper() == "APPLYPATTERNMATCH")
                {
                    strtemp = ApplySettingToString(strvalue, "0");
                    if (strtemp.ToUpper() == "TRUE" || strtemp == "1")
                        objfield.Patternmode = 3;
                }
            }

            // Name is the only required entry, and it is the key FindField searches on.
            if (String.IsNullOrEmpty(objfield.Name))
            {
                strerrmsg = "Data format error in field section.";
                System.Console.WriteLine (strerrmsg);
                return (false);
            }

            return (true);
        }

        private String FindValue(String name, List<String> objsection)
        {
            String stritem = "";
            String strvalue = "";
            Int32 stateidx = 0;

            foreach (String item in objsection)
            {
                stateidx = item.IndexOf(':');
                if (stateidx > 0)
                {
                    stritem = item.Substring(0, stateidx);
                    strvalue = "";
                    if (stateidx < item.Length - 1)
                        strvalue = item.Substring(stateidx + 1);

                    if (stritem.ToUpper() == name)
                        return strvalue;
                }
            }
            return "";
        }

        public Profile Copy(Profile objprofile)
        {
            this.Copy(this, objprofile);
            return this;
        }

        /// <summary>
        /// Returns a new profile with this profile's settings; fields, line headers and states are
        /// copied item by item so the lists are not shared.
        /// </summary>
        public Profile Copy()
        {
            Profile objcopy = new Profile();
            this.Copy(this, objcopy);  
            return objcopy;
        }

        /// <summary>
        /// Copies settings through the public properties, then rebuilds the field, line-header and
        /// state lists in the target. Fields and line headers go through their own Copy methods, so
        /// how deep those items are copied depends on Field.Copy and LineHeader.Copy.
        /// </summary>
        private void Copy(Profile objprofilefrom, Profile objprofileto)
        {
            objprofileto.DeletePrompt = objprofilefrom.DeletePrompt;
            objprofileto.DeleteScript = objprofilefrom.DeleteScript;
            objprofileto.DisplayName = objprofilefrom.DisplayName;
            objprofileto.DocEndMarkInclusive = objprofilefrom.DocEndMarkInclusive;
            objprofileto.DocEndMarkSideMode = objprofilefrom.DocEndMarkSideMode;
            objprofileto.ExpectedAttachments = objprofilefrom.ExpectedAttachments;
            objprofileto.ExportScript = objprofilefrom.ExportScript;
            objprofileto.FlattenDuplex = objprofilefrom.FlattenDuplex;
            objprofileto.InternalValidateLevel = objprofilefrom.InternalValidateLevel;
            objprofileto.InvalidState = objprofilefrom.InvalidState;
            objprofileto.LineDataEntitySpaceMax = objprofilefrom.LineDataEntitySpaceMax;
            objprofileto.LineDataRowSpaceMax = objprofilefrom.LineDataRowSpaceMax;
            objprofileto.LineLevel = objprofilefrom.LineLevel;
            objprofileto.LineLevelEnabled = objprofilefrom.LineLevelEnabled;
            objprofileto.Name = objprofilefrom.Name;
            objprofileto.OCRAllPages = objprofilefrom.OCRAllPages;
            objprofileto.OutputPagesText = objprofilefrom.OutputPagesText;
            objprofileto.OCREnabled = objprofilefrom.OCREnabled;
            objprofileto.OnEntryScript = objprofilefrom.OnEntryScript;
            objprofileto.RejectScript = objprofilefrom.RejectScript;
            objprofileto.TemplateConfig = objprofilefrom.TemplateConfig;
            objprofileto.TemplateDetectPages = objprofilefrom.TemplateDetectPages;
            objprofileto.TemplateDir = objprofilefrom.TemplateDir;
            objprofileto.ValidateScript = objprofilefrom.ValidateScript;
            objprofileto.Version = objprofilefrom.Version;
            // This assigns the list reference, so after the copy both profiles hold the same
            // UsersAllowed list.
            objprofileto.UsersAllowed = objprofilefrom.UsersAllowed;

            // Clearing before adding replaces the target's fields rather than appending to them.
            objprofileto.Fields.Clear();
            for (int i = 0; i < objprofilefrom.Fields.Count; i++)
            {
                Field newfield = objprofilefrom.Fields[i].Copy();
                objprofileto.Fields.Add(newfield);
            }

            objprofileto.LineHeaders.Clear();
            for (int i = 0; i < objprofilefrom.LineHeaders.Count; i++)
            {
                LineHeader newheader = objprofilefrom.LineHeaders[i].Copy();
                objprofileto.LineHeaders.Add(newheader);
            }

            // States are rebuilt member by member so the target's list does not share dbcState
            // objects with the source.
            objprofileto.DbcStates.Clear();
            for (int i = 0; i < objprofilefrom.DbcStates.Count; i++)
            {
                dbcState newstate = new dbcState();
                newstate.OnHoldDisplayMessage = objprofilefrom.DbcStates[i].OnHoldDisplayMessage;
                newstate.State = objprofilefrom.DbcStates[i].State;
                newstate.TbcDisplayMessage = objprofilefrom.DbcStates[i].TbcDisplayMessage;
                objprofileto.DbcStates.Add(newstate);
            }
        }
    }
}

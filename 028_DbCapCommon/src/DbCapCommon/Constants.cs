/*
 * Holds the client-side data model for a document capture queue: a reader that pulls bracketed
 * section names out of an ini-style file, per-state display records, field header definitions, and
 * a queue list filled from server results. The queue gets its data through ClientIf calls, either
 * as parallel arrays on the SQL path or as newline-delimited header, document and profile strings.
 * It parses each row into an admQueueEntry with its admDocument tags and admProfile fields. Each
 * rebuild clears the list and zeroes the counters first, then UpdateCounters tallies each added
 * entry by DBCState and Reject. Dates and numbers in tag values can optionally be converted to
 * locale form, chosen by field data type and server version.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Runtime.Serialization;

namespace DbCapCommon
{
    /// <summary>
    /// List of candidate profile names gathered from section headers; the list is the only data
    /// member, so it is all that DataContract serialization carries.
    /// </summary>
    [DataContract]
    public class Candidates  // @1211
    {

        /// <summary>
        /// Created empty at construction; Read clears and refills this same list instance rather
        /// than replacing it.
        /// </summary>
        private List<CandidateProperties> m_candidatesproperties = new List<CandidateProperties>();

        #region properties
        [DataMember(IsRequired = false)]
        public List<CandidateProperties> CandidatesProperties // database candidates profiles
        {
            get { return m_candidatesproperties; }
            set { m_candidatesproperties = value; }
        }
        #endregion
        // ---------------------------------------
        // this parses out the header lines in the file and stores the names in m_candidatesproperties
        //   the header lines look like this: [BOL Profile]  so we strip off the brackets and store just the name
        // ---------------------------------------
        public bool Read(string filename, ref string strerrmsg)
        {
            // @1171 
            StreamReader sr = null;
            string line = "";
            // Clearing first means an exception partway through leaves only the names found before
            // the error, never names from an earlier call.
            m_candidatesproperties.Clear();

            try
            {
                // the ini file resides in the program folder, so the default encoding is used to support localized values
                sr = new StreamReader(filename, System.Text.Encoding.Default);

                while ((line = sr.ReadLine()) != null) // @1171
                {
                    // Blank lines are skipped before trimming; a line of only spaces gets past
                    // here and is then rejected by the length test below because it trims to
                    // empty.
                    if (line == null || String.IsNullOrEmpty(line)) continue;

                    line = line.Trim();
                    int nlen = line.Length;
                    // A header needs at least three characters after trimming, so "[]" (length 2)
                    // is ignored; "[AB]" has length 4 and gives Substring(1, 2), the text "AB"
                    // between the brackets.
                    if (nlen > 2 && line.Substring(0, 1) == "[" && line.Substring(nlen - 1) == "]")
                    {
                        string strname = line.Substring(1, nlen - 2);
                        CandidateProperties qep = new CandidateProperties();
                        qep.Name = strname; 
                        // Duplicate section names are added again; nothing checks against names
                        // already in the list.
                        m_candidatesproperties.Add(qep);
                    }
                }
                // Returns true even when no headers were found, leaving the list empty.
                return true;
            }
            catch (Exception e) // @1171
            {
                // Any exception from opening or reading, such as a missing file, is turned into a
                // false result with the exception message in strerrmsg instead of propagating.
                strerrmsg = e.Message;
                return false;
            }
            finally
            {
                // The reader is closed on every exit path, both after the return of true and after
                // the error path.
                if (sr != null) sr.Close();
            }
        }
    } // end class

    /// <summary>
    /// Single-name record used as each element of Candidates.CandidatesProperties, filled by
    /// Candidates.Read with the bracket-stripped header text.
    /// </summary>
    [DataContract]
    public class CandidateProperties  // parsed out property definitions  // @1211
    {
        private string m_name = "";

        // ---------
        #region properties
        [DataMember(IsRequired = false)]
        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }
        #endregion
    } // end class

    /// <summary>
    /// Per-state display record: a numeric State, messages for the to-be-checked and on-hold views,
    /// and two counts that admQueue.ResetCounters zeroes and UpdateCounters increments for entries
    /// whose DBCState equals State. It has no DataContract attribute, unlike the other data types
    /// here.
    /// </summary>
    public class admdbcStateData // @1247
    {
        private int m_state = 0;
        private string m_tbcdisplaymessage = "";
        private string m_onholddisplaymessage = "";
        /// <summary>
        /// Written by admQueue: tcbcount counts non-rejected entries in this state and onholdcount
        /// counts rejected ones, as of the most recent rebuild.
        /// </summary>
        private int tcbcount = 0;
        private int onholdcount = 0;
        private bool visible = false;

        // -----------------------------------
        #region properties
        public bool Visible
        {
            get { return visible;}
            set { visible = value;}
        }

        public int TcbCount
        {
            get { return tcbcount; }
            set { tcbcount = value; }
        } 

        public int OnHoldCount
        {
            get { return onholdcount; }
            set { onholdcount = value; }
        }

        public int State
        {
            get { return m_state; }
            set { m_state = value; }
        }

        public string TbcDisplayMessage
        {
            get { return m_tbcdisplaymessage; }
            set { m_tbcdisplaymessage = value; }
        }

        public string OnHoldDisplayMessage
        {
            get { return m_onholddisplaymessage; }
            set { m_onholddisplaymessage = value; }
        }
        #endregion

        // -----------------------------------
        // this is passed in directly from the clt in a space-delimited list
        // [0]=state, [1]=tbc display message, [2]=on hold display message
        public void SetData(string[] strdata, ref int dataidx)
        {
            // Consumes exactly three items starting at dataidx and advances the shared index past
            // them, so several records can be filled in turn from one split array. The caller must
            // supply at least three items from dataidx on. If the state item is not an integer the
            // previous State is kept, while both messages are taken as given; with
            // {"5","Check","Hold"} and dataidx 0, State becomes 5 and dataidx ends at 3.
            int tempstate = 0;
            if (Int32.TryParse(strdata[dataidx++], out tempstate)) m_state = tempstate;
            m_tbcdisplaymessage = strdata[dataidx++];
            m_onholddisplaymessage = strdata[dataidx++];
        }
    }

    /// <summary>
    /// Header definition for one data field: names, data type, flags, visibility, read-only and
    /// validation settings, and a pattern with its mode and override flag. Copy duplicates it field
    /// by field, and OverrideCount counts how many of three settings differ from the values it
    /// tests.
    /// </summary>
    [DataContract]
    public class LineHeader  // @1136
    {
        #region members

        private string m_name = "";
        private string m_displayname = "";
        private int m_datatype = 0;
        private int m_flags = 0;
        private int m_hidden = 0;

        private int m_readonlydata = 0;
        /// <summary>
        /// Starts at -100, unlike the other integer members, which start at 0.
        /// </summary>
        private int m_internalvalidationlevel = -100;

        private string m_pattern ="";
        private int m_patternmode = 0;

        private int m_patternallowoverride = 0;

        #endregion

        #region properties
        [DataMember(IsRequired = false)]
        public string Pattern
        {
            get { return m_pattern; }
            set { m_pattern = value; }
        }

        /// <summary>
        /// PatternMode and Flags have no DataMember attribute, so DataContract serialization does
        /// not carry them.
        /// </summary>
        public int PatternMode
        {
            get { return m_patternmode; }
            set { m_patternmode = value; }
        }

        [DataMember(IsRequired = false)]
        public int PatternAllowOverride
        {
            get { return m_patternallowoverride; }
            set { m_patternallowoverride = value; }
        }

        [DataMember(IsRequired = false)]
        public int ReadOnlyData
        {
            get { return m_readonlydata; }
            set { m_readonlydata = value; }
        }

        [DataMember(IsRequired = false)]
        public int InternalValidationLevel
        {
            get { return m_internalvalidationlevel; }
            set { m_internalvalidationlevel = value; }
        }

        [DataMember(IsRequired = false)]
        public int Hidden
        {
            get { return m_hidden; }
            set { m_hidden = value; }
        }

        [DataMember(IsRequired = false)]
        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }

        [DataMember(IsRequired = false)]
        public string DisplayName
        {
            get { return m_displayname; }
            set { m_displayname = value; }
        }

        [DataMember(IsRequired = false)]
        public int DataType
        {
            get { return m_datatype; }
            set { m_datatype = value; }
        }
        public int Flags
        {
            get { return m_flags; }
            set { m_flags = value; }
        }
        #endregion
        #region methods

        /// <summary>
        /// Builds a new LineHeader and copies all ten fields; each is a string or an int, so the
        /// copy shares no mutable object with the original.
        /// </summary>
        public LineHeader Copy()
        {
            LineHeader lhcopy = new LineHeader();
            lhcopy.Name = m_name;
            lhcopy.DisplayName = m_displayname;
            lhcopy.DataType = m_datatype;
            lhcopy.Flags = m_flags;
            lhcopy.Hidden = m_hidden;
            lhcopy.ReadOnlyData = m_readonlydata;
            lhcopy.InternalValidationLevel = m_internalvalidationlevel;
            lhcopy.Pattern = m_pattern;
            lhcopy.PatternMode = m_patternmode;
            lhcopy.PatternAllowOverride = m_patternallowoverride;

            return lhcopy;
        }
        // --------------------------------------
        // --------------------------------------
        public int OverrideCount()
        {
            // Adds one for each of DataType and PatternMode that is not -100, and one if Pattern
            // is not the marker text. With the defaults here (DataType 0, PatternMode 0, Pattern
            // empty) the result is 3; a header holding -100, -100 and the marker gives 0.
            int ncount = 0;

            if (m_datatype != -100) ncount++;

            if (m_patternmode != -100) ncount++;

            if (m_pattern != "##USE_DEFAULT_PROPERTY##") ncount++;

            return ncount;
        }
        #endregion
     } // end class

    /// <summary>
    /// The queue is itself the list of entries, so Clear, Add and FindAll act on the entries
    /// directly. The five counters and the per-state counts in DbcStates are kept in step by
    /// UpdateCounters during a rebuild; entries a caller adds through List methods are not counted.
    /// </summary>
    public class admQueue : List<admQueueEntry> // @1155
    {
        #region members

        private int m_tobecheckedcount = 0;
        private int m_rejectedcount = 0;
        private int m_beingprocessedcount = 0;
        private int m_tobeexportedcount = 0;
        private int m_exportedcount = 0;
        /// <summary>
        /// Set at construction; BuildQueueFromSQLData and ApplyLocale choose the date conversion
        /// path by comparing it with 106.
        /// </summary>
        private int m_serverversion = 100;
        /// <summary>
        /// Per-state records read by IsMember, UpdateCounters and FindDbcState; DBCState values 0
        /// to 3 use the fixed counters, and higher states are looked up here.
        /// </summary>
        private admdbcStates m_dbcstates = new admdbcStates();

        #endregion

        // ---------------------------------------
        #region constructors

        public admQueue(int serverversion)
        {
            m_serverversion = serverversion;
        }
    
        #endregion

        // ---------------------------------------
        #region properties

        public admdbcStates DbcStates
        {
            get { return m_dbcstates; }
            set { m_dbcstates = value; }
        }
        public int ToBeCheckedCount
        {
            get { return m_tobecheckedcount; }
            set { m_tobecheckedcount = value;}

        }

        public int RejectedCount
        {
            get { return m_rejectedcount; }
            set { m_rejectedcount = value; }
        }

        public int BeingProcessedCount
        {
            get { return m_beingprocessedcount; }
            set { m_beingprocessedcount = value; }
        }

        public int ToBeExportedCount
        {
            get { return m_tobeexportedcount; }
            set { m_tobeexportedcount = value; }
        }

        public int ExportedCount
        {
            get { return m_exportedcount; }
            set { m_exportedcount = value; }
        }

        #endregion
     
        // ---------------------------------------
        #region methods

        public int GetSQLServerData(object clidef, admProfile objprofiledata, ref string strerrmsg)
        {
            // Convenience overload that applies locale formatting.
            return GetSQLServerData(clidef, objprofiledata, true, ref strerrmsg);
        }
        public int GetSQLServerData(object clidef, admProfile objprofiledata, bool bapplylocale, ref string strerrmsg)
        {
            // These locals are handed by ref to TrySQLGetQueue; BuildQueueFromSQLData reads back
            // whatever that call leaves in them.
            int nclistatus = 1;
            bool bthreshold = false;
            Array arrdocids = Array.CreateInstance(typeof(string), 0);
            Array arrdbcstates = Array.CreateInstance(typeof(string), 0);
            Array arronholds = Array.CreateInstance(typeof(string), 0);
            Array arronholdmsgs = Array.CreateInstance(typeof(string), 0);
            Array arrpagecounts = Array.CreateInstance(typeof(string), 0);
            Array arrdatastates = Array.CreateInstance(typeof(string), 0);
            Array arrdatastatemsgs = Array.CreateInstance(typeof(string), 0);
            Array arrdatesscanned = Array.CreateInstance(typeof(string), 0);
            Array arrdocs = Array.CreateInstance(typeof(string), 0);
            // The list and counters are emptied before the server call, so a failed or empty fetch
            // leaves an empty queue rather than the previous contents.
            Clear();
            ResetCounters();

            int ndocscount = ClientIf.TrySQLGetQueue(clidef, ref nclistatus, ref bthreshold, ref arrdocids, ref arrdbcstates
                    , ref arronholds, ref arronholdmsgs, ref arrpagecounts, ref arrdatastates, ref arrdatastatemsgs, ref arrdatesscanned
                    , ref arrdocs, ref strerrmsg);
            // Only a positive count leads to parsing; zero or a negative count from TrySQLGetQueue
            // is returned unchanged with the queue left empty. A parse failure is returned as -1
            // with strerrmsg set, and SQLResetFailedEntries treats any value below zero as
            // failure.
            if (ndocscount > 0)
            {
                if (!BuildQueueFromSQLData(objprofiledata, arrdocids, arrdbcstates, arronholds, arronholdmsgs, arrpagecounts
                    , arrdatastates, arrdatastatemsgs, arrdatesscanned, arrdocs, bapplylocale, ref strerrmsg)
                   ) return -1;
            }
            return ndocscount;
        }
        /// <summary>
        /// Runs the server-side reset, then reloads the queue with locale formatting so the list
        /// reflects the reset; a false result can come from either step, with strerrmsg carrying
        /// that step's message.
        /// </summary>
        public bool SQLResetFailedEntries(object clidef, admProfile objprofiledata, ref string strerrmsg) // @1249     
        {
            bool bsuccess = ClientIf.TrySQLResetFailedEntries(clidef, ref strerrmsg);
            if (!bsuccess) return false;
            if (GetSQLServerData(clidef, objprofiledata, ref strerrmsg) < 0) return false;
            return true;
        }

        /// <summary>
        /// Index n of every array describes the same document, and arrdocids sets how many rows are
        /// read, so the other arrays must be at least that long. Each entry gets a new admDocument
        /// but receives the one objprofiledata passed in, so all entries refer to the same profile
        /// object.
        /// </summary>
        private bool BuildQueueFromSQLData(admProfile objprofiledata, Array arrdocids, Array arrdbcstates, Array arronholds, Array arronholdmsgs, Array arrpagecounts
            , Array arrdatastates, Array arrdatastatemsgs, Array arrdatesscanned, Array arrdocs, bool bapplylocale, ref string strerrmsg)
        {
            // Empties the list and counters again so the build starts from zero, whatever state
            // the caller left.
            Clear();
            ResetCounters();

            int nindex = 0;

            for (nindex = 0; nindex < arrdocids.Length; nindex++)
            {
                admDocument objdocdata = new admDocument();
                admQueueEntry objqueueentry = new admQueueEntry(objdocdata, objprofiledata);

                objqueueentry.DocId = (int)arrdocids.GetValue(nindex);
                objqueueentry.DBCState = (int)arrdbcstates.GetValue(nindex);
                objqueueentry.Reject = (bool)arronholds.GetValue(nindex);                
                objqueueentry.RejectMsg = (string)arronholdmsgs.GetValue(nindex);
                objqueueentry.PageCount = (int)arrpagecounts.GetValue(nindex);
                // The data state is stored twice, as the entry's DataValid and as the document's
                // Status; the matching message goes only to the document.
                objqueueentry.DataValid = (int)arrdatastates.GetValue(nindex);

                objdocdata.Status = (int)arrdatastates.GetValue(nindex);
                objdocdata.StatusMessage = (string)arrdatastatemsgs.GetValue(nindex);

                objqueueentry.DateScanned = (string)arrdatesscanned.GetValue(nindex);

                // the doc sting contains all of the tag names, values, states and statemessages 
                // unlike the server, we must line it up ourselves with the dbccustomprofile.ini
                string strdataval = (string)arrdocs.GetValue(nindex);
                // Values in one document string are separated by the form feed character U+000C,
                // one piece per profile field in profile order. Each piece is used only as a
                // value; the tag name comes from the profile field at the same position.
                string strseps = "\u000C";
                char[] charseps = strseps.ToCharArray();                
                string[] vals = strdataval.Split(charseps);
                int nlen = vals.Length;

                // A profile with no fields fails on the first row; Split returns at least one
                // piece, so zero fields could never match the piece count anyway.
                if (objprofiledata.Fields.Count == 0)
                {
                    strerrmsg = "Incorrect document data format, tags error, zero fields"; 
                    return false;
                }
                // The piece count must equal the field count exactly: for a 3-field profile, three
                // pieces pass, while two pieces, or four from a trailing separator, fail. The
                // build then stops with false and the entries added before this row stay in the
                // list.
                if (objprofiledata.Fields.Count != nlen)
                {
                    strerrmsg = "Incorrect document data format, tags error";
                    return false;
                }

                // Declared once outside the field loop and reused for every field and row.
                string strgbvalue = "";
                string strclientformattedvalue = "";
                string strclientformattedvaluecorrectnumerics = "";
                for (int i=0; i<objprofiledata.Fields.Count; i++)
                {
                    admTag tag = new admTag();
                    tag.Name = objprofiledata.Fields[i].Name;
                    tag.Value = vals[i];

                    // With bapplylocale false, every tag keeps its value exactly as split from the
                    // server string.
                    if (bapplylocale) // @1103 the items passed back to ocx do not need to be locale dependent
                    {
                        // @1101 have to handle date types for the new ocx
                        //   this is identical to what qlt did
                        if (objprofiledata.Fields[i].DataType == 3 ||
                            objprofiledata.Fields[i].DataType == 100 || // @1134
                            objprofiledata.Fields[i].DataType == 101 || // @1134
                            objprofiledata.Fields[i].DataType == 102 || // @1134
                            objprofiledata.Fields[i].DataType == 103 || // @1134
                            objprofiledata.Fields[i].DataType == 104 || // @1134
                            objprofiledata.Fields[i].DataType == 105 || // @1134
                            objprofiledata.Fields[i].DataType == 106 || // @1134
                            objprofiledata.Fields[i].DataType == 107)
                        {
                            // Data types 3 and 100 to 107 take the date path. Servers at version
                            // 106 or above convert with DateGBToLocale in one step; older servers
                            // go first to an absolute server form, then to the client format.
                            if (m_serverversion >= 106)
                            {
                                Globals.DateGBToLocale(tag.Value, ref strclientformattedvalue); 
                            }
                            else
                            {
                                Globals.DateFormattedToAbsoluteServer(tag.Value, ref strgbvalue);
                                Globals.DateAbsoluteToFormattedClient(strgbvalue, ref strclientformattedvalue);
                            }
                            tag.Value = strclientformattedvalue;
                        }
                        else if (objprofiledata.Fields[i].DataType == 2 || objprofiledata.Fields[i].DataType == 4
                            || objprofiledata.Fields[i].DataType == 200)
                        {
                            // Data types 2, 4 and 200 go through NumberGBToLocale; type 300 is not
                            // converted on this path though ApplyLocale converts it, and all other
                            // types keep their raw value.
                            Globals.NumberGBToLocale(tag.Value, ref strclientformattedvaluecorrectnumerics);
                            tag.Value = strclientformattedvaluecorrectnumerics;
                        }
                    }
                    // Tags are appended in profile order, so tag i lines up with profile field i.
                    objdocdata.Tags.Add(tag);
                } // end for - create tags

                Add(objqueueentry);
                // Counters are updated right after each Add, so after a failed later row they
                // still match the entries already in the list.
                UpdateCounters(objqueueentry);
            }
   
            return true;
        }

        public bool GetData(object clidef, ref string strerrmsg)
        {
            return GetData(clidef, true, ref strerrmsg);
        }
        /// <summary>
        /// Fetches header, document and profile arrays and rebuilds the list from them. If
        /// TryGetQueue reports failure the list is left as it was, because clearing happens inside
        /// BuildData; an exception anywhere clears the list and is turned into strerrmsg.
        /// </summary>
        public bool GetData(object clidef, bool bapplylocale, ref string strerrmsg)
        {
            Array arrqueuehdrs = Array.CreateInstance(typeof(string), 0);
            Array arrdocs = Array.CreateInstance(typeof(string), 0);
            Array arrprofiles = Array.CreateInstance(typeof(string), 0);

            try
            {
                bool bsuccess = ClientIf.TryGetQueue(clidef, ref arrqueuehdrs, ref arrdocs, ref arrprofiles, ref strerrmsg);
                if (!bsuccess) return false;

                if (!BuildData(arrqueuehdrs, arrdocs, arrprofiles, bapplylocale, ref strerrmsg)) return false; // @1095 moved this loop into private method
                return true;
            }
            catch (Exception ex)
            {
                strerrmsg = Globals.FormattedErrorMessage(ex);
                Clear();
                return false;
            }
        }

        /// <summary>
        /// Same flow as GetData, but calls TryResetQueueAllEntries in place of TryGetQueue and
        /// rebuilds with locale formatting; error handling matches GetData.
        /// </summary>
        public bool ResetEntriesAll(object clidef, ref string strerrmsg)
        {
            Array arrqueuehdrs = Array.CreateInstance(typeof(string), 0);
            Array arrdocs = Array.CreateInstance(typeof(string), 0);
            Array arrprofiles = Array.CreateInstance(typeof(string), 0);

            try
            {
                bool bsuccess = ClientIf.TryResetQueueAllEntries(clidef, ref arrqueuehdrs, ref arrdocs, ref arrprofiles, ref strerrmsg);
                if (!bsuccess) return false;

                if (!BuildData(arrqueuehdrs, arrdocs, arrprofiles, true, ref strerrmsg)) return false; 
                return true;
            }
            catch (Exception ex)
            {
                strerrmsg = Globals.FormattedErrorMessage(ex);
                Clear();
                return false;
            }
        }

        /// <summary>
        /// Same flow as ResetEntriesAll, using TryResetQueueFailedEntries to produce the arrays it
        /// rebuilds from.
        /// </summary>
        public bool ResetEntriesFailed(object clidef, ref string strerrmsg)
        {
            Array arrqueuehdrs = Array.CreateInstance(typeof(string), 0);
            Array arrdocs = Array.CreateInstance(typeof(string), 0);
            Array arrprofiles = Array.CreateInstance(typeof(string), 0);

            try
            {
                bool bsuccess = ClientIf.TryResetQueueFailedEntries(clidef, ref arrqueuehdrs, ref arrdocs, ref arrprofiles, ref strerrmsg);
                if (!bsuccess) return false;

                if (!BuildData(arrqueuehdrs, arrdocs, arrprofiles, true, ref strerrmsg)) return false; 
                return true;
            }
            catch (Exception ex)
            {
                strerrmsg = Globals.FormattedErrorMessage(ex);
                Clear();
                return false;
            }
        }


        /// <summary>
        /// Zeroes the five queue counters and the two counts on each per-state record but keeps the
        /// records, so their State and messages survive a rebuild.
        /// </summary>
        private void ResetCounters()
        {
            m_rejectedcount = 0;
            m_tobecheckedcount = 0;
            m_tobeexportedcount = 0;
            m_beingprocessedcount = 0;
            m_exportedcount = 0;
            foreach (admdbcStateData state in m_dbcstates)
            {
                state.TcbCount = 0;
                state.OnHoldCount = 0;
            }
        }
        /// <summary>
        /// Walks the three arrays in step: element n of headers, documents and profiles describes
        /// one entry, and each entry gets its own admDocument and admProfile parsed from its own
        /// strings. The first failing step returns false and leaves the earlier entries in the
        /// list.
        /// </summary>
        private bool BuildData(Array arrqueuehdrs, Array arrdocs, Array arrprofiles, bool bapplylocale, ref string strerrmsg)
        {
            Clear();
            ResetCounters();

            // THIS CHECK SHOULD BE UNNECESSARY
            if (arrqueuehdrs.Length != arrdocs.Length || arrqueuehdrs.Length != arrprofiles.Length)
            {
                // Differing array lengths stop the build before any entry is created; the list is
                // already empty at this point.
                strerrmsg = "Incorrect document data format, inconsistant collection sizes";
                return false;
            }

            // start through each queue, this goes through each,
            //   I need to get each doc data
            //   and I need to get each profile
            int nindex = 0;
            string objqueue;
            string strdocstate;
            string strprofile;

            foreach (string queuehdr in arrqueuehdrs)
            {
                // A null header ends the walk early and still returns true, so any later elements
                // are ignored.
                if (queuehdr == null) break;

                objqueue = queuehdr;
                strdocstate = (string)arrdocs.GetValue(nindex);
                strprofile = (string)arrprofiles.GetValue(nindex);

                admDocument objdocument = new admDocument();
                admProfile objprofile = new admProfile();
                admQueueEntry objqueueentry = new admQueueEntry(objdocument, objprofile);

                // AddDocument AddProfile and AddQueue update members but don't touch the ocx
                if (!AddDocument(ref objdocument, strdocstate, ref strerrmsg)) return false;
                // A failure in the document, profile or header parse returns before Add, so the
                // entry being built is not added.
                if (!AddProfile(ref objprofile, strprofile, ref strerrmsg)) return false;
                if (!AddQueue(ref objqueueentry, objqueue, ref strerrmsg)) return false;

                // Locale conversion pairs field i with tag i, so it needs both the parsed profile
                // and the parsed document and runs only after all three parsers succeed.
                if (bapplylocale) ApplyLocale(objprofile, ref objdocument);
                Add(objqueueentry);
                UpdateCounters(objqueueentry);
                
                nindex = nindex + 1;
            } // end foreach loop
            return true;
        }

        //
        // @1103
        // this is how qlt and qst has been applying locale changes to numerics and dates by tag
        // 
        private void ApplyLocale(admProfile objprofiledata, ref admDocument objdocdata)
        {
            // this does exactly what above functionf does except that it doesn't
            // bother with file-gb. this should be called from the qlt
            int i = 0;
            // Walks the profile fields with a running index and converts the tag at the same index
            // in place. The document must hold at least as many tags as the profile has fields, in
            // matching order; tags past the field count are left untouched.
            string strgbdate = "";
            string strclientformattedpartialvalidation = "";
            string strclientformattedvaluecorrectnumerics = "";
            foreach(admField field in objprofiledata.Fields)
            {
                // Same date types as the SQL path, 3 and 100 to 107, with the same version split
                // at 106.
                if (field.DataType == 3
                    || field.DataType == 100 || field.DataType == 101 || field.DataType == 102
                    || field.DataType == 103 || field.DataType == 104 || field.DataType == 105
                    || field.DataType == 106 || field.DataType == 107
                    ) // @1133
                {
                    admTag tag = objdocdata.Tags[i];
                    if (m_serverversion >= 106)
                    {
                        Globals.DateGBToLocale(tag.Value, ref strclientformattedpartialvalidation); // @1155
                    }
                    else
                    {
                        // do this the old way for older servers
                        Globals.DateFormattedToAbsoluteServer(tag.Value, ref strgbdate);
                        Globals.DateAbsoluteToFormattedClient(strgbdate, ref strclientformattedpartialvalidation);
                    }
                    tag.Value = strclientformattedpartialvalidation;
                }
                else if (field.DataType == 2 || field.DataType == 4
                    || field.DataType == 200 || field.DataType == 300)
                {// @1155 removed .NET float to keep consistency with dbcaputil here
                    // Numeric types here are 2, 4, 200 and 300. The tag is changed in place
                    // through the list reference, so no reassignment into Tags is needed.
                    admTag tag = objdocdata.Tags[i];
                    Globals.NumberGBToLocale(tag.Value, ref strclientformattedvaluecorrectnumerics);
                    tag.Value = strclientformattedvaluecorrectnumerics;
                }
                // The index advances for every field, converted or not, keeping field and tag
                // positions paired.
                i++;
            } // end foreach
        }

         // note that this needs to differentiate between different configurations of the queue,
        // in dbc stat mode, the tbc/onhold states have different meanings, so we use the DBCSate to break them out
        public bool IsMember(string nodekey, admQueueEntry objqeo)
        {
            // Decides whether an entry belongs under a node key. States 0 to 3 map to fixed keys:
            // rejected entries go under ON_HOLD, and others under BEING_PROCESSED, TO_BE_CHECKED,
            // EXPORTED or TO_BE_EXPORTED for states 0, 1, 2 and 3. Keys of the form TBCn or
            // ONHOLDn match a non-rejected or rejected entry in state n, but only when DbcStates
            // holds a record for n.
            int ndbcstate = 0;
            // ---
            if (objqeo.DBCState == 0 && objqeo.Reject == true && nodekey == "ON_HOLD") return true;
            else if (objqeo.DBCState == 0 && objqeo.Reject == false && nodekey == "BEING_PROCESSED") return true;

            else if (objqeo.DBCState == 1 && objqeo.Reject == true && nodekey == "ON_HOLD") return true;
            else if (objqeo.DBCState == 1 && objqeo.Reject == false && nodekey == "TO_BE_CHECKED") return true;

            else if (objqeo.DBCState == 2 && objqeo.Reject == true && nodekey == "ON_HOLD") return true;
            else if (objqeo.DBCState == 2 && objqeo.Reject == false && nodekey == "EXPORTED") return true;

            else if (objqeo.DBCState == 3 && objqeo.Reject == true && nodekey == "ON_HOLD") return true;
            else if (objqeo.DBCState == 3 && objqeo.Reject == false && nodekey == "TO_BE_EXPORTED") return true;

            else
            {
                // The checks below run in turn and any match returns true. An entry in state 7
                // with no per-state record falls back under TO_BE_CHECKED or ON_HOLD, the same
                // totals UpdateCounters adds it to.
                string strfoundkey;
                // ---
                if (nodekey.Length > 3 && nodekey.Substring(0, 3) == "TBC")
                {
                    // For "TBC12" the length is above 3 and the rest, "12", parses to state 12; a
                    // key such as "TBCX" fails the parse and matches nothing here.
                    strfoundkey = nodekey.Substring(3);
                    ndbcstate = 0;
                    if (Int32.TryParse(strfoundkey, out ndbcstate))
                    {
                        admdbcStateData state = FindDbcState(ndbcstate);
                        if (state != null)
                        {
                            if (ndbcstate == objqeo.DBCState && objqeo.Reject == false) return true;
                        }
                    }
                }
                // ---
                if (nodekey.Length > 6 && nodekey.Substring(0, 6) == "ONHOLD")
                {
                    // Same pattern for ONHOLDn; the length must be above 6, so "ONHOLD" alone is
                    // skipped.
                    strfoundkey = nodekey.Substring(6);
                    ndbcstate = 0;
                    if (Int32.TryParse(strfoundkey, out ndbcstate))
                    {
                        admdbcStateData state = FindDbcState(ndbcstate);
                        if (state != null)
                        {
                            if (ndbcstate == objqeo.DBCState && objqeo.Reject == true) return true;
                        }
                    }
                }
                // ---
                if (nodekey == "TO_BE_CHECKED" && objqeo.Reject == false)
                {
                    // The >= 0 test together with the four inequalities limits this fallback to
                    // states 4 and up; negative states are not placed under TO_BE_CHECKED here.
                    if (objqeo.DBCState >= 0 && objqeo.DBCState != 0 && objqeo.DBCState != 1 && objqeo.DBCState != 2 && objqeo.DBCState != 3)
                    {
                        admdbcStateData state = FindDbcState(objqeo.DBCState);
                        if (state == null) return true;
                    }
                }
                // ---
                if (nodekey == "ON_HOLD" && objqeo.Reject == true)
                {
                    // Mirror of the fallback above for rejected entries in states 4 and up that
                    // have no per-state record.
                    if (objqeo.DBCState >= 0 && objqeo.DBCState != 0 && objqeo.DBCState != 1 && objqeo.DBCState != 2 && objqeo.DBCState != 3)
                    {
                        admdbcStateData state = FindDbcState(objqeo.DBCState);
                        if (state == null) return true;
                    }
                }
                return false;
            }

        }
        private void UpdateCounters(admQueueEntry objqeo)
        {
            // States 0 to 3 feed the fixed counters, and every rejected entry in that range is
            // counted once in m_rejectedcount whatever its state. Higher states count into their
            // per-state record when one exists, otherwise into the rejected or to-be-checked
            // totals; negative states are not counted. A non-rejected entry in state 5 with no
            // record adds 1 to ToBeCheckedCount.
            if (objqeo.DBCState >= 0 && objqeo.DBCState <= 3)
            {
                if (objqeo.Reject == true) m_rejectedcount++;
                else
                {
                    if (objqeo.DBCState == 0) m_beingprocessedcount++;
                    else if (objqeo.DBCState == 1) m_tobecheckedcount++;
                    else if (objqeo.DBCState == 2) m_exportedcount++;
                    else if (objqeo.DBCState == 3) m_tobeexportedcount++;
                }
            }
            else if (objqeo.DBCState > 0)
            {
                admdbcStateData state = FindDbcState(objqeo.DBCState);
                if (state != null)
                {
                    if (objqeo.Reject) state.OnHoldCount += 1;
                    else state.TcbCount += 1;
                }
                else
                {
                    if (objqeo.Reject) m_rejectedcount++;
                    else m_tobecheckedcount++;
                }
            }
        }

        private bool AddDocument(ref admDocument objdocdata, string strdocdat, ref string strerrmsg)
        {
            // Parses one document string. Two leading values read with Globals.NextValue give the
            // document status and message. The remainder, split on newlines, holds four lines per
            // tag: name, value, status and status message, and a tag is added only when its fourth
            // line is reached.
            bool btemp = false;
            string strtemp = "";
            string strtemp2 = "";
            string strdoc = strdocdat;

            int nstatus = 0;
            admTag tag = new admTag();

            // -- not in the model, must be part of the returning array
            btemp = Globals.NextValue(ref strdoc, ref strtemp);
            // Failure to read either leading value rejects the whole document.
            if (!btemp)
            {
                strerrmsg = "Incorrect document data format, status error";
                return false;
            }
            btemp = Globals.NextValue(ref strdoc, ref strtemp2);
            if (!btemp)
            {
                strerrmsg = "Incorrect document data format, status message error";
                return false;
            }

            // A non-numeric status leaves Status at its previous value, 0 for a new document.
            if (Int32.TryParse(strtemp, out nstatus)) objdocdata.Status = nstatus;
            objdocdata.StatusMessage = strtemp2;
            // --
            if (strdoc != null)
            {
                // When NextValue leaves the remainder null, no tags are parsed and the document
                // keeps only its status.
                string strseptags = "\n";
                char[] charseptags = strseptags.ToCharArray();
                string[] vals = strdoc.Split(charseptags);
                int nlen = vals.Length;
                // The line count must be a multiple of four: 8 lines give two tags, while 6 are
                // rejected. An empty remainder splits into one empty line and is rejected by this
                // test.
                if (nlen % 4 != 0)
                {
                    strerrmsg = "Incorrect document data format, tags error";
                    return false;
                }
                int nindex = 0;
                foreach (string obj in vals)
                {
                    if ((nindex % 4) == 0) 
                    {
                        tag = new admTag();
                        tag.Name = obj;
                    }
                    else if ((nindex % 4) == 1) // @1155
                        tag.Value = obj;
                    else if ((nindex % 4) == 2)
                    {
                        // A non-numeric tag status leaves Status as it was on the new tag.
                        if (Int32.TryParse(obj, out nstatus)) tag.Status = nstatus;
                    }
                    else
                    {
                        tag.StatusMessage = obj;
                        objdocdata.Tags.Add(tag);
                    }
                    nindex = nindex + 1;
                }
            }
            return true;
        }
        private bool AddQueue(ref admQueueEntry objqeo, string strqueue, ref string strerrmsg) 
        {
            // Parses a header of exactly 35 newline-separated lines by fixed position. Integers at
            // 0, 1, 5, 6, 10, 30 and 34 are set only when they parse. Flags at 4, 9, 29, 31, 32
            // and 33 are true only for the exact text "1", and every other position is copied as
            // text.
            string strmtag = strqueue;
            string[] mtags;
            int n = 0;

            if (strmtag == null)
            {
                strerrmsg = "Expected queue data is empty";
                return false;
            }

            string strseps = "\n";
            char[] charseps = strseps.ToCharArray();

            mtags = strmtag.Split(charseps);
            // Any other count rejects the entry, including 36 lines from a trailing newline that
            // adds an empty last line.
            if (mtags.Length != 35)
            {
                strerrmsg = "Incorrect queue data format, incorrect number of records";
                return false;
            }

            if (Int32.TryParse(mtags[0], out n)) objqeo.DocId = n;
            if (Int32.TryParse(mtags[1], out n)) objqeo.Slot = n;
            objqeo.ScannerProfile = mtags[2];
            objqeo.DbCaptureProfile = mtags[3]; // @1221 - use original dbcaputil mtags position (now that server fixed missing entry)
            if (mtags[4] == "1")
                objqeo.OCRPerformed = true;
            else
                objqeo.OCRPerformed = false;
            if (Int32.TryParse(mtags[5], out n)) objqeo.OCRConfidence = n;
            if (Int32.TryParse(mtags[6], out n)) objqeo.OCRMinConfidence = n;
            objqeo.DateScanned = mtags[7];
            objqeo.DateModified = mtags[8];
            if (mtags[9] == "1")
                objqeo.TemplateIdentified = true;
            else
                objqeo.TemplateIdentified = false;
            if (Int32.TryParse(mtags[10], out n)) objqeo.PageCount = n;
            objqeo.ValidationScript = mtags[11];
            objqeo.ExportScript = mtags[12];

            objqeo.TemplateIdentifier = mtags[13];
            objqeo.TemplateType = mtags[14];
            objqeo.TemplateSubType = mtags[15];
            objqeo.PrimaryLeft = mtags[16];
            objqeo.PrimaryTop = mtags[17];
            objqeo.PrimaryWidth = mtags[18];
            objqeo.PrimaryHeight = mtags[19];
            objqeo.PrimaryPage = mtags[20];

            objqeo.TemplateDisplayName = mtags[21];
            objqeo.TemplateIdFormat = mtags[22];
            objqeo.TemplateCountry = mtags[23];

            objqeo.SecondaryLeft = mtags[24];
            objqeo.SecondaryTop = mtags[25];
            objqeo.SecondaryWidth = mtags[26];
            objqeo.SecondaryHeight = mtags[27];
            objqeo.SecondaryPage = mtags[28];

            if (mtags[29] == "1")
                objqeo.DataExtracted = true;
            else
                objqeo.DataExtracted = false;

            if (Int32.TryParse(mtags[30], out n)) objqeo.DataValid = n;

            if (mtags[31] == "1")
                objqeo.ManualCheckNeeded = true;
            else
                objqeo.ManualCheckNeeded = false;

            if (mtags[32] == "1")
                objqeo.ManuallyAccepted = true;
            else
                objqeo.ManuallyAccepted = false;

            // Position 33 sets Reject and position 34 sets DBCState, the two values IsMember and
            // UpdateCounters use to place and count the entry.
            if (mtags[33] == "1")
                objqeo.Reject = true;
            else
                objqeo.Reject = false;

            // If position 34 is not an integer, DBCState keeps the value the entry already had.
            if (Int32.TryParse(mtags[34], out n)) objqeo.DBCState = n;

            return true;
        }
        private bool AddProfile(ref admProfile objprofile, string strprofile, ref string strerrmsg) 
        {
            // Parses the profile string as groups of five newline-separated lines: name, display
            // name, data type, data location and hidden value, adding each field when its fifth
            // line is read. A null string adds no fields and still succeeds, while a line count
            // not divisible by five, such as 7, fails.
            string[] mtags;
            int nlen;
            string strdoc = strprofile;
            int n = 0;
            admField field = new admField();

            if (strdoc != null)
            {
                string strseptags = "\n";
                char[] charseptags = strseptags.ToCharArray();
                mtags = strdoc.Split(charseptags);
                nlen = mtags.Length;
                if (nlen % 5 != 0)
                {
                    strerrmsg = "Incorrect profile format, field error";
                    return false;
                }
                int nindex = 0;
                foreach (string obj in mtags)
                {
                    if ((nindex % 5) == 0) 
                    {
                        field = new admField();
                        field.Name = obj;
                    }
                    else if ((nindex % 5) == 1)
                        field.DisplayName = obj;
                    else if ((nindex % 5) == 2)
                    {
                        if (Int32.TryParse(obj, out n)) field.DataType = n;
                    }
                    else if ((nindex % 5) == 3)
                    {
                        if (Int32.TryParse(obj, out n)) field.DataLocation = n;
                    }
                    else
                    {
                        if (Int32.TryParse(obj, out n)) field.Hidden = n;
                        // Fields are appended in string order, the order ApplyLocale later pairs
                        // with the document's tags.
                        objprofile.Fields.Add(field);
                    }
                    nindex = nindex + 1;
                }
            }
            return true;
        }
        public admQueueEntry FindQueueEntry(int ndocid)
        {
            // Returns the first entry with the given DocId, or null when none matches; any later
            // duplicates are ignored.
            List<admQueueEntry> templist = FindAll(qeotest => qeotest.DocId == ndocid);
            if (templist.Count == 0) return null;
            return templist[0];
        }
        public admdbcStateData FindDbcState(int nstate)
        {
            // Returns the first per-state record whose State equals nstate, or null; IsMember and
            // UpdateCounters then fall back to the fixed keys and totals.
            List<admdbcStateData> dbclist = m_dbcstates.FindAll(statetest => statetest.State == nstate);
            if (dbclist.Count == 0) return null;
            return dbclist[0];
        }

        #endregion

    } // end class

    /// <summary>
    /// Status, status message and ordered tag list of one document; admQueue fills the tags in
    /// profile order, either from the SQL value string or from the four-line tag groups.
    /// </summary>
    public class admDocument // @1155
    {
        #region members -------
        private int m_status = 0;
        private string m_statusmessage = "";
        private List<admTag> m_tags = new List<admTag>();

        public List<admTag> Tags
        {
            get { return m_tags; }
            set { m_tags = value; }
        }
                #endregion

        #region properties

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

        #endregion

        #region methods


        public admTag FindTag(string name)
        {
            // Matches names case-insensitively by upper-casing both sides and returns the first
            // match or null; both the argument and each tag's Name must be non-null.
            List<admTag> templist = m_tags.FindAll(tagtest => tagtest.Name.ToUpper() == name.ToUpper() );
            if (templist.Count == 0) return null;
            return templist[0];
        }

        #endregion
    }
} // end namespace

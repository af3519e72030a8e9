/*
 * Defines the data types for a queue entry and its search and template helpers, and moves a
 * QueueEntry's values between three places: its .NET fields, an engine object reached through
 * EngineIf static calls, and a two-line text file. A QueueEntry built with an engine object pulls
 * every mapped field from that object at once with RefreshFromCOM_DLLMethod. UpdateToCOM_DLLMethod
 * pushes back only a subset of those fields. Write emits a version stamp line and one
 * comma-separated record. Read checks the stamp, then SetStatuses splits the record, and
 * ApplyProperty sends each 1-based field position to a setter chosen by the stamp version. The
 * field order in Write must match the highest-version ApplyProperty layout, or a file loads values
 * into the wrong fields.
 */
using System;
using System.ServiceModel;
using DbCapRemote;

namespace RalneMex
{
    /// <summary>
    /// Groups up to seven search criteria, one SearchTriplet per searchable attribute. Each starts
    /// null, so a caller can tell an unset criterion from one that was set with empty strings.
    /// </summary>
    public class SearchDirective
    {
        private SearchTriplet m_primaryid = null;
        private SearchTriplet m_secondaryid = null;
        private SearchTriplet m_userdata = null;
        private SearchTriplet m_creationdate = null;
        private SearchTriplet m_user = null;
        private SearchTriplet m_numberofsecondaries = null;
        private SearchTriplet m_detectiontext = null;

        public SearchTriplet DetectionText
        {
            get { return m_detectiontext; }
            set { m_detectiontext = value;}
        }


        public SearchTriplet PrimaryId
        {
            get { return m_primaryid; }
            set { m_primaryid = value; }
        }

        public SearchTriplet SecondaryId
        {
            get { return m_secondaryid; }
            set { m_secondaryid = value; }
        }

        public SearchTriplet UserData
        {
            get { return m_userdata; }
            set { m_userdata = value; }
        }

        public SearchTriplet CreationDate
        {
            get { return m_creationdate; }
            set { m_creationdate = value; }
        }

        public SearchTriplet User
        {
            get { return m_user; }
            set { m_user = value; }
        }

        public SearchTriplet NumberOfSecondaries
        {
            get { return m_numberofsecondaries; }
            set { m_numberofsecondaries = value; }
        }
    }

    /// <summary>
    /// Holds one criterion as three strings, all starting empty rather than null. Nothing here
    /// checks that Operation or Value hold anything meaningful.
    /// </summary>
    public class SearchTriplet
    {
        private string m_name = "";
        private string m_operation = "";
        private string m_value = "";

        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }

        public string Operation
        {
            get { return m_operation; }
            set { m_operation = value; }
        }

        public string Value
        {
            get { return m_value; }
            set { m_value = value; }
        }
    }

    #region QueueEntry class

    /// <summary>
    /// Holds per-entry state that is mirrored from the engine and saved to file. Strings start
    /// empty and counters start at 0, so an entry built with the parameterless constructor can
    /// still write a full record even if nothing was set. The two DateTime fields start at
    /// DateTime.MinValue, the default for DateTime.
    /// </summary>
    public class QueueEntry
    {
        private string m_version = "";
        private string m_primarypage = "";
        private string m_primarytext = "";
        private string m_secondaryleft = "";
        private string m_secondarytop = "";
        private string m_secondarywidth = "";
        private string m_secondaryheight = "";
        private string m_secondarypage = "";
        private string m_secondarytext = "";
        private string m_secondaryidentifier = "";
        private bool m_dataextracted = false;
        /// <summary>
        /// Data-valid starts at DVS_NONE and DBC state at WAITING_TO_BEGIN_DATA_ENTRY. Both are
        /// stored as plain ints, so any integer read from COM or a file is accepted without being
        /// checked against those enums.
        /// </summary>
        private int m_datavalid = (int)EngineIf.DataValidStatus.DVS_NONE;
        private bool m_manualcheckneeded = false;
        private bool m_manuallyaccepted = false;
        private bool m_reject = false;
        private int m_dbcstate = (int)EngineIf.DbcState.WAITING_TO_BEGIN_DATA_ENTRY;
        private int m_slot = 0;
        private string m_validationscript = "";
        private string m_exportscript = "";
        private string m_templatedisplayname = "";
        private string m_templateidformat = "";
        private string m_templatecountry = "";
        private string m_templatetype = "";
        private string m_templatesubtype = "";
        private string m_templateidentifier = "";
        private string m_primaryleft = "";
        private string m_primarytop = "";
        private string m_primarywidth = "";
        private string m_primaryheight = "";
        private string m_scannerprofile = "";
        private string m_dbcaptureprofile = "";
        private bool m_ocrperformed = false;
        private int m_ocrconfidence = 0;
        private int m_ocrminconfidence = 0;
        /// <summary>
        /// Each date has a seconds twin. The property setters below and RefreshFromCOM_DLLMethod
        /// keep the DateTime and seconds fields in step, but the file loader (fields 7 and 8) sets
        /// only the DateTime.
        /// </summary>
        private DateTime m_datescanned;
        private DateTime m_datemodified;
        private double m_datescannedseconds = 0;
        private double m_datemodifiedseconds = 0;
        private bool m_templateidentified = false;
        private int m_pagecount = 0;
        private string m_docid = "";
        /// <summary>
        /// Priority, Unpacked and DepositType are never exchanged with the engine object. They come
        /// only from these defaults, from property setters, or from a file stamped 0.941 or later
        /// (priority) or 0.940 or later (unpacked, deposit type).
        /// </summary>
        private int m_deposittype = (int)Deposit.DT_SIMPLEX;
        private int m_priority = 5;
        private bool m_unpacked = false;
        /// <summary>
        /// Holds the engine object handed to the constructor. When it is null, both COM sync
        /// methods return at once, so an entry used only with files never calls EngineIf.
        /// </summary>
        private Object m_comengine = null;

        public int Priority
        {
            get { return m_priority; }
            set { m_priority = value; }
        }

        public bool Unpacked
        {
            get { return m_unpacked; }
            set { m_unpacked = value; }
        }

        public int DepositType
        {
            get { return m_deposittype; }
            set { m_deposittype = value; }
        }

        /// <summary>
        /// Setting the DateTime also recomputes the seconds twin through
        /// V1Date.ConvertDateToSeconds, so the two agree after this setter runs.
        /// </summary>
        public DateTime DateScanned
        {
            get { return m_datescanned; }
            set 
            { 
                m_datescanned = value;
                m_datescannedseconds = DbCapCommon.V1Date.ConvertDateToSeconds(m_datescanned);
            }
        }

        /// <summary>
        /// Write-only. The text is parsed with V1Date.SetDateTime, and the seconds are then derived
        /// from the parsed DateTime, not from the raw string. How unparseable text is handled
        /// depends on SetDateTime.
        /// </summary>
        public String DateScannedByString
        {
            set
            {
                m_datescanned = DbCapCommon.V1Date.SetDateTime(value);
                m_datescannedseconds = DbCapCommon.V1Date.ConvertDateToSeconds(m_datescanned);
            }
        }

        /// <summary>
        /// Write-only, and the reverse of the DateTime setter. The seconds value is stored as given
        /// and the DateTime is derived from it.
        /// </summary>
        public double DateScannedBySeconds
        {
            set
            {
                m_datescannedseconds = value;
                m_datescanned = DbCapCommon.V1Date.ConvertSecondsToDate(value);
            }
        }

        /// <summary>
        /// Uses the same three-way pairing as the DateScanned properties (DateTime, string and
        /// seconds), here for the modification date.
        /// </summary>
        public DateTime DateModified
        {
            get { return m_datemodified; }
            set 
            { 
                m_datemodified = value;
                m_datemodifiedseconds = DbCapCommon.V1Date.ConvertDateToSeconds(m_datemodified);
            }
        }

        public String DateModifiedByString
        {
            set 
            { 
                m_datemodified = DbCapCommon.V1Date.SetDateTime(value);
                m_datemodifiedseconds = DbCapCommon.V1Date.ConvertDateToSeconds(m_datemodified);
            }
        }

        public double DateModifiedBySeconds
        {
            set
            {
                m_datemodifiedseconds = value;
                m_datemodified = DbCapCommon.V1Date.ConvertSecondsToDate(value);
            }
        }

        public String Version
        {
            get { return m_version; }
            set { m_version = value; }
        }

        /// <summary>
        /// DocId is a string here, but the file loader parses it as an Int32 and stores it back as
        /// text. So a non-numeric id cannot be read back from a file, and leading zeros are lost;
        /// for example, 007 loads as 7.
        /// </summary>
        public String DocId
        {
            get { return m_docid; }
            set { m_docid = value; }
        }

        public String ScannerProfile
        {
            get { return m_scannerprofile; }
            set { m_scannerprofile = value; }
        }

        public String DbCaptureProfile
        {
            get { return m_dbcaptureprofile; }
            set { m_dbcaptureprofile = value; }
        }

        public bool OCRPerformed
        {
            get { return m_ocrperformed; }
            set { m_ocrperformed = value; }
        }

        /// <summary>
        /// OCR confidence values are plain ints copied from COM or a file. No range is enforced on
        /// either of them here.
        /// </summary>
        public int OCRConfidence
        {
            get { return m_ocrconfidence; }
            set { m_ocrconfidence = value; }
        }

        public int OCRMinConfidence
        {
            get { return m_ocrminconfidence; }
            set { m_ocrminconfidence = value; }
        }

        public bool TemplateIdentified
        {
            get { return m_templateidentified; }
            set { m_templateidentified = value; }
        }

        /// <summary>
        /// Page count is read from COM and from files, but UpdateToCOM_DLLMethod never sends it
        /// back to the engine.
        /// </summary>
        public int PageCount
        {
            get { return m_pagecount; }
            set { m_pagecount = value; }
        }

        public String ValidationScript
        {
            get { return m_validationscript; }
            set { m_validationscript = value; }
        }

        public String ExportScript
        {
            get { return m_exportscript; }
            set { m_exportscript = value; }
        }

        public String TemplateDisplayName
        {
            get { return m_templatedisplayname; }
            set { m_templatedisplayname = value; }
        }

        public String TemplateIdFormat
        {
            get { return m_templateidformat; }
            set { m_templateidformat = value; }
        }

        public String TemplateCountry
        {
            get { return m_templatecountry; }
            set { m_templatecountry = value; }
        }

        public String TemplateType
        {
            get { return m_templatetype; }
            set { m_templatetype = value; }
        }

        public String TemplateSubType
        {
            get { return m_templatesubtype; }
            set { m_templatesubtype = value; }
        }

        public String TemplateIdentifier
        {
            get { return m_templateidentifier; }
            set { m_templateidentifier = value; }
        }

        /// <summary>
        /// Primary and secondary geometry values stay as strings, exactly as COM or the file
        /// supplies them. No numeric check is applied to them on load, unlike the bare numeric
        /// fields.
        /// </summary>
        public String PrimaryLeft
        {
            get { return m_primaryleft; }
            set { m_primaryleft = value; }
        }

        public String PrimaryTop
        {
            get { return m_primarytop; }
            set { m_primarytop = value; }
        }

        public String PrimaryWidth
        {
            get { return m_primarywidth; }
            set { m_primarywidth = value; }
        }

        public String PrimaryHeight
        {
            get { return m_primaryheight; }
            set { m_primaryheight = value; }
        }

        public String PrimaryPage
        {
            get { return m_primarypage; }
            set { m_primarypage = value; }
        }

        public String PrimaryText
        {
            get { return m_primarytext; }
            set { m_primarytext = value; }
        }

        public String SecondaryLeft
        {
            get { return m_secondaryleft; }
            set { m_secondaryleft = value; }
        }

        public String SecondaryTop
        {
            get { return m_secondarytop; }
            set { m_secondarytop = value; }
        }

        public String SecondaryWidth
        {
            get { return m_secondarywidth; }
            set { m_secondarywidth = value; }
        }

        public String SecondaryHeight
        {
            get { return m_secondaryheight; }
            set { m_secondaryheight = value; }
        }

        public String SecondaryPage
        {
            get { return m_secondarypage; }
            set { m_secondarypage = value; }
        }

        public String SecondaryText
        {
            get { return m_secondarytext; }
            set { m_secondarytext = value; }
        }

        public String SecondaryIdentifier
        {
            get { return m_secondaryidentifier; }
            set { m_secondaryidentifier = value; }
        }

        public bool DataExtracted
        {
            get { return m_dataextracted; }
            set { m_dataextracted = value; }    
        }

        public int DataValid
        {
            get { return m_datavalid; }
            set { m_datavalid = value; }
        }

        public bool ManualCheckNeeded
        {
            get { return m_manualcheckneeded; }
            set { m_manualcheckneeded = value; }
        }

        public bool ManuallyAccepted
        {
            get { return m_manuallyaccepted; }
            set { m_manuallyaccepted = value; }
        }

        public bool Reject
        {
            get { return m_reject; }
            set { m_reject = value; }
        }

        public int DBCState
        {
            get { return m_dbcstate; }
            set { m_dbcstate = value; }
        }

        /// <summary>
        /// Slot, Version and SecondaryIdentifier are filled only from COM. Write does not emit
        /// them, so they do not survive a write and read through a file.
        /// </summary>
        public int Slot
        {
            get { return m_slot; }
            set { m_slot = value; }
        }


        private void COMToDotNetCreate()
        {
        }

        /// <summary>
        /// The parameterless form leaves the engine object null, which makes both COM sync methods
        /// no-ops. Such entries are filled by property setters or by Read.
        /// </summary>
        public QueueEntry() { }

        /// <summary>
        /// Stores the engine object and immediately pulls all mapped values from it, so a new entry
        /// reflects the engine state without a separate refresh call.
        /// </summary>
        public QueueEntry( Object comengine)
        {
            m_comengine = comengine;
            RefreshFromCOM_DLLMethod(); //always update .NET from COM values when COM object created
        }

        /// <summary>
        /// Pulls every mapped field from the engine, overwriting whatever the .NET side held. It
        /// makes one EngineIf getter call per field, keyed by a QUEUE_ENTRY_DATA_ITEMS value. Call
        /// it again after the engine changes; nothing here tracks engine-side changes.
        /// </summary>
        public void RefreshFromCOM_DLLMethod()
        {
            if (m_comengine == null) return;
            m_version = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_VERSION);

            m_docid = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_DOC_SEQ_NO);
            m_scannerprofile = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SCANNER_PROFILE);
            m_dbcaptureprofile = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_DBC_PROFILE);
            m_ocrperformed = EngineIf.COMGetQueueEntryDataBool(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_OCR_PERFORMED);
            m_ocrconfidence = EngineIf.COMGetQueueEntryDataInt(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_OCR_CONFID);
            m_ocrminconfidence = EngineIf.COMGetQueueEntryDataInt(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_OCR_CONFID_MIN);
            
            // The dates are assigned to the fields directly, bypassing the property setters, so
            // the seconds twins are recomputed just below. Without those two lines the seconds
            // would keep their old values.
            m_datescanned = EngineIf.COMGetQueueEntryDataDate(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_DATE_SCANNED);
            m_datemodified = EngineIf.COMGetQueueEntryDataDate(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_DATE_MODIFIED);
            m_datescannedseconds = DbCapCommon.V1Date.ConvertDateToSeconds(m_datescanned);
            m_datemodifiedseconds = DbCapCommon.V1Date.ConvertDateToSeconds(m_datemodified);
            
            m_templateidentified = EngineIf.COMGetQueueEntryDataBool(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_TEMPLATE_IDENT);
            m_pagecount = EngineIf.COMGetQueueEntryDataInt(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_PAGE_COUNT);
            m_validationscript = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_VALIDATION_SCRIPT);
            m_exportscript = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_EXPORT_SCRIPT);
            m_templatedisplayname = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_TEMPLATE_DISPLAY);
            m_templateidformat = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_TEMPLATE_IDFORMAT);
            m_templatecountry = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_TEMPLATE_COUNTRY);
            m_templatetype = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_TEMPLATE_TYPE);
            m_templatesubtype = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_TEMPLATE_SUBTYPE);
            m_templateidentifier = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_TEMPLATE_IDENTIFIER);

            m_primaryleft = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_PRIMARY_LEFT);
            m_primarytop = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_PRIMARY_TOP);
            m_primarywidth = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_PRIMARY_WIDTH);
            m_primaryheight = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_PRIMARY_HEIGHT);
            m_primarypage = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_PRIMARY_PAGE);
            m_primarytext = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_PRIMARY_TEXT);

            m_secondaryleft = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SECONDARY_LEFT);
            m_secondarytop = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SECONDARY_TOP);
            m_secondarywidth = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SECONDARY_WIDTH);
            m_secondaryheight = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SECONDARY_HEIGHT);
            m_secondarypage = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SECONDARY_PAGE);
            m_secondarytext = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SECONDARY_TEXT);
            m_secondaryidentifier = EngineIf.COMGetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SECONDARY_IDENTIFIER);
            
            m_dataextracted = EngineIf.COMGetQueueEntryDataBool(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_DATA_EXTRACTED);
            m_datavalid = EngineIf.COMGetQueueEntryDataInt(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_DATA_VALID);
            m_manualcheckneeded = EngineIf.COMGetQueueEntryDataBool(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_MAN_CHK_NEEDED);
            m_manuallyaccepted = EngineIf.COMGetQueueEntryDataBool(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_MAN_ACCEPTED);
            m_reject = EngineIf.COMGetQueueEntryDataBool(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_REJECT);
            m_dbcstate = EngineIf.COMGetQueueEntryDataInt(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_DBC_STATE);
            m_slot = EngineIf.COMGetQueueEntryDataInt(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SLOT);     
        }

        /// <summary>
        /// Pushes back only the template subtype, secondary left, top, width, height and text, the
        /// extracted, accepted and reject flags, and the DBC state. Changes to any other property,
        /// such as secondary page, data valid or manual-check-needed, stay local and are
        /// overwritten by the next RefreshFromCOM_DLLMethod.
        /// </summary>
        public void UpdateToCOM_DLLMethod()
        {
            if (m_comengine == null)
                return;
            EngineIf.COMSetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_TEMPLATE_SUBTYPE, m_templatesubtype);

            EngineIf.COMSetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SECONDARY_LEFT, m_secondaryleft);
            EngineIf.COMSetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SECONDARY_TOP, m_secondarytop);
            EngineIf.COMSetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SECONDARY_WIDTH, m_secondarywidth);
            EngineIf.COMSetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SECONDARY_HEIGHT, m_secondaryheight);
            EngineIf.COMSetQueueEntryDataString(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_SECONDARY_TEXT, m_secondarytext);

            EngineIf.COMSetQueueEntryDataBool(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_DATA_EXTRACTED, m_dataextracted);
            EngineIf.COMSetQueueEntryDataBool(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_MAN_ACCEPTED, m_manuallyaccepted);
            EngineIf.COMSetQueueEntryDataBool(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_REJECT, m_reject);
            EngineIf.COMSetQueueEntryDataInt(m_comengine, (int)QUEUE_ENTRY_DATA_ITEMS.QUEUE_ENTRY_DBC_STATE, m_dbcstate);
        }

        /// <summary>
        /// Loads an entry from a file laid out as Write produces: line one holds a version stamp
        /// and line two the comma-separated record. On failure it returns false with a message in
        /// strerrmsg. Fields applied before a bad value stay changed, because values are assigned
        /// as they are parsed.
        /// </summary>
        public bool Read(String filename, ref String strerrmsg)
        {
            String ss = "";         //One line
            String strsequence = "";
            String strerr = "";
            System.IO.StreamReader ostream = null;
            double dblver = 0;

            if (!System.IO.File.Exists(filename))
            {
                // Checked before opening, so a missing file reports this fixed message instead of
                // an exception text.
                strerrmsg = "File does not exist";
                return false;
            }
            try
            {
                // Uses Encoding.Default, the same encoding Write uses, so text reads back as
                // written when the default code page is the same on both sides.
                ostream = new System.IO.StreamReader(filename, System.Text.Encoding.Default);
                ss = ReadLine(ostream);

                // TryGetFileStampVer turns the stamp line into a number in dblver. That number
                // later picks the record layout and the expected field count.
                if (!DbCapCommon.Globals.TryGetFileStampVer(ss, ref dblver))
                {
                    strerrmsg = "Illegal version stamp.";
                    return false;
                }
                else
                {
                    // Stamps below 0.92 have no layout in ApplyProperty. This path logs a server
                    // event and returns false without setting strerrmsg, so the caller sees
                    // whatever message it passed in.
                    if (dblver < 0.92)
                    {
                        DbCapCommon.Globals.LogServerEvent("Invalid file stamp version.", true, 1);
                        return false;
                    }
                }
                
                strsequence = ReadLine(ostream);
                // A failed parse is rethrown as an exception, so the single catch below copies its
                // message into strerrmsg.
                if (!SetStatuses(strsequence, dblver, ref strerr)) throw new Exception(strerr);

                return true;
            }
            catch (Exception e)
            {
                strerrmsg = e.Message;
                return false;
            }
            finally
            {
                // The reader is closed on every path, including the early returns inside the try.
                if (ostream != null) ostream.Close();
            }

        }

        /// <summary>
        /// Turns end of file into an exception, so a file with fewer than two lines fails with Read
        /// operation failed instead of parsing a null.
        /// </summary>
        private String ReadLine(System.IO.StreamReader sr)
        {            
            String ss = sr.ReadLine();
            if (ss == null) throw new Exception("Read operation failed");
            return ss;
        }

        /// <summary>
        /// Parses with Int32.TryParse under the current culture. A failed parse throws, and
        /// SetStatuses catches and reports it.
        /// </summary>
        private int ApplyNumericProperty(String value)
        {
            int ret = 0;
            if (!Int32.TryParse(value, out ret)) throw new Exception("Expected numeric value invalid.");
            return ret;
        }

        /// <summary>
        /// Strips the # markers that Write puts around booleans, so #TRUE# becomes TRUE.
        /// Boolean.TryParse ignores case and accepts that; any other text throws.
        /// </summary>
        private bool ApplyBooleanProperty(String value)
        {
            bool ret = false;
            value = value.Trim(new char[] {'#'});
            if (!Boolean.TryParse(value, out ret)) throw new Exception("Expected boolean value invalid.");
            return ret;
        }


        /// <summary>
        /// Overwrites the file (append is false) with the stamp line and one record of 39 fields,
        /// whose order must match ApplyProperty0941. Strings are written in double quotes, booleans
        /// as #TRUE# or #FALSE#, and numbers bare. If opening or writing fails, it returns false
        /// with the exception text in strerrmsg.
        /// </summary>
        public bool Write(String filename, ref String strerrmsg)
        {
            System.IO.StreamWriter ostream = null;

            try
            {
                ostream = new System.IO.StreamWriter(filename, false, System.Text.Encoding.Default);
                // If this stamp is read as a number below 0.941, Read parses the 39-field record
                // with a shorter layout and rejects it on the field count.
                ostream.WriteLine("\"ver0.945\"");
                
                ostream.Write("\"" + m_docid + "\",");
                ostream.Write("\"" + m_scannerprofile + "\",");
                ostream.Write("\"" + m_dbcaptureprofile + "\",");
                ostream.Write("#" + m_ocrperformed.ToString().ToUpper() + "#,");
                ostream.Write(m_ocrconfidence + ",");
                ostream.Write(m_ocrminconfidence + ",");
                // Dates are written with DateTime's default ToString, which follows the current
                // culture, and read back through V1Date.SetDateTime. Reading under a different
                // date format depends on what SetDateTime accepts.
                ostream.Write("\"" + m_datescanned + "\",");
                ostream.Write("\"" + m_datemodified + "\",");
                ostream.Write("#" + m_templateidentified.ToString().ToUpper() + "#,");
                ostream.Write(m_pagecount + ",");
                ostream.Write("\"" + m_validationscript + "\",");
                ostream.Write("\"" + m_exportscript + "\",");
                ostream.Write("\"" + m_templateidentifier + "\",");
                ostream.Write("\"" + m_templatetype + "\",");
                ostream.Write("\"" + m_templatesubtype + "\",");
                ostream.Write("\"" + m_primaryleft + "\",");
                ostream.Write("\"" + m_primarytop + "\",");
                ostream.Write("\"" + m_primarywidth + "\",");
                ostream.Write("\"" + m_primaryheight + "\",");
                ostream.Write("\"" + m_primarypage + "\",");                
                // Only the two free-text fields are escaped, so their embedded quotes cannot form
                // the quote-then-comma pair the parser splits on. Other quoted fields are written
                // raw.
                ostream.Write("\"" + EncodeString(m_primarytext) + "\",");
                ostream.Write("\"" + m_templatedisplayname + "\",");
                ostream.Write("\"" + m_templateidformat + "\",");
                ostream.Write("\"" + m_templatecountry + "\",");
                ostream.Write("\"" + m_secondaryleft + "\",");
                ostream.Write("\"" + m_secondarytop + "\",");
                ostream.Write("\"" + m_secondarywidth + "\",");
                ostream.Write("\"" + m_secondaryheight + "\",");
                ostream.Write("\"" + m_secondarypage + "\",");
                ostream.Write("\"" + EncodeString(m_secondarytext) + "\",");
                ostream.Write("#" + m_dataextracted.ToString().ToUpper() + "#,");
                ostream.Write(m_datavalid + ",");
                ostream.Write("#" + m_manualcheckneeded.ToString().ToUpper() + "#,");
                ostream.Write("#" + m_manuallyaccepted.ToString().ToUpper() + "#,");
                // Position 35 exists only in the 0.941 layout. Older layouts go straight from
                // manually accepted to unpacked, or to reject.
                ostream.Write(m_priority + ",");
                ostream.Write("#" + m_unpacked.ToString().ToUpper() + "#,");
                ostream.Write(m_deposittype + ",");
                ostream.Write("#" + m_reject.ToString().ToUpper() + "#,");
                // The last field has no trailing comma; that is how SetStatuses recognises the end
                // of the record.
                ostream.Write(m_dbcstate);
                ostream.WriteLine("");

                return true;
            }
            catch (Exception e)
            {
                strerrmsg = e.Message;
                return false;
            }
            finally
            {
                if (ostream != null) ostream.Close();
            }
        }

        /// <summary>
        /// Doubles each backslash first, then turns each double quote into \Q; for example, a"b\c
        /// becomes a\Qb\\c. Doing the quotes first would double the backslash of every new \Q.
        /// </summary>
        private String EncodeString(String strin)
        {
            String strout = strin.Replace("\\", "\\\\");
            strout = strout.Replace("\"", "\\Q");
            return strout;
        }

        /// <summary>
        /// Undoes the two EncodeString replacements in reverse order: \Q becomes a quote again,
        /// then each doubled backslash becomes one.
        /// </summary>
        private String DecodeString(String strin)
        {
            String strout = strin.Replace("\\Q", "\"");
            strout = strout.Replace("\\\\", "\\");
            return strout;
        }

        #region ApplyProperty

        /// <summary>
        /// Chooses the field layout from the stamp version: 0.941 and up has 39 fields, 0.940 up to
        /// 0.941 has 38 (no priority), and 0.920 up to 0.940 has 36 (no priority, unpacked or
        /// deposit type). Below 0.920 nothing is applied. Positions past a layout's last field are
        /// ignored here and caught by the count check in SetStatuses.
        /// </summary>
        private void ApplyProperty(int idx, String value, double dblver)
        {
            if (dblver >= 0.941)
                ApplyProperty0941(idx, value);
            else if (dblver >= 0.940)
                ApplyProperty0940(idx, value);
            else if (dblver >= 0.920)
                ApplyProperty0920(idx, value);
        }

        /// <summary>
        /// Field positions are 1-based and match Write's order exactly. Each position matches at
        /// most one if, but the whole chain is evaluated for every field. A numeric or boolean
        /// position holding bad text throws, and the exception reaches SetStatuses.
        /// </summary>
        private void ApplyProperty0941(int idx, String value)
        {
            if (idx == 1)
            {
                int ival = ApplyNumericProperty(value);
                if (idx == 1) m_docid = ival.ToString();
            }
             
            if (idx == 2) m_scannerprofile = value;
            if (idx == 3) m_dbcaptureprofile = value;

            if (idx == 4) m_ocrperformed = ApplyBooleanProperty(value);

            if (idx == 5) m_ocrconfidence = ApplyNumericProperty(value);
            if (idx == 6) m_ocrminconfidence = ApplyNumericProperty(value);


            // Only the DateTime is set here, not the seconds twin, unlike the DateScanned and
            // DateModified setters.
            if (idx == 7) m_datescanned = DbCapCommon.V1Date.SetDateTime(value);
            if (idx == 8) m_datemodified = DbCapCommon.V1Date.SetDateTime(value);

            if (idx == 9) m_templateidentified = ApplyBooleanProperty(value);

            if (idx == 10) m_pagecount = ApplyNumericProperty(value);

            if (idx == 11) m_validationscript = value;
            if (idx == 12) m_exportscript = value;
            if (idx == 13) m_templateidentifier = value;
            if (idx == 14) m_templatetype = value;
            if (idx == 15) m_templatesubtype = value;
            if (idx == 16) m_primaryleft = value;
            if (idx == 17) m_primarytop = value;
            if (idx == 18) m_primarywidth = value;
            if (idx == 19) m_primaryheight = value;
            if (idx == 20) m_primarypage = value;
            // The two free-text fields are unescaped with DecodeString. Every other string is
            // stored exactly as it appears between the quotes.
            if (idx == 21) m_primarytext = DecodeString(value);
            if (idx == 22) m_templatedisplayname = value;
            if (idx == 23) m_templateidformat = value;
            if (idx == 24) m_templatecountry = value;
            if (idx == 25) m_secondaryleft = value;
            if (idx == 26) m_secondarytop = value;
            if (idx == 27) m_secondarywidth = value;
            if (idx == 28) m_secondaryheight = value;
            if (idx == 29) m_secondarypage = value;
            if (idx == 30) m_secondarytext = DecodeString(value);

            if (idx == 31) m_dataextracted = ApplyBooleanProperty(value);

            if (idx == 32) m_datavalid = ApplyNumericProperty(value);

            if (idx == 33) m_manualcheckneeded = ApplyBooleanProperty(value);

            if (idx == 34) m_manuallyaccepted = ApplyBooleanProperty(value);

            // Priority appears only in this layout. With older files it keeps its current value,
            // which is 5 on a new entry.
            if (idx == 35) m_priority = ApplyNumericProperty(value);

            if (idx == 36) m_unpacked = ApplyBooleanProperty(value);

            if (idx == 37) m_deposittype = ApplyNumericProperty(value);

            if (idx == 38) m_reject = ApplyBooleanProperty(value);

            if (idx == 39) m_dbcstate = ApplyNumericProperty(value);

        }


        /// <summary>
        /// The 0.940 layout matches 0.941 for positions 1 to 34. It then has unpacked, deposit
        /// type, reject and DBC state at 35 to 38, and leaves priority untouched.
        /// </summary>
        private void ApplyProperty0940(int idx, String value)
        {
            if (idx == 1)
            {
                int ival = ApplyNumericProperty(value);
                if (idx == 1) m_docid = ival.ToString();                
            }

            if (idx == 2) m_scannerprofile = value;
            if (idx == 3) m_dbcaptureprofile = value;

            if (idx == 4) m_ocrperformed = ApplyBooleanProperty(value);
            
            if (idx == 5) m_ocrconfidence = ApplyNumericProperty(value);
            if (idx == 6) m_ocrminconfidence = ApplyNumericProperty(value);

            
            if (idx == 7) m_datescanned = DbCapCommon.V1Date.SetDateTime(value);
            if (idx == 8) m_datemodified = DbCapCommon.V1Date.SetDateTime(value);

            if (idx == 9) m_templateidentified = ApplyBooleanProperty(value);
            
            if (idx == 10) m_pagecount = ApplyNumericProperty(value);

            if (idx == 11) m_validationscript = value;
            if (idx == 12) m_exportscript = value;
            if (idx == 13) m_templateidentifier = value;
            if (idx == 14) m_templatetype = value;
            if (idx == 15) m_templatesubtype = value;
            if (idx == 16) m_primaryleft = value;
            if (idx == 17) m_primarytop = value;
            if (idx == 18) m_primarywidth = value;
            if (idx == 19) m_primaryheight = value;
            if (idx == 20) m_primarypage = value;
            if (idx == 21) m_primarytext = DecodeString(value);
            if (idx == 22) m_templatedisplayname = value;
            if (idx == 23) m_templateidformat = value;
            if (idx == 24) m_templatecountry = value;
            if (idx == 25) m_secondaryleft = value;
            if (idx == 26) m_secondarytop = value;
            if (idx == 27) m_secondarywidth = value;
            if (idx == 28) m_secondaryheight = value;
            if (idx == 29) m_secondarypage = value;
            if (idx == 30) m_secondarytext = DecodeString(value);

            if (idx == 31) m_dataextracted = ApplyBooleanProperty(value);

            if (idx == 32) m_datavalid = ApplyNumericProperty(value);

            if (idx == 33) m_manualcheckneeded = ApplyBooleanProperty(value);

            if (idx == 34) m_manuallyaccepted = ApplyBooleanProperty(value);

            if (idx == 35) m_unpacked = ApplyBooleanProperty(value);
            
            if (idx == 36) m_deposittype = ApplyNumericProperty(value);
            
            if (idx == 37) m_reject = ApplyBooleanProperty(value);

            if (idx == 38) m_dbcstate = ApplyNumericProperty(value);
            
        }

        /// <summary>
        /// The 0.920 layout matches the newer ones for positions 1 to 34. It then has reject at 35
        /// and DBC state at 36; priority, unpacked and deposit type keep their current values.
        /// </summary>
        private void ApplyProperty0920(int idx, String value)
        {
            if (idx == 1)
            {
                int ival = ApplyNumericProperty(value);
                if (idx == 1) m_docid = ival.ToString();
            }

            if (idx == 2) m_scannerprofile = value;
            if (idx == 3) m_dbcaptureprofile = value;

            if (idx == 4) m_ocrperformed = ApplyBooleanProperty(value);

            if (idx == 5) m_ocrconfidence = ApplyNumericProperty(value);
            if (idx == 6) m_ocrminconfidence = ApplyNumericProperty(value);


            if (idx == 7) m_datescanned = DbCapCommon.V1Date.SetDateTime(value);
            if (idx == 8) m_datemodified = DbCapCommon.V1Date.SetDateTime(value);

            if (idx == 9) m_templateidentified = ApplyBooleanProperty(value);

            if (idx == 10) m_pagecount = ApplyNumericProperty(value);

            if (idx == 11) m_validationscript = value;
            if (idx == 12) m_exportscript = value;
            if (idx == 13) m_templateidentifier = value;
            if (idx == 14) m_templatetype = value;
            if (idx == 15) m_templatesubtype = value;
            if (idx == 16) m_primaryleft = value;
            if (idx == 17) m_primarytop = value;
            if (idx == 18) m_primarywidth = value;
            if (idx == 19) m_primaryheight = value;
            if (idx == 20) m_primarypage = value;
            if (idx == 21) m_primarytext = DecodeString(value);
            if (idx == 22) m_templatedisplayname = value;
            if (idx == 23) m_templateidformat = value;
            if (idx == 24) m_templatecountry = value;
            if (idx == 25) m_secondaryleft = value;
            if (idx == 26) m_secondarytop = value;
            if (idx == 27) m_secondarywidth = value;
            if (idx == 28) m_secondaryheight = value;
            if (idx == 29) m_secondarypage = value;
            if (idx == 30) m_secondarytext = DecodeString(value);

            if (idx == 31) m_dataextracted = ApplyBooleanProperty(value);

            if (idx == 32) m_datavalid = ApplyNumericProperty(value);

            if (idx == 33) m_manualcheckneeded = ApplyBooleanProperty(value);

            if (idx == 34) m_manuallyaccepted = ApplyBooleanProperty(value);

            if (idx == 35) m_reject = ApplyBooleanProperty(value);

            if (idx == 36) m_dbcstate = ApplyNumericProperty(value);

        }

        #endregion ApplyProperty

        /// <summary>
        /// Splits one record into fields and hands each one, with its 1-based position, to
        /// ApplyProperty. A field starting with a double quote ends at the next quote-comma pair,
        /// and any other field ends at the next comma. It returns false, with the message in
        /// strerrmsg, on any parse error or when the field count differs from the layout's count.
        /// </summary>
        private bool SetStatuses(String statuses, double dblver, ref String strerrmsg)
        {
            bool bHasNext = false;
            String strStatuses = "";
            int len = statuses.Length;
            String strval = "";
            int idx = 0;
            int idxcnt = 0;
            int checkcount = 0;

            strStatuses = statuses;

            // Sets the expected field count per layout, mirroring ApplyProperty's version
            // thresholds. Below 0.920 it stays 0, which no record can match, because at least one
            // field is always applied.
            if (dblver >= 0.941)
                checkcount = 39;
            else if (dblver >= 0.940)
                checkcount = 38;
            else if (dblver >= 0.920)
                checkcount = 36;

            try
            {
                while (true)
                {
                    bHasNext = false;
                    // An empty remainder, from an empty record or one ending in a comma, makes
                    // this index throw; the catch turns that into a false return.
                    if (strStatuses[0] == '"') bHasNext = true;

                    // The search starts at 1 so a quoted field's opening quote is not taken as its
                    // end. For the record "12","A",#TRUE#,5 the pair is found at index 3, and the
                    // rest then starts at "A".
                    if (bHasNext) idxcnt = strStatuses.IndexOf("\",", 1);
                    else idxcnt = strStatuses.IndexOf(',', 1);

                    if (idxcnt >= 0)
                    {
                        if (bHasNext)
                        {
                            // Skips the opening quote and stops before the closing one, so "12"
                            // gives Substring(1, 2) = 12. The remainder starts after the quote and
                            // comma, hence the +2. An empty quoted field "", is found at index 1
                            // and gives an empty string.
                            strval = strStatuses.Substring(1, idxcnt - 1);
                            strStatuses = strStatuses.Substring(idxcnt + 2);
                            idx++;
                            ApplyProperty(idx, strval, dblver);
                        }
                        else
                        {
                            // Unquoted fields such as #TRUE# keep their # markers here;
                            // ApplyBooleanProperty strips them later. For #TRUE#,5 the comma is at
                            // 6, so the value is #TRUE# and the rest is 5.
                            strval = strStatuses.Substring(0, idxcnt);
                            strStatuses = strStatuses.Substring(idxcnt + 1);
                            idx++;
                            ApplyProperty(idx, strval, dblver);
                        }
                    }

                    // No separator left means this is the last field. It is applied and then the
                    // total is checked, so both a normal end and a too-short or too-long record
                    // finish here.
                    if (idxcnt == -1)
                    {
                        if (bHasNext)
                        {
                            strval = strStatuses.Substring(1); //Last item
                            // Removes the closing quote of a quoted last field. TrimEnd strips
                            // every trailing quote, not just one.
                            strval = strval.TrimEnd(new Char[] { '"' });
                            idx++;
                            ApplyProperty(idx, strval, dblver);
                        }
                        else
                        {
                            strval = strStatuses.Substring(0); //Last item
                            idx++;
                            ApplyProperty(idx, strval, dblver);
                        }

                        // Any count mismatch fails the load, even though the fields before it have
                        // already been applied.
                        if (idx != checkcount) throw new Exception("Incorrect queue entry .id state format");
                        return true;
                    }

                }
            }
            catch (Exception e)
            {
                strerrmsg = e.Message;
                return false;
            }
        }
    }

    #endregion

    /// <summary>
    /// Stores a named reference point with integer X and Y offsets, starting at an empty name and
    /// 0. Nothing here relates the offsets to any other type.
    /// </summary>
    public class AnchorRef
    {
        private String m_name = "";
        private int m_xoffset = 0;
        private int m_yoffset = 0;
        public String Name
        {
            get { return m_name; }
            set { m_name = value; }
        }

        public int XOffset
        {
            get { return m_xoffset; }
            set { m_xoffset = value; }
        }

        public int YOffset
        {
            get { return m_yoffset; }
            set { m_yoffset = value; }
        }
    }

    /// <summary>
    /// Holds detection text, a rectangle given as left, top, width and height integers, and a
    /// reference string. There is no validation, so zero or negative sizes are stored as given.
    /// </summary>
    public class TemplateIdentifier
    {
        private String m_detectionstring = "";
        private int m_left = 0;
        private int m_top = 0;
        private int m_width = 0;
        private int m_height = 0;
        private String m_reference = "";
        

        public String DetectionString
        {
            get { return m_detectionstring; }
            set { m_detectionstring = value; }
        }

        public int Left
        {
            get { return m_left; }
            set { m_left = value; }
        }

        public int Top
        {
            get { return m_top; }
            set { m_top = value; }
        }

        public int Width
        {
            get { return m_width; }
            set { m_width = value; }
        }

        public int Height
        {
            get { return m_height; }
            set { m_height = value; }
        }

        public String Reference
        {
            get { return m_reference; }
            set { m_reference = value; }
        }
    }

    /// <summary>
    /// Holds a rectangle as four integers starting at 0. Nothing keeps Width or Height positive or
    /// checks the values against each other.
    /// </summary>
    public class Region
    {
        private int m_left = 0;
        private int m_top = 0;
        private int m_width = 0;
        private int m_height = 0;

        public int Left
        {
            get { return m_left; }
            set { m_left = value; }
        }

        public int Top
        {
            get { return m_top; }
            set { m_top = value; }
        }

        public int Width
        {
            get { return m_width; }
            set { m_width = value; }
        }

        public int Height
        {
            get { return m_height; }
            set { m_height = value; }
        }
    }
 
}

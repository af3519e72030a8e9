/*
 * Pairs an admDocument with an admProfile and carries a flat set of per-document values on
 * scanning, OCR, template identification, validation, rejection and export. Every member is a
 * plain get/set field with no checks, so the values are only as consistent as the code that writes
 * them. String fields start empty, except the two dates, which stay null until assigned.
 */
using System;

namespace DbCapCommon
{
    public class admQueueEntry 
    {

        /// <summary>
        /// Stores both references as given. Neither is checked for null, and both can be replaced
        /// later through the setters.
        /// </summary>
        public admQueueEntry (admDocument document, admProfile profile)
        {
            m_document = document;
            m_profile = profile;
        }

        private admProfile m_profile=null;
        public admProfile Profile 
        {
            get { return m_profile;}
            set { m_profile = value;}
        }

        private admDocument m_document = null;
        public admDocument Document 
        {
            get { return m_document;}
            set  {m_document = value;}
        }



 
        /// <summary>
        /// There is no initializer, so DateScanned and DateModified are null until set, unlike the
        /// other string fields. The dates are kept as text and never parsed here.
        /// </summary>
        private string m_datescanned;
        public string DateScanned
        {
            get { return m_datescanned; }
            set { m_datescanned = value; }
        }

        private string m_datemodified;
        public string DateModified
        {
            get { return m_datemodified; }
            set { m_datemodified = value; }
        }

        private string m_version ="";
        public string Version
        {
            get {return m_version;}
            set { m_version = value; }

        }

        private int m_docid = 0;

        public int DocId
        {
            get { return m_docid;}
            set { m_docid = value;}
        }

        private string m_scannerprofile ="";
        public string ScannerProfile
        {
            get { return m_scannerprofile;}
            set { m_scannerprofile = value;}
        }

        private string m_dbcaptureprofile = "";
        public string DbCaptureProfile
        {
            get { return m_dbcaptureprofile;}
            set { m_dbcaptureprofile = value;}
        }

        private bool m_ocrperformed = false;
        public bool OCRPerformed
        {
            get { return m_ocrperformed;}
            set { m_ocrperformed = value;}
        }

        /// <summary>
        /// The confidence values are plain ints with no range check, and nothing here compares
        /// OCRConfidence with OCRMinConfidence.
        /// </summary>
        private int m_ocrconfidence = 0;
        public int OCRConfidence
        {
            get { return m_ocrconfidence;}
            set { m_ocrconfidence = value;}
        }

        private int m_ocrminconfidence = 0;
        public int OCRMinConfidence
        {
            get { return m_ocrminconfidence; }
            set { m_ocrminconfidence = value; }
        }

        private bool m_templateidentified = false;
        public bool TemplateIdentified
        {
            get {return m_templateidentified;}
            set { m_templateidentified = value;}
        }

        private int m_pagecount = 0;
        public int PageCount
        {
            get { return m_pagecount;}
            set {m_pagecount = value; }
        }

        private string m_validationscript = ""; 
        public string ValidationScript
        {
            get { return m_validationscript;}
            set { m_validationscript = value;}
        }

        private string m_exportscript = "";
        public string ExportScript
        {
            get { return m_exportscript;}
            set { m_exportscript = value;}
        }

        /// <summary>
        /// TemplateDisplayName, TemplateIdFormat, TemplateCountry, TemplateType and TemplateSubType
        /// are separate strings. Nothing here keeps them consistent with each other or with
        /// TemplateIdentified.
        /// </summary>
        private string m_templatedisplayname ="";
        public string TemplateDisplayName
        {
            get { return m_templatedisplayname;}
            set { m_templatedisplayname = value;}
        }

        private string m_templateidformat = "";
        public string TemplateIdFormat
        {
            get { return m_templateidformat;}
            set { m_templateidformat = value;}
        }

        private string m_templatecountry = "";
        public string TemplateCountry
        {
            get { return m_templatecountry;}
            set { m_templatecountry = value;}
        }

        private string m_templatetype = "";
        public string TemplateType
        {
            get { return m_templatetype;}
            set { m_templatetype = value;}
        }

        private string m_templatesubtype = "";
        public string TemplateSubType
        {
            get { return m_templatesubtype;}
            set { m_templatesubtype = value;}
        }

        private string m_templateidentifier = "";
        public string TemplateIdentifier
        {
            get {return m_templateidentifier;}
            set { m_templateidentifier = value;}
        }

        /// <summary>
        /// The primary left, top, width, height and page are stored as strings, not numbers.
        /// Readers must parse them, and an unset value is "" rather than 0.
        /// </summary>
        private string m_primaryleft = "";
        public string PrimaryLeft
        {
            get { return m_primaryleft;}
            set { m_primaryleft = value;}
        }

        private string m_primarytop = "";
        public string PrimaryTop
        {
            get { return m_primarytop;}
            set { m_primarytop = value;}
        }

        private string m_primarywidth = "";
        public string PrimaryWidth
        {
            get { return m_primarywidth;}
            set { m_primarywidth = value;}
        }

        private string m_primaryheight = "";
        public string PrimaryHeight
        {
            get { return m_primaryheight;}
            set { m_primaryheight = value;}
        }

        private string m_primarypage = "";
        public string PrimaryPage
        {
            get { return m_primarypage;}
            set { m_primarypage = value;}
        }

        private string m_primarytext = "";
        public string PrimaryText
        {
            get { return m_primarytext;}
            set { m_primarytext = value;}
        }

        /// <summary>
        /// The secondary values mirror the primary ones, use the same string storage, and add
        /// SecondaryIdentifier.
        /// </summary>
        private string m_secondaryleft ="";
        public string SecondaryLeft
        {
            get { return m_secondaryleft;}
            set { m_secondaryleft = value;}
        }

        private string m_secondarytop = "";
        public string SecondaryTop
        {
            get { return m_secondarytop;}
            set { m_secondarytop = value;}
        }

        private string m_secondarywidth ="";
        public string SecondaryWidth
        {
            get { return m_secondarywidth;}
            set { m_secondarywidth = value;}
        }

        private string m_secondaryheight = "";
        public string SecondaryHeight
        {
            get { return m_secondaryheight;}
            set { m_secondaryheight = value;}
        }

        private string m_secondarypage = "";
        public string SecondaryPage
        {
            get { return m_secondarypage;}
            set { m_secondarypage = value;}
        }

        private  string m_secondarytext = "";
        public string SecondaryText
        {
            get { return m_secondarytext;}
            set { m_secondarytext = value;}
        }

        private string m_secondaryidentifier = "";
        public string SecondaryIdentifier
        {
            get { return m_secondaryidentifier;}
            set { m_secondaryidentifier = value;}
        }

        private bool m_dataextracted = false;
        public bool DataExtracted
        {
            get { return m_dataextracted;}
            set { m_dataextracted = value;}
        }

        /// <summary>
        /// DataValid is an int starting at 0 rather than a bool, so it can hold more than two
        /// outcomes.
        /// </summary>
        private int m_datavalid = 0;
        public int DataValid
        {
            get { return m_datavalid;}
            set { m_datavalid = value;}
        }

        /// <summary>
        /// ManualCheckNeeded, ManuallyAccepted and Reject are independent flags, and nothing here
        /// stops more than one being true at once.
        /// </summary>
        private bool m_manualcheckneeded = false;
        public bool ManualCheckNeeded
        {
            get { return m_manualcheckneeded;}
            set { m_manualcheckneeded = value;}
        }

        private bool m_manuallyaccepted = false;
        public bool ManuallyAccepted
        {
            get { return m_manuallyaccepted;}
            set { m_manuallyaccepted = value;}
        }

        private bool m_reject = false;
        public bool Reject
        {
            get { return m_reject;}
            set { m_reject = value;}
        }

        /// <summary>
        /// RejectMsg is not cleared when Reject is set back to false.
        /// </summary>
        private string m_rejectmsg = "";
        public string RejectMsg
        {
            get { return m_rejectmsg;}
            set {m_rejectmsg = value;}
        }

        /// <summary>
        /// DBCState is an int starting at 0, the same type that admdbcStates.FindDbcStateEntry(int)
        /// compares against State.
        /// </summary>
        private int m_dbcstate = 0;
        public int DBCState
        {
            get { return m_dbcstate;}
            set { m_dbcstate = value;}
        }

        /// <summary>
        /// Slot starts at 0 and is not range-checked.
        /// </summary>
        private int m_slot = 0;
        public int Slot
        {
            get { return m_slot;}
            set { m_slot = value;}
        }

    }
}

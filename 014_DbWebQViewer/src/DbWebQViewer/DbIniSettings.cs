/*
 * Holds the viewer's email, fax, print, annotation and display options, each with a built-in
 * default, and fills them from name=value text lines. Every option field has a companion flag that
 * turns true once a value is supplied, either through the matching property setter or through a
 * successful parse in GetData. GetData walks the lines, matches each name without regard to case,
 * overwrites the field, and then asks GetDataApplied whether any flag is set. Flags are never
 * cleared, so that answer covers everything supplied since the object was created, not only the
 * latest array.
 */
using System;
using DbArchiveLib;

namespace DbWebQViewer
{
    /// <summary>
    /// A fresh instance reports no settings applied until a setter runs or GetData parses at least
    /// one recognised line. Values and flags survive repeated GetData calls, so each call layers on
    /// top of the previous ones.
    /// </summary>
    public class DbIniSettings
    {
        /// <summary>
        /// Defaults are used until overwritten. For example, email, fax and printing start enabled,
        /// annotation printing starts off, the annotation font size starts at 20 and the open mode
        /// starts as "fitpage".
        /// </summary>
        private bool m_emailenabled = true;
        private bool m_emaillookupenabled = true;
        private string m_emailtype = "client";
        private bool m_emailmultipagetiffs = false;
        private bool m_faxenabled = true;
        private bool m_faxlookupenabled = true;
        private string m_faxtype = "client";
        private bool m_printenabled = true;
        private string m_printimagetype = "client";
        private string m_printimageprinter = "";
        private bool m_annotationheader = true;
        private bool m_annotationsdisplay = true;
        private bool m_annotationsgraphical = true;
        private bool m_annotationsprint = false;
        private int m_annotationsfontsize = 20;
        private bool m_linksenabled = true;
        private bool m_usetifmulti = false;
        private bool m_deletepostemail = true;
        private bool m_deletepostfax = true;
        private bool m_viewduplex = false;
        private bool m_emailtopdf = false;
        private string m_htmlcharset = "default";
        private bool m_oldfaxclient = false;
        private string m_viewopenmode = "fitpage";
        /// <summary>
        /// Each flag pairs with one option field above and records that the option was supplied
        /// rather than left at its default. Flags only move from false to true, because nothing in
        /// the class resets them.
        /// </summary>
        private bool m_bemailenabledset = false;
        private bool m_bemaillookupenabledset = false;
        private bool m_bemailtypeset = false;
        private bool m_bemailmultipagetiffsset = false;
        private bool m_bfaxenabledset = false;
        private bool m_bfaxlookupenabledset = false;
        private bool m_bfaxtypeset = false;
        private bool m_bprintenabledset = false;
        private bool m_bprintimagetypeset = false;
        private bool m_bprintimageprinterset = false;
        private bool m_bannotationheaderset = false;
        private bool m_bannotationsdisplayset = false;
        private bool m_bannotationsgraphicalset = false;
        private bool m_bannotationsprintset = false;
        private bool m_bannotationsfontsizeset = false;
        private bool m_blinksenabledset = false;
        private bool m_busetifmultiset = false;
        private bool m_bdeletepostemailset = false;
        private bool m_bdeletepostfaxset = false;
        private bool m_bviewduplexset = false;
        private bool m_boldfaxclientset = false;
        private bool m_bemailtopdfset = false;
        private bool m_bhtmlcharsetset = false;
        private bool m_bviewopenmodeset = false;

        /// <summary>
        /// Every property follows the same pattern. The setter stores the value and raises the
        /// matching flag, so assigning even the default value makes GetDataApplied return true.
        /// </summary>
        public string ViewOpenMode
        {
            get { return m_viewopenmode; }
            set
            {
                m_viewopenmode = value;
                m_bviewopenmodeset = true;
            }
        }

        public string HTMLCharSet
        {
            get { return m_htmlcharset; }
            set 
            { 
                m_htmlcharset = value;
                m_bhtmlcharsetset = true;
            }
        }

        public bool EmailToPDF
        {
            get { return m_emailtopdf; }
            set
            {
                m_emailtopdf = value;
                m_bemailtopdfset = true;
            }
        }

        public bool OldFaxClient
        {
            get { return m_oldfaxclient; }
            set
            {
                m_oldfaxclient = value;
                m_boldfaxclientset = true;
            }
        }

        public bool ViewDuplex
        {
            get { return m_viewduplex; }
            set
            {
                m_viewduplex = value; 
                m_bviewduplexset = true;
            }
        }
        public bool DeletePostFax
        { 
            get { return m_deletepostfax; }
            set
            {
                m_deletepostfax = value;
                m_bdeletepostfaxset = true;
            }
        }
        public bool DeletePostEmail
        {
            get { return m_deletepostemail; }
            set
            {
                m_deletepostemail = value;
                m_bdeletepostemailset = true;
            }
        }

        public bool UseTifMulti
        {
            get { return m_usetifmulti; }
            set
            {
                m_usetifmulti = value;
                m_busetifmultiset = true;
            }
        }

        public bool LinksEnabled
        {
            get { return m_linksenabled; }
            set 
            {
                m_linksenabled = value;
                m_blinksenabledset = true; 
            }
        }

        public bool EmailEnabled
        {
            get { return m_emailenabled; }
            set
            {
                m_emailenabled = value;
                m_bemailenabledset = true;
            }
        }

        public bool EmailLookupEnabled
        {
            get { return m_emaillookupenabled; }
            set
            {
                m_emaillookupenabled = value;
                m_bemaillookupenabledset = true;
            }
        }

        public string EmailType
        {
            get { return m_emailtype; }
            set
            {
                m_emailtype = value;
                m_bemailtypeset = true;
            }
        }

        public bool EmailMultiPageTiffs
        {
            get { return m_emailmultipagetiffs; }
            set
            {
                m_emailmultipagetiffs = value;
                m_bemailmultipagetiffsset = true;
            }
        }

        public bool FaxEnabled
        {
            get { return m_faxenabled; }
            set
            {
                m_faxenabled = value;
                m_bfaxenabledset = true;
            }
        }

        public bool FaxLookupEnabled
        {
            get { return m_faxlookupenabled; }
            set
            {
                m_faxlookupenabled = value;
                m_bfaxlookupenabledset = true;
            }
        }

        public string FaxType
        {
            get { return m_faxtype; }
            set
            {
                m_faxtype = value;
                m_bfaxtypeset = true;
            }
        }

        public bool PrintEnabled
        {
            get { return m_printenabled; }
            set
            {
                m_printenabled = value;
                m_bprintenabledset = true;
            }
        }

        /// <summary>
        /// Any string is accepted; the client/server values noted in GetData are not checked here
        /// or there.
        /// </summary>
        public string PrintImageType
        {
            get { return m_printimagetype; }
            set
            {
                m_printimagetype = value;
                m_bprintimagetypeset = true;
            }
        }
        public string PrintImagePrinter
        {
            get { return m_printimageprinter; }
            set
            {
                m_printimageprinter = value;
                m_bprintimageprinterset = true;
            }
        }

        public bool AnnotationHeader 
        { 
            get { return m_annotationheader; } 
            set 
            { 
                m_annotationheader = value;
                m_bannotationheaderset = true;
            } 
        }
        public bool AnnotationsDisplay 
        { 
            get { return m_annotationsdisplay; } 
            set 
            { 
                m_annotationsdisplay = value;
                m_bannotationsdisplayset = true;
            } 
        }

        public bool AnnotationsGraphical
        {
            get { return m_annotationsgraphical; }
            set
            {
                m_annotationsgraphical = value;
                m_bannotationsgraphicalset = true;
            }
        }

        public bool AnnotationsPrint
        {
            get { return m_annotationsprint; }
            set
            {
                m_annotationsprint = value;
                m_bannotationsprintset = true;
            }
        }

        /// <summary>
        /// Any int is accepted, including zero or negative sizes; no range check is made.
        /// </summary>
        public int AnnotationsFontSize
        {
            get { return m_annotationsfontsize; }
            set
            {
                m_annotationsfontsize = value;
                m_bannotationsfontsizeset = true;
            }
        }

        /// <summary>
        /// Checks whether any db config setting was applied
        /// </summary>
        public bool GetDataApplied()
        {
            // check if no settings were input, if so, settings do not exist in db so return
            if (!m_bemailenabledset && 
                !m_bemaillookupenabledset && 
                !m_bemailtypeset && 
                !m_bemailmultipagetiffsset &&
                !m_bemailtopdfset &&
                !m_bfaxenabledset && 
                !m_bfaxlookupenabledset && 
                !m_bfaxtypeset && 
                !m_bprintenabledset && 
                !m_bprintimagetypeset && 
                !m_bprintimageprinterset && 
                !m_bannotationheaderset && 
                !m_bannotationsdisplayset && 
                !m_bannotationsgraphicalset &&
                !m_bannotationsprintset &&
                !m_bannotationsfontsizeset &&
                !m_blinksenabledset &&
                !m_busetifmultiset &&
                !m_bdeletepostemailset &&
                !m_bdeletepostfaxset &&
                !m_bviewduplexset &&
                !m_boldfaxclientset &&
                !m_bhtmlcharsetset &&
                !m_bviewopenmodeset) return false;
            // Reached when at least one of the 24 flags is set, whether it was raised by a setter
            // or by an earlier parse.
            return true;
        }

        /// <summary>
        /// Read and parse db ini settings
        /// Example:
        /// EmailEnabled=False
        /// EmailLookupEnabled=True
        /// EmailType=client
        /// FaxEnabled=True
        /// FaxLookupEnabled=False
        /// FaxType=client
        /// PrintEnabled=True
        /// PrintImageType=client
        /// PrintImagePrinter=
        /// AnnotationsDisplay=True
        /// AnnotationGraphical=True
        /// AnnotationsPrint=False
        /// AnnotationsFontSize=20
        /// LinksEnabled=True
        /// TifMulti.dll=False
        /// DeletePostEmail=True
        /// DeletePostFax=True
        /// ViewDuplex=False
        /// EmailToPDF=False
        /// HTMLCharSet=default
        /// OldFaxClient=False
        /// ViewOpenMode=FitPage
        /// 
        /// </summary>
        /// <param name="arrdata">Array data</param>
        /// <returns>True if parsed successfully</returns>
        public bool GetData(string[] arrdata)
        {
            // A null array returns false and leaves every field and flag as it was. An empty array
            // skips the loop, so the result then depends only on flags raised earlier.
            if (arrdata == null) return false;
            // Two-slot buffer shared across iterations. Both slots are reset to null before each
            // split so a line that fails cannot reuse the previous line's name or value.
            string[] arrval = new string[2];
            string strName;
            string strValue;
            foreach (string str in arrdata)
            {
                arrval[0] = null;
                arrval[1] = null;
                // The line is split on '=' by Common.Split into name and value. Lines it rejects
                // are skipped silently and do not cause GetData to fail.
                if (!Common.Split(str, ref arrval[0], ref arrval[1], '=')) continue;
                strName = arrval[0];
                strValue = arrval[1];
                // Names are compared after ToUpper, so "emailenabled" and "EmailEnabled" both
                // match; unrecognised names fall through every branch and are ignored. If a name
                // appears twice, the later line overwrites the earlier one. Boolean entries use
                // bool.TryParse, which accepts "True"/"False" in any letter case, and the flag is
                // raised only when parsing succeeds. The key "TIFMULTI.DLL" feeds UseTifMulti, and
                // "ANNOTATIONGRAPHICAL" (singular) feeds AnnotationsGraphical.
                if (strName.ToUpper() == "EMAILENABLED")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_emailenabled)) m_bemailenabledset = true;
                }
                else if (strName.ToUpper() == "EMAILLOOKUPENABLED")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_emaillookupenabled)) m_bemaillookupenabledset = true;
                }
                else if (strName.ToUpper() == "EMAILTYPE")
                {
                    // valid values: client/server
                    m_emailtype = strValue;
                    // String options are stored verbatim without checking them against
                    // client/server, and the flag is raised whatever the text is.
                    m_bemailtypeset = true;
                }
                else if (strName.ToUpper() == "EMAILTOPDF")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_emailtopdf)) m_bemailtopdfset = true;
                }
                else if (strName.ToUpper() == "FAXENABLED")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_faxenabled)) m_bfaxenabledset = true;
                }
                else if (strName.ToUpper() == "FAXLOOKUPENABLED")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_faxlookupenabled)) m_bfaxlookupenabledset = true;
                }
                else if (strName.ToUpper() == "FAXTYPE")
                {
                    // valid values: client/server
                    m_faxtype = strValue;
                    // Same as EmailType: no value check, and the flag is always raised.
                    m_bfaxtypeset = true;
                }
                else if (strName.ToUpper() == "PRINTENABLED")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_printenabled)) m_bprintenabledset = true;
                }
                else if (strName.ToUpper() == "PRINTIMAGETYPE")
                {
                    // valid values: client/server
                    m_printimagetype = strValue;
                    // Same as EmailType: no value check, and the flag is always raised.
                    m_bprintimagetypeset = true;
                }
                else if (strName.ToUpper() == "PRINTIMAGEPRINTER")
                {
                    // string
                    m_printimageprinter = strValue;
                    // The printer name is stored as given and the flag is raised whatever the text
                    // is.
                    m_bprintimageprinterset = true;
                }
                else if (strName.ToUpper() == "EMAILMULTIPAGETIFFS")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_emailmultipagetiffs)) m_bemailmultipagetiffsset = true;
                }
                else if (strName.ToUpper() == "ANNOTATIONHEADER")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_annotationheader)) m_bannotationheaderset = true;
                }
                else if (strName.ToUpper() == "ANNOTATIONSDISPLAY")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_annotationsdisplay)) m_bannotationsdisplayset = true;
                }
                else if (strName.ToUpper() == "ANNOTATIONGRAPHICAL")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_annotationsgraphical)) m_bannotationsgraphicalset = true;
                }
                else if (strName.ToUpper() == "ANNOTATIONSPRINT")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_annotationsprint)) m_bannotationsprintset = true;
                }
                else if (strName.ToUpper() == "LINKSENABLED")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_linksenabled)) m_blinksenabledset = true;
                }
                else if (strName.ToUpper() == "ANNOTATIONSFONTSIZE")
                {
                    // valid values: int
                    if (int.TryParse(strValue, out m_annotationsfontsize)) m_bannotationsfontsizeset = true;
                }
                else if (strName.ToUpper() == "TIFMULTI.DLL")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_usetifmulti)) m_busetifmultiset = true;
                }
                else if (strName.ToUpper() == "DELETEPOSTEMAIL")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_deletepostemail)) m_bdeletepostemailset = true;
                }
                else if (strName.ToUpper() == "DELETEPOSTFAX")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_deletepostfax)) m_bdeletepostfaxset = true;
                }
                else if (strName.ToUpper() == "VIEWDUPLEX")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_viewduplex)) m_bviewduplexset = true;
                }
                else if (strName.ToUpper() == "OLDFAXCLIENT")
                {
                    // valid values: true/false
                    if (bool.TryParse(strValue, out m_oldfaxclient)) m_boldfaxclientset = true;
                }
                else if (strName.ToUpper() == "HTMLCHARSET")
                {
                    // Stored verbatim, for example "default"; nothing here checks that it names a
                    // real character set.
                    m_htmlcharset = strValue;
                    m_bhtmlcharsetset = true;
                }
                else if (strName.ToUpper() == "VIEWOPENMODE")
                {
                    // Letter case is kept as written, so a line "ViewOpenMode=FitPage" stores
                    // "FitPage", while the untouched default is "fitpage". Callers comparing this
                    // value must allow for both.
                    m_viewopenmode = strValue;
                    m_bviewopenmodeset = true;
                }

            }
            // The result reflects all flags, not only those raised by this array. Fresh object
            // with ["EmailEnabled=False","Foo=1"] gives EmailEnabled false, its flag set, and true
            // returned. Fresh object with ["Foo=1"] leaves every flag false and returns false.
            if (!GetDataApplied()) return false;
            return true;    // success
        }
    }
}

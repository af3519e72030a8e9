/*
 * Prepares and submits one archive deposit to the document server. GetTags first creates one Tag
 * for each field of a document type. Tag files and server lookups then fill in values, matching
 * tags by field name. Validation and lookup turn the tags into a "FieldName:value" text block,
 * send it through DbArchiveIF, read the reply from a temporary file, and store the results in each
 * tag's Status and Options and in Status and StatusMessage. Connection and DocumentType must be
 * set before validating, looking up or depositing. Deposit writes the tags to a tag file and
 * archives either the first entry of Files or a loaded document list.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using ZALBEREN.Globalization;


namespace DbArchiveLib
{
    public class DocumentDeposit
    {
        List<string> m_files;
        List<Tag> m_tags;
        IDocumentType m_DocumentType;
        private int m_BLOBType;
        private int m_status;
        private string m_lasterrormessage;
        private string m_statusmessage = "";
        private int m_connection;
        /// <summary>
        /// When this is non-null, Deposit sends a compound document built from this list instead of
        /// the first entry of Files.
        /// </summary>
        private DListComplete m_documentlist;
        /// <summary>
        /// Static, so every instance shares it. InterpretFieldsStatuses sets it when it writes a
        /// summary status message. It is cleared at the start of field interpretation and when a
        /// lookup status is accepted.
        /// </summary>
        public static bool _resourcemessage = false;
        private int m_deletemode;
        /// <summary>
        /// This tag file is removed by DeleteFiles in modes 1 and 3.
        /// </summary>
        private string m_tagfileinput;

        public DListComplete Documentlist
        {
            get { return m_documentlist; }
            set { m_documentlist = value; }
        }
        public string Tagfileinput
        {
            get { return m_tagfileinput; }
            set { m_tagfileinput = value; }
        }

        public int Deletemode
        {
            get { return m_deletemode; }
            set { m_deletemode = value; }
        }
        public int Connection
        {
            get { return m_connection; }
            set { m_connection = value; }
        }

        public string LastErrorMessage
        {
            get { return m_lasterrormessage; }
            set { m_lasterrormessage = value; }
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
        /// <summary>
        /// The connection stays 0 and the document list stays null until callers set them. A
        /// BLOBType of 0 makes Deposit derive the type from the file extension.
        /// </summary>
        public DocumentDeposit()
        {
            m_files = new List<string>();
            m_tags = new List<Tag>();
            m_DocumentType = null;

            m_lasterrormessage = "";
        }
        /// <summary>
        /// This is the BLob type to associate with the document, it should correspond to typical image file types such as tiff, jfif, pdf, doc and so on
        /// </summary>
        public int BLOBType
        {
            get { return m_BLOBType; }
            set { m_BLOBType = value; }
        }
        /// <summary>
        /// This is a list of the filenames are to be archived into the document.
        /// </summary>
        public List<string> Files
        {
            get { return m_files; }
            set { m_files = value; }
        }

        /// <summary>
        /// This stores the tags to be associated with the document.
        /// </summary>
        public List<Tag> Tags
        {
            get { return m_tags; }
            set { m_tags = value; }
        }

        /// <summary>
        /// This is the document type to be associated with the document to be archived.
        /// </summary>
        public IDocumentType DocumentType
        {
            get { return m_DocumentType; }
            set { m_DocumentType = value; }
        }

        /// <summary>
        /// This builds the tag list of field info structures based on available fields in the document type.
        /// </summary>
        /// <param name="doctype">This is a document type that is currently available on the local machine, this info could be fetched from a server logon.</param>
        public void GetTags(DocumentType doctype)
        {
            // A null document type leaves any existing tags untouched.
            if (doctype == null) return;		// Invalid doctype
            // Tags from a previous document type are dropped. Each field then gets exactly one
            // Tag, with its Field set and no value yet.
            m_tags.Clear();
            
            Tag tag;

            foreach(Field field in doctype.Fields)
            {
                tag = new Tag();
                tag.Field = field;
                m_tags.Add(tag);
            }
        }

        /// <summary>
        /// Tag values are only applied to tags that GetTags already created. On a read failure the
        /// tags are unchanged, the error text is kept in LastErrorMessage, and false is returned.
        /// </summary>
        public bool SetTagsFromFile(String filename)
        {
            string strerr = null;
            TagContainer container = new TagContainer();
            if (filename == null)
            {
                m_lasterrormessage = MessageFactory.GetString("EmptyTagFile", "Empty tag file name specified");
                return false;
            }
            if (!container.Read(filename, ref strerr))
            {
                m_lasterrormessage = MessageFactory.GetString("ErrorReadingTagFile", "Error reading tag file, ") + ", " + strerr;
                return false;
            }
            SetTags(container);
            return true;
        }

        public void SetTags(TagContainer tagcontainer)
        {
            foreach (Tag tag in tagcontainer.Tags)
            {
                // SetTag ignores names that match no existing tag, so entries in the container for
                // fields outside the document type are dropped silently.
                SetTag(tag.Name, tag.Value);
            }
        }

        /// <summary>
        /// Only tags whose value is exactly the empty string are filled; null values are left
        /// alone. ARCH_USER receives the given user. ARCH_DATE receives today's date as two-digit
        /// day, two-digit month and four-digit year separated by slashes.
        /// </summary>
        public void SetDefaultValues(string user)
        {
            if (m_tags == null) return;

            foreach (Tag tag in m_tags)
            {
                if (tag.Value !=null && tag.Value == "")
                {
                    if (tag.Field.Name.ToUpper() == "ARCH_USER")
                    {
                        tag.Value = user;
                    }
                    if (tag.Field.Name.ToUpper() == "ARCH_DATE")
                    {
                        tag.Value = DateTime.Today.ToString("dd/MM/yyyy");
                    }
                }
            }

        }
        /// <summary>
        /// The lookup goes through FindTag, so the name is compared case-insensitively against the
        /// field name.
        /// </summary>
        public void SetTag(string name, string value)
        {
            Tag tag = FindTag(name);
            if (tag != null)
            {
                tag.Value= value;
            }		
            
        }
        /// <summary>
        /// Validates the data entered for a document type.
        /// </summary>
        /// <returns>True if the data is found to be valid, False otherwise.</returns>
        public bool ValidateData()
        {
            // DocumentType must be set first, because its handle is read here.
            return ValidateData(m_connection, m_DocumentType.hDocType);
        }

        /// <summary>
        /// The request text is the document type's string form, a newline, and then the tag block
        /// built by TagListToTagBlockString.
        /// </summary>
        public bool ValidateData(int connection, int hdoctype)
        {
            int nRet = 0;

            // This is the string representing a tag file info.
            string strvalidatein = m_DocumentType + "\n" + TagListToTagBlockString();
            string strvalidateout;

            // When the Permissions bit with value 4 is clear, server validation is skipped and the
            // data counts as valid.
            if (!Convert.ToBoolean(m_DocumentType.Permissions & 4))
            {
                return true;
            }

            // Lookup data should come from Database type
			String strlookupfile = FileHandler.GetTempFileName("validate", ".tag", "DbDeposit");
			
            // GetTempFileName returns null only when the temporary folder could not be created.
            if (strlookupfile == null)
            {
                m_lasterrormessage = MessageFactory.GetString("ArchiveValidationFailed",
                    "DbArchive validation has failed, unable to create lookup folder");
                return false;
            }
            
            // The server writes its reply into the temporary file. A negative return counts as
            // failure.
            nRet = DbArchiveIF.DbCSServerValidate(connection, strlookupfile, strvalidatein,0);
            if (nRet < 0)
            {
                m_lasterrormessage = MessageFactory.GetString("ValidateDataProcessFailed",
                    "server validate data process has failed");
                return false;
            }

            // A null result means the file was missing or unreadable, and that helper has already
            // set LastErrorMessage.
            strvalidateout = GetLookupResultsFromFile(strlookupfile);
            if (strvalidateout == null)
            {
                return false;
            }

            // The reply must contain a VALID line. Its status and message are copied into Status
            // and StatusMessage.
            string[] vdn_vdndata = strvalidateout.Split('\n');
            if (!InterpretLookupStatus(vdn_vdndata))
            {
                m_lasterrormessage=MessageFactory.GetString("AttainValidationStatus","Unable to attain validation status.");
                return false;
            }

            return true;
        }

        public int ValidateTagDataFormat()
        {
            // This only checks format and required data on the client, using the document type
            // handle; no server round trip is made.
            return ValidateTagDataFormat(m_DocumentType.hDocType);
        }
        // Has the data passed required data and conforms to field length and types only
        public int ValidateTagDataFormat(int hdoctype)
        {
            int nRet = 0;

            // This is the string representing a tag file info.
            string strvalidatein = m_DocumentType + "\n" + TagListToTagBlockString();
            // The native call writes its reply into this 4000-character buffer and returns the
            // number of characters written.
            StringBuilder strvalidateout = new StringBuilder(4000);

            try
            {
                // If the extended call throws for any reason, the plain client validation call is
                // used instead.
                nRet = DbArchiveIF.DbCSClientValidateEx(hdoctype, strvalidateout, strvalidatein,0,1);
            }
            catch
            {
                nRet = DbArchiveIF.DbCSClientValidate(hdoctype, strvalidateout, strvalidatein);
            }
            // -1 is kept separate from the -10 and -20 codes that InterpretFieldsStatuses returns.
            if (nRet < 0)
            {
                return -1;
            }
            
                        // Only the first nRet characters of the buffer are reply text.
                        string valid = strvalidateout.ToString().Substring(0, nRet);
            
                        string[] vdn_vdndata = valid.Split('\n');
            
                        // Each tag's Status is updated here. The result is 0, -10 when no tag has
                        // a value, or -20 when the reply named at least one field.
                        return InterpretFieldsStatuses(vdn_vdndata);

        }

        /// <summary>
        /// Status starts at 1. Only the -10 case ends early, returning true without a lookup. The
        /// codes -20 and -1 still go on to the server lookup. If the lookup fails, Status becomes 0
        /// and StatusMessage copies the last error.
        /// </summary>
        public bool ExexcuteQueryTransaction()
        {
            int nRet= 0;
            
            

            m_status=1; // success
            m_statusmessage = "";
            
            bool success = false;

            nRet = ValidateTagDataFormat();
            
            // no tag values applied so exit
            if (nRet == -10)
            {
                return true;
            }
            

            success = LookupData();
            if (!success)
            {
                m_status = 0;
                m_statusmessage = m_lasterrormessage;
            }
            return success;
            
        }


        private bool LookupData()
        {
            return LookupData(m_connection, m_DocumentType.hDocType);
        }

        /// <summary>
        /// Sends the tag block to the server with lookup command 5. The reply file may hold value
        /// lines, then a form feed, then status lines.
        /// </summary>
        private bool LookupData(int connection, int hdoctype)
        {
            int nRet = 0;

            // This is the string representing a tag file info.
            string strvalidatein = m_DocumentType + "\n" + TagListToTagBlockString();
            string strlookupout = null;
            string strvdnlookupout = null;

            int idx;

            // Lookup data should come from Database type
			String strlookupfile = FileHandler.GetTempFileName("lookup",".tag","DbDeposit");
			
			if (strlookupfile==null) 
			{
				m_lasterrormessage=MessageFactory.GetString("LookupFailed",
                    "DbArchive lookup has failed, unable to create lookup folder");
				return false;
			}
            
            m_lasterrormessage = "";

            // A negative return means the server-side lookup failed, and no reply file is read.
            nRet = DbArchiveIF.DbCSLookup(connection, strlookupfile, strvalidatein, 5);
            if (nRet < 0)
            {
                m_lasterrormessage=MessageFactory.GetString("ServerLookupFailed",
                    "server lookup process has failed");
                return false;
            }

			string mesg = GetLookupResultsFromFile(strlookupfile);

			if(mesg==null) return false;

			// Trace with the reply "A:x\n\fVALID:1": idx is 4, so the value part is "A:x" and the
			// status part is "VALID:1". With no form feed (idx -1), the whole reply is treated as
			// values. With the form feed first (idx 0), it is all status.
			idx= mesg.IndexOf("\f");

			if(idx==0)
				strvdnlookupout = mesg.Substring(1).TrimStart(null);
			else if(idx>0 && idx<mesg.Length)
			{
				strlookupout=mesg.Substring(0,idx-1);
				strvdnlookupout=mesg.Substring(idx+1,mesg.Length-(idx+1)).TrimStart(null);
			}
			else
				strlookupout=mesg;

			// Value lines are applied straight to the tags, and nothing is checked for them.
			if(strlookupout!=null) 
			{
				string[] lookup_linedata = strlookupout.Split('\n');
				InterpretLookupValues(lookup_linedata);
			}

			// A status part without a VALID line makes the lookup fail, even though tag values may
			// already have been changed above.
			if(strvdnlookupout!=null) 
			{
				string[] vdn_vdndata = strvdnlookupout.Split('\n');

				if(!InterpretLookupStatus(vdn_vdndata))
				{
					m_lasterrormessage=MessageFactory.GetString("LookupStatus","Unable to attain lookup status.");
					return false;
				}
			}
            return true;
        }

		/// <summary>
		/// Each byte becomes one char with the same code, so bytes 0 to 255 map to U+0000 to
		/// U+00FF. No multi-byte decoding is done here.
		/// </summary>
		private static string ByteArrayToString(byte[] characters) 
		{
			StringBuilder sb = new StringBuilder();

			for(int i = 0 ; i<characters.Length;i++)
			{
				sb.Append((char)characters[i]);
			}
			return sb.ToString();
		}

		/// <summary>
		/// Returns null when the file is missing or cannot be read, with LastErrorMessage set in
		/// both cases.
		/// </summary>
		private string GetLookupResultsFromFile(String filename)
		{
			if (!File.Exists(filename)) 
			{
				m_lasterrormessage=MessageFactory.GetString("LookupDoesNotExist",
					"lookup file does not exist");
				return null;
			}
			try
			{
				return ByteArrayToString(File.ReadAllBytes(filename));
			}
			catch (Exception ex)
			{
				m_lasterrormessage = ex.Message;
				return null;
			}
		}

        /// <summary>
        /// Collects every "label:value" line under its matching tag, taking the value from after
        /// the first colon. Lines with no colon, a colon in first position, or a label that matches
        /// no tag are skipped.
        /// </summary>
        private void InterpretLookupValues(string[] vdndata)
        {
            Dictionary<string,List<string>> values=new Dictionary<string,List<string>>();

            if (vdndata == null) return;

            foreach (string s in vdndata)
            {
                string label="";
                string strvalue="";

                string line = s.TrimEnd(null);

                int pos = line.IndexOf(':');
                if (pos > 0)
                {
                    label = line.Substring(0, pos);
                    strvalue = line.Substring(pos + 1);
                    Tag tag = FindTag(label);
                    if (tag != null)
                    {
                        // A label that repeats adds to the existing list, so several results for
                        // one field are kept in reply order.
                        if(values.ContainsKey(tag.Name))
                        {
                            List<string> valuelist = new List<string>();
                            valuelist = values[tag.Name];
                            valuelist.Add(strvalue);
                        }
                        else
                        {
                            List<string> valuelist = new List<string>();
                            valuelist.Add(strvalue);
                            values.Add(tag.Name, valuelist);
                        }
                    }
                }
            }

            foreach (Tag tag in m_tags)
            {
                if(values.ContainsKey(tag.Name))
                {
                    // Options are only reset for tags that appeared in the reply. All other tags
                    // keep their earlier values and options.
                    tag.Options.Clear();
                    List<string> valuelist= values[tag.Name];
                    // String-list fields (type 15) arrive UTF-8 encoded and are decoded before
                    // use.
                    if(tag.Field.Type == 15)
                    {
                        for(int j=0;j<valuelist.Count;j++)
                        {
                            valuelist[j]=SyriRia.DbLoginIf.DeUTF8(valuelist[j]);
                        }
                    }
                    // The value becomes the first tab-separated column of the first result. For
                    // results "12\tRed" and "13\tBlue", Value is "12" and Options receives
                    // ["12","Red"] and ["13","Blue"]. With a single result, Options stays empty.
                    tag.Value = valuelist[0]; 
                    string[] data = valuelist[0].Split('\t');
                    tag.Value = data[0];

                    if (valuelist.Count > 1)
                    {
                        foreach(string aalist in valuelist)
                        {
                            string[] lvdata = aalist.Split('\t');
                            tag.Options.Add(lvdata);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Status and StatusMessage are reset to 0 and empty first, so a reply with no VALID line
        /// leaves Status at 0.
        /// </summary>
        private bool InterpretLookupStatus(string[] vdndata)
        {
            int nStatus = 0;
            string strmessage = "";

            m_status = nStatus;
            m_statusmessage = strmessage;

            if (GetLookupStatusResult(vdndata, "VALID", ref nStatus, ref strmessage))
            {
                m_status = nStatus;
                m_statusmessage = strmessage;
                _resourcemessage = false;
                return true;
            }
            return false;
        }

        /// <summary>
        /// A reply line labelled with a tag's field name marks that field as failed (Status 2).
        /// Fields not named get Status 1. The no-values check comes before the failure check, so
        /// -10 wins even when some fields failed.
        /// </summary>
        private int InterpretFieldsStatuses(string[] vdndata)
        {
            int nStatus = 0;
            string strmessage = "";
            bool bnoValDataFound = true;
            bool validated= false;

            _resourcemessage = false;

            foreach (Tag tag in m_tags)
            {
                nStatus = 0;
                strmessage = "";
                tag.Status = nStatus;
                tag.StatusMessage = "";

                // Any tag with a non-empty value shows that the user has entered data.
                if (tag.Value != null && tag.Value != "")
                {
                    bnoValDataFound = false;
                }

                if (GetLookupStatusResult(vdndata, tag.Field.Name, ref nStatus, ref strmessage))
                {
                    tag.Status = 2; // fail status
                    // The server's exact English text for a missing required field is replaced by
                    // its localized version. Any other message is kept as it is.
                    if (strmessage != null && strmessage == "Required but not present")
                    {
                        strmessage = MessageFactory.GetString("RequiredPresent", "Required but not present");
                        tag.StatusMessage = strmessage;
                    }
                    else
                    {
                        tag.StatusMessage = strmessage;
                    }
                    // If any fields fail valuildation the decision is no good
                    validated = true;
                    // Skips the line below so that a failed tag keeps Status 2.
                    continue;
                }
                 
                tag.Status = 1;		// valid status

            }

            if (bnoValDataFound)
            {
                _resourcemessage = true;
                m_statusmessage = MessageFactory.GetString("NoTagValues", "No tag values have been applied");
                m_status = 0;
                return -10;
            }

            if (validated == true)
            {
                _resourcemessage = true;
                m_statusmessage = MessageFactory.GetString("FieldFailedValidation", "One or more fields have failed validation");
                m_status = 0;
                return -20;
            }        


            return 0;
        }

        /// <summary>
        /// Returns true for the first line whose label matches case-insensitively and whose value
        /// is not empty.
        /// </summary>
        private bool GetLookupValueResult(string[] data, string label, ref string strvalue)
        {
            foreach (string s in data)
            {
                string strlabel = null;
                String line = s.TrimEnd(null);

                if (Common.Split(line, ref strlabel, ref strvalue, ':'))
                {
                    if (strlabel.ToUpper() == label.ToUpper())
                    {
                        if (!string.IsNullOrEmpty(strvalue))
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Finds the first line whose label matches case-insensitively and has a non-empty
        /// remainder, then splits that remainder again on ':' into status and message. If the
        /// second split fails, the whole remainder is taken as the status. A numeric status sets
        /// nstatus, plus strmessage when a message exists. A non-numeric one, such as "abc", goes
        /// into strmessage and leaves nstatus unchanged. Either way true is returned.
        /// </summary>
        private bool GetLookupStatusResult(string[] data, string label, ref int nstatus, ref string strmessage)
        {
            int nretstatus=0;

            foreach (string s in data)
            {
                String strlabel = null;
                String strlookup = null;

                string line = s.TrimEnd(null);
                if (Common.Split(line, ref strlabel, ref strlookup, ':'))
                {
                    if (strlabel.ToUpper() == label.ToUpper())
                    {
                        if (!string.IsNullOrEmpty(strlookup))
                        {
                            String stat = null;
                            String mess = null;

                            bool status = Common.Split(strlookup, ref stat, ref mess, ':');
                            if(!status)
                            {
                                stat = strlookup;
                            }

                            if (Int32.TryParse(stat, out nretstatus))
                            {
                                nstatus = nretstatus;
                                if (mess != null)
                                {
                                    strmessage = mess;
                                }
                            }
                            else
                            {
                                strmessage = stat;
                            }

                            return true;
                        }
                    }
                }
            }
            return false;
        }

        #region local_methods

        /// <summary>
        /// Writes one "FieldName:value" line for each tag, in list order, and trims trailing
        /// whitespace at the end. For example, TITLE=Report and ID=7 give "TITLE:Report\nID:7".
        /// </summary>
        private string TagListToTagBlockString()
        {
            string strret = "";
            int i = 0;

            foreach (Tag tag in m_tags)
            {
                // String-list values are encoded here, which mirrors the decoding in
                // InterpretLookupValues.
                if (tag.Field.Type == 15)	// it is a string list should have UTF-8 indications
                {	
                    strret = strret + tag.Field.Name + ":" + SyriRia.DbLoginIf.ToUTF8(tag.Value);
                }
                else
                {
                    strret = strret + tag.Field.Name + ":" + tag.Value;
                }
                strret += "\n";
                i++;
            }
            strret = strret.TrimEnd(null);
            return strret;
        }

        /// <summary>
        /// FindTag
        /// 
        /// A search function to make a decision if the tag exists.
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public Tag FindTag(string name)
        {
            // Compares field names case-insensitively and returns the first match in list order,
            // or null when nothing matches.
            List<Tag> tags = m_tags.FindAll(
                delegate(Tag tagtest) { return tagtest.Field.Name.ToUpper() == name.ToUpper(); }
            );
            if (tags.Count == 0)
            {
                return null;
            }
            return tags[0];
        }

        /// <summary>
        /// FindTag
        /// 
        /// A search function to make a decision if the tag exists.
        /// </summary>
        /// <param name="position"></param>
        public Tag FindTag(int position)
        {
            // Matches on the field's position and returns the first tag found in list order.
            List<Tag> tags = m_tags.FindAll(
                delegate(Tag tagtest) { return tagtest.Field.Position == position; }
            );
            if (tags.Count == 0)
            {
                return null;
            }
            return tags[0];
        }

        /// <summary>
        /// Asks the server for the blob type registered for an extension; 0 means none is
        /// registered. ".TIF" tries ".TIFF" first and ".JPG" tries ".JFIF" first. Each falls back
        /// to the extension exactly as it was given, such as ".tif".
        /// </summary>
        private int DeriveBlobTypeFromName(string strextn)
        {
            StringBuilder defaultvalue = new StringBuilder(1024);
            int nBlobType=0;

            if (strextn.ToUpper() == ".TIF")
            {
                nBlobType = DbArchiveIF.DbCSGetBLOBTypeFromName(m_connection, ".TIFF", defaultvalue);
                // if no results, then try tif
                if (nBlobType == 0)
                {
                    nBlobType =  DbArchiveIF.DbCSGetBLOBTypeFromName(m_connection, strextn, defaultvalue);
                }
                
            }
            else if (strextn.ToUpper() == ".JPG")
            {

                nBlobType = DbArchiveIF.DbCSGetBLOBTypeFromName(m_connection, ".JFIF", defaultvalue);
                // if no results, then try jpg
                if (nBlobType == 0)
                {
                    nBlobType =  DbArchiveIF.DbCSGetBLOBTypeFromName(m_connection, strextn, defaultvalue);
                }
            }
            else
            {
                nBlobType = DbArchiveIF.DbCSGetBLOBTypeFromName(m_connection, strextn, defaultvalue);
            }

            return nBlobType;
        }

        /// <summary>
        /// Deposit
        /// </summary>
        /// <param name="strsource"></param>
        /// <returns>0 success, n failure</returns>
        public int Deposit(string strsource, bool  blogtoarchive)
        {
            string strext="";
			string strtagfile="";
			string strfilename="";
			string strbasename="";

            int nindex;

            int nRetCode = 0;
            int blobtype=m_BLOBType;
            int pagenumber=0;


            if (m_files.Count == 0)
            {
                m_lasterrormessage=MessageFactory.GetString("NoFileDeposit",
                    "No files have been specified for the deposit.");

                LogDbDeposit.Write(m_lasterrormessage, 14, 2);
				if (blogtoarchive)
				{
					DbArchiveIF.DbCSFELogMessage(m_connection, strsource, m_lasterrormessage);
				}
                return -1;	// no file to deposit
            }
			
			// Only the first entry of Files is checked and used for a single-document deposit.
			strfilename = m_files[0];

            if (strfilename ==null || strfilename =="")
            {
                m_lasterrormessage=MessageFactory.GetString("InvalidFileReference",
                    "Invalid file reference for deposit file.");

                LogDbDeposit.Write(m_lasterrormessage, 15, 2);
				if (blogtoarchive)
				{
					DbArchiveIF.DbCSFELogMessage(m_connection, strsource, m_lasterrormessage);
				}
                return -2;
            }


			string fname=null;

            // Splits at the last backslash and then the last dot. For example,
            // "C:\\in\\scan.p1.tif" gives the base "scan.p1" and the extension ".tif".
            nindex = strfilename.LastIndexOf("\\");
            if (nindex >= 0)
            {
                   fname = strfilename.Substring(nindex+1, strfilename.Length - (nindex+1));
            }
			else
			{
				fname=strfilename;
			}

			nindex=fname.LastIndexOf(".");
			if(nindex>=0)
			{
				strbasename=fname.Substring(0,nindex);
				strext="."+fname.Substring(nindex+1, (fname.Length - (nindex+1)));
			}
			else
			{
				strbasename=fname;
			}

			// A name such as ".tif" has an empty base and is rejected with -2.
			if(strbasename=="")
			{
                m_lasterrormessage=MessageFactory.GetString("InvalidFileReference",
                    "Invalid file reference for deposit file.");

                LogDbDeposit.Write(m_lasterrormessage, 16, 2);
				if (blogtoarchive)
				{
					DbArchiveIF.DbCSFELogMessage(m_connection, strsource, m_lasterrormessage);
				}
                return -2;
			}

            // The extension is only required when no blob type was set in advance.
            if (blobtype == 0)	// deriver Blob type from filename
            {
                if (strext == "")
                {
                    m_lasterrormessage=MessageFactory.GetString("InvalidFileExtension",
                        "Invalid file extension for deposit file.");

                    LogDbDeposit.Write(m_lasterrormessage, 17, 2);
					if (blogtoarchive)
					{
						DbArchiveIF.DbCSFELogMessage(m_connection, strsource, m_lasterrormessage);
					}
                    return -2;
                }
                blobtype = DeriveBlobTypeFromName(strext);
                if (blobtype == 0)
                {
                    m_lasterrormessage=MessageFactory.GetString("FileTypeNotRegistered",
                        "File type has not been registered in DbArchive Blob type manager");

                    LogDbDeposit.Write(m_lasterrormessage, 18, 2);
					if (blogtoarchive)
					{
						DbArchiveIF.DbCSFELogMessage(m_connection, strsource, m_lasterrormessage);
					}
                    return -3;
                }
            }
            // The tag file has the fixed name deposit.tag in the DbDeposit folder under the temp
            // path.
            strtagfile = FileHandler.GetTempFileName("deposit",".tag","DbDeposit");

            if(strtagfile==null)
            {
                    m_lasterrormessage = MessageFactory.GetString("CreateTagStorageFile",
                        "DbArchive document deposit has failed, unable to create tag storage folder");

                    LogDbDeposit.Write(m_lasterrormessage, 19, 2);
					if (blogtoarchive)
					{
						DbArchiveIF.DbCSFELogMessage(m_connection, strsource, m_lasterrormessage);
					}
                    return -4;
            }
            // Even a document-list deposit requires the first entry of Files to exist, and that
            // entry comes from the list's images.
            if (!File.Exists(strfilename))
            {
                m_lasterrormessage = MessageFactory.GetString("FileDepositDoesNotExist",
                    "DbArchive document deposit has failed, file to deposit does not exist");

                LogDbDeposit.Write(m_lasterrormessage, 22, 2);
				if (blogtoarchive)
				{
					DbArchiveIF.DbCSFELogMessage(m_connection, strsource, m_lasterrormessage);
				}
                return -8;
            }
			// Here we have a list of filenames and the tags

            TagContainer container = new TagContainer(m_DocumentType.Name, m_tags);

            string strerr = null;
            // On a write failure only the container's error text is logged; LastErrorMessage is
            // not changed.
            if (!container.Write(strtagfile, ref strerr))
            {
                LogDbDeposit.Write(strerr, 20, 2);
				if (blogtoarchive)
				{
					DbArchiveIF.DbCSFELogMessage(m_connection, strsource, strerr);
				}
                return -5;
            }
			// Here is the tag file to be deposited

			if(m_documentlist!=null) 
			{
				LogDbDeposit.Write("About to deposit document list", 101, 4);
                // Any non-zero result from the compound deposit becomes -6, and the native code is
                // kept in LastErrorMessage.
                nRetCode = AddDocumentList(strtagfile, blobtype, strsource);
				if(nRetCode!=0)
				return -6;
			}
			else
			{
                LogDbDeposit.Write("About to deposit single page entry", 101, 4);
				// Archives the single file with the tag file. pagenumber receives a value from the
				// call but is not used afterwards.
				nRetCode =DbArchiveIF.UniversalAddSingleDocument(m_connection, strtagfile, strfilename, "", blobtype, strsource, ref pagenumber);
				if (nRetCode!=0)
				{
					String strerror = MessageFactory.GetString("DepositFailed","DbArchive document deposit has failed, error "+nRetCode);
					m_lasterrormessage = MessageFactory.GetString("CantArchiveDocument",
										"Unable to successfully archive document"+"\n"+
										"Contact system administrator to resolve deposit failure"+"\n"+
										"DbArchive returned error code "+nRetCode);
					LogDbDeposit.Write(strerror, 21, 2);
					return -6;
				}
			}
			return 0;
        }

		/// <summary>
		/// Joins the list's pages with newlines and archives them as one compound document. The
		/// native return code is passed back unchanged, with 0 meaning success, or -100 when the
		/// list yields no contents.
		/// </summary>
		public int AddDocumentList(String strtagfilename, int blobtype, String strsource)
		{
			int pagenumber=0;
			int nRetCode;
			string strimageslist = null;


			// Transfer to tag file..

			strimageslist= m_documentlist.GetContents("\n");
	
			if (strimageslist == null)
			{
				m_lasterrormessage=MessageFactory.GetString("IncorrectFileList","Incorrect document list");
				return -100;
			}

			nRetCode = DbArchiveIF.UniversalAddCompoundDocument(m_connection, strtagfilename, strimageslist, "", blobtype, strsource, ref pagenumber);

			if (nRetCode!=0)
			{
				m_lasterrormessage = MessageFactory.GetString("CantArchiveDocument",
													"Unable to successfully archive document"+"\n"+
													"Contact system administrator to resolve deposit failure"+"\n"+
													"DbArchive returned error code "+nRetCode);
                LogDbDeposit.Write(m_lasterrormessage, 21, 2);
			}
			return nRetCode;
		}



        #endregion

        /// <summary>
        /// Modes 2 and 3 delete the content files. Modes 1 and 3 delete the input tag file. Any
        /// other value deletes nothing.
        /// </summary>
        public void DeleteFiles(int deletemode)
        {
            if (deletemode == 2 || deletemode == 3)
            {
                // A loaded document list deletes its own files. Otherwise each path in Files is
                // removed.
                if (m_documentlist != null)
                {
                    m_documentlist.DeleteFiles();
                }
                else
                {
                    foreach (String fname in m_files)
                    {
                        FileHandler.DeleteFile(fname);
                    }
                }
            }
            if (deletemode == 1 || deletemode == 3)
            {
                // A null or missing tag file path is no error, because DeleteFile returns true
                // when File.Exists is false.
                FileHandler.DeleteFile(m_tagfileinput);
            }
        }

        /// <summary>
        /// Copies the entries into the existing list, so later changes to the caller's list have no
        /// effect here.
        /// </summary>
        public void SetDepositContent(List<String> files)
        {
            m_files.Clear();
            foreach (String s in files)
            {
                m_files.Add(s);
            }

        }
		/// <summary>
		/// The new list is assigned before loading and stays assigned when either check fails.
		/// Returns -1 when loading fails, with err set by LoadPages, or -2 when container files are
		/// missing. On success, Files is replaced with the list's images.
		/// </summary>
		public int SetDocumentList(String filename, ref String err)
		{
			m_files.Clear();
			m_documentlist = new DListComplete();
			if (!m_documentlist.LoadPages(filename, ref err))
			{
				return -1;
			}
			if (!m_documentlist.FilesExist())
			{
				err="DL process, missing container files";
				return -2;
				
			}
			
			m_files = m_documentlist.GetImages();

			return 0;
		}

		/// <summary>
		/// Removing the list sends later deposits back down the single-file path. Files is not
		/// changed.
		/// </summary>
		public void ClearDocumentList()
		{
			if(m_documentlist==null) return;
			m_documentlist.Pages.Clear();
			m_documentlist=null;
		}

    }
}

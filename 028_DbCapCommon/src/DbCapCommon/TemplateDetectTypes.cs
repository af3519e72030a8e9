/*
 * Loads and saves a sectioned text configuration that holds a main section of global settings and
 * a list of template detection types. Read calls ReadFileSettings, which groups the file's trimmed
 * lines under upper-cased section headers in m_tpldtfilesections. ExtractRoot,
 * ExtractTemplateDetectTypes and ExtractFloatingTemplateDetectType then parse that map into
 * m_validate, the discard list and the type list. Write produces the same layout from memory: a
 * version line, a [Main] section, then one [TypeN] section per type. Each entry is a "Name:value"
 * line split at the first colon, so values may contain colons, and names are matched without
 * regard to case.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Windows.Forms;

namespace DbCapCommon
{
    public class TemplateDetectTypes
    {
        /// <summary>
        /// Maps each upper-cased section header, brackets included (e.g. "[TYPE2]"), to that
        /// section's non-blank trimmed lines. ReadFileSettings rebuilds it on every call, and only
        /// the Extract methods read it.
        /// </summary>
        private Dictionary<string, List<string>> m_tpldtfilesections = new Dictionary<string, List<string>>();

        /// <summary>
        /// Stays 1 unless a Validate line parses as an integer.
        /// </summary>
        private int m_validate = 1;
        /// <summary>
        /// Returns the live list, so callers that add or remove entries change what Write saves and
        /// what FindDetectType searches.
        /// </summary>
        public List<TemplateDetectType> TemplateDetecTypes
        {
            get { return m_templatedetecttypes; }
            set { m_templatedetecttypes = value; }
        }

        /// <summary>
        /// Filled from Discard1..DiscardN on read. Only a DiscardCount line clears it, so a main
        /// section without one keeps earlier entries.
        /// </summary>
        private List<string> m_discardindentifiers = new List<string>();
        public List<string> DiscardIndentifiers 
        { 
            get {return m_discardindentifiers;}
            set { m_discardindentifiers = value; }
        }

        private List<TemplateDetectType> m_templatedetecttypes = new List<TemplateDetectType>();
        public int Validate 
        { 
            get { return m_validate; }
            set { m_validate = value; }
         }
        /// <summary>
        /// Emits one type's lines in a form PopulateTemplateDetectType reads back.
        /// FloatingDistanceConst is written under the name DistanceConst, which is the name the
        /// reader looks for.
        /// </summary>
        private void WriteTemplateDetectType(StreamWriter sw, TemplateDetectType objtemplatedetecttype)
        {


            sw.WriteLine("Format:" + objtemplatedetecttype.Format);
            sw.WriteLine("DisplayName:" + objtemplatedetecttype.DisplayName);
            // Locate is written only when nonzero. When the line is absent, the reader leaves
            // Locate at whatever a new TemplateDetectType holds.
            if (objtemplatedetecttype.Locate != 0) sw.WriteLine("Locate:" + objtemplatedetecttype.Locate);
            sw.WriteLine("DistanceConst:" + objtemplatedetecttype.FloatingDistanceConst);
            // Country is left out for the floating type "256" and for REG formats, compared
            // without regard to case.
            if (objtemplatedetecttype.TemplateType != "256"
                && objtemplatedetecttype.Format.ToUpper() != "REG")
                sw.WriteLine("Country:" + objtemplatedetecttype.Country);
            // The length, delimiter and space settings are written only for the ##CUSTOM##
            // country, compared without regard to case.
            if (objtemplatedetecttype.Country.ToUpper() == "##CUSTOM##")
            {
                // MinLength comes before MaxLength so that on read the MaxLength clamp compares
                // against the minimum already loaded.
                sw.WriteLine("MinLength:" + objtemplatedetecttype.MinDigits);
                sw.WriteLine("MaxLength:" + objtemplatedetecttype.MaxDigits);
                if (!string.IsNullOrEmpty(objtemplatedetecttype.DelimsAllowed)) sw.WriteLine("DelimitersAllowed:" + objtemplatedetecttype.DelimsAllowed);
                // The bool is written as "True" or "False", and the reader sets the flag for "1"
                // or for "true" in any case.
                sw.WriteLine("SuppressSpaces:" + objtemplatedetecttype.SpacesAllowed);
            }
            if (!string.IsNullOrEmpty(objtemplatedetecttype.CountryFormat)) sw.WriteLine("CountryFormat:" + objtemplatedetecttype.CountryFormat);
            // The numbered Search lines follow the count, but their position does not matter on
            // read because FindValue scans the whole section.
            sw.WriteLine("SearchCount:" + objtemplatedetecttype.SearchStrings.Count);
            for (int x = 0; x < objtemplatedetecttype.SearchStrings.Count; x++)
            {
                sw.WriteLine("Search" + (x + 1) + ":" + objtemplatedetecttype.SearchStrings[x]);
            }

        }

        /// <summary>
        /// Writes Validate, then the discard list as a count followed by Discard1..DiscardN, which
        /// is the pair PopulateRoot reads back.
        /// </summary>
        private void WriteRoot(StreamWriter sw)
        {
            sw.WriteLine("Validate:" + m_validate);
            sw.WriteLine("DiscardCount:" + m_discardindentifiers.Count);
            for (int x = 0; x < m_discardindentifiers.Count; x++)
            {
                sw.WriteLine("Discard" + (x + 1) + ":" + m_discardindentifiers[x]);
            }

        }

        /// <summary>
        /// Overwrites filename using the system default code page, the same encoding
        /// ReadFileSettings uses. On any failure it returns false with the exception message in
        /// strerrmsg, and the finally block closes the writer in both cases.
        /// </summary>
        public bool Write(string filename, ref string strerrmsg)
        {
            StreamWriter sw = null;
            try
            {
                sw = new StreamWriter(filename, false, System.Text.Encoding.Default);
                // This line has no colon, so the name:value parsers ignore it.
                sw.WriteLine("ver0.945");
                sw.WriteLine("");
                sw.WriteLine("[Main]");
                WriteRoot(sw);
                sw.WriteLine("");
                for (int x = 0; x < m_templatedetecttypes.Count; x++)
                {
                    // The header comes from each type's TemplateType. Read loads only Type1, Type2
                    // and so on up to the first missing number, plus Type256, so other
                    // TemplateType values do not come back on a later Read.
                    sw.WriteLine("[Type" + m_templatedetecttypes[x].TemplateType + "]");
                    WriteTemplateDetectType(sw, m_templatedetecttypes[x]);
                    sw.WriteLine("");
                }
                return true;
            }
            catch (Exception e)
            {
                strerrmsg = e.Message;
                return false;
            }
            finally
            {
                if (sw != null) sw.Close();
            }
        }

        /// <summary>
        /// The steps must run in this order because ExtractTemplateDetectTypes clears the type
        /// list, and the floating type can only be appended after that. A failing step stops the
        /// chain with strerrmsg set, and types parsed before the failure stay in the list.
        /// </summary>
        public bool Read(string filename, ref string strerrmsg)
        {
            if (string.IsNullOrEmpty(filename))
            {
                strerrmsg = "Invalid template detection configuration file name";
                return false;
            }
            if (!ReadFileSettings(filename, ref strerrmsg)) return false;
            if (!ExtractRoot(ref strerrmsg)) return false;
            if (!ExtractTemplateDetectTypes(ref strerrmsg)) return false;
            if (!ExtractFloatingTemplateDetectType(ref strerrmsg)) return false;
            return true;
        }

        /// <summary>
        /// Loads the optional [TYPE256] section as the floating type with TemplateType "256". A
        /// missing section makes the dictionary indexer throw, and the empty catch turns that into
        /// success with nothing added; only a section lacking Format returns false.
        /// </summary>
        private bool ExtractFloatingTemplateDetectType(ref string strerrmsg)
        {
            List<string> lsttypedata = null;
            try
            {
                lsttypedata =  m_tpldtfilesections["[TYPE256]"];
                if (lsttypedata != null)
                {
                    TemplateDetectType objtemplatedetecttype = new TemplateDetectType();
                    objtemplatedetecttype.TemplateType = "256";
                    if (!PopulateTemplateDetectType(objtemplatedetecttype, lsttypedata, ref strerrmsg)) return false;
                    m_templatedetecttypes.Add(objtemplatedetecttype);
                }
            }
            catch { }
            return true;
        }
        /// <summary>
        /// Reads numbered sections from [TYPE1] upward and stops at the first missing number, so
        /// Type1, Type2 and Type4 yield two types. Each type's TemplateType is its section number
        /// as text.
        /// </summary>
        private bool ExtractTemplateDetectTypes(ref string strerrmsg)
        {
            int x = 0;
            List<string> lsttypedata = null;
            m_templatedetecttypes.Clear();
            while (true)
            {
                try
                {
                    lsttypedata = m_tpldtfilesections["[TYPE" + (x + 1) + "]"];
                }
                catch
                {
                    break;
                }
                if (lsttypedata == null)
                {
                    break;
                }
                TemplateDetectType objtemplatedetecttype = new TemplateDetectType();
                objtemplatedetecttype.TemplateType = (x + 1).ToString();
                if (!PopulateTemplateDetectType(objtemplatedetecttype, lsttypedata, ref strerrmsg)) return false;
                m_templatedetecttypes.Add(objtemplatedetecttype);
                x++;

            }

            return true;
        }

        /// <summary>
        /// The main section is required. A missing [MAIN] key throws KeyNotFoundException and is
        /// reported as "Main section missing". This includes a Main header with no lines under it,
        /// because ReadFileSettings does not store empty sections.
        /// </summary>
        private bool ExtractRoot(ref string strerrmsg)
        {

            List<string> lstrootdata = null;
            try
            {
                lstrootdata = m_tpldtfilesections["[MAIN]"];
                PopulateRoot(lstrootdata, ref strerrmsg);
                return true;

            }
            catch
            {
                strerrmsg = "Main section missing";
                return false;
            }
        }

        /// <summary>
        /// Lines with no colon (index -1) or with the colon first (index 0) have no name and are
        /// skipped. For DiscardCount:3 with only Discard1 and Discard3 present, FindValue returns
        /// "" for Discard2, so two identifiers are stored.
        /// </summary>
        private void PopulateRoot( List<string> lstrootdata, ref string strerrmsg)
        {
            int npos;
            string name, value;
            foreach (string line in lstrootdata)
            {
                npos = line.IndexOf(':');
                if (npos <=0) continue;
                name = line.Substring(0, npos);
                value = "";
                if (npos < line.Length - 1) value = line.Substring(npos + 1);
                // A non-numeric Validate value falls back to 1.
                if (name.ToUpper() == "VALIDATE") m_validate = ApplySettingToNumeric(value, 1);
                else if (name.ToUpper() == "DISCARDCOUNT")
                {
                    m_discardindentifiers.Clear();
                    int ndiscardcnt = ApplySettingToNumeric(value,0);
                    for(int x=0; x<ndiscardcnt; x++)
                    {
                        string strdiscid = FindValue ("DISCARD"+(x+1),lstrootdata);
                        if (!string.IsNullOrEmpty (strdiscid)) m_discardindentifiers.Add(strdiscid);
                    }
                }

            }
       
        }


        /// <summary>
        /// Fills one type from its section's lines and fails only when no non-empty Format was
        /// found. Unknown names are ignored, and a repeated name is overwritten by the later line.
        /// Each SearchCount line appends its search strings again.
        /// </summary>
        private bool PopulateTemplateDetectType(TemplateDetectType objtemplatedetecttype, List<string> lsttemplatedetecttype , ref string strerrmsg)
        {
            string value = "";
            int npos;
            string name, sval;
            foreach (string line in lsttemplatedetecttype)
            {
                npos = line.IndexOf(':');
                if (npos <= 0) continue;
                name = line.Substring(0, npos);
                sval = "";
                if (npos < line.Length - 1) sval = line.Substring(npos + 1);
                if (name.ToUpper() == "FORMAT")  objtemplatedetecttype.Format = ApplySettingToString(sval,"");
                else if (name.ToUpper() == "DISPLAYNAME")  objtemplatedetecttype.DisplayName = ApplySettingToString(sval, "");
                else if (name.ToUpper() == "LOCATE") objtemplatedetecttype.Locate = ApplySettingToNumeric(sval,0);
                else if (name.ToUpper() == "DISTANCECONST") objtemplatedetecttype.FloatingDistanceConst = ApplySettingToNumeric(sval,100);
                else if (name.ToUpper() == "COUNTRY") objtemplatedetecttype.Country = ApplySettingToString(sval, "");
                else if (name.ToUpper() == "MINLENGTH")
                {
                    // A missing or non-numeric MinLength gives 5, and a negative one is also reset
                    // to 5.
                    objtemplatedetecttype.MinDigits = ApplySettingToNumeric(sval, 5);
                    if (objtemplatedetecttype.MinDigits < 0) objtemplatedetecttype.MinDigits = 5;
                }
                else if (name.ToUpper() == "MAXLENGTH")
                {
                    // A MaxLength below the current minimum is raised to it: MinLength:7 followed
                    // by MaxLength:4 stores 7. A non-integer value gives the default of 9 before
                    // this check.
                    objtemplatedetecttype.MaxDigits = ApplySettingToNumeric(sval, 9);
                    if (objtemplatedetecttype.MaxDigits < objtemplatedetecttype.MinDigits) objtemplatedetecttype.MaxDigits = objtemplatedetecttype.MinDigits;
                }
                else if (name.ToUpper() == "DELIMITERSALLOWED") objtemplatedetecttype.DelimsAllowed = ApplySettingToString(sval, "");
                else if (name.ToUpper() == "SUPPRESSSPACES")
                {
                    value = ApplySettingToString(sval, "");
                    // Only "1" or "true" in any case sets the flag; any other value leaves
                    // SpacesAllowed as it was.
                    if (value == "1" || value.ToUpper() == "TRUE") objtemplatedetecttype.SpacesAllowed = true;
                }
                else if (name.ToUpper() == "COUNTRYFORMAT") objtemplatedetecttype.CountryFormat = ApplySettingToString(sval, "");
                else if (name.ToUpper() == "SEARCHCOUNT")
                {
                    // Search strings are looked up by number across the whole section, so
                    // SearchCount:2 picks up Search1 and Search2 wherever they appear. Empty or
                    // missing ones are skipped.
                    int ncnt = ApplySettingToNumeric(sval,0);
                    for (int x=0; x<ncnt; x++)
                    {
                        value = FindValue("SEARCH"+(x+1), lsttemplatedetecttype);
                        if (!string.IsNullOrEmpty (value) ) objtemplatedetecttype.SearchStrings.Add(value);
                    }
                }

 

            }
            if (string.IsNullOrEmpty (objtemplatedetecttype.Format) )
            {
                strerrmsg = "Data format error in template detection type section.";
                Console.WriteLine (strerrmsg);
                return false;
            }


            return true;
        }

        private string ApplySettingToString ( string value, string strdefault)
        {
            if (string.IsNullOrEmpty (value)) return strdefault;
            return value;
        }

        /// <summary>
        /// Any text that int.TryParse rejects, including empty text, yields the default: ("12", 0)
        /// gives 12 and ("abc", 5) gives 5.
        /// </summary>
        private int ApplySettingToNumeric (string value, int ndefault)
        {
            int nval = 0;
            if (! int.TryParse (value,out nval)) return ndefault;
            return nval;
        }

        /// <summary>
        /// Returns the text after the first colon of the first line whose upper-cased name equals
        /// name, so name must already be upper case. It returns "" when nothing matches, which
        /// callers cannot tell apart from an empty value.
        /// </summary>
        private string FindValue(string name, List<string> objsection)
        {
            string key="";
            string value = "";
            int npos=0;

            foreach (string line in objsection)
            {
                npos = line.IndexOf(':');
                if (npos > 0)
                {
                    key = line.Substring(0, npos);
                    value = "";
                    if (npos < line.Length - 1) value = line.Substring(npos + 1);
                    if (key.ToUpper() == name) return value;
                }
            }
            return "";
        }

        /// <summary>
        /// A line that starts with '[' and ends with ']' opens a new section. The lines gathered
        /// for the previous section are stored under its upper-cased header only if there are any.
        /// A header seen twice with lines under both makes Dictionary.Add throw, and the catch
        /// reports that as failure.
        /// </summary>
        private bool ReadFileSettings(string filename, ref string strerrmsg)
        {
            StreamReader sr = null;
            string line = "";
            string sectionidentifier = "";
            List<string> lstdata = new List<string>();
            // Cleared first so that sections from an earlier Read do not leak into this one.
            m_tpldtfilesections.Clear();
            if (!File.Exists(filename))
            {
                strerrmsg = "Template detection configuration does not exist";
                return false;
            }
            try
            {
                sr = new StreamReader(filename, System.Text.Encoding.Default);
                while ((line = sr.ReadLine()) != null)
                {
                    // Blank lines are dropped here, after trimming.
                    line = line.Trim();
                    if (string.IsNullOrEmpty(line)) continue;
                    int nlen = line.Length;
                    if (line.Substring(0, 1) == "[" && line.Substring(nlen - 1) == "]")
                    {
                        if (!string.IsNullOrEmpty(sectionidentifier) )
                        {
                            if (lstdata.Count > 0)
                            {
                                m_tpldtfilesections.Add(sectionidentifier, lstdata);
                                lstdata = new List<string>();
                            }
                        }
                        sectionidentifier = line.ToUpper();
                        continue;
                    }
                    lstdata.Add(line);
                }
                // Stores the last section, which the loop leaves pending because no header follows
                // it.
                if (!string.IsNullOrEmpty(sectionidentifier) && lstdata.Count>0) m_tpldtfilesections.Add(sectionidentifier, lstdata);

                return true;
            }
            catch (Exception e)
            {
                strerrmsg = e.Message;
                return false;
            }
            finally
            {
                if (sr != null) sr.Close();
            }
        }

        /// <summary>
        /// A linear search that matches TemplateType without regard to case and returns the first
        /// match or null; for example, "256" finds the floating type.
        /// </summary>
        public TemplateDetectType FindDetectType(string name)
        {
            int x;
            for (x = 0; x < m_templatedetecttypes.Count; x++)
            {
                if (name.ToUpper() == m_templatedetecttypes[x].TemplateType.ToUpper()) return m_templatedetecttypes[x];
            }


            return null;
        }


        public TemplateDetectTypes Copy()
        {
            return Copy(this);
        }

        /// <summary>
        /// Builds a new instance with its own discard list, type list and search string lists,
        /// copying each listed TemplateDetectType property. Editing the copy's lists or entries
        /// therefore leaves this object's lists and entries unchanged.
        /// </summary>
        private TemplateDetectTypes Copy(TemplateDetectTypes objtpldetecttypes)
        {
            TemplateDetectTypes objTpl = new TemplateDetectTypes();
            objTpl.Validate = m_validate;
            foreach (string entry in m_discardindentifiers)
            {
                objTpl.DiscardIndentifiers.Add(entry);
            }
            TemplateDetectType objtmpldt;
            foreach (TemplateDetectType dt in m_templatedetecttypes)
            {
                objtmpldt = new TemplateDetectType();
                objtmpldt.Country = dt.Country;
                objtmpldt.CountryFormat = dt.CountryFormat;
                objtmpldt.DelimsAllowed = dt.DelimsAllowed;
                objtmpldt.DisplayName = dt.DisplayName;
                objtmpldt.FloatingDistanceConst = dt.FloatingDistanceConst;
                objtmpldt.Format = dt.Format;
                objtmpldt.Locate = dt.Locate;
                objtmpldt.MaxDigits = dt.MaxDigits;
                objtmpldt.MinDigits = dt.MinDigits;
                foreach (string searchentry in dt.SearchStrings)
                {
                    objtmpldt.SearchStrings.Add(searchentry);
                }

                objtmpldt.SpacesAllowed = dt.SpacesAllowed;
                objtmpldt.TemplateType = dt.TemplateType;

                objTpl.TemplateDetecTypes.Add(objtmpldt);
            }


            return objTpl;
        }

    }



    }

/*
 * Keeps a list of template identifiers and saves it to, or loads it from, a text file with a
 * version stamp line followed by one identifier per line. Write emits each entry as an escaped,
 * quoted detection string, then left, top, width and height, then a quoted reference. Read clears
 * the list and rebuilds it from such a file, with DecodeFromFile reversing EncodeToFile. Both
 * report failure by returning false with a message in the ref string. FindByReference then looks
 * entries up by reference, ignoring case.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using DbCapCommon;

namespace RalneMex
{
    public class TemplateIdentifiers
    {
        /// <summary>
        /// Read clears and refills this list, and the References setter replaces it, so a list
        /// handed in is the one that Write saves and Read changes.
        /// </summary>
        private List<TemplateIdentifier> m_references = new List<TemplateIdentifier>();

        public List<TemplateIdentifier> References
        {
            get 
            {
                return m_references; 
            }
            set 
            {
                m_references = value;
            }
        }

        /// <summary>
        /// Overwrites the file (append is false) in the system default encoding; any exception is
        /// caught, and its message comes back through strerrmsg along with false.
        /// </summary>
        public Boolean Write(String filename, ref String strerrmsg)
        {
            StreamWriter psw = null;

            try
            {
                psw = new StreamWriter(filename, false, System.Text.Encoding.Default);

                // Read requires this first line to pass Globals.TryGetFileStampVer, so it must
                // stay ahead of the entries.
                psw.WriteLine("\"ver0.945\"");

                for (int i = 0; i < m_references.Count; i++)
                {
                    // The detection string is escaped so that commas and quotes cannot change the
                    // six-field split. The reference is written as it is, and Read joins any
                    // fields after the fifth back into it.
                    psw.WriteLine("\"" + EncodeToFile(m_references[i].DetectionString) + "\"" + "," +
                                  m_references[i].Left + "," +
                                  m_references[i].Top + "," +
                                  m_references[i].Width + "," +
                                  m_references[i].Height + "," +
                                  "\"" + m_references[i].Reference + "\"");
                }

                return true;
            }
            catch(System.Exception e)
            {
                strerrmsg = e.Message;

                return false;
            }
            finally
            {
                if (psw != null) psw.Close();

            }
        }

        /// <summary>
        /// Returns false with a message for a missing file, a bad version stamp or the first
        /// malformed line; entries read before that line stay in the list.
        /// </summary>
        public Boolean Read(String filename, ref String strerrmsg)
        {
            int i = 0;

            m_references.Clear();

            String strline;

            StreamReader psr = null;


            m_references.Clear();

            if (File.Exists(filename) == false)
            {
                strerrmsg = "Template references file does not exist";
                return false;
            }


            try
            {
                psr = new StreamReader(filename, System.Text.Encoding.Default);

                strline = Common.ReadLine(psr);

                //Version
                double dverval = 0;
                if (Globals.TryGetFileStampVer(strline, ref dverval) == false)
                {
                    strerrmsg = "Illegal version stamp.";
                    return false;
                }

                while ((strline = psr.ReadLine()) != null)
                {
                    TemplateIdentifier tr = new TemplateIdentifier();
                  
                    // At least six fields are required. The detection string is escaped, so any
                    // extra fields come from commas in the reference, which is written last.
                    String []strlist = strline.Split(',');

                    //Make sure each has all elements
                    if (strlist.Length < 6)
                    {
                        strerrmsg = "Illegal file format.";
                        return false;
                    }

                    //Decode the detection string
                    if (strlist[0].Length < 2)
                    {
                        strerrmsg = "Illegal file format.";
                        return false;
                    }

                    // Both checks need the field to begin and end with a double quote; the length
                    // check above stops a lone quote character from passing them.
                    String str = strlist[0];
                    if (str[0] != '"' || str[str.Length - 1] != '"')
                    {
                        strerrmsg = "Illegal file format.";
                        return false;
                    }

                    // Trim strips every leading and trailing quote, not just one pair; quotes
                    // inside the detection string are stored as \Q, so none of them are lost.
                    str = str.Trim('\"');
                    String strdet = DecodeFromFile(str);

                    tr.DetectionString = strdet;

                    //Left
                    if (int.TryParse(strlist[1], out i) == false)
                    {
                        strerrmsg = "Illegal file format.";
                        return false;
                    }

                    tr.Left = i;

                    //Top
                    if (int.TryParse(strlist[2], out i) == false)
                    {
                        strerrmsg = "Illegal file format.";
                        return false;
                    }
                    tr.Top = i;

                    //Width
                    if (int.TryParse(strlist[3], out i) == false)
                    {
                        strerrmsg = "Illegal file format.";
                        return false;
                    }

                    tr.Width = i;

                    //Height
                    if (int.TryParse(strlist[4], out i) == false)
                    {
                        strerrmsg = "Illegal file format.";
                        return false;
                    }

                    tr.Height = i;

                    // Example: a reference a,b written as "a,b" splits into fields 5 and 6, and
                    // joining from index 5 with commas rebuilds "a,b".
                    String strref = String.Join(",", strlist, 5, strlist.Length - 5);
                    if (strref[0] != '"' || strref[strref.Length - 1] != '"')
                    {
                        strerrmsg = "Illegal file format.";
                        return false;
                    }
                    strref = strref.Trim('\"');

                    tr.Reference = strref;

                    m_references.Add(tr);
                }

                return true;
            }
            catch (System.Exception e)
            {
                strerrmsg = e.Message;

                return false;
            }
            finally
            {
                if (psr != null) psr.Close();

            }
        }

        /// <summary>
        /// Escapes a quote as \Q, a comma as \C and a backslash as two backslashes, so the result
        /// holds no comma or quote to upset the split in Read; for example a"b,c becomes a\Qb\Cc.
        /// </summary>
        private String EncodeToFile(String strin)
        {
            String stroutstr = "";

            int n = strin.Length;

            for (int i = 0; i < n; i++)
            {
                char c = strin[i];

                if (c == '\"') stroutstr = stroutstr + "\\Q";
                else if (c == ',') stroutstr = stroutstr + "\\C";
                else if (c == '\\') stroutstr = stroutstr + "\\\\";
                else stroutstr = stroutstr + c;
            }

            return stroutstr;
        }


        /// <summary>
        /// Reverses EncodeToFile by reading two characters at each backslash. An unknown pair such
        /// as \x is copied as both characters, and a lone trailing backslash is kept. For example,
        /// a\Qb\Cc decodes to a"b,c.
        /// </summary>
        private String DecodeFromFile(String strin)
        {
            String stroutstr = "";

            int n = strin.Length;

            int i = 0;

            while (i < n)
            {
                char c = strin[i];

                if (strin[i] == '\\')
                {
                    if (i < (n - 1))
                    {
                        if (strin[i + 1] == '\\') stroutstr = stroutstr + '\\';
                        else if (strin[i + 1] == 'Q') stroutstr = stroutstr + '\"';
                        else if (strin[i + 1] == 'C') stroutstr = stroutstr + ',';
                        else stroutstr = stroutstr + strin[i] + strin[i + 1];

                        i = i + 2;
                    }
                    else
                    {
                        stroutstr = stroutstr + strin[i];
                        i++;
                    }
                }
                else
                {
                    stroutstr = stroutstr + strin[i];
                    i++;
                }
            }

            return stroutstr;

        }

        /// <summary>
        /// Compares upper-cased strings so case does not matter, and returns the first match in
        /// list order, or null when there is none.
        /// </summary>
        public TemplateIdentifier FindByReference(String strref)
        {
            for (int i = 0; i < m_references.Count; i++)
            {
                if (strref.ToUpper() == (m_references[i].Reference.ToUpper()))
                    return m_references[i];
            }

            return null;
        }
    }
}

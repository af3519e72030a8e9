/*
 * Holds an ordered list of document pages, each with a front side and an optional back side, and
 * reads and writes them in a small text format: a header line followed by one line per page of the
 * form name,rotation,backname,backrotation. The two ParseDLPageData overloads check one such line,
 * and the LoadPages overloads take lines from a file, a string array or pre-split arrays, pass
 * them through it, build Page objects and number every side in sequence. GetSidesCount and
 * GetPageBySidePosition work from that numbering, Copy and EqualPages duplicate and compare lists,
 * and Write produces a file that LoadPages can read back.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace V1DocumentList
{
    /// <summary>
    /// One physical sheet: the loaders always fill the front side, while the back side exists only
    /// when BackName is non-null. Positions number sides across the whole list, and the parser
    /// keeps rotations within 0 to 3.
    /// </summary>
    public class Page
    {

        public int FrontPosition
        {
            get { return m_frontposition; }
            set { m_frontposition = value; }
        }

        public string FrontName
        {
            get { return m_frontname; }
            set { m_frontname = value; }
        }

        /// <summary>
        /// The loaders here never set the file names; Copy and EqualPages carry and compare them,
        /// but Write does not save them.
        /// </summary>
        public string FrontFileName
        {
            get { return m_frontfilename; }
            set { m_frontfilename = value; }
        }

        public int FrontRotation
        {
            get { return m_frontrotation; }
            set { m_frontrotation = value; }
        }

        public int BackPosition
        {
            get { return m_backposition; }
            set { m_backposition = value; }
        }

        public string BackName
        {
            get { return m_backname; }
            set { m_backname = value; }
        }

        public string BackFileName
        {
            get { return m_backfilename; }
            set { m_backfilename = value; }
        }

        public int BackRotation
        {
            get { return m_backrotation; }
            set { m_backrotation = value; }
        }

        private int m_frontposition = 0;
        private string m_frontname = null;
        private string m_frontfilename = null;
        private int m_frontrotation = 0;
        private int m_backposition = 0;
        /// <summary>
        /// Staying null marks a page with no back side; GetSidesCount, GetPageBySidePosition and
        /// Write all test for null rather than empty.
        /// </summary>
        private string m_backname = null;
        private string m_backfilename = null;
        private int m_backrotation = 0; 
    }

    public class DListBase
    {
        /// <summary>
        /// Read-only from outside; only the file and string-array loaders set it, with double
        /// quotes removed.
        /// </summary>
        public string Header
        {
            get { return m_header; }
        }

        public string Folder
        {
            get { return m_folder; }
            set { m_folder = value; }
        }

        public List<Page> Pages
        {
            get { return m_pages; }
            set { m_pages = value; }
        }

        public string Filename
        {
            get { return m_filename; }
            set { m_filename = value; }
        }

        string m_filename = null;
        private string m_folder = "";
        private string m_header = "";
        /// <summary>
        /// Created in the constructor; the List&lt;string[]&gt; loader replaces it with a new list,
        /// whereas the other loaders clear it in place, so a reference taken earlier through Pages
        /// sees one kind of reload but not the other.
        /// </summary>
        private List<Page> m_pages;

        public DListBase()
        {
            m_pages = new List<Page>();
        }

        /// <summary>
        /// Splits the line on commas and hands the fields to the array overload, so a name
        /// containing a comma yields more than four fields and the line is rejected.
        /// </summary>
        public static bool ParseDLPageData(string strin, out string frontname, out int frontrotation,
            out string backname, out int backrotation)
        {
            string str = strin;
            string[] arrpage = str.Split(',');
            frontname = "";
            frontrotation = 0;
            backname = "";
            backrotation = 0;

            return ParseDLPageData(arrpage, 
                out frontname, out frontrotation, 
                out backname, out backrotation);
        }

        /// <summary>
        /// Accepts exactly four fields: front name and front rotation must be present, and the back
        /// pair is read only when the third field is non-empty. Names lose surrounding whitespace
        /// and every double quote, and rotations must parse as integers from 0 to 3. On any failure
        /// it returns false, leaving whatever outputs were already set.
        /// </summary>
        public static bool ParseDLPageData(string[] arrpage, out string frontname, out int frontrotation,
            out string backname, out int backrotation)
        {
            char cquote = '\"';
            string strfront = "";
            string strback = "";
            frontname = "";
            frontrotation = 0;
            backname = "";
            backrotation = 0;

            if (arrpage == null)
                return false;
            if (arrpage.Length != 4)
                return false;
            if (string.IsNullOrEmpty(arrpage[0]) || string.IsNullOrEmpty(arrpage[1]))
                return false;

            frontname = arrpage[0].Trim();
            frontname = frontname.Replace(cquote.ToString(), "");
            strfront = arrpage[1].Trim();
            if (int.TryParse(strfront, out frontrotation) == false)
                return false;
            if (frontrotation < 0 || frontrotation > 3)
                return false;
            // The emptiness test runs before quotes are stripped, so a written "" back field
            // passes here, yields backname "" and backrotation 0, and the loaders then treat the
            // page as having no back.
            if (string.IsNullOrEmpty(arrpage[2]) == false)
            {
                if (string.IsNullOrEmpty(arrpage[3]))
                    return false;
                backname = arrpage[2].Trim();
                backname = backname.Replace(cquote.ToString(), "");
                strback = arrpage[3].Trim();
                if (int.TryParse(strback, out backrotation) == false)
                    return false;
                if (backrotation < 0 || backrotation > 3)
                    return false;
            }

            return true;
        }
        
        // folder is active user folder
        public bool LoadPages(string folder, string[] arrpages, ref string strerrmsg)
        {
            int i = 0;
            char cquote = '\"';
            int page = 0;   // needed to calculate front position
            int brotation = 0;
            int frotation = 0;
            string strf = "";
            string strb = "";
            string strfront = "";
            string strback = "";
            int brot = 0;
            int frot = 0;
            
            // The folder is stored before any line is parsed, so it stays set even when a later
            // line fails.
            m_folder = folder;  // for later use if all pages parsed ok
            m_pages.Clear();
            Page p;
            foreach (string str in arrpages)
            {
                if (i == 0)
                {
                    if (string.IsNullOrEmpty(str))
                    {
                        strerrmsg = "Illegal data input to document list generator";

                        return false;
                    }
                    m_header = str.Replace(cquote.ToString(), "");
                }
                if (i > 0)
                {
                    if (string.IsNullOrEmpty(str))
                    {
                        break;
                    }
                    if (ParseDLPageData(str, out strf, out frot, out strb, out brot) == false)
                    {
                        strerrmsg = "Illegal data input to document list generator";
                        return false;
                    }
                    p = new Page();
                    p.FrontName = strf;
                    p.FrontRotation = frot;
                    // Sides are numbered in order across pages: for a two-sided page, a front-only
                    // page and another two-sided page, the positions are 1 and 2, then 3, then 4
                    // and 5.
                    page++;
                    p.FrontPosition = page;
                    // A blank back name leaves BackName null, which is how the rest of the class
                    // recognizes a single-sided page.
                    if (string.IsNullOrEmpty(strb) == false)
                    {
                        p.BackName = strb;
                        p.BackRotation = brot;
                        page++;
                        p.BackPosition = page;
                    }
                    m_pages.Add(p);
                }
                i++;
            }
            return true;
        }

        /// <summary>
        /// Each array is one page line already split into fields. Unlike the other loaders, it
        /// leaves the header unchanged and, on failure, empties the list so no partial result
        /// remains.
        /// </summary>
        public bool LoadPages(string folder, List<string[]> arrpages, ref string strerrmsg)
        {
            m_pages = new List<Page>();
            Folder = folder;
            string sf = "";
            int rf = 0;
            string sb = "";
            int rb = 0;
            int page = 0;   // needed to calculate front position

            foreach (string[] arrstr in arrpages)
            {
                if (ParseDLPageData(arrstr, out sf, out rf, out sb, out rb) == false)
                {
                    strerrmsg = "Illegal data input to document list generator";
                    m_pages.Clear();
                    return false;
                }

                Page p = new Page();
                p.FrontName = sf;
                p.FrontRotation = rf;
                page++;
                p.FrontPosition = page;
                if (string.IsNullOrEmpty(sb) == false)
                {
                    p.BackName = sb;
                    p.BackRotation = rb;
                    page++;
                    p.BackPosition = page;
                }

                m_pages.Add(p);
            }
            return true;
        }

        /// <summary>
        /// Returns the part of Filename before the last backslash, so C:\docs\book.dl gives
        /// C:\docs. A null name, no backslash, or a backslash at index 0 gives an empty string.
        /// </summary>
        private string GetFolder()
        {
            string path = "";
            if (m_filename == null)
                return (path);
            int i = m_filename.LastIndexOf("\\");
            if (i <= 0)
                path = "";
            else
                path = m_filename.Substring(0,i);

            return path;
        }

        /// <summary>
        /// Counts one side per page plus one for each back; for lists built by the loaders this
        /// equals the highest assigned position.
        /// </summary>
        public int GetSidesCount()
        {
            int count = 0;
            foreach (Page page in m_pages)
            {
                count++;
                if (page.BackName != null)
                {
                    count++;
                }
            }
            return count;
        }

        /// <summary>
        /// Linear search for the page holding side npos, with back telling which side matched. When
        /// nothing matches, it returns null and leaves back as it was.
        /// </summary>
        public Page GetPageBySidePosition(int npos, ref bool back)
        {
            foreach (Page page in m_pages)
            {
                if (page.FrontPosition == npos)
                {
                    back = false;
                    return page;
                }
                // The null check stops a single-sided page, whose BackPosition stays 0, from
                // matching.
                if (page.BackName != null)
                {
                    if (page.BackPosition == npos)
                    {
                        back = true;
                        return page;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Also reports the page's index in Pages; when no side matches, pageidx ends equal to the
        /// page count.
        /// </summary>
        public Page GetPageBySidePosition(int npos, ref bool back, ref int pageidx)
        {
            pageidx = 0;
            foreach (Page page in m_pages)
            {
                if (page.FrontPosition == npos)
                {
                    back = false;
                    return page;
                }
                if (page.BackName != null)
                {
                    if (page.BackPosition == npos)
                    {
                        back = true;
                        return page;
                    }
                }
                pageidx++;
            }
            return null;
        }

        /// <summary>
        /// Reloads from Filename, which must already be set.
        /// </summary>
        public virtual bool LoadPages(ref string err)
        {
            return LoadPages(m_filename, ref err);
        }

        // use the text header as the explicit book name
        public virtual bool LoadPages(string filename, ref string err)
        {
            Page p;
            string frontname = null;
            string backname = null;
            string frontfilename = null;
            string backfilename = null;
            int backrotation = 0;
            int frontrotation = 0;
            int page = 0;   // needed to calculate front position
            char cquote = '\"';

            m_filename = filename;
            // GetFolder reads m_filename, so it has to be assigned first.
            m_folder = GetFolder();

            m_pages.Clear();
            
            try
            {
                using (StreamReader sr = File.OpenText(filename))
                {
                    m_header = sr.ReadLine();
                    if (m_header == null || m_header == "")
                    {
                        err = "Incorrect dl format";
                        return false;
                    }
                    m_header = m_header.Replace(cquote.ToString(), "");
                    string input = null;
                    while ((input = sr.ReadLine()) != null)
                    {
                        if (ParseDLPageData(input, 
                            out frontname, out frontrotation, 
                            out backname, out backrotation) == false)
                        {
                            err = "Illegal data input to document list generator";
                            return false;
                        }
                        p = new Page();
                        p.FrontName = frontname;
                        p.FrontRotation = frontrotation;
                        page++;
                        p.FrontPosition = page;
                        if (string.IsNullOrEmpty(backname) == false)
                        {
                            p.BackName = backname;
                            p.BackRotation = backrotation;
                            page++;
                            p.BackPosition = page;
                        }
                        m_pages.Add(p);
                    }
                }
            }
            catch (IOException ioexp)
            {
                err = "dl read. " + ioexp.Message;
                return false;
            }
            return true;
        }

        // numpages is number of sides, not pages
        public void BuildDefaultDocumentList(int blob, int numpages, string extn)
        {
            string strfront = null;
            int rotation = 0;
            Page p = null;
            for (int i = 0; i < numpages; i++)
            {
                p = new Page();
                strfront = "pg" + (i + 1) + extn;
                p.FrontName = strfront;
                p.FrontRotation = rotation;
                p.FrontPosition = i+1;
                m_pages.Add(p);
            }
        }
        /// <summary>
        /// Builds a new list in outpages and returns that same object. Filename, Folder and every
        /// page field are copied into new Page objects, but Header has no setter, so the copy's
        /// Header is empty.
        /// </summary>
        public DListBase Copy(ref DListBase outpages)
        {
            outpages = new DListBase();
            outpages.Filename = m_filename;
            outpages.Folder = m_folder;
            Page po;
            foreach (Page p in m_pages)
            {
                po = new Page();
                po.FrontName = p.FrontName;
                po.FrontFileName = p.FrontFileName;
                po.FrontRotation = p.FrontRotation;
                po.FrontPosition = p.FrontPosition;
                po.BackName = p.BackName;
                po.BackFileName = p.BackFileName;
                po.BackRotation = p.BackRotation;
                po.BackPosition = p.BackPosition;
                outpages.Pages.Add(po);
            }
            return outpages;
        }

        /// <summary>
        /// Compares page counts, then every Page field pair by pair in list order, with strings
        /// compared by value. Header, folder and file name play no part.
        /// </summary>
        public bool EqualPages(DListBase pages)
        {
            int i = 0;
            if (m_pages.Count != pages.Pages.Count)
                return false;
            foreach (Page p in m_pages)
            {
                if (p.FrontName != pages.Pages[i].FrontName ||
                    p.FrontFileName != pages.Pages[i].FrontFileName ||
                    p.FrontRotation != pages.Pages[i].FrontRotation ||
                    p.FrontPosition != pages.Pages[i].FrontPosition ||
                    p.BackName != pages.Pages[i].BackName ||
                    p.BackFileName != pages.Pages[i].BackFileName ||
                    p.BackRotation != pages.Pages[i].BackRotation ||
                    p.BackPosition != pages.Pages[i].BackPosition)
                    return false;
                i++;
            }
            return true;
        }

        public bool Write(string FileName, ref string err)
        {
            // Uses the stored header, which lost its quotes when loaded and is written back
            // without them.
            return Write(FileName, m_header, ref err);
        }

        /// <summary>
        /// Creates or overwrites FileName with the header line followed by one line per page.
        /// Positions are not written, since loading renumbers sides from line order, and the file
        /// name fields are dropped. Any exception becomes a message in err and a false result.
        /// </summary>
        public bool Write(string FileName, string header, ref string err)
        {
            try
            {
                using (StreamWriter sw = File.CreateText(FileName))
                {
                    sw.WriteLine(header);
                    foreach (Page p in m_pages)
                    {
                        string str = "";
                        // A page named a.tif at rotation 1 with back b.tif at rotation 2 becomes
                        // "a.tif",1,"b.tif",2, while a single-sided page ends with "",0.
                        str = "\"" + p.FrontName + "\"," + p.FrontRotation + ",";
                        if (p.BackName == null)
                            str += "\"\",0";
                        else
                            str += "\"" + p.BackName + "\"," + p.BackRotation;
                        sw.WriteLine(str);
                    }
                }
                return true;
            }
            catch (Exception e)
            {
                err = "Write dl file error\n" + e.Message;
                return false;
            }
        }
    }
}

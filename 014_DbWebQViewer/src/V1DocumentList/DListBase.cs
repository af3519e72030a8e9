/*
 * Keeps a document's ordered list of Page objects, each with a front side and an optional back
 * side, plus the list's header, source file and folder. Pages come from one of four sources: a
 * string array whose first entry is the header, a list of four-field arrays, a comma-separated .dl
 * file, or a generated default list. Side positions are numbered from 1 across the document, front
 * before back. GetSidesCount and GetPageBySidePosition search by those positions. Copy, EqualPages
 * and Write duplicate, compare or save the list, and Write uses the same quoted comma format that
 * the file loader reads.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace V1DocumentList
{
    public class DListBase
    {
        /// <summary>
        /// Created in the constructor and cleared by most loaders. The list overload of LoadPages
        /// and the Pages setter replace it with a different list instance.
        /// </summary>
        private List<Page> m_pages = null;
        /// <summary>
        /// Null until LoadPages(filename) runs or Filename is set; GetFolder returns "" while it is
        /// null.
        /// </summary>
        private string m_filename = null;
        private string m_folder = "";
        /// <summary>
        /// Header text with double quotes removed. Only the string-array and file loaders change
        /// it.
        /// </summary>
        private string m_header = "";

        /// <summary>
        /// Deafult constructor
        /// </summary>
        public DListBase()
        {
            m_pages = new List<Page>();
        }

        /// <summary>
        /// Load Page data from a delimited string array
        /// </summary>
        public bool LoadPages(string folder, string[] arrpages, ref string strerrmsg)
        {
            // Counts entries seen so far; entry 0 is the header and later entries are page rows.
            int nindex = 0;
            char quote = '\"';
            int nPageNum = 0;
            int nRotation = 0;
            string strFrontFileName = "";
            string strFrontRot = "";
            string strBackFileName = "";
            string strBackRot = "";

            // Pages are cleared before parsing. Unlike the list overload, a failure here returns
            // with the pages parsed before the bad row still in the list.
            m_folder = folder;
            m_pages.Clear();
            foreach (string str in arrpages)
            {
                if (nindex == 0)
                {
                    // An empty or null header fails the whole load with no pages added.
                    if (string.IsNullOrEmpty(str))
                    {
                        strerrmsg = "Illegal data input to document list generator";
                        return false;
                    }
                    m_header = str.Replace(quote.ToString(), "");
                }
                if (nindex > 0)
                {
                    // The first empty row after the header ends parsing with success, and any rows
                    // after it are ignored. For example, ["H","a,0,,0","","b,0,,0"] yields one
                    // page.
                    if (string.IsNullOrEmpty(str)) return true;
                    // Plain comma split with no quote handling, so a file name containing a comma
                    // produces more than four fields and the load fails.
                    string[] arrdata = str.Split(',');
                    if (arrdata.Length != 4)
                    {
                        strerrmsg = "Illegal data input to document list generator";
                        return false;
                    }
                    Page page = new Page();
                    // gets rid of double quotes
                    strFrontFileName = arrdata[0].Replace(quote.ToString(), "");
                    strFrontRot = arrdata[1].Replace(quote.ToString(), "");
                    strBackFileName = arrdata[2].Replace(quote.ToString(), "");
                    strBackRot = arrdata[3].Replace(quote.ToString(), "");
                    // A row with an empty front name is skipped entirely: it takes no position and
                    // its back name is ignored.
                    if (strFrontFileName != "")
                    {
                        page.FrontName = strFrontFileName;
                        // Positions run across sides. Rows "a",0,"b",90 then "c",0,"",0 give a=1,
                        // b=2, c=3.
                        nPageNum++;
                        page.FrontPosition = nPageNum;
                        // Any integer rotation is accepted. The back rotation is only parsed when
                        // a back name is present, so "",x is allowed for a single-sided page.
                        if (!int.TryParse(strFrontRot, out nRotation))
                        {
                            strerrmsg = "Illegal data input to document list generator";
                            return false;
                        }
                        page.FrontRotation = nRotation;
                        // With an empty back name, BackName and BackPosition are left unassigned
                        // on the new Page.
                        if (strBackFileName != "")
                        {
                            page.BackName = strBackFileName;
                            if (!int.TryParse(strBackRot, out nRotation))
                            {
                                strerrmsg = "Illegal data input to document list generator";
                                return false;
                            }
                            page.BackRotation = nRotation;
                            nPageNum++;
                            page.BackPosition = nPageNum;
                        }
                        m_pages.Add(page);
                    }
                }
                nindex++;
            }
            return true;
        }

        /// <summary>
        /// Loads pages by strings arrays
        /// The arrpages list<> is a list of string arrays. Each string array has 4 entries:
        /// arrpages[0] = front page file name
        /// arrpages[1] = front image rotation (0, 90, 270)
        /// arrpages[2] = back page file name (null if single sided)
        /// arrpages[3] = back image rotation (0, 90, 270)
        /// </summary>
        public bool LoadPages(string folder, List<string[]> arrpages, ref string strerrmsg)
        {
            // Positions start at 1 and advance once per side, as in the other loaders.
            int npage = 1;              // page position
            // A new list is created rather than clearing the old one, so a list obtained earlier
            // through Pages keeps its old content. Header is not touched by this overload.
            m_pages = new List<Page>(); // new pages list
            this.Folder = folder;
            int rotation;

            // Every failure below clears the list, so on a false return Pages is empty rather than
            // partly filled.
            foreach (string[] arrdata in arrpages)
            {
                Page page = new Page();
                // sanity check
                if (arrdata.Length != 4)
                {
                    // invalid
                    strerrmsg = "Illegal data input to document list generator";
                    m_pages.Clear();
                    return false;
                }
                // The front name must be non-empty and its rotation non-null. The back fields may
                // be null only when the page has no back.
                if (arrdata[0] == null || arrdata[0] == "" || arrdata[1] == null)
                {
                    strerrmsg = "Illegal data input to document list generator";
                    m_pages.Clear();
                    return false;
                }

                page.FrontName = arrdata[0];
                // Entries are used as given, without the quote stripping done by the text loaders.
                if (int.TryParse(arrdata[1], out rotation)) page.FrontRotation = rotation;
                else
                {
                    strerrmsg = "Illegal data input to document list generator";
                    m_pages.Clear();
                    return false;
                }

                page.FrontPosition = npage;
                npage++;

                // Null and "" both mean single-sided. Only a present back name requires entry 3 to
                // parse as an integer.
                if (arrdata[2] != null && arrdata[2] != "")
                {
                    page.BackName = arrdata[2];
                    if (int.TryParse(arrdata[3], out rotation)) page.BackRotation = rotation;
                    else
                    {
                        strerrmsg = "Illegal data input to document list generator";
                        m_pages.Clear();
                        return false;
                    }
                    page.BackPosition = npage;
                    npage++;
                }

                // add to document page list
                m_pages.Add(page);

            }

            return true;
        }


        /// <summary>
        /// Page list
        /// </summary>
        public List<Page> Pages
        {
            get
            {
                return m_pages;
            }
            set
            {
                m_pages = value;
            }
        }
        /// <summary>
        /// Source file name
        /// </summary>
        public string Filename
        {
            get
            {
                return m_filename;
            }
            set
            {
                m_filename = value;
            }
        }

        /// <summary>
        /// Folder
        /// </summary>
        public string Folder
        {
            get
            {
                return m_folder;
            }
            set
            {
                m_folder = value;
            }
        }

        /// <summary>
        /// Header read dur dl file
        /// </summary>
        public string Header
        {
            get
            {
                return m_header;
            }
        }

        /// <summary>
        /// Gets folder from file name
        /// </summary>
        /// <returns>folder portion of file name</returns>
        private string GetFolder()
        {
            // Returns the text before the last backslash. "C:\docs\x.dl" gives "C:\docs", while
            // "x.dl" or "\x.dl" (backslash at index 0) give "".
            string folder = "";
            if (m_filename == null) return "";
            int idx = m_filename.LastIndexOf("\\");
            if (idx <= 0)
                folder = "";
            else folder = m_filename.Substring(0, idx);
            return folder;
        }


        /// <summary>
        /// No. of sides in Document List
        /// useful when online viewing tif images
        /// and there is 1 side per image
        /// </summary>
        /// <returns>No. of image sides</returns>
        public int GetSidesCount()
        {
            // Counts one side per page plus one for each page whose BackName is not null. For
            // example, two pages with one back give 3.
            int nTotalSides = 0;
            foreach (Page pg in m_pages)
            {
                nTotalSides++;
                if (pg.BackName != null)
                {
                    nTotalSides++;
                }
            }
            return nTotalSides;
        }

        /// <summary>
        /// Gets page by image position
        /// </summary>
        /// <param name="npos">Position</param>
        /// <param name="back">True if back is side is the position</param>
        /// <returns>Page object</returns>
        public Page GetPageBySidePosition(int npos, ref bool back)
        {
            // Linear scan in which the first match wins. A back position is only tested when
            // BackName is not null. With no match, null is returned and back is left unchanged.
            foreach (Page pg in m_pages)
            {
                if (pg.FrontPosition == npos)
                {
                    back = false;
                    return pg;
                }
                if (pg.BackName != null)
                {
                    if (pg.BackPosition == npos)
                    {
                        back = true;
                        return pg;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Gets page by image position and its page index
        /// </summary>
        public Page GetPageBySidePosition(int npos, ref bool back, ref int pageidx)
        {
            // pageidx ends as the zero-based index of the returned page. With no match it equals
            // the page count.
            pageidx = 0;
            foreach (Page pg in m_pages)
            {
                if (pg.FrontPosition == npos)
                {
                    back = false;
                    return pg;
                }
                if (pg.BackName != null)
                {
                    if (pg.BackPosition == npos)
                    {
                        back = true;
                        return pg;
                    }
                }
                pageidx++;
            }
            return null;
        }

        /// <summary>
        /// Loads pages into data structures
        /// Various formats depending on origon of document pages
        /// </summary>
        virtual public bool LoadPages(ref string err)
        {
            // Reads from the stored Filename, so Filename must be set first.
            return LoadPages(m_filename, ref err);
        }

        /// <summary>
        /// Reads pages and fills the m_pages LIST<>
        /// in csv format
        /// </summary>
        /// <param name="filename">Document list file name</param>
        /// <param name="err">Err msg</param>
        virtual public bool LoadPages(string filename, ref string err)
        {
            Page page;
            string strFrontFileName = null;
            string strFrontRot = null;
            string strBackFileName = null;
            string strBackRot = null;
            int nRotation;
            // Filename and Folder are updated before reading, so they change even when the load
            // fails.
            m_filename = filename;
            m_folder = GetFolder();
            // Pages are cleared first. On a format error, rows read before the bad line stay in
            // the list.
            m_pages.Clear();
            int nPageNum = 0;
            char quote = '\"';

            // Only IOException, including file-not-found and directory-not-found, becomes a false
            // return. Other exceptions from opening or reading, such as those caused by a null
            // file name, reach the caller.
            try
            {
                using (StreamReader sr = File.OpenText(filename))
                {
                    // The first line is the header. An empty file (ReadLine returns null) or a
                    // blank first line fails the load.
                    m_header = sr.ReadLine();
                    if (m_header == null || m_header == "")
                    {
                        err = "Incorrect dl format";
                        return false;
                    }
                    m_header = m_header.Replace(quote.ToString(), "");
                    string s;
                    // Unlike the string-array loader, a blank line here splits into one field and
                    // fails the load instead of ending it, so a trailing empty line makes the
                    // whole file invalid.
                    while ((s = sr.ReadLine()) != null)
                    {
                        // parse
                        string[] arr = s.Split(',');
                        if (arr.Length != 4)
                        {
                            err = "Incorrect dl format";
                            return false;
                        }
                        page = new Page();
                        // gets rid of double quotes
                        strFrontFileName = arr[0].Replace(quote.ToString(), "");
                        strFrontRot = arr[1].Replace(quote.ToString(), "");
                        strBackFileName = arr[2].Replace(quote.ToString(), "");
                        strBackRot = arr[3].Replace(quote.ToString(), "");
                        // An empty front name skips the row without using a position, as in the
                        // string-array loader.
                        if (strFrontFileName != "")
                        {
                            page.FrontName = strFrontFileName;
                            nPageNum++;
                            page.FrontPosition = nPageNum;
                            if (!int.TryParse(strFrontRot, out nRotation))
                            {
                                err = "Incorrect dl format";
                                return false;
                            }
                            page.FrontRotation = nRotation;
                            if (strBackFileName != "")
                            {
                                page.BackName = strBackFileName;
                                if (!int.TryParse(strBackRot, out nRotation))
                                {
                                    err = "Incorrect dl format";
                                    return false;
                                }
                                page.BackRotation = nRotation;
                                nPageNum++;
                                page.BackPosition = nPageNum;

                                m_pages.Add(page);
                            }
                            else
                            {
                                m_pages.Add(page);
                            }
                        }
                    }
                }
                return true;
            }
            catch (IOException e)
            {
                err = "dl read. " + e.Message;
                return false;
            }
        }

        /// <summary>
        /// Build a default document list from a blob
        /// when no dl files are available for non scanned document
        /// </summary>
        /// <param name="blob"></param>
        public void BuildDefaultDocumentList(int blob, int numpages, string extn)
        {
            // Appends without clearing, so calling this after a load adds to the existing pages.
            // For example, numpages 3 with ".tif" adds pg1.tif, pg2.tif and pg3.tif at positions 1
            // to 3, all single-sided with rotation 0. Zero or negative numpages adds nothing.
            for (int i = 0; i < numpages; i++)
            {
                Page page = new Page();
                page.FrontName = "pg" + (i + 1) + extn;
                page.FrontRotation = 0;
                page.FrontPosition = i + 1;
                m_pages.Add(page);
            }

            return;
        }
        /// <summary>
        /// Copies all data from current object into a new one
        /// Actually recreate a new pagelist from the old one
        /// </summary>
        /// <param name="outpages">Output document page object</param>
        /// <returns>DocumentPages object</returns>
        public DListBase Copy(ref DListBase outpages)
        {
            // Always builds a new object, assigns it to outpages and returns the same reference.
            // Header is not copied, so the copy's Header stays "".
            outpages = new DListBase();
            outpages.Filename = m_filename;
            outpages.Folder = m_folder;
            foreach (Page hold in m_pages)
            {
                // Each Page is rebuilt field by field, so changing a copied page does not alter
                // the original page object.
                Page inspage = new Page();
                inspage.FrontName = hold.FrontName;
                inspage.FrontFileName = hold.FrontFileName;
                inspage.FrontRotation = hold.FrontRotation;
                inspage.FrontPosition = hold.FrontPosition;
                inspage.BackName = hold.BackName;
                inspage.BackFileName = hold.BackFileName;
                inspage.BackRotation = hold.BackRotation;
                inspage.BackPosition = hold.BackPosition;
                outpages.Pages.Add(inspage);
            }
            return outpages;
        }

        /// <summary>
        /// Determines if this document page list is the same as
        /// the input page list.
        /// </summary>
        /// <param name="pages">List of pages</param>
        /// <returns>True if equivalent</returns>
        public bool EqualPages(DListBase pages)
        {
            int nidx = 0;
            // The lists must have the same length and match pairwise by index on all eight fields.
            // Strings are compared by value, so two separately loaded but identical lists are
            // equal.
            if (m_pages.Count != pages.Pages.Count) return false;
            foreach (Page pg1 in m_pages)
            {
                if (pg1.FrontName != pages.Pages[nidx].FrontName ||
                    pg1.FrontFileName != pages.Pages[nidx].FrontFileName ||
                    pg1.FrontRotation != pages.Pages[nidx].FrontRotation ||
                    pg1.FrontPosition != pages.Pages[nidx].FrontPosition ||
                    pg1.BackName != pages.Pages[nidx].BackName ||
                    pg1.BackFileName != pages.Pages[nidx].BackFileName ||
                    pg1.BackRotation != pages.Pages[nidx].BackRotation ||
                    pg1.BackPosition != pages.Pages[nidx].BackPosition) return false;
                nidx++;
            }
            return true;
        }

        /// <summary>
        /// Writes document list file (in .dl format)
        /// </summary>
        /// <param name="FileName">File name</param>
        public bool Write(string FileName, ref string err)
        {
            // Writes using the header kept from the last load.
            return Write(FileName, m_header, ref err);
        }

        /// <summary>
        /// Writes dl file
        /// </summary>
        /// <param name="FileName">File name</param>
        /// <param name="header">File header</param>
        /// <returns>True if write succeeded</returns>
        public bool Write(string FileName, string header, ref string err)
        {
            try
            {
                // File.CreateText overwrites any existing file of that name.
                using (StreamWriter sw = File.CreateText(FileName))
                {
                    sw.WriteLine(header);
                    string string_write;
                    foreach (Page pg in m_pages)
                    {
                        string_write = "";
                        // Each row is the front name in quotes and its rotation, then the back.
                        // For example, "a.tif" at 90 with no back writes "a.tif",90,"",0 (with the
                        // name in quotes). Positions are not written, so reloading renumbers the
                        // sides from 1.
                        string_write = "\"" + pg.FrontName + "\"," + pg.FrontRotation + ",";
                        if (pg.BackName == null)
                            string_write += "\"\",0";
                        else
                            string_write += "\"" + pg.BackName + "\"," + pg.BackRotation;
                        sw.WriteLine(string_write);
                    }
                }
                return true;
            }
            catch (Exception e)
            {
                // Any exception is caught here, unlike the file loader, which catches only
                // IOException.
                err = "Write dl file error\n" + e.Message;
                return false;
            }
        }
    }
}

/*
 * Parses two text formats for an archived document into lists of objects. Links.GetData reads an
 * array whose first non-empty entry names the source document type, then a NUM_LINKS:n entry, then
 * LKi_* key:value entries that fill one Link after another; it succeeds only when exactly n links
 * were completed. DocumentAnnotations.LoadAnnotations splits a string into records on form feeds
 * and each record into key:value lines, building DocumentAnnotation objects that wrap a
 * DbImageViewer.Annotation for drawing. FilterAnnotations and FindByGraphicalData then pick a
 * page's annotations and map a drawn one back to its record. Colours travel as BGR integers and
 * are converted by the static helpers.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace DbWebQViewer
{
    public class Links
    {
        #region Variables
        private List<Link> m_documentlinks = new List<Link>();
       
        #endregion

        #region Public Methods
        public List<Link> DocumentLinks
        {
            get { return m_documentlinks; }
            set { m_documentlinks = value; }
        }

        // Parse the link definitions response. The first entry is the name of the
        // document type from which the link data originated.
        public bool GetData(string[] arrdata)
        {
            // First non-empty entry; it names the source document type and is copied into every
            // Link.
            string strrequest = null; // archive info
            // -1 until a NUM_LINKS entry is parsed; if none is found, the final count check fails
            // because no number of links equals -1.
            int nlinkcount = -1;
            int nval = 0;
            // 1-based index of the link being filled; only keys carrying this index, such as
            // LK2_DESC for the second link, are matched.
            int currentlinkidx = 0;
            bool bretrievedrequest = false;
            bool bgotsourcefieldno = false;
            bool bgotdestfieldno = false;
            bool bgotdesc = false;
            bool bgotdestdoctype = false;
            Link docannot = null;
            // Reset the links i.e. the previous links are cleared.
            m_documentlinks.Clear();

            // Null input returns false after the list has already been emptied.
            if (arrdata == null)
                return false;
            for (int i = 0; i < arrdata.Length; i++)
            {
                // An empty entry before the name is not skipped here; it falls through to the
                // NUM_LINKS check.
                if (strrequest == null)
                {
                    if (!string.IsNullOrEmpty(arrdata[i]))
                    {
                        strrequest = arrdata[i];
                        continue;
                    }
                }
                if (nlinkcount < 0)
                {
                    string[] split = new string[2];
                    if (DbArchiveLib.Common.Split(arrdata[i], ref split[0], ref split[1], ':'))
                    {
                        // Keys are compared upper-cased, so num_links:3 is accepted; a value that
                        // doesn't parse as an integer leaves the count unset, and later entries
                        // are tried again.
                        if (split[0].ToUpper() == "NUM_LINKS")
                        {
                            if (Int32.TryParse(split[1], out nval))
                            {
                                nlinkcount = nval;
                                currentlinkidx = 1;
                                bgotsourcefieldno = false;
                                bgotdestfieldno = false;
                                bgotdesc = false;
                                bgotdestdoctype = false;
                                docannot = new Link();
                                docannot.DocumentTypeName = strrequest;
                                continue;
                            }
                        }
                    }
                }
                // With a count of 0 nothing is collected and the result is true, since 0 links
                // match the announced 0.
                if (nlinkcount > 0)
                {
                    bool bgotsomething = false;
                    string[] split = new string[2];
                    
                    if (DbArchiveLib.Common.Split(arrdata[i], ref split[0], ref split[1], ':'))
                    {
                        if (split[0].ToUpper() == string.Format("LK{0}_DESC", currentlinkidx))
                        {
                            if (!(string.IsNullOrEmpty(split[1])))
                            {
                                docannot.Description = split[1];
                                bgotdesc = true;
                                bgotsomething = true;
                            }
                        }
                        else if (split[0].ToUpper() == string.Format("LK{0}_DEST_DOC_TYPE", currentlinkidx))
                        {
                            if (!(string.IsNullOrEmpty(split[1])))
                            {
                                docannot.DocumentTypeNameTarget = split[1];
                                bgotdestdoctype = true;
                                bgotsomething = true;
                            }
                        }
                        else if (split[0].ToUpper() == string.Format("LK{0}_SOURCE_FIELD_NO", currentlinkidx))
                        {
                            if (Int32.TryParse(split[1], out nval))
                            {
                                docannot.TagIndexSource = nval;
                                bgotsourcefieldno = true;
                                bgotsomething = true;
                            }
                        }
                        else if (split[0].ToUpper() == string.Format("LK{0}_DEST_FIELD_NO", currentlinkidx))
                        {
                            if (Int32.TryParse(split[1], out nval))
                            {
                                docannot.TagIndexTarget = nval;
                                bgotdestfieldno = true;
                                bgotsomething = true;
                            }
                        }
                        // Completion is checked only when this entry set a field, so all four
                        // fields must arrive, in any order, before a link is added; a repeated key
                        // overwrites the earlier value.
                        if (bgotsomething)
                        {
                            if (bgotdestfieldno && bgotsourcefieldno != false && bgotdestdoctype != false && bgotdesc)
                            {
                                m_documentlinks.Add(docannot);
                                // For NUM_LINKS:2, the four LK1_ entries complete link 1 and the
                                // index moves to 2; the fourth LK2_ entry then adds link 2 and
                                // ends the loop.
                                if (currentlinkidx == nlinkcount)
                                {
                                    break; // reached the end
                                }
                                currentlinkidx++;
                                bgotsourcefieldno = false;
                                bgotdestfieldno = false;
                                bgotdesc = false;
                                bgotdestdoctype = false;
                                docannot = new Link();
                                docannot.DocumentTypeName = strrequest;
                            }
                        }
                    }
                }
            }
            
            // Fewer complete links than announced makes the parse fail, though the links read so
            // far stay in DocumentLinks.
            if (m_documentlinks.Count != nlinkcount)
                return false;
            
            return true;
        }
        #endregion
    }

    public class DocumentAnnotations
    {
        #region Variables
        private List<DocumentAnnotation> m_annotations = new List<DocumentAnnotation>();
        #endregion

        #region Public Methods
        public List<DocumentAnnotation> Annotations
        {
            get { return m_annotations; }
            set { m_annotations = value; }
        }
        
        /// <summary>
        /// Swaps the lowest and third bytes and drops the top byte, e.g. 0x00112233 becomes
        /// 0x00332211; applying it twice returns the original low 24 bits.
        /// </summary>
        public static int BGR2RGB(int x)
        {
            return (x & 0xFF) << 16 | (x & 0xFF00) | (x & 0xFF0000) >> 16;
        }

        /// <summary>
        /// Alpha is ignored; R 0x12, G 0x34, B 0x56 gives 0x563412.
        /// </summary>
        public static int ARGB2BGRValue(Color objrgb)
        {
            // it is a little-endian dword (0x00BBGGRR)
            int val = (int)objrgb.R + ((int)objrgb.G) * 256 + ((int)objrgb.B) * 65536;
            return val;
        }

        /// <summary>
        /// Inverse of ARGB2BGRValue with alpha forced to 255: 0x563412 gives R 0x12, G 0x34, B
        /// 0x56, and bits above the third byte are ignored.
        /// </summary>
        private Color BGR2ARGBColor(int nbgr)
        {
            int b = (nbgr & 0xFF0000) / 0x10000;
            int g = (nbgr & 0xFF00) / 0x100;
            int r = nbgr & 0xFF;
            return Color.FromArgb(255, r, g, b);
        }

        /// <summary>
        /// Empties the caller's list and refills it with the GraphicalData of every annotation that
        /// is not marked deleted and whose PageIdx equals pageidx.
        /// </summary>
        public void FilterAnnotations(List<DbImageViewer.Annotation> annotations, int pageidx)
        {
            annotations.Clear();
            foreach (DocumentAnnotation annot in m_annotations)
            {
                if (annot.IsDeleted == false && annot.PageIdx == pageidx)
                {
                    annotations.Add(annot.GraphicalData);
                }
            }
        }

        /// <summary>
        /// Rebuilds m_annotations from data: records are separated by form feeds, the fields within
        /// a record by newlines, and each field is key:value.
        /// </summary>
        public void LoadAnnotations(string data)
        {
            string strannot = data;
            string[] annotations;
            int nval, root = 0;
            string strannotation;
            DocumentAnnotation objdocannotation;
            string[] fields;
            string key, value, rawvalue, strvalue;

            annotations = strannot.Split('\x0C');

            nval = 0;
            // root numbers the records from 1 in input order and names each annotation after it;
            // discarded records are counted too, so a name always matches the record's position in
            // the data.
            root = 1;
            m_annotations.Clear();

            foreach (string annot in annotations)
            {
                strannotation = annot;
                objdocannotation = new DocumentAnnotation();
                objdocannotation.GraphicalData = new DbImageViewer.Annotation();
                // set default to highlight
                objdocannotation.GraphicalData.Type = 3;
                objdocannotation.GraphicalData.Highlight = true;
                
                objdocannotation.GraphicalData.Name = root.ToString();

                fields = strannotation.Split('\n');
                
                foreach (string field in fields)
                {
                    key = "";
                    value = "";
                    // Each field is trimmed before splitting, which also strips a trailing
                    // carriage return; keys match case-insensitively and unknown keys are ignored.
                    rawvalue = field.Trim();

                    if (DbArchiveLib.Common.Split(rawvalue, ref key, ref value, ':'))
                    {

                        if (key.ToUpper() == "ARCH_USER")
                        {
                            objdocannotation.GraphicalData.UserData = value;
                        }
                        else if (key.ToUpper() == "ARCH_DATE")
                        {
                            // Date and time keep the raw text on the DocumentAnnotation and a
                            // converted form on GraphicalData.
                            objdocannotation.GraphicalData.Date = Common.DateGBToLocale(value);
                            objdocannotation.Date = value;
                        }
                        else if (key.ToUpper() == "TYPE")
                        {
                            // A value that doesn't parse as an integer leaves the default or
                            // earlier setting in place; the same holds for every numeric key
                            // below.
                            if (Int32.TryParse(value, out nval))
                                objdocannotation.GraphicalData.Type = nval;
                        }
                        else if (key.ToUpper() == "VALUE")
                        {
                            // Escaped line-break sequences in the text are turned into real ones
                            // by Decode.
                            objdocannotation.GraphicalData.Text = Decode(value);
                        }
                        else if (key.ToUpper() == "XPOS")
                        {
                            if (Int32.TryParse(value, out nval))
                                objdocannotation.GraphicalData.Left = nval;
                        }
                        else if (key.ToUpper() == "YPOS")
                        {
                            if (Int32.TryParse(value, out nval))
                                objdocannotation.GraphicalData.Top = nval;
                        }
                        else if (key.ToUpper() == "WIDTH")
                        {
                            if (Int32.TryParse(value, out nval))
                                objdocannotation.GraphicalData.Width = nval;
                        }
                        else if (key.ToUpper() == "HEIGHT")
                        {
                            if (Int32.TryParse(value, out nval))
                                objdocannotation.GraphicalData.Height = nval;
                        }
                        else if (key.ToUpper() == "BACK_COLOUR")
                        {
                            // Colours arrive as BGR integers and become opaque Colors through
                            // BGR2ARGBColor.
                            if (Int32.TryParse(value, out nval))
                                objdocannotation.GraphicalData.BackColor = BGR2ARGBColor(nval);
                        }
                        else if (key.ToUpper() == "FORE_COLOUR")
                        {
                            if (Int32.TryParse(value, out nval))
                                objdocannotation.GraphicalData.ForeColor = BGR2ARGBColor(nval);
                        }
                        else if (key.ToUpper() == "TIME")
                        {
                            objdocannotation.GraphicalData.Time = Common.TimeSecsSinceMidnightToLocale(value);
                            objdocannotation.Time = value;
                        }
                        else if (key.ToUpper() == "FONT_NAME")
                            objdocannotation.GraphicalData.FontName = value;
                        else if (key.ToUpper() == "FONT_SIZE")
                        {
                            if (Int32.TryParse(value, out nval))
                                objdocannotation.GraphicalData.FontSize = nval;
                        }
                        else if (key.ToUpper() == "PG_NO")
                        {
                            if (Int32.TryParse(value, out nval))
                                objdocannotation.PageIdx = nval;
                        }
                    }
                }
                // Only records whose PageIdx is above zero after parsing are kept.
                if (objdocannotation.PageIdx > 0)
                    m_annotations.Add(objdocannotation);
                root++;
            }
        }

        /// <summary>
        /// Replaces the two-character sequences backslash-n and backslash-r with a real newline and
        /// carriage return, so "a\nb" written with a literal backslash becomes two lines.
        /// </summary>
        private string Decode(string strin)
        {
            string strresult = "";
            strresult = strin.Replace("\\n", "\n");
            strresult = strresult.Replace("\\r", "\r");
            return strresult;
        }

        /// <summary>
        /// Returns the first record whose GraphicalData compares == to objannot, or null, so a
        /// drawn annotation can be traced back to its record.
        /// </summary>
        public DocumentAnnotation FindByGraphicalData(DbImageViewer.Annotation objannot)
        {
            foreach (DocumentAnnotation objsearch in m_annotations)
            {
                if (objsearch.GraphicalData != null && objsearch.GraphicalData == objannot)
                {
                    return objsearch;
                }
            }
            return null;
        }
        #endregion
    }
}

/*
 * Holds a named list of Tag name/value pairs and reads or writes them as a text file whose first
 * line is the name and whose later lines are name:value.
 */
using System;
using System.IO;
using System.Collections.Generic;

namespace DbArchiveLib
{
    public class TagContainer
    {
        #region data
        private List<Tag> m_tags;
        string m_name = null;
        #endregion

        #region accessors
        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }

        public List<Tag> Tags
        {
            get { return m_tags; }
            set { m_tags = value; }
        }
        #endregion

        #region constructors
        public TagContainer()
        {
            m_name = null;
            m_tags = new List<Tag>();
        }

        /// <summary>
        /// Copies the entries into a new list, so later adds or removals on objtags do not change
        /// this container.
        /// </summary>
        public TagContainer(string name, List<Tag> objtags)
        {
            m_name = name;
            m_tags = new List<Tag>();
            foreach (Tag op in objtags) m_tags.Add(op);
        }
        #endregion

        #region routines
        /// <summary>
        /// An empty first line fails. Later lines without a colon, or starting with one, are
        /// skipped. The value is everything after the first colon, so "Ref:12:A" gives name "Ref"
        /// and value "12:A". Only IOException is caught; other exceptions reach the caller.
        /// </summary>
        public bool Read(string filename, ref string err)
        {
            // Cleared first, so a failed read leaves the list empty or partly filled.
            m_tags.Clear();
            string line = null;
            int indx =0;
            Tag tag = null;
            
            try
            {
                using (StreamReader sr = System.IO.File.OpenText(filename))
                {
                    m_name = sr.ReadLine();
                    if (m_name == null || m_name == "")
                    {
                        err = "Incorrect tag file format";
                        return false;
                    }

                    while ((line = sr.ReadLine()) != null)
                    {
                        indx = line.IndexOf(":");
                        if (indx > 0 && indx < line.Length)
                        {
                            tag = new Tag();
                            tag.Name = line.Substring(0, indx);
                            tag.Value = line.Substring(indx + 1, line.Length - (indx + 1));
                            m_tags.Add(tag);
                        }
                    }
                    return true;
                }

            }
            catch (IOException e)
            {
                err = "tags read error. " + e.Message;
            }


            return false;
        }

        /// <summary>
        /// Creates or overwrites FileName. Tags whose value is null or empty are left out, so
        /// reading the file back yields fewer tags.
        /// </summary>
        public bool Write(string FileName, ref string  err)
        {
            try
            {
                using (StreamWriter sw = File.CreateText(FileName))
                {
                    sw.WriteLine(m_name);
                    foreach (Tag op in m_tags)
                    {
                        if (op.Value != null && op.Value != "") sw.WriteLine(op.Name + ":" + op.Value);
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                err = "DbArchive document deposit tags file create error\n" + ex.Message;
                return false;
            }
        }
        #endregion
    }
}

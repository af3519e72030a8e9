/*
 * Holds a named list of name/value tags and moves it to and from a text file. The first line of
 * the file is the container name, and each later line is one "name:value" pair. Read replaces the
 * in-memory tags with what the file holds, and Write saves them back. Both report the errors they
 * catch through a false return and a message in err rather than by throwing.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace DbCapExport
{
    public class TagContainer
    {
        List<Tag> m_tags;
        string m_name;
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
        #region Public methods

        public TagContainer()
        {
            m_name = null;
            m_tags = new List<Tag>();
        }
        /// <summary>
        /// Copies the given tags into a fresh list, so later changes to the caller's list do not
        /// reach this container; a null list throws.
        /// </summary>
        public TagContainer(string name, List<Tag> objtags)
        {
            m_name = name;
            m_tags = new List<Tag>();
            foreach (Tag tag in objtags)
            {
                m_tags.Add(tag);
            }
        }
        public bool Read(string filename, ref string err)
        {
            // Cleared first, so any failed read leaves the tag list empty.
            m_tags.Clear();
            try
            {
                using (StreamReader sr = File.OpenText(filename))
                {
                    #region
                    m_name = sr.ReadLine();
                    if (m_name == null || m_name == "")
                    {
                        err = "Incorrect tag file format";
                        return false;
                    }
                    string l = null;
                    int index;
                    Tag tag;
                    while ((l = sr.ReadLine()) != null)
                    {
                        index = l.IndexOf(":");
                        // Splits at the first colon: "Type:Invoice" gives Type and Invoice, and
                        // "a:b:c" gives a and "b:c". Lines with no colon or a leading colon are
                        // skipped.
                        if (index > 0 && index < l.Length)
                        {
                            tag = new Tag();
                            tag.Name = l.Substring(0, index);
                            tag.Value = l.Substring(index + 1, l.Length - (index + 1));
                            m_tags.Add(tag);
                        }
                    }
                    return true;
                    #endregion
                }
            }
            catch (IOException e)
            {
                err = "tags read error. " + e.Message;
            }
            return false;
        }
        public bool Write(string FileName, ref string err)
        {
            try
            {
                #region
                using (StreamWriter sw = File.CreateText(FileName))
                {
                    sw.WriteLine(m_name);
                    foreach (Tag tag in m_tags)
                    {
                        // Tags with a null or empty value are not written, so they do not come
                        // back on the next Read.
                        if (tag.Value != null && tag.Value != "")
                            sw.WriteLine(tag.Name + ":" + tag.Value);
                    }
                }
                return true;
                #endregion
            }
            catch (Exception e)
            {
                err = "Document tags file create error\n" + e.Message;
                return false;
            }
        }
        #endregion
    }
}

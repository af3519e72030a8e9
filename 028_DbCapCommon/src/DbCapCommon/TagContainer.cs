/*
 * Holds a named list of name/value tags and moves it to and from a text file. In that file the
 * first line is the container name and each later line is a Name:Value pair. Read rebuilds the
 * name and tags from such a file, and Write produces the same layout from the current state.
 * TagsToString renders another container's tags as pairs, without the name line.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace DbCapCommon
{
    public class TagContainer
    {
        private List<Tag> m_tags;
        private string m_name;

        public string Name
        {
            get
            {
                return m_name;
            }
            set
            {
                m_name = value;
            }
        }

        public List<Tag> Tags
        {
            get
            {
                return m_tags;
            }
            set
            {
                m_tags = value;
            }
        }

        public TagContainer()
        {
            m_name = null;
            // Starts with an empty list rather than null, so Read and Write can be called on a new
            // instance.
            m_tags = new List<Tag>();
        }

        public TagContainer(string name, List<Tag> objtags)
        {
            m_name = name;
            // Copies the items into a new list, so later adds or removals on the caller's list do
            // not show here; the Tag objects themselves are shared.
            m_tags = new List<Tag>();
            foreach (Tag objtag in objtags)
            {
                m_tags.Add(objtag);
            }
        }

        public bool Read(string filename, ref string err)
        {
            // Tags are cleared before the file is opened, so a failed or rejected read leaves the
            // container empty.
            m_tags.Clear();
            try
            {
                using (StreamReader sr = File.OpenText(filename))
                {
                    m_name = sr.ReadLine();
                    if (m_name == null || m_name == "")
                    {
                        err = "Incorrect tag file format";
                        return false;
                    }
                    string s;
                    while ((s = sr.ReadLine()) != null)
                    {
                        // Splits at the first colon only, so "Ref:12:A" yields name "Ref" and
                        // value "12:A". Lines with no colon, or that start with a colon, are
                        // skipped, and "Ref:" gives an empty value.
                        int j = s.IndexOf(":");
                        if (j > 0 && j < s.Length)
                        {
                            Tag objtag = new Tag();
                            objtag.Name = s.Substring(0, j);
                            objtag.Value = s.Substring(j + 1, s.Length - (j + 1));
                            m_tags.Add(objtag);
                        }
                    }
                    return true; // file read ok
                }
            }
            catch (IOException exc)
            {
                err = "tags read error. " + exc.Message;
            }
            return true; // ignore error - just means no tag definitions
        }

        public string TagsToString(TagContainer objtags)
        {
            string tagString = "";
            if (objtags == null)
                return null;
            // Pairs are joined with a newline between them and none at the end; unlike Write, tags
            // with empty values are kept.
            foreach (Tag tag in objtags.Tags)
            {
                if (tagString != "")
                    tagString += "\n";
                tagString += tag.Name + ":" + tag.Value;
            }
            return tagString;
        }

        public bool Write(string FileName, ref string err)
        {
            try
            {
                using (StreamWriter sw = File.CreateText(FileName))
                {
                    sw.WriteLine(m_name);
                    foreach (Tag objtag in m_tags)
                    {
                        // Tags with a null or empty value are not written, so a later Read of this
                        // file will not return them.
                        if (objtag.Value != null && objtag.Value != "")
                            sw.WriteLine(objtag.Name + ":" + objtag.Value);
                    }
                }
                return true;
            }
            catch (Exception exc)
            {
                err = "Document tags file create error\n" + exc.Message;
                return false;
            }
        }
    }
}

using System.Collections.Generic;

namespace DbWebQViewer
{
    /// <summary>
    /// The tags of a document: its document type name and the tag names with their values, in the
    /// order of the tags file ("DOCTYPE" then "NAME:value" lines).
    /// </summary>
    public class Tags
    {
        private string m_documenttypename = "";
        private List<string> m_names = new List<string>();
        private List<string> m_values = new List<string>();

        public string DocumentTypeName
        {
            get { return m_documenttypename; }
            set { m_documenttypename = value; }
        }

        public List<string> Names
        {
            get { return m_names; }
        }

        public List<string> Values
        {
            get { return m_values; }
        }

        public void AddTagData(string name, string value)
        {
            m_names.Add(name);
            m_values.Add(value);
        }

        /// <summary>
        /// The first non-empty line is the document type name, the other "NAME:value" lines are
        /// the tags. False when there is no data at all.
        /// </summary>
        public bool GetData(string[] arrdata)
        {
            m_names.Clear();
            m_values.Clear();
            if (arrdata == null) return false;
            bool bgotdata = false;
            foreach (string str in arrdata)
            {
                if (string.IsNullOrEmpty(str)) continue;
                if (!bgotdata)
                {
                    m_documenttypename = str;
                    bgotdata = true;
                    continue;
                }
                string strname = "";
                string strvalue = "";
                if (DbArchiveLib.Common.Split(str, ref strname, ref strvalue, ':'))
                    AddTagData(strname, strvalue);
            }
            return bgotdata;
        }

        /// <summary>The tags as search conditions: S0F=name&amp;S0O=EQ&amp;S0V=value&amp;S1F=...</summary>
        public string TagsToURLPart()
        {
            string strurlpart = "";
            for (int iindex = 0; iindex < m_names.Count; iindex++)
            {
                if (iindex > 0)
                    strurlpart += "&";
                strurlpart += string.Format("S{0}F={1}&S{0}O=EQ&S{0}V={2}", iindex, m_names[iindex], m_values[iindex]);
            }
            return strurlpart;
        }
    }
}

/*
 * Rebuilds profile definitions from a flat string array sent by a server, and defines a simple tag
 * holder. admProfile.SetData reads its own header, then passes a shared index by ref to
 * admField.SetData for each field and to admdbcStateData.SetData for each state, so each reader
 * resumes where the previous one stopped. How many entries a field consumes depends on the server
 * version. admTag has the same shape as Tag, with defaults set by field initializers.
 */
using System;
using System.Collections.Generic;

namespace DbCapCommon
{
    public class admTag
    {
        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }
        public string Value
        {
            get { return m_value; }
            set { m_value = value; }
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
        string m_name = "";
        string m_value = "";
        int m_status = 0;
        string m_statusmessage = "";

    }

    public class admProfile
    {
        public List<admdbcStateData> DbcStates
        {
            get { return m_dbcstates; }
            set { m_dbcstates = value; }
        }
        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }
        public string DisplayName
        {
            get { return m_displayname; }
            set { m_displayname = value; }
        }

        public List<admField> Fields
        {
            get { return m_fields; }
            set { m_fields = value; }
        }

        /// <summary>
        /// Entries are read in this order: name, display name, field count, the fields, state
        /// count, then the states. Example at serverversion 105 with two fields: index 2 holds "2",
        /// the fields use 3–10 and 11–18, and index 19 holds the state count. A short array throws
        /// IndexOutOfRangeException partway through, leaving the lists partly refilled.
        /// </summary>
        public void SetData(int serverversion, string[] strdata)
        {
            int ii = 0;
            int n = 0;
            int statecount = 0;
            int fieldcount = 0;
            int j = 0;

            m_name = strdata[ii++];
            m_displayname = strdata[ii++];
            // Both lists are cleared before refilling, so calling SetData again replaces their
            // contents rather than appending to them.
            m_fields.Clear();

            // An unparsable count leaves the count at 0, so no fields are read, but the index has
            // still moved past the count entry.
            if (Int32.TryParse(strdata[ii++], out n))
                fieldcount = n;

            for (j = 0; j < fieldcount; j++)
            {
                admField field = new admField();
                field.SetData(serverversion, strdata, ref ii);
                m_fields.Add(field);
            }

            // State data follows the fields
            m_dbcstates.Clear();
            // States start right where the last field ended, so a wrong per-field entry count
            // shifts every later read.
            if (Int32.TryParse(strdata[ii++], out n))
                statecount = n;

            for (j = 0; j < statecount; j++)
            {
                admdbcStateData sd = new admdbcStateData();
                sd.SetData(strdata, ref ii);
                m_dbcstates.Add(sd);
            }
        }

        List<admField> m_fields = new List<admField>();
        List<admdbcStateData> m_dbcstates = new List<admdbcStateData>();

        string m_name = "";
        string m_displayname = "";
    }

    public class admField
    {
        public string Pattern
        {
            get { return m_pattern; }
            set { m_pattern = value; }
        }

        public int PatternMode
        {
            get { return m_patternmode; }
            set { m_patternmode = value; }
        }

        public int PatternAllowOverride
        {
            get { return m_patternallowoverride; }
            set { m_patternallowoverride = value; }
        }

        string m_name = "";
        string m_displayname = "";
        int m_datatype = 0;
        int m_datalocation = 0;
        int m_hidden = 0;

        string m_pattern = "";
        int m_patternmode = 0;
        int m_patternallowoverride = 0;
        
        public admField()
        {
        }

        public int Hidden
        {
            get { return m_hidden; }
            set { m_hidden = value; }
        }
        public int DataType
        {
            get { return m_datatype; }
            set { m_datatype = value; }
        }
        public int DataLocation
        {
            get { return m_datalocation; }
            set { m_datalocation = value; }
        }
        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }
        public string DisplayName
        {
            get { return m_displayname; }
            set { m_displayname = value; }
        }

        /// <summary>
        /// Consumes five entries, or eight when serverversion is 105 or higher, and advances the
        /// caller's dataidx past them. A value that fails to parse keeps the field's previous
        /// number (0 for a new admField) instead of throwing.
        /// </summary>
        public void SetData(int serverversion, string[] strdata, ref int dataidx)
        {
            int n = 0;

            m_name = strdata[dataidx++];
            m_displayname = strdata[dataidx++];

            if (Int32.TryParse(strdata[dataidx++], out n))
                m_datalocation = n;
            if (Int32.TryParse(strdata[dataidx++], out n))
                m_datatype = n;
            if (Int32.TryParse(strdata[dataidx++], out n))
                m_hidden = n;

            if (serverversion >= 105)
            {
                m_pattern = strdata[dataidx++];
                if (Int32.TryParse(strdata[dataidx++], out n))
                    m_patternmode = n;
                if (Int32.TryParse(strdata[dataidx++], out n))
                    m_patternallowoverride = n;
            }
        }
    }
}

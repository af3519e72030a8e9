/*
 * Holds one named value with an integer status and a status message, exposed as plain read-write
 * properties with no checks.
 */
namespace DbCapCommon
{
    public class Tag
    {
        int m_status;
        string m_value;
        string m_name;

        public string Value
        {
            get { return m_value; }
            set { m_value = value; }
        }
        public string Name
        {
            set { m_name = value; }
            get { return m_name; }
        }
        public int Status
        {
            set { m_status = value; }
            get { return m_status; }
        }
        
        public string StatusMessage
        {
            set { m_statusmessage = value; }
            get { return m_statusmessage; }
        }
        string m_statusmessage = "";

        /// <summary>
        /// Every string starts empty rather than null and status starts at 0, so a new Tag can be
        /// read without null checks.
        /// </summary>
        public Tag()
        {
            m_status = 0;
            m_value = "";
            m_name = "";
        }
    }
}

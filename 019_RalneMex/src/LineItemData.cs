/*
 * Carries the data for one line item: a name and value, integer Left, Top, Width and Height,
 * integer flags, data type, status and line entry type codes, a status message, and a list of
 * name/value option items. Every member is a plain get/set property over a field, with strings
 * starting empty, integers at zero and the option list empty, so a new instance can be used
 * without any setup.
 */
using System;
using System.Collections.Generic;

namespace RalneMex
{
    public class LineItemData
    {
        private String m_name = "";
        private String m_value = "";
        private int m_left = 0;
        private int m_top = 0;
        private int m_width = 0;
        private int m_height = 0;
        /// <summary>
        /// Flags, data type, status and line entry type are raw integers; this class gives their
        /// values no meaning and does no range checks.
        /// </summary>
        private int m_flags = 0;
        private int m_datatype = 0;
        private int m_status = 0;
        private string m_statusmessage = "";
        private int m_lineentrytype = 0;
        /// <summary>
        /// Starts as an empty list, not null, so callers can add option items at once; the getter
        /// hands out this same list, so changes made through it alter this item, and the setter
        /// replaces the list outright.
        /// </summary>
        private List<KeyPair> m_optionitems = new List<KeyPair>();


        public int LineEntryType
        {
            get
            {
                return m_lineentrytype;
            }
            set
            {
                m_lineentrytype = value;
            }
        }

        public List<KeyPair> OptionItems
        {
            get
            {
                return m_optionitems;
            }
            set
            {
                m_optionitems = value;
            }
        }

        public String Name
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

        public String Value
        {
            get
            {
                return m_value;
            }
            set
            {
                m_value = value;
            }
        }

        public int Left
        {
            get
            {
                return m_left;
            }
            set
            {
                m_left = value;
            }
        }

        public int Top
        {
            get
            {
                return m_top;
            }
            set
            {
                m_top = value;
            }
        }

        public int Width
        {
            get
            {
                return m_width;
            }
            set
            {
                m_width = value;
            }
        }

        public int Height
        {
            get
            {
                return m_height;
            }
            set
            {
                m_height = value;
            }
        }

        public int Flags
        {
            get
            {
                return m_flags;
            }
            set
            {
                m_flags = value;
            }
        }

        public int DataType
        {
            get
            {
                return m_datatype;
            }
            set
            {
                m_datatype = value;
            }
        }


        public int Status
        {
            get
            {
                return m_status;
            }
            set
            {
                m_status = value;
            }
        }

        public string StatusMessage
        {
            get
            {
                return m_statusmessage;
            }
            set
            {
                m_statusmessage = value;
            }
        }
    }
}

/*
 * Plain settings object describing one template detection type: names, a format, a location
 * setting, a digit-count range, allowed delimiters and spaces, country fields and a list of search
 * strings. It has no logic; each property reads or writes its own backing field.
 */
using System.Collections.Generic;

namespace DbCapCommon
{
    public class TemplateDetectType
    {
        /// <summary>
        /// String settings start as empty strings rather than null, so a fresh instance can be read
        /// without null checks.
        /// </summary>
        private string m_templatetype = "";
        private string m_format = "";
        private string m_displayname = "";
        /// <summary>
        /// Numeric defaults hold until a caller sets them: Locate 0, distance 100, and a digit
        /// range of 5 to 9.
        /// </summary>
        private int m_locate = 0;
        private int m_floatingdistanceconst = 100;
        private string m_country = "";
        private int m_mindigits = 5;
        private int m_maxdigits = 9;
        private string m_delimsallowed = "";
        private bool m_spacesallowed = false;
        private string m_countryformat = "";
        /// <summary>
        /// The list is created up front, but the setter stores whatever reference it is given,
        /// including null, and shares it with the caller.
        /// </summary>
        private List<string> m_searchstrings = new List<string>();

        public List<string> SearchStrings
        {
            get
            {
                return m_searchstrings;
            }
            set
            {
                m_searchstrings = value;
            }
        }

        public string TemplateType
        {
            get
            {
                return m_templatetype;
            }
            set
            {
                m_templatetype = value;
            }
        }

        public string Format
        {
            get
            {
                return m_format;
            }
            set
            {
                m_format = value;
            }
        }

        public string DisplayName
        {
            get
            {
                return m_displayname;
            }
            set
            {
                m_displayname = value;
            }
        }

        public int Locate
        {
            get
            {
                return m_locate;
            }
            set
            {
                m_locate = value;
            }
        }

        public int FloatingDistanceConst
        {
            get
            {
                return m_floatingdistanceconst;
            }
            set
            {
                m_floatingdistanceconst = value;
            }
        }

        public string Country { get { return m_country; } set { m_country = value; } }

        /// <summary>
        /// Min and max are set independently; nothing here checks that MinDigits stays at or below
        /// MaxDigits.
        /// </summary>
        public int MinDigits { get { return m_mindigits; } set { m_mindigits = value; } }

        public int MaxDigits { get { return m_maxdigits; } set { m_maxdigits = value; } }

        public string DelimsAllowed { get { return m_delimsallowed; } set { m_delimsallowed = value; } }

        public bool SpacesAllowed { get { return m_spacesallowed; } set { m_spacesallowed = value; } }

        public string CountryFormat { get { return m_countryformat; } set { m_countryformat = value; } }
    }
}

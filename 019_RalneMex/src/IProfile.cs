/*
 * Holds a name and a display name, each kept in a private field behind a private property with a
 * plain getter and setter.
 */
using System;

namespace RalneMex
{
    class IProfile
    {
        private String m_name;
        private String m_displayname;

        private String Name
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

        private String DisplayName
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
    }
}

/*
 * Pairs a name with a value as two strings, both starting empty rather than null, so reading
 * either before it is set gives an empty string.
 */
using System;

namespace RalneMex
{
    public class KeyPair
    {
        private string m_name = "";
        private string m_value = "";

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
    }
}

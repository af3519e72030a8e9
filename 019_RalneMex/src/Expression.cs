/*
 * Holds a name, an operation and a value as three strings, each starting empty so reads return an
 * empty string until a caller assigns one.
 */
namespace RalneMex
{
    public class Expression
    {
        string m_name = "";
        string m_operation = "";
        string m_value = "";

        public Expression()
        {
        }

        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }

        public string Operation
        {
            get { return m_operation; }
            set { m_operation = value; }
        }

        public string Value
        {
            get { return m_value; }
            set { m_value = value; }
        }

    }
}

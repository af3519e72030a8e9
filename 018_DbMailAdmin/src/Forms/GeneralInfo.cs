/*
 * Carries six general settings and renders them as a [General] section of name=value lines. Every
 * string starts empty and DefaultNotify starts at zero, so a new instance renders with blank
 * values and DefaultNotify=0.
 */
namespace DbMailAdmin.Forms
{
    public class GeneralInfo
    {
        string _Delivery = string.Empty;
        string _Administrator = string.Empty;
        string _DefaultFrom = string.Empty;
        string _DefaultReplyTo = string.Empty;
        string _AddressBook = string.Empty;
        int _DefaultNotify = 0;

        public GeneralInfo()
        {
            _Delivery = string.Empty;
            _Administrator = string.Empty;
            _DefaultFrom = string.Empty;
            _DefaultReplyTo = string.Empty;
            _AddressBook = string.Empty;
            _DefaultNotify = 0;
        }

        /// <summary>
        /// Setters store values exactly as given, with no validation or trimming; the other
        /// properties work the same way.
        /// </summary>
        public string Delivery
        {
            get { return _Delivery; }
            set { _Delivery = value; }
        }

        public string Administrator
        {
            get { return _Administrator; }
            set { _Administrator = value; }
        }

        public string DefaultFrom
        {
            get { return _DefaultFrom; }
            set { _DefaultFrom = value; }
        }

        public string DefaultReplyTo
        {
            get { return _DefaultReplyTo; }
            set { _DefaultReplyTo = value; }
        }

        public string AddressBook
        {
            get { return _AddressBook; }
            set { _AddressBook = value; }
        }

        public int DefaultNotify
        {
            get { return _DefaultNotify; }
            set { _DefaultNotify = value; }
        }

        public override string ToString()
        {
            // Joins the header and six Key=Value pairs with CRLF, with no trailing line break.
            // With the defaults it yields seven lines: [General], Delivery=, Administrator=,
            // DefaultFrom=, DefaultReplyTo=, AddressBook= and DefaultNotify=0. A null set through
            // a property prints as an empty value, because string.Format treats null arguments as
            // empty.
            return string.Format("{0}\r\n{1}={2}\r\n{3}={4}\r\n{5}={6}\r\n{7}={8}\r\n{9}={10}\r\n{11}={12}"
                , "[General]"
                , "Delivery", Delivery
                , "Administrator", Administrator
                , "DefaultFrom", DefaultFrom
                , "DefaultReplyTo", DefaultReplyTo
                , "AddressBook", AddressBook
                , "DefaultNotify", DefaultNotify);
        }
    }
}

/*
 * Holds one phonebook entry as four settable strings plus a free Tag. PhonebookSearchType names
 * its first four members after NickName, Name, Company and FaxNo, in that order.
 */
namespace SolviFen.BusinessEntities
{
    public class AddressContact
    {
        string _nickName;
        string _name;
        string _company;
        string _faxNo;
        string _tag;

        public AddressContact()
        {
        }

        /// <summary>
        /// Fills the four searchable fields and leaves Tag null. The parameterless constructor
        /// leaves all five null.
        /// </summary>
        public AddressContact(string nickName, string name, string company, string faxNo)
        {
            _nickName = nickName;
            _name = name;
            _company = company;
            _faxNo = faxNo;
        }

        public string NickName
        {
            get { return _nickName; }
            set { _nickName = value; }
        }

        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }

        public string Company
        {
            get { return _company; }
            set { _company = value; }
        }

        public string FaxNo
        {
            get { return _faxNo; }
            set { _faxNo = value; }
        }

        /// <summary>
        /// Neither constructor sets Tag, so it reads null until a caller assigns it.
        /// </summary>
        public string Tag
        {
            get { return _tag; }
            set { _tag = value; }
        }
    }
}

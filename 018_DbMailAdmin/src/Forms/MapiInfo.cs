/*
 * Holds the MAPI profile name and writes it as ini text: ToString gives "[MAPI]", a CRLF, then
 * "Profile=" and the name.
 */
namespace DbMailAdmin.Forms
{
    public  class MapiInfo
    {
        private string _Profile = string.Empty;

        public MapiInfo()
        {
            this._Profile = string.Empty;
        }

        public string Profile
        {
            get { return _Profile; }
            set { _Profile = value; }
        }

        public override string ToString()
        {
            return string.Format("{0}\r\n{1}={2}", ConstantData.SECTIONMAPI, ConstantData.PROFILE,this.Profile);
        }
    }
}

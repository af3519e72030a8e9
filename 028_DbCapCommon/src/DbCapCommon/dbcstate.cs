/*
 * Data contract carrying a state number and two display messages between the WCF client and
 * service.
 */
using System.Runtime.Serialization;

namespace DbCapCommon
{
    [DataContract]
    public class dbcState
    {
        private int m_state = 0;
        private string m_tbcdisplaymessage = "";
        private string m_onholddisplaymessage = "";

        /// <summary>
        /// All members are optional. A message that omits one leaves it unset, and because
        /// DataContractSerializer skips field initializers, a missing string arrives as null rather
        /// than the empty default.
        /// </summary>
        [DataMember(IsRequired = false)]
        public int State
        {
            get
            {
                return m_state;
            }
            set
            {
                m_state = value;
            }
        }

        [DataMember(IsRequired = false)]
        public string TbcDisplayMessage
        {
            get
            {
                return m_tbcdisplaymessage;
            }
            set
            {
                m_tbcdisplaymessage = value;
            }
        }

        [DataMember(IsRequired = false)]
        public string OnHoldDisplayMessage
        {
            get
            {
                return m_onholddisplaymessage;
            }
            set
            {
                m_onholddisplaymessage = value;
            }
        }
    }
}

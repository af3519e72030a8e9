/*
 * Holds the identifying and descriptive fields of one template as plain properties, each getter
 * and setter reading or writing its own backing field with no checks, conversion or links between
 * fields.
 */
using System.Windows.Forms;

namespace TemplateManager
{	
	public class TemplateKey
	{
        /// <summary>
        /// Every string field starts as an empty string, so a new key returns "" rather than null
        /// until a setter assigns a value; setters store null as given.
        /// </summary>
        private string m_primaryid = "";
        private string m_secondaryid = "";
        private string m_userdata = "";
        private string m_username = "";
        private string m_detectiontext = "";
		private int    m_numsecondaries = 0;

	    private string m_templatetype = "";
	    private string m_country = "";

        //  This represents the Template Catagory for this illustration.
	    private string m_templatecatagory = ""; 

		/// <summary>
		/// This count is stored apart from SecondaryID; nothing here keeps the two in step, and any
		/// int, including a negative one, is kept.
		/// </summary>
		public int NumSecondaries
		{
			get
			{
				return m_numsecondaries;
			}
			set
			{
				m_numsecondaries = value;
			}
		}

		public string PrimaryID
		{
			get
			{
				return  m_primaryid;
			}
			set
			{
				m_primaryid = value;
			}
		}

		public string SecondaryID
		{
			get
			{
				return m_secondaryid;
			}
			set
			{
				m_secondaryid = value;
			}
		}

		public string UserData
		{
			get
			{
				return m_userdata;
			}
			set
			{
				m_userdata = value;
			}
		}

		public string UserName
		{
			get
			{
				return m_username;
			}
			set
			{
				m_username = value;
			}
		}

		public string DetectionText
		{
			get
			{
				return m_detectiontext;
			}
			set
			{
				m_detectiontext = value;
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

        public string Country
		{
			get
			{
				return m_country;
			}
			set
			{
				m_country = value;
			}
		}

         public string TemplateCatagory
		{
			get
			{
				return m_templatecatagory;
			}
			set
			{
				m_templatecatagory = value;
			}
		}
	}

}

/*
 * Holds the data for one page as two independent sides, front and back, each with an integer
 * position, a name, a file name and an integer rotation, all stored and returned exactly as set.
 */
namespace SyriRia
{
	public class Page
	{
		/// <summary>
		/// Front-side fields; the four back-side fields below mirror them one for one, and until
		/// set the strings are null and the integers zero.
		/// </summary>
		private int m_frontposition;
		private string m_frontname;
        private string m_frontfilename;
		private int m_frontrotation;
		private int m_backposition;
		private string m_backname;
        private string m_backfilename;
		private int m_backrotation;

		public int FrontPosition
		{
			set
			{
				m_frontposition = value;
			}
			get
			{
				return m_frontposition;
			}
		}

		public string FrontName
		{
			set
			{
				m_frontname = value;
			}
			get
			{
				return m_frontname;
			}
		}

        public string FrontFileName
        {
            set
            {
                m_frontfilename = value;
            }
            get
            {
                return m_frontfilename;
            }
        }

		/// <summary>
		/// Any int is accepted, with no range check.
		/// </summary>
		public int FrontRotation
		{
			set
			{
		m_frontrotation = value;
			}
			get
			{
				return m_frontrotation;
			}
		}

		public int BackPosition
		{
		 set
			{
				m_backposition = value;
			}
			get
			{
				return m_backposition;
			}
		}

	 	public string BackName
		{
			set
			{
				m_backname = value;
			}
			get
			{
				return m_backname;
			}
		}
		public string BackFileName
        {
            set
            {
                m_backfilename = value;
            }
            get
            {
                return m_backfilename;
            }
        }

		    /// <summary>
		    /// Kept apart from FrontRotation, so the two sides may differ.
		    /// </summary>
		    public int BackRotation
		{
			set
			{
				m_backrotation = value;
			}
			get
			{
				return m_backrotation;
			}
		}
	 }
}

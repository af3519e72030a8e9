/*
 * Describes one page as a front side and a back side, each with a position, a name, a file name
 * and a rotation. The class holds values only; each property reads or writes its own backing field
 * with no checks.
 */
namespace V1DocumentList
{
    public class Page
    {
        /// <summary>
        /// Numbers start at 0 and names at null, so a page whose back was never set keeps a null
        /// BackName and BackFileName.
        /// </summary>
        private int m_frontposition = 0;
        private string m_frontname = null;
        private string m_frontfilename = null;
        private int m_frontrotation = 0;
        private int m_backposition = 0;
        private string m_backname = null;
        private string m_backfilename = null;
        private int m_backrotation = 0;

        public int FrontPosition
        {
            get
            {
                return m_frontposition;
            }
            set
            {
                m_frontposition = value;
            }
        }

        public string FrontName
        {
            get
            {
                return m_frontname;
            }
            set
            {
                m_frontname = value;
            }
        }

        public string FrontFileName
        {
            get
            {
                return m_frontfilename;
            }
            set
            {
                m_frontfilename = value;
            }
        }

        /// <summary>
        /// The rotation is stored as given; no range or unit is checked here.
        /// </summary>
        public int FrontRotation
        {
            get
            {
                return m_frontrotation;
            }
            set
            {
                m_frontrotation = value;
            }
        }

        /// <summary>
        /// Back fields mirror the front ones and are set independently, so a page may have only one
        /// side filled in.
        /// </summary>
        public int BackPosition
        {
            get
            {
                return m_backposition;
            }
            set
            {
                m_backposition = value;
            }
        }

        public string BackName
        {
            get
            {
                return m_backname;
            }
            set
            {
                m_backname = value;
            }
        }

        public string BackFileName
        {
            get
            {
                return m_backfilename;
            }
            set
            {
                m_backfilename = value;
            }
        }

        public int BackRotation
        {
            get
            {
                return m_backrotation;
            }
            set
            {
                m_backrotation = value;
            }
        }
    }
}

/*
 * Describes one acquisition source and saves it to, or loads it from, an XML file with a
 * ScanSource root. A source has a name, a type (file import, TWAIN or Kofax), import and
 * post-import directories, a Kofax channel name, a progress-display string and two flags. SaveXML
 * writes every element each time and leaves empty strings as empty elements. LoadXML reads the
 * elements back by name, ignoring case. Folder exists only in memory and in Copy. When the file
 * can't be saved or loaded, the error is logged, its text is passed back in strerrmsg and the
 * method returns false.
 */
using System;
using System.Xml;

namespace DbAcqCommon
{
    public class AcqSource
    {
        private bool m_barcodedefer = false;
        private string m_name = "";
        private string m_folder = "";
        private string m_fileimportsource = "";
        private string m_postimportsource = "";
        private string m_kofaxchannelname = "";
        /// <summary>
        /// This is the starting type. LoadXML never assigns it explicitly, so a fresh instance
        /// keeps it when the file says "DbFileImport" or gives an unrecognised type.
        /// </summary>
        private Types.AcquisitionType m_acquistiontype = Types.AcquisitionType.ACQUIRE_DBFILEIMPORT;
        private string m_progressdisplay = "";
        private bool m_fileimport = false;

        public bool BarcodeDefer
        {
            get { return m_barcodedefer; }
            set { m_barcodedefer = value; }
        }
        public string Folder
        {
            get { return m_folder; }
            set { m_folder = value; }
        }
        public bool FileImport
        {
            get { return m_fileimport; }
            set { m_fileimport = value; }
        }
        public string ProgressDisplay
        {
            get { return m_progressdisplay; }
            set { m_progressdisplay = value; }
        }
        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }
        public string FileImportSource
        {
            get { return m_fileimportsource; }
            set { m_fileimportsource = value; }
        }
        public string PostImportSource
        {
            get { return m_postimportsource; }
            set { m_postimportsource = value; }
        }
        public string KofaxChannelName
        {
            get { return m_kofaxchannelname; }
            set { m_kofaxchannelname = value; }
        }
        public Types.AcquisitionType AcquistionType
        {
            get { return m_acquistiontype; }
            set { m_acquistiontype = value; }
        }

        public bool SaveXML(string filename, ref string strerrmsg)
        {
            XmlDocument doc = new XmlDocument();
            XmlElement element; ;

            //(1) the xml declaration is recommended, but not mandatory
            XmlDeclaration xmldecl = doc.CreateXmlDeclaration("1.0", "utf-8", null);

            XmlElement root = doc.CreateElement("ScanSource");
            doc.InsertBefore(xmldecl, doc.DocumentElement);
            doc.AppendChild(root);

            element = doc.CreateElement("AcquisitionType");
            // Any type other than file import or TWAIN is written as "Kofax". This matches the
            // three words LoadXML checks when reading.
            if (m_acquistiontype == Types.AcquisitionType.ACQUIRE_DBFILEIMPORT)
                element.InnerText = "DbFileImport";
            else if (m_acquistiontype == Types.AcquisitionType.ACQUIRE_DBTWAIN)
                element.InnerText = "DbTWAIN";
            else
                element.InnerText = "Kofax";
            root.AppendChild(element);

            element = doc.CreateElement("ScanSourceName");
            // An empty or null name still produces an element, just with no text. On load that
            // element yields "" rather than the default.
            if (!string.IsNullOrEmpty(m_name))
                element.InnerText = m_name;
            root.AppendChild(element);

            element = doc.CreateElement("FileImportSourceDir");
            if (!string.IsNullOrEmpty(m_fileimportsource))
                element.InnerText = m_fileimportsource;
            root.AppendChild(element);

            element = doc.CreateElement("PostImportSourceDir");
            if (!string.IsNullOrEmpty(m_postimportsource))
                element.InnerText = m_postimportsource;
            root.AppendChild(element);

            element = doc.CreateElement("ProgressDisplay");
            if (!string.IsNullOrEmpty(m_progressdisplay))
                element.InnerText = m_progressdisplay;
            root.AppendChild(element);

            element = doc.CreateElement("FileImport");
            element.InnerText = m_fileimport.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("BarcodeDefer");
            element.InnerText = m_barcodedefer.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("KofaxChannelName");
            if (!string.IsNullOrEmpty(m_kofaxchannelname))
                element.InnerText = m_kofaxchannelname;
            root.AppendChild(element);

            try
            {
                doc.Save(filename);
            }
            catch (Exception e)
            {
                Globals.LogErrorMessage(e.ToString());
                strerrmsg = e.ToString();
                return false;
            }

            return true;
        }
        /// <summary>
        /// Returns false only when the file can't be loaded. Once the file is parsed, the child
        /// elements are read whatever the root is called, and the method returns true.
        /// </summary>
        public bool LoadXML(string filename, ref string strerrmsg)
        {
            XmlDocument doc;
            string val = "";
            bool blnval = false;

           doc = new XmlDocument();
           doc.XmlResolver = null;

            try
            {
                doc.Load(filename);
            }
            catch (Exception e)
            {
                Globals.LogErrorMessage(e.ToString());
                strerrmsg = e.ToString();
                return false;
            }

            XmlNode xmlroot = doc.DocumentElement;


            val = GetXMLSetting(xmlroot, "AcquisitionType", "");

            // Only "Kofax" and "DbTWAIN", in any case, change the type. "DbFileImport", an unknown
            // word or an empty element leave the current value. So an instance that already held
            // Kofax stays Kofax after loading a file that names file import.
            if (!String.IsNullOrEmpty(val))
            {
                if (val.ToUpper() == "Kofax".ToUpper())
                    m_acquistiontype = Types.AcquisitionType.ACQUIRE_KOFAX;
                else if (val.ToUpper() == "DbTWAIN".ToUpper())
                    m_acquistiontype = Types.AcquisitionType.ACQUIRE_DBTWAIN;

            }
            


            m_name = GetXMLSetting(xmlroot, "ScanSourceName", "");


            m_fileimportsource = GetXMLSetting(xmlroot, "FileImportSourceDir", "");
            // The path is passed by ref so Globals.AppendTrailingDirSeparators can replace the
            // stored string. The call happens even when the element was missing and the path is
            // "".
            Globals.AppendTrailingDirSeparators(ref m_fileimportsource);

            m_postimportsource = GetXMLSetting(xmlroot, "PostImportSourceDir", "");

            Globals.AppendTrailingDirSeparators(ref m_postimportsource);


            m_kofaxchannelname = GetXMLSetting(xmlroot, "KofaxChannelName", "");

            m_progressdisplay = GetXMLSetting(xmlroot, "ProgressDisplay", "");

            // Both flags fall back to "false" when their element is missing, and each keeps its
            // current value if the text doesn't parse. "True" written by SaveXML parses because
            // TryParse ignores case.
            val = GetXMLSetting(xmlroot, "FileImport", "false");
            if (bool.TryParse(val, out blnval))
            {
                m_fileimport = blnval;
            }

            val = GetXMLSetting(xmlroot, "BarcodeDefer", "false");
            if (bool.TryParse(val, out blnval))
            {
                m_barcodedefer = blnval;
            }

            return true;
        }

        /// <summary>
        /// Returns the text of the first direct child of the root whose name matches, ignoring
        /// case, or strdefault if none matches. Nested elements are not searched.
        /// </summary>
        private string GetXMLSetting(XmlNode xmldocroot, string name, string strdefault)
        {
            foreach (XmlNode node in xmldocroot.ChildNodes)
            {
                if (node.Name.ToUpper() == name.ToUpper())
                {
                    return node.InnerText;
                }
            }

            return strdefault;
        }

        /// <summary>
        /// Builds a separate instance and carries all nine fields over through the setters. That
        /// includes Folder, which neither XML method stores, so the copy can be changed without
        /// affecting this source.
        /// </summary>
        public AcqSource Copy()
        {
            AcqSource newsrc = new AcqSource();
            newsrc.Name = m_name;
            newsrc.AcquistionType = m_acquistiontype;
            newsrc.FileImport = m_fileimport;
            newsrc.FileImportSource = m_fileimportsource;
            newsrc.PostImportSource = m_postimportsource;
            newsrc.KofaxChannelName = m_kofaxchannelname;
            newsrc.ProgressDisplay = m_progressdisplay;
            newsrc.Folder = m_folder;
            newsrc.BarcodeDefer = m_barcodedefer;
            
            return newsrc;
        }
    }
}

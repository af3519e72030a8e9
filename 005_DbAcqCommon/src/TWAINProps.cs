/*
 * Holds the TWAIN scanner settings and stores them as XML under a ScanSource root. The settings
 * cover output format, page size, pixel type, resolution, feeder, UI, driver name, per-side page
 * deletion with thresholds, and several "Default" flags. SaveXML turns enum values into fixed
 * words such as "A4" or "Black and white", and LoadXML maps those words back ignoring case, so
 * both methods must keep the same spellings. Loading overwrites a setting only when its element is
 * present and parses, except Format, which is reset on every load. File errors are logged, passed
 * back in strerrmsg and reported as false.
 */
using System;
using System.Xml;

namespace DbAcqCommon
{
    public class TWAINProps
    {
        /// <summary>
        /// Only two states are stored: JPG, and TIF for everything else.
        /// </summary>
        private Types.ImageFormat m_format = Types.ImageFormat.IMG_TIF;
        private Types.twnPixelType m_pixeltype = Types.twnPixelType.BW;
        /// <summary>
        /// Loaded as any integer that parses; this class applies no range to it.
        /// </summary>
        private int m_resolution = 300;
        private Types.twnPageSize m_pagesize = Types.twnPageSize.A4;

        /// <summary>
        /// The Default flags are stored and round-tripped as separate boolean elements. Nothing in
        /// this class reads them to change the paired settings.
        /// </summary>
        private bool m_defaultpixeltype = false;
        private bool m_defaultpagesize = false;
        private bool m_defaultresolution = false;
        private bool m_defaultduplex = false;
        private bool m_showui = true;

        /// <summary>
        /// Front-page deletion starts off and back-page deletion on, both with a threshold of 2500.
        /// This class only stores these values and applies none of them.
        /// </summary>
        private bool m_deletefrontpageenabled = false;
        private bool m_deletebackpageenabled = true;
        private int m_frontdeletethreshold = 2500;
        private int m_backdeletethreshold = 2500;

        private bool m_defaultfeederenabled = false;
        private bool m_feederenabled = true;
        private string m_devicedrivername = "";
        private bool m_forcetoinches = true;

        public bool ForceToInches
        {
            get { return m_forcetoinches; }
            set { m_forcetoinches = value;}
        }

        public string DeviceDriverName
        {
            get { return m_devicedrivername; }
            set { m_devicedrivername = value; }
        }
        
        public bool FeederEnabled
        {
            get { return m_feederenabled; }
            set { m_feederenabled = value; }
        }

        public bool DefaultFeederEnabled
        {
            get { return m_defaultfeederenabled; }
            set { m_defaultfeederenabled = value; }
        }

        public bool ShowUI
        {
            get { return m_showui; }
            set { m_showui = value; }
        }
        
        public bool DeleteFrontPageEnabled
        {
            get { return m_deletefrontpageenabled; }            
            set { m_deletefrontpageenabled = value;}
        }

        public bool DeleteBackPageEnabled
        {
            get { return m_deletebackpageenabled; }
            set { m_deletebackpageenabled = value; }
        }

        public int FrontDeleteThreshold
        {
            get { return m_frontdeletethreshold; }
            set { m_frontdeletethreshold = value; }
        }

        public int BackDeleteThreshold
        {
            get { return m_backdeletethreshold; }
            set { m_backdeletethreshold = value; }
        }
        
        public bool DefaultPixelType
        {
            get { return m_defaultpixeltype; }
            set { m_defaultpixeltype = value; }
        }
        public bool DefaultPageSize
        {
            get { return m_defaultpagesize; }
            set { m_defaultpagesize = value; }
        }

        public bool DefaultResolution
        {
            get { return m_defaultresolution; }
            set { m_defaultresolution = value; }
        }

        public bool DefaultDuplex
        {
            get { return m_defaultduplex; }
            set { m_defaultduplex = value; }
        }

        public Types.twnPixelType PixelType
        {
            get { return m_pixeltype; }
            set { m_pixeltype = value; }
        }
        
        public int Resolution
        {
            get { return m_resolution;}
            set { m_resolution = value; }
        }
        
        public Types.twnPageSize PageSize
        {
            get { return m_pagesize; }
            set { m_pagesize = value; }
        }
        
        public Types.ImageFormat Format
        {
            get { return m_format; }
            set { m_format = value; }
        }       

        /// <summary>
        /// Returns false only if the file can't be loaded. Otherwise it looks up each known element
        /// among the root's direct children, whatever the root is called, and returns true.
        /// </summary>
        public bool LoadXML(string filename, ref string strerrmsg)
        {
            int intres = 0;
            bool blnres = false;
            XmlDocument doc = new XmlDocument();
            // With no resolver, the parser fetches no external DTDs or entities that the file
            // refers to.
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


            // Format is reset to TIF before the check, so only "JPG", in any case, gives JPG. A
            // missing element, an empty one or "PNG" all produce TIF, even if the instance held
            // JPG before.
            string strval = GetXMLSetting(xmlroot, "Format", "TIF");

            m_format = Types.ImageFormat.IMG_TIF;
            if (strval.ToUpper() == "JPG")
                m_format = Types.ImageFormat.IMG_JPG;

            strval = GetXMLSetting(xmlroot, "PageSize", "");
            // An empty or missing PageSize keeps the current size, as does any word not listed
            // here. Matching ignores case, so "a4" selects A4.
            if (!String.IsNullOrEmpty(strval))
            {
                if (strval.ToUpper() == "NONE")
                    m_pagesize = Types.twnPageSize.None;
                else if (strval.ToUpper() == "A0")
                    m_pagesize = Types.twnPageSize.A0;
                else if (strval.ToUpper() == "A1")
                    m_pagesize = Types.twnPageSize.A1;
                else if (strval.ToUpper() == "A2")
                    m_pagesize = Types.twnPageSize.A2;
                else if (strval.ToUpper() == "A3")
                    m_pagesize = Types.twnPageSize.A3;
                else if (strval.ToUpper() == "A4")
                    m_pagesize = Types.twnPageSize.A4;
                else if (strval.ToUpper() == "A5")
                    m_pagesize = Types.twnPageSize.A5;
                else if (strval.ToUpper() == "ISOB5")
                    m_pagesize = Types.twnPageSize.ISOB5;

            }
            strval = GetXMLSetting(xmlroot, "DefaultPageSize", "");
            if (bool.TryParse(strval, out blnres))
                m_defaultpagesize = blnres;

            // A missing element yields "", which fails TryParse and leaves the resolution
            // unchanged; "600" sets it to 600.
            strval = GetXMLSetting(xmlroot, "Resolution", "");
            if (Int32.TryParse(strval, out intres))
                m_resolution = intres;

            strval = GetXMLSetting(xmlroot, "DefaultResolution", "");
            if (bool.TryParse(strval, out blnres))
                m_defaultresolution = blnres;

            strval = GetXMLSetting(xmlroot, "DefaultDuplex", "");
            if (bool.TryParse(strval, out blnres))
                m_defaultduplex = blnres;

            // FeederEnabled and DefaultFeederEnabled are read independently. Each keeps its value
            // if its element is missing or isn't "true" or "false".
            strval = GetXMLSetting(xmlroot, "FeederEnabled", "");
            if (bool.TryParse(strval, out blnres))
                m_feederenabled = blnres;

            strval = GetXMLSetting(xmlroot, "DefaultFeederEnabled", "");
            if (bool.TryParse(strval, out blnres))
                m_defaultfeederenabled = blnres;

            strval = GetXMLSetting(xmlroot, "PixelType", "");
            if (!String.IsNullOrEmpty(strval))
            {
                // These words match what SaveXML writes ("Black and white", "GrayScale", "Color")
                // and are compared in upper case. Any other text keeps the current pixel type.
                if (strval.ToUpper() == "BLACK AND WHITE")
                    m_pixeltype = Types.twnPixelType.BW;
                else if (strval.ToUpper() == "GRAYSCALE")
                    m_pixeltype = Types.twnPixelType.Gray;
                else if (strval.ToUpper() == "COLOR")
                    m_pixeltype = Types.twnPixelType.RGB;
            }
            strval = GetXMLSetting(xmlroot, "DefaultPixelType", "");
            if (bool.TryParse(strval, out blnres))
                m_defaultpixeltype = blnres;

            strval = GetXMLSetting(xmlroot, "ShowUI", "");
            if (bool.TryParse(strval, out blnres))
                m_showui = blnres;

            strval = GetXMLSetting(xmlroot, "DeleteFrontPageEnabled", "");
            if (bool.TryParse(strval, out blnres))
                m_deletefrontpageenabled = blnres;

            strval = GetXMLSetting(xmlroot, "DeleteBackPageEnabled", "");
            if (bool.TryParse(strval, out blnres))
                m_deletebackpageenabled = blnres;

            // The thresholds accept any integer text; "-1" is stored as -1 because no range is
            // applied.
            strval = GetXMLSetting(xmlroot, "FrontDeleteThreshold", "");
            if (Int32.TryParse(strval, out intres))
                m_frontdeletethreshold = intres;

            strval = GetXMLSetting(xmlroot, "BackDeleteThreshold", "");
            if (Int32.TryParse(strval, out intres))
                m_backdeletethreshold = intres;
            
            // Unlike the other settings, the driver name is taken as it is, so a missing element
            // clears it to "".
            m_devicedrivername = GetXMLSetting(xmlroot, "DeviceDriverName", "");
            
            strval = GetXMLSetting(xmlroot, "ForceToInches", "") ;
            if (bool.TryParse(strval, out blnres))
                m_forcetoinches = blnres;
            
            return true;
        }

        /// <summary>
        /// Returns the text of the first direct child of the root whose name matches, ignoring
        /// case, or strdefault if none matches. An empty element yields "", not the default.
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

        public bool SaveXML(string filename, ref string strerrmsg)
        {
            XmlDocument doc = new XmlDocument();
            
            XmlElement element;

            //(1) the xml declaration is recommended, but not mandatory
            XmlDeclaration xmldecl = doc.CreateXmlDeclaration("1.0", "utf-8", null);

            // Uses the same root name as AcqSource files. LoadXML ignores the root name and reads
            // only the child elements it knows.
            XmlElement root = doc.CreateElement("ScanSource");
            // DocumentElement is still null here, so the declaration is appended. It must be added
            // before the root so that it comes first in the file.
            doc.InsertBefore(xmldecl, doc.DocumentElement);
            doc.AppendChild(root);

            element = doc.CreateElement("Format");
            string strval = "TIF";
            if (m_format == Types.ImageFormat.IMG_JPG)
                 strval = "JPG";            
            element.InnerText = strval;
            root.AppendChild(element);
           
            element = doc.CreateElement("PageSize");
            // Each page size maps to the exact word LoadXML tests for. Any other value leaves the
            // element empty, which LoadXML treats as "keep the current size".
            if (m_pagesize == Types.twnPageSize.None)            
                                element.InnerText = "None";            
            else if (m_pagesize == Types.twnPageSize.A0)            
                element.InnerText = "A0";
            else if (m_pagesize == Types.twnPageSize.A1)            
                element.InnerText = "A1";
            else if (m_pagesize == Types.twnPageSize.A2)            
                element.InnerText = "A2";
            else if (m_pagesize == Types.twnPageSize.A3)            
                element.InnerText = "A3";
            else if (m_pagesize == Types.twnPageSize.A4)            
                element.InnerText = "A4";
            else if (m_pagesize == Types.twnPageSize.A5)            
                element.InnerText = "A5";
            else if (m_pagesize == Types.twnPageSize.ISOB5)            
                element.InnerText = "ISOB5";            
            root.AppendChild(element);

            element = doc.CreateElement("PixelType");
            // Any pixel type other than BW, Gray and RGB gets an empty element, which LoadXML
            // ignores.
            if (m_pixeltype == Types.twnPixelType.BW)            
                element.InnerText = "Black and white";            
            else if (m_pixeltype == Types.twnPixelType.Gray)            
                element.InnerText = "GrayScale";            
            else if (m_pixeltype == Types.twnPixelType.RGB)            
                element.InnerText = "Color";            
            root.AppendChild(element);
                         
            element = doc.CreateElement("DefaultPageSize");            
            // Booleans are written as "True" or "False", which LoadXML's bool.TryParse accepts in
            // any case.
            element.InnerText = m_defaultpagesize.ToString();
            root.AppendChild(element);
            
            element = doc.CreateElement("DefaultPixelType");            
            element.InnerText = m_defaultpixeltype.ToString();
            root.AppendChild(element);
            
            element = doc.CreateElement("Resolution");            
            element.InnerText = m_resolution.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("DefaultResolution");            
            element.InnerText = m_defaultresolution.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("DefaultDuplex");            
            element.InnerText = m_defaultduplex.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("FeederEnabled");            
            element.InnerText = m_feederenabled.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("DefaultFeederEnabled");            
            element.InnerText = m_defaultfeederenabled.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("ShowUI");            
            element.InnerText = m_showui.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("DeleteFrontPageEnabled");            
            element.InnerText = m_deletefrontpageenabled.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("DeleteBackPageEnabled");
            element.InnerText = m_deletebackpageenabled.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("FrontDeleteThreshold");
            element.InnerText = m_frontdeletethreshold.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("BackDeleteThreshold");
            element.InnerText = m_backdeletethreshold.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("DeviceDriverName");
            // The name is written verbatim. An empty name gives an empty element that loads back
            // as "".
            element.InnerText = m_devicedrivername;
            root.AppendChild(element);


            element = doc.CreateElement("ForceToInches");
            element.InnerText = m_forcetoinches.ToString();
            root.AppendChild(element);

            
              try
                {
                    // Any exception from writing the file is logged, and its text goes back in
                    // strerrmsg before the method returns false.
                    doc.Save(filename);
                }
                catch( Exception e)
                {
                    Globals.LogErrorMessage(e.ToString());
                    strerrmsg = e.ToString();
                    return false;
                }

            return true;
        }
    }
}

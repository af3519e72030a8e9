/*
 * Holds three barcode settings (an on/off switch for the barcode module, reverse-side reading and
 * an integer type code) and stores them as a flat XML file with one child element per setting.
 * LoadXML overwrites only the settings whose text parses and leaves the rest at their current
 * values. SaveXML writes all three back, so the two methods round-trip. Both report a failed file
 * operation by logging the exception, copying its text into strerrmsg and returning false.
 */
using System;
using System.Xml;

namespace DbAcqCommon
{
    public class AbFrBarcodeProps
    {
        private bool m_barcodereverseside = false;
        private bool m_barcodemoduleenabled = true;
        private int m_barcodetype = 9;

        
        public bool BarcodeReverseSide
        {
            get { return m_barcodereverseside; }
            set { m_barcodereverseside = value; }
        }

        public bool BarcodeModuleEnabled
        {
            get { return m_barcodemoduleenabled; }
            set { m_barcodemoduleenabled = value; }
        }

        public int BarcodeType
        {
            get { return m_barcodetype; }
            set { m_barcodetype = value; }
        }


        /// <summary>
        /// Returns false only if the file can't be loaded. After that it looks up each setting by
        /// name, ignoring case, and applies it only when it parses, so "abc" for BarcodeType leaves
        /// the field as it was.
        /// </summary>
        public bool LoadXML(string filename, ref string strerrmsg)
        {
            
            Int16 val = 0;
            int tmpintval = 0;
            XmlDocument doc;
            string strval = "";
            bool blnval = false;

            doc = new XmlDocument();
            // With no resolver, the parser fetches no external resources, such as DTDs or
            // entities, that the file refers to.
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

            
            strval = GetXMLSetting(xmlroot, "BarcodeType", 9.ToString());
            if (Int32.TryParse(strval, out tmpintval))
                m_barcodetype = tmpintval;


            // A missing element falls back to "true", so loading a file without it turns
            // reverse-side reading on, although a new instance starts with it off.
            strval = GetXMLSetting(xmlroot, "BarcodeReverseSide", "true");
            if (bool.TryParse(strval, out blnval))
                m_barcodereverseside = blnval;
                       
            strval = GetXMLSetting(xmlroot, "BarcodeModuleEnabled", "true");
            if (bool.TryParse(strval, out blnval))
                m_barcodemoduleenabled = blnval;


            return true;
        }

        /// <summary>
        /// Scans only the root's direct children, compares names in upper case and returns the
        /// first match's text. An element that exists but is empty yields "" rather than the
        /// default.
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

            XmlElement root = doc.CreateElement("Properties");
            // The document has no element yet, so DocumentElement is null and InsertBefore appends
            // the declaration. It has to go in before the root so that it ends up first.
            doc.InsertBefore(xmldecl, doc.DocumentElement);
            doc.AppendChild(root);


            element = doc.CreateElement("BarcodeType");
            element.InnerText = m_barcodetype.ToString();
            root.AppendChild(element);


            element = doc.CreateElement("BarcodeReverseSide");
            // bool.ToString writes "True" or "False", and LoadXML's bool.TryParse accepts either
            // in any case.
            element.InnerText = m_barcodereverseside.ToString();
            root.AppendChild(element);

            element = doc.CreateElement("BarcodeModuleEnabled");
            element.InnerText = m_barcodemoduleenabled.ToString();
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
    }
}

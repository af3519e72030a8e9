/*
 * Holds shared enums for acquisition settings, plus two settings classes that persist to XML.
 * BIBarcodeProps and FileImportProps keep private fields behind plain properties. LoadXML reads
 * the fields from direct children of the root element, matched by case-insensitive name, and
 * SaveXML rebuilds the whole file. Both classes report load and save failures through
 * Globals.LogErrorMessage and the strerrmsg argument and return false. They differ on a missing
 * element: BIBarcodeProps resets the field to a fixed default, while FileImportProps keeps the
 * current value.
 */
using System;
using System.Xml;

namespace DbAcqCommon
{
    public class Types
    {
        /// <summary>
        /// Every member except BT_Unknown and BT_Autodetect is a single bit, from 0x1 to 0x40000,
        /// so members combine with |. BT_Autodetect, 0x7ffff, is all 19 of those bits OR'ed
        /// together.
        /// </summary>
        public enum AbbyyFRBarcodeType
        {
            BT_Unknown = 0,
            BT_Code39 = 1,
            BT_Interleaved25 = 2,
            BT_EAN13 = 4,
            BT_Code128 = 8,
            BT_EAN8 = 0x10,
            BT_PDF417 = 0x20,
            BT_Codabar = 0x40,
            BT_UPCE = 0x80,
            BT_Industrial25 = 0x100,
            BT_IATA25 = 0x200,
            BT_Matrix25 = 0x400,
            BT_Code93 = 0x800,
            BT_PostNet = 0x1000,
            BT_UCC128 = 0x2000,
            BT_Patch = 0x4000,
            BT_Aztec = 0x8000,
            BT_DataMatrix = 0x10000,
            BT_QRCode = 0x20000,
            BT_UPCA = 0x40000,
            BT_Autodetect = 0x7ffff,
        }
 
        /// <summary>
        /// Values are 0, 1 and 2 in declaration order. Because the remaining names are aliases,
        /// Enum.ToString on a value may return any name that shares it, so compare values, not
        /// names.
        /// </summary>
        public enum AcquisitionType
        {
            ACQUIRE_KOFAX,
            ACQUIRE_DBTWAIN,
            ACQUIRE_DBFILEIMPORT,
            // The names the acquisition screens use, as the same values.
            ACQUIRE_TWAIN = ACQUIRE_DBTWAIN, ACQUIRE_FILEIMPORT = ACQUIRE_DBFILEIMPORT,
            ACQ_KOFAX = ACQUIRE_KOFAX, ACQ_TWAIN = ACQUIRE_DBTWAIN, ACQ_FILEIMPORT = ACQUIRE_DBFILEIMPORT,
            AT_KOFAX = ACQUIRE_KOFAX, AT_TWAIN = ACQUIRE_DBTWAIN, AT_FILEIMPORT = ACQUIRE_DBFILEIMPORT
        }

        /// <summary>
        /// Single-bit flags from 0x0001 to 0x0800; the short names are aliases with equal values,
        /// so BI_CODE39 | BI_CODE128 equals Code39 | Code128 (0x3).
        /// </summary>
        public enum BIBarcodeType
        {
            BI_CODE39 = 0x0001,
            BI_CODE128 = 0x0002,
            BI_CODABAR = 0x0004,
            BI_EAN8 = 0x0008,
            BI_EAN13 = 0x0010,
            BI_INDUSTRIAL2OF5 = 0x0020,
            BI_INTERLEAVED2OF5 = 0x0040,
            BI_MATRIX2OF5 = 0x0080,
            BI_PLESSEY = 0x0100,
            BI_UPCA = 0x0200,
            BI_UPCE = 0x0400,
            BI_CODE11 =	0x0800,
            Code39 = BI_CODE39, Code128 = BI_CODE128, Codabar = BI_CODABAR, EAN8 = BI_EAN8, EAN13 = BI_EAN13,
            Industrial20F5 = BI_INDUSTRIAL2OF5, Interleaved2of5 = BI_INTERLEAVED2OF5, Matrix2of5 = BI_MATRIX2OF5,
            Plessey = BI_PLESSEY, UPCA = BI_UPCA, UPCE = BI_UPCE, Code11 = BI_CODE11
        }

        /// <summary>
        /// Values are 0, 1 and 2, and the BC_ names alias them in the same order.
        /// </summary>
        public enum BarcodeDetectSource
        {
            BAR_KOFAX,
            BAR_MODULE_BLACKICE,
            BAR_MODULE_ABBYYFINEREADER,
            BC_KOFAX = BAR_KOFAX, BC_BIADVANCEDGEAR = BAR_MODULE_BLACKICE, BC_ABBYY = BAR_MODULE_ABBYYFINEREADER
        }

        /// <summary>
        /// FileImportProps writes and reads these three values as the texts "Black and white",
        /// "GrayScale" and "Color".
        /// </summary>
        public enum twnPixelType
        {
            BW = 0,
            Gray = 1,
            RGB = 2,
            TWPT_BW = BW, TWPT_GRAY = Gray, TWPT_RGB = RGB, pt_bw = BW,
        }

        /// <summary>
        /// Values are not consecutive; B5ISO is ISOB5 (29) under another name, and None (0) is the
        /// value of an unset field.
        /// </summary>
        public enum twnPageSize
        {
            None = 0,
            A4 = 1,
            A5 = 5,
            A3 = 11,
            A0 = 19,
            A1 = 20,
            A2 = 21,
            ISOB5 = 29,
            B5ISO = ISOB5,
        }

        /// <summary>
        /// Constant DPI setting
        /// </summary>
        public enum kfxDPIConstant
        {
            /// <summary>
            /// Constant input DPI of 75
            /// </summary>
            KGDPI75 = 1,
            /// <summary>
            /// Constant input DPI of 100
            /// </summary>
            KGDPI100 = 2,
            /// <summary>
            /// Constant input DPI of 150
            /// </summary>
            KGDPI150 = 4,
            /// <summary>
            /// Constant input DPI of 180
            /// </summary>
            KGDPI180 = 512,
            /// <summary>
            /// Constant input DPI of 200
            /// </summary>
            KGDPI200 = 8,
            /// <summary>
            /// Constant input DPI of 240
            /// </summary>
            KGDPI240 = 16,
            /// <summary>
            /// Constant input DPI of 300
            /// </summary>
            KGDPI300 = 32,
            /// <summary>
            /// Constant input DPI of 360
            /// </summary>
            KGDPI360 = 1024,
            /// <summary>
            /// Constant input DPI of 400
            /// </summary>
            KGDPI400 = 64,
            /// <summary>
            /// Constant input DPI of 600
            /// </summary>
            KGDPI600 = 128,
            /// <summary>
            /// Constant input DPI of 720
            /// </summary>
            KGDPI720 = 2048,
            /// <summary>
            /// Custom input DPI. (Use the BITonalImageDPI1 to BITonalImageDPI4 or the GrayOrColorImageDPI1 to GrayOrColorImageDPI4 tags to set these customized values.
            /// </summary>
            KGDPICUSTOM = 4096,
            /// <summary>
            /// Document scanned by a TWAIN source that uses the panel dots per inch (DPI). The scanner determines the actual scanning resolution.
            /// </summary>
            KGDPIPANEL = 256,
        }


        /// <summary>
        /// No member has the value 0, so an unset ImageFormat field holds a value with no name.
        /// </summary>
        public enum ImageFormat
        {
            IMG_TIF = 1,
            IMG_JPG = 2,
            IM_TIF = IMG_TIF, IM_JPG = IMG_JPG
        }
    }














    /// <summary>
    /// Barcode settings stored in an XML file whose root element is Properties; the field
    /// initializers are the values a new object has before LoadXML.
    /// </summary>
    public class BIBarcodeProps
    {
        /// <summary>
        /// Starts false, yet LoadXML sets it to true when the file has no BarcodeReverseSide
        /// element.
        /// </summary>
        private bool m_barcodereverseside = false;
        private bool m_barcodemoduleenabled = true;
        /// <summary>
        /// LoadXML resets this to 3 when the file lacks a BarcodeType element, the same value as
        /// this initializer.
        /// </summary>
        private int m_barcodetype = 3;
        private short m_dilationsize = 3;
        private short m_minimalbarnumber = 5;
        private short m_enlargepercent = 10;
        private short m_minimalsidelengthratio = 25;
        private short m_maxdistanceratio = 38;
        private short m_maxangledifference = 20;

        public bool BarcodeReverseSide
        {
            get { return m_barcodereverseside; }
            set	{ m_barcodereverseside = value; }
        }

        public bool BarcodeModuleEnabled
        {
            get { return m_barcodemoduleenabled; }
            set	{ m_barcodemoduleenabled = value; }
        }

        public int BarcodeType
        {
            get { return m_barcodetype; }
            set { m_barcodetype = value; }
        }

        public short DilationSize 
        {
            get { return m_dilationsize; }
            set	{ m_dilationsize = value; }
        }

        public short MinimalBarNumber 
        {
            get { return m_minimalbarnumber; }
            set	{ m_minimalbarnumber = value; }
        }

        public short MinimalSideLengthRatio
        {
            get { return m_minimalsidelengthratio; }
            set { m_minimalsidelengthratio = value; }
        }

        public short MaxDistanceRatio
        {
            get { return m_maxdistanceratio; }
            set { m_maxdistanceratio = value; }
        }

        public short EnlargePercent
        {
            get { return m_enlargepercent; }
            set { m_enlargepercent = value; }
        }

        public short MaxAngleDifference
        {
            get { return m_maxangledifference; }
            set { m_maxangledifference = value; }
        }

        public bool LoadXML(string filename, ref string strerrmsg)
        {
            short sval = 0;
            int ival = 0;

            XmlDocument xmldoc;
            string strval = "";
            bool bval = false;

            xmldoc = new XmlDocument();
            try
            {
                // A load failure leaves every field unchanged and puts the exception text in
                // strerrmsg; strerrmsg is not touched on success.
                xmldoc.Load(filename);
            }
            catch (System.Exception ex)
            {
                Globals.LogErrorMessage(ex.ToString());
                strerrmsg = ex.ToString(); 
                return false;
            }

            // Only direct children of the root are read, and the root's own name is not checked.
            XmlNode newRefChildNode = xmldoc.DocumentElement;

            // Every setting follows one rule: a missing element yields the default text and so
            // resets the field, while text that fails to parse keeps the current value. For
            // example, "abc" keeps the old BarcodeType, and no element sets it to 3.
            strval = this.GetXMLSetting(newRefChildNode, "BarcodeType", "3");
            if (int.TryParse(strval, out ival))
                m_barcodetype = ival;

            strval = this.GetXMLSetting(newRefChildNode, "DilationSize", "3");
            // Int16.TryParse fails for values outside -32768..32767, so "40000" leaves
            // DilationSize as it was.
            if (Int16.TryParse(strval, out sval))
                m_dilationsize = sval;

            strval = this.GetXMLSetting(newRefChildNode, "MinimalBarNumber", "5");
            if (Int16.TryParse(strval, out sval))
                m_minimalbarnumber = sval;

            strval = this.GetXMLSetting(newRefChildNode, "EnlargePercent", "10");
            if (Int16.TryParse(strval, out sval))
                m_enlargepercent = sval;

            strval = this.GetXMLSetting(newRefChildNode, "MinimalSideLengthRatio", "25");
            if (Int16.TryParse(strval, out sval))
                m_minimalsidelengthratio = sval;

            strval = this.GetXMLSetting(newRefChildNode, "MaxDistanceRatio", "38");
            if (Int16.TryParse(strval, out sval))
                m_maxdistanceratio = sval;

            strval = this.GetXMLSetting(newRefChildNode, "MaxAngleDifference", "20");
            if (Int16.TryParse(strval, out sval))
                m_maxangledifference = sval;

            strval = this.GetXMLSetting(newRefChildNode, "BarcodeReverseSide", "true");
            // bool.TryParse ignores case, so both "True" as written by SaveXML and "true" load.
            if (bool.TryParse(strval, out bval))
                m_barcodereverseside = bval;                

            strval = this.GetXMLSetting(newRefChildNode, "BarcodeModuleEnabled", "true");
            if (bool.TryParse(strval, out bval))
                m_barcodemoduleenabled = bval;                

            return true;
        }

        /// <summary>
        /// The match ignores case through ToUpper and the first match wins, so a duplicated element
        /// uses its first copy; InnerText joins the text of any nested nodes.
        /// </summary>
        private string GetXMLSetting(XmlNode xmldocroot, string name, string strdefault)
        {
            foreach (XmlNode childnode in xmldocroot.ChildNodes)
            {
                if (childnode.Name.ToUpper() == name.ToUpper())
                {
                    return childnode.InnerText;
                }
            }
            return strdefault;
        }

        public bool SaveXML(string filename, ref string strerrmsg)
        {
            XmlDocument xmldoc = new XmlDocument();
            XmlElement childnode;
            // The document has no root yet, so InsertBefore with a null reference adds the
            // declaration as the only node, and the root appended next follows it.
            XmlDeclaration dec = xmldoc.CreateXmlDeclaration("1.0", "utf-8", null);
            XmlElement newRefChildNode = xmldoc.CreateElement("Properties");

            xmldoc.InsertBefore(dec, xmldoc.DocumentElement);
            xmldoc.AppendChild(newRefChildNode);

            // Elements are written in a fixed order, but LoadXML finds them by name, so the order
            // does not matter when reading.
            childnode = xmldoc.CreateElement("BarcodeType");
            childnode.InnerText = m_barcodetype.ToString();
            newRefChildNode.AppendChild(childnode);

            childnode = xmldoc.CreateElement("DilationSize");
            childnode.InnerText = m_dilationsize.ToString();
            newRefChildNode.AppendChild(childnode);

            childnode = xmldoc.CreateElement("MinimalBarNumber");
            childnode.InnerText = m_minimalbarnumber.ToString();
            newRefChildNode.AppendChild(childnode);

            childnode = xmldoc.CreateElement("EnlargePercent");
            childnode.InnerText = m_enlargepercent.ToString();
            newRefChildNode.AppendChild(childnode);

            childnode = xmldoc.CreateElement("MinimalSideLengthRatio");
            childnode.InnerText = m_minimalsidelengthratio.ToString();
            newRefChildNode.AppendChild(childnode);

            childnode = xmldoc.CreateElement("MaxDistanceRatio");
            childnode.InnerText = m_maxdistanceratio.ToString();
            newRefChildNode.AppendChild(childnode);

            childnode = xmldoc.CreateElement("MaxAngleDifference");
            childnode.InnerText = m_maxangledifference.ToString();
            newRefChildNode.AppendChild(childnode);

            childnode = xmldoc.CreateElement("BarcodeReverseSide");
            childnode.InnerText = m_barcodereverseside.ToString();
            newRefChildNode.AppendChild(childnode);

            childnode = xmldoc.CreateElement("BarcodeModuleEnabled");
            childnode.InnerText = m_barcodemoduleenabled.ToString();
            newRefChildNode.AppendChild(childnode);

            try
            {
                // Save overwrites an existing file; on failure the exception text goes to
                // strerrmsg.
                xmldoc.Save(filename);
            }
            catch (System.Exception ex)
            {
                Globals.LogErrorMessage(ex.ToString());
                strerrmsg = ex.ToString();
                return false;
            }

            return true;
        }
    }
















    /// <summary>
    /// Import settings stored in an XML file whose root element is ScanSource.
    /// </summary>
    public class FileImportProps
    {
        private Types.twnPixelType m_pixeltype = Types.twnPixelType.BW;
        private bool m_deletefrontpageenabled = false;
        private int m_frontdeletethreshold = 2500;

        public Types.twnPixelType PixelType
        {
            get { return m_pixeltype; }
            set { m_pixeltype = value; }
        }

        public bool DeleteFrontPageEnabled
        {
            get { return m_deletefrontpageenabled; }
            set { m_deletefrontpageenabled = value; }
        }

        public int FrontDeleteThreshold
        {
            get { return m_frontdeletethreshold; }
            set { m_frontdeletethreshold = value; }
        }


        public bool LoadXML(string filename, ref string strerrmsg)
        {
            int ival = 0;
            string strval = "";
            bool bval = false;

            XmlDocument xmldoc = new XmlDocument();
            try
            {
                xmldoc.Load(filename);
            }
            catch (System.Exception ex)
            {
                Globals.LogErrorMessage(ex.ToString());
                strerrmsg = ex.ToString();
                return false;
            }

            XmlNode newRefChildNode = xmldoc.DocumentElement;

            // The empty default means a missing element leaves the field as it is; unrecognised
            // text such as "Monochrome" also keeps it.
            strval = this.GetXMLSetting(newRefChildNode, "PixelType", "");
            if (!String.IsNullOrEmpty(strval))
            {
                // Comparisons are in upper case, so both "GrayScale" as written by SaveXML and
                // "GRAYSCALE" map to Gray.
                if (strval.ToUpper() == "BLACK AND WHITE")
                    m_pixeltype = Types.twnPixelType.BW;
                else if (strval.ToUpper() == "GRAYSCALE")
                    m_pixeltype = Types.twnPixelType.Gray;
                else if (strval.ToUpper() == "COLOR")
                    m_pixeltype = Types.twnPixelType.RGB;
            }

            strval = this.GetXMLSetting(newRefChildNode, "DeleteFrontPageEnabled", "");
            if (bool.TryParse(strval, out bval))
                m_deletefrontpageenabled = bval;

            strval = this.GetXMLSetting(newRefChildNode, "FrontDeleteThreshold", "");
            // int.TryParse fails on the empty default, so a missing FrontDeleteThreshold keeps the
            // current value.
            if (int.TryParse(strval, out ival))
                m_frontdeletethreshold = ival;

            return true;
        }

        /// <summary>
        /// Uses the same lookup as in BIBarcodeProps: direct children of the root,
        /// case-insensitive, first match wins.
        /// </summary>
        private string GetXMLSetting(XmlNode xmldocroot, string name, string strdefault)
        {
            foreach (XmlNode childnode in xmldocroot.ChildNodes)
            {
                if (childnode.Name.ToUpper() == name.ToUpper())
                {
                    return childnode.InnerText;
                }
            }
            return strdefault;
        }

        public bool SaveXML(string filename, ref string strerrmsg)
        {
            XmlDocument xmldoc = new XmlDocument();
            XmlElement childnode;
            XmlDeclaration dec = xmldoc.CreateXmlDeclaration("1.0", "utf-8", null);
            XmlElement newRefChildNode = xmldoc.CreateElement("ScanSource");

            xmldoc.InsertBefore(dec, xmldoc.DocumentElement);
            xmldoc.AppendChild(newRefChildNode);

            childnode = xmldoc.CreateElement("PixelType");
            // A value other than BW, Gray or RGB writes an empty PixelType element, which LoadXML
            // then ignores.
            if (m_pixeltype == Types.twnPixelType.BW)
                childnode.InnerText = "Black and white";
            else if (m_pixeltype == Types.twnPixelType.Gray)
                childnode.InnerText = "GrayScale";
            else if (m_pixeltype == Types.twnPixelType.RGB)
                childnode.InnerText = "Color";
            newRefChildNode.AppendChild(childnode);

            childnode = xmldoc.CreateElement("DeleteFrontPageEnabled");
            childnode.InnerText = m_deletefrontpageenabled.ToString();
            newRefChildNode.AppendChild(childnode);

            childnode = xmldoc.CreateElement("FrontDeleteThreshold");
            childnode.InnerText = m_frontdeletethreshold.ToString();
            newRefChildNode.AppendChild(childnode);

            try
            {
                // Save overwrites the file; a failure is logged and its text is returned in
                // strerrmsg.
                xmldoc.Save(filename);
            }
            catch (System.Exception ex)
            {
                Globals.LogErrorMessage(ex.ToString());
                strerrmsg = ex.ToString();
                return false;
            }

            return true;
        }
    }
}

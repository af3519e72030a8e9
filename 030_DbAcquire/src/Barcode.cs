/*
 * Holds one detected barcode as a mutable record: its decoded value, its type text, the source
 * that detected it, and a bounding box given as integer left, top, width and height. The strings
 * start empty and the box starts at zero, so an instance that was never filled reads as an empty
 * barcode at the origin. Copy builds a separate instance by assigning every field across.
 */
using System;


namespace DbAcquire
{
    public class Barcode
    {
        private string m_value = "";                                      
        private string m_type = "";                                       
        private DbAcqCommon.Types.BarcodeDetectSource m_recognitionsource;
        private int m_left = 0;
        private int m_top = 0;
        private int m_width = 0;
        private int m_height = 0;
        public string Value
        {
            get { return m_value; }
            set { m_value = value;}
        }
        public string Type
        {
            get { return m_type; }
            set { m_type = value;}
        }
        public DbAcqCommon.Types.BarcodeDetectSource RecognitionSource
        {
            get { return m_recognitionsource; }
            set { m_recognitionsource = value;}
        }
        public int Left
        {
            get { return m_left; }
            set { m_left = value; }
        }
        public int Top
        {
            get { return m_top; }
            set { m_top = value; }
        }
        public int Width
        {
            get { return m_width; }
            set { m_width = value; }
        }
        public int Height
        {
            get { return m_height; }
            set { m_height = value; }
        }
        /// <summary>
        /// Strings are immutable and the box fields are ints, so changing those on the returned
        /// instance never changes this one.
        /// </summary>
        public Barcode Copy()
        {
            Barcode b = new Barcode();
            b.Left = m_left;
            b.Top = m_top;
            b.Width = m_width;
            b.Height = m_height;
            b.Value = m_value;
            b.RecognitionSource = m_recognitionsource;
            b.Type = m_type;
            return b;
        }
    }
}

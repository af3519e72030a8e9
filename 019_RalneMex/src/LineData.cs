/*
 * Mirrors one row of line data kept by a COM engine: a root status and status message, plus a list
 * of line items, each stored in its own column with eleven numbered elements.
 * UpdateToCOM_DLLMethod pushes the current values out, and RefreshFromCOM_DLLMethod pulls them
 * back in, also loading each item's option key pairs through a private helper. Both go through
 * EngineIf with the owning Document's engine handle and the row index given at construction. The
 * element numbers used for writing and for reading must stay in step.
 */
using System;
using System.Collections.Generic;

namespace RalneMex
{
    public class LineData
    {
        // members
        private Document m_document = null;
        /// <summary>
        /// Both constructors create this list empty; the setter can replace it, and the COM methods
        /// work on whatever list is current at the time.
        /// </summary>
        private List<RalneMex.LineItemData> m_lineitems = null;
        private int m_status;
        private string m_statusmessage;
        /// <summary>
        /// Row index passed to every EngineIf call; it has no setter, so an instance made with the
        /// default constructor always uses 0.
        /// </summary>
        private int m_comlinedataidx = 0;
        /// <summary>
        /// Location and the four bounds fields are only stored here; neither COM method reads or
        /// writes them.
        /// </summary>
        private int m_location = 0;
        private int m_left = 0;
        private int m_top = 0;
        private int m_width = 0;
        private int m_height = 0;

        /// <summary>
        /// Leaves Document null, so Document must be assigned before either COM method runs,
        /// because both read its COMEngine.
        /// </summary>
        public LineData()
        {
            m_lineitems = new List<LineItemData>(); //zonal dmod lines processing
        }
        public LineData(Document document, int comlinedataidx)
        {
            m_lineitems = new List<LineItemData>(); //zonal dmod lines processing
            m_comlinedataidx = comlinedataidx;
            m_document = document;
        }
        public int Location
        {
            set { m_location = value; }
            get { return m_location; }
        }
        public int Left
        {
            set { m_left = value; }
            get { return m_left; }
        }
        public int Top
        {
            set { m_top = value; }
            get { return m_top; }
        }
        public int Width
        {
            set { m_width = value; }
            get { return m_width; }
        }
        public int Height
        {
            set { m_height = value; }
            get { return m_height; }
        }
        public Document Document
        {
            set { m_document = value; }
            get { return m_document; }
        }
        public List<LineItemData> LineItems
        {
            set { m_lineitems = value; }
            get { return m_lineitems; }
        }
        public int Status
        {
            set { m_status = value; }
            get { return m_status; }
        }
        public string StatusMessage
        {
            get { return m_statusmessage; }
            set { m_statusmessage = value; }
        }

        /// <summary>
        /// Writes root element 1 (status) and element 2 (status message), then writes each item in
        /// list order to its own column, starting at 1. For example, the third item goes to column
        /// 3, and its height goes to row m_comlinedataidx, column 3, element 6. An empty list
        /// writes only the two root values.
        /// </summary>
        public void UpdateToCOM_DLLMethod()
        {
            // The column is one-based and advances once per item, so each item's column is its
            // list position plus one.
            int col = 1; //zonal dmod lines processing
            int colidx;
            EngineIf.COMSetLineDataRootInt(m_document.COMEngine, m_comlinedataidx, 1, m_status); //status 
            EngineIf.COMSetLineDataRootString(m_document.COMEngine, m_comlinedataidx, 2, m_statusmessage); //status message
            //update the lineitems properties. 
            foreach (LineItemData lineitem in m_lineitems)
            {

                colidx = 1; //element 1, name
                EngineIf.COMSetLineItemDataString(m_document.COMEngine, m_comlinedataidx, col, colidx, lineitem.Name);
                colidx = colidx + 1; //element 2, value
                EngineIf.COMSetLineItemDataString(m_document.COMEngine, m_comlinedataidx, col, colidx, lineitem.Value); 
                colidx = colidx + 1; //element 3, left
                EngineIf.COMSetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx, lineitem.Left); 
                colidx = colidx + 1; //element 4, top
                EngineIf.COMSetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx, lineitem.Top); 
                colidx = colidx + 1; //element 5, width
                EngineIf.COMSetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx, lineitem.Width); 
                colidx = colidx + 1; //element 6, height
                EngineIf.COMSetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx, lineitem.Height); 
                colidx = colidx + 1; //element 7, flags
                EngineIf.COMSetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx, lineitem.Flags); 
                colidx = colidx + 1; //element 8, datatype
                EngineIf.COMSetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx, lineitem.DataType); 
                colidx = colidx + 1; //element 9, status
                EngineIf.COMSetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx, lineitem.Status); 
                colidx = colidx + 1; //element 10,  statusmessage
                EngineIf.COMSetLineItemDataString(m_document.COMEngine, m_comlinedataidx, col, colidx, lineitem.StatusMessage);
                colidx = colidx + 1; //element 11, lineentrytype (source type)
                EngineIf.COMSetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx, lineitem.LineEntryType);

                //zonal dmod lines loop
                col++;

            }
        }


        /// <summary>
        /// Reads the root status and message, then builds one new LineItemData for each column from
        /// 1 to ncolcount, using the same element numbers as UpdateToCOM_DLLMethod, so a change to
        /// one mapping must be made in the other too. Items are appended to the current list; with
        /// an ncolcount of zero or less, only the root values are read.
        /// </summary>
        public void RefreshFromCOM_DLLMethod(int ncolcount)
        {
            int col = 1; //zonal dmod lines processing
            int colidx;
            LineItemData objlineitemdata;
            m_status = EngineIf.COMGetLineDataRootInt(m_document.COMEngine, m_comlinedataidx, 1); //status
            m_statusmessage = EngineIf.COMGetLineDataRootString(m_document.COMEngine, m_comlinedataidx, 2); //status message
            //zonal dmod lines loop
            for (col = 1; col <= ncolcount; col++)
            { 
                // A new object for each column keeps the items separate; its option items are
                // filled in before it is added to the list.
                objlineitemdata = new LineItemData();

                colidx = 1; //element 1, name
                objlineitemdata.Name = EngineIf.COMGetLineItemDataString(m_document.COMEngine, m_comlinedataidx, col, colidx);
                colidx = colidx + 1; //element 2, value
                objlineitemdata.Value = EngineIf.COMGetLineItemDataString(m_document.COMEngine, m_comlinedataidx, col, colidx);
                colidx = colidx + 1; //element 3, left
                objlineitemdata.Left = EngineIf.COMGetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx);
                colidx = colidx + 1; //element 4, top
                objlineitemdata.Top = EngineIf.COMGetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx);
                colidx = colidx + 1; //element 5, width
                objlineitemdata.Width = EngineIf.COMGetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx);
                colidx = colidx + 1; //element 6, height
                objlineitemdata.Height = EngineIf.COMGetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx);
                colidx = colidx + 1; //element 7, flags
                objlineitemdata.Flags = EngineIf.COMGetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx);
                colidx = colidx + 1; //element 8, datatype
                objlineitemdata.DataType = EngineIf.COMGetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx);
                colidx = colidx + 1; //element 9, status
                objlineitemdata.Status = EngineIf.COMGetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx);
                colidx = colidx + 1; //element 10, statusmessage
                objlineitemdata.StatusMessage = EngineIf.COMGetLineItemDataString(m_document.COMEngine, m_comlinedataidx, col, colidx);
                colidx = colidx + 1; //element 11, linekind
                objlineitemdata.LineEntryType = EngineIf.COMGetLineItemDataInt(m_document.COMEngine, m_comlinedataidx, col, colidx);

                // retrieve any combo keypairs
                RefreshLineItOptionsFromCOM_DLLMethod(objlineitemdata, m_comlinedataidx, col);

                m_lineitems.Add(objlineitemdata);
            }
        }


        /// <summary>
        /// Takes the row and column of one item, asks the engine how many option pairs it has,
        /// clears the item's OptionItems and adds one KeyPair for each option index from 1 to that
        /// count, in engine order. A count of zero or less leaves the list empty.
        /// </summary>
        private void RefreshLineItOptionsFromCOM_DLLMethod(RalneMex.LineItemData objlineitemdata, int rowidx, int colidx)
        {
            int col;
            int loopmax;

            loopmax = EngineIf.COMGetNumLineItemOptionItems(m_document.COMEngine, rowidx, colidx);
            objlineitemdata.OptionItems.Clear();

            for (col = 1; col <= loopmax; col++)
            {
                KeyPair keypair = new KeyPair();
                // Name and value start empty and are filled in by the engine call through ref
                // parameters.
                string name = "";
                string value = "";

                EngineIf.COMGetLineItemOptionData(m_document.COMEngine, rowidx, colidx, col, ref name, ref value);
                
                keypair.Name = name;
                keypair.Value = value;
                objlineitemdata.OptionItems.Add(keypair);
            }

        }

    }
}

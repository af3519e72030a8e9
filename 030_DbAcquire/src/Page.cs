/*
 * Holds the state of one scanned sheet: the file it came from and, for each side, an image file
 * name, whether that side was discarded, whether barcodes were read, and the barcodes found. Both
 * barcode lists start empty rather than null. Copy produces a separate Page whose lists are new
 * and filled with per-barcode copies, so adding or removing barcodes on one page never changes the
 * other's lists.
 */
using System.Collections.Generic;

namespace DbAcquire
{
    public class Page
    {
        private string m_sourcefilename = "";

        private string m_frontfilename = "";
        private bool m_frontdiscarded = false;
        private bool m_frontbarcoded = false;
        private List<Barcode> m_frontbarcodes = new List<Barcode>();
        private string m_backfilename = "";
        private bool m_backdiscarded = false;
        private List<Barcode> m_backbarcodes = new List<Barcode>();
        private bool m_backbarcoded = false;

        /// <summary>
        /// Set on its own, apart from FrontBarcodes; the class never derives this flag from the
        /// list or the list from the flag.
        /// </summary>
        internal bool FrontBarcoded
        {
            get { return m_frontbarcoded; }
            set { m_frontbarcoded = value; }
        }

        internal bool BackBarcoded
        {
            get { return m_backbarcoded; }
            set { m_backbarcoded = value; }
        }
        
        public string FrontFileName
        {
            get { return m_frontfilename; }
            set { m_frontfilename = value; }
        }

        public bool FrontDiscarded
        {
            get { return m_frontdiscarded; }
            set { m_frontdiscarded = value; }
        }

        public List<Barcode> FrontBarcodes
        {
            get { return m_frontbarcodes; }
            // Stores the caller's list itself without copying it, so later changes made through
            // either reference are shared.
            set { m_frontbarcodes = value; }
        }

        public string BackFileName
        {
            get { return m_backfilename; }
            set { m_backfilename = value; }
        }

        public bool BackDiscarded
        {
            get { return m_backdiscarded; }
            set { m_backdiscarded = value; }
        }

        public List<Barcode> BackBarcodes
        {
            get { return m_backbarcodes; }
            set { m_backbarcodes = value; }
        }

        public string SourceFileName
        {
            get { return m_sourcefilename; }
            set { m_sourcefilename = value; }
        }

        /// <summary>
        /// File names, discarded flags and the source file name are assigned directly; both barcode
        /// lists are rebuilt below.
        /// </summary>
        public Page Copy()
        {
            Page p = new Page();
            p.FrontFileName = this.m_frontfilename;
            p.FrontDiscarded = this.m_frontdiscarded;
            p.SourceFileName = this.m_sourcefilename;

            // The lists created by the new Page's field initializers are filled in the original
            // order, with one Copy per barcode, so the copy never shares the original's list
            // objects.
            foreach (Barcode b in this.m_frontbarcodes)
            {
                p.FrontBarcodes.Add(b.Copy());
            }

            foreach (Barcode b in this.m_backbarcodes)
            {
                p.BackBarcodes.Add(b.Copy());
            }

            p.BackFileName = this.m_backfilename;
            p.BackDiscarded = this.m_backdiscarded;
            
            return p;
        }
    }
}

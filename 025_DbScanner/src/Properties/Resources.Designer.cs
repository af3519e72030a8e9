namespace DbScanner.Properties
{
    /// <summary>The program's images (Resources.resx; placeholder art) and drag cursors.</summary>
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("DbScanner.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static System.Drawing.Bitmap DbArchive
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("DbArchive", resourceCulture); }
        }

        internal static System.Drawing.Bitmap DbCapture
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("DbCapture", resourceCulture); }
        }

        internal static byte[] DragCopy
        {
            get { return (byte[])ResourceManager.GetObject("DragCopy", resourceCulture); }
        }

        internal static byte[] DragMove
        {
            get { return (byte[])ResourceManager.GetObject("DragMove", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Error24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Error24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Folder__Adorner_in_front__Database24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Folder__Adorner_in_front__Database24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap New24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("New24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap OK24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("OK24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap OKDisabled24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("OKDisabled24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Print_Preview24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Print_Preview24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Printer_Forward24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Printer_Forward24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Profile
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Profile", resourceCulture); }
        }

        internal static System.Drawing.Bitmap RotateLeft24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("RotateLeft24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Window24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Window24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Zoom_Out16
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Zoom_Out16", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Zoom_in16
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Zoom_in16", resourceCulture); }
        }

        internal static System.Drawing.Bitmap about16
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("about16", resourceCulture); }
        }

        internal static System.Drawing.Bitmap duplex_doc_one_or_both_sides24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("duplex_doc_one_or_both_sides24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap duplex_doc_one_or_both_sides24_2
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("duplex_doc_one_or_both_sides24_2", resourceCulture); }
        }

        internal static System.Drawing.Bitmap duplex_doc_toggle_front_back_24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("duplex_doc_toggle_front_back_24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap duplex_doc_toggle_front_back_reversed_24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("duplex_doc_toggle_front_back_reversed_24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap first24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("first24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap last24
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("last24", resourceCulture); }
        }

        internal static System.Drawing.Bitmap markchecked
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("markchecked", resourceCulture); }
        }
    }
}

namespace DbWebQViewer
{
    /// <summary>
    /// An annotation as the archive keeps it: the drawn note, the archive date (dd/MM/yyyy) and
    /// time (seconds since midnight), its page and its state against the server.
    /// </summary>
    public class DocumentAnnotation
    {
        public DbImageViewer.Annotation GraphicalData { get; set; }
        public string Date { get; set; }
        public string Time { get; set; }
        public int PageIdx { get; set; }
        public bool IsDeleted { get; set; }
        public bool IsDirty { get; set; }
        public bool IsNew { get; set; }
    }
}

namespace DbWebQViewer
{
    /// <summary>
    /// A link from a tag of this document type to a tag of a target document type.
    /// </summary>
    public class Link
    {
        public string Description { get; set; }
        public string DocumentTypeName { get; set; }
        public string DocumentTypeNameTarget { get; set; }
        public int TagIndexSource { get; set; }
        public int TagIndexTarget { get; set; }
    }
}

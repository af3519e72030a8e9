namespace DbCapExport
{
    /// <summary>One "name:value" line of a tag file.</summary>
    public class Tag
    {
        public string Name { get; set; }
        public string Value { get; set; }
    }
}

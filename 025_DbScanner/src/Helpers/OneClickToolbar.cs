namespace DbScanner.Helpers
{
    /// <summary>A step of the one-click run (a scan wizard tool key) and where the run stands.</summary>
    public class OneClickToolbar
    {
        public string Name { get; set; }
        public bool IsNextItem { get; set; }
        public bool IsProcessed { get; set; }
    }
}

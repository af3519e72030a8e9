namespace DbWebQViewer
{
    /// <summary>The viewers LoadPage can load a page into besides the image viewer.</summary>
    public enum ViewerEnums
    {
        WEBBROWSER = 1,
        RTXTVIEWER = 3
    }
}

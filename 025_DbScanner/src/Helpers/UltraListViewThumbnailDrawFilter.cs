using System.Drawing;
using Infragistics.Win;
using Infragistics.Win.UltraWinListView;

namespace DbScanner
{
    /// <summary>
    /// Shows the page thumbnails of the list view as squares of one size: the list view draws
    /// its items as icons, their images at that size.
    /// </summary>
    public class UltraListViewThumbnailDrawFilter : IUIElementDrawFilter
    {
        private readonly UltraListView listView;

        public Size ThumbnailSize { get; private set; }

        public UltraListViewThumbnailDrawFilter(UltraListView listView, Size thumbnailSize)
        {
            this.listView = listView;
            ThumbnailSize = thumbnailSize;
            listView.ViewSettingsIcons.ImageSize = thumbnailSize;
            listView.ViewSettingsDetails.ImageSize = thumbnailSize;
            listView.View = UltraListViewStyle.Icons;
        }
    }
}

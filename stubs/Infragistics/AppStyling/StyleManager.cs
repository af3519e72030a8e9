// Stand-in for Infragistics.Win.AppStyling: the style-library renderer. Load accepts a style file and keeps its name; the look stays Windows Forms'.
using System.ComponentModel;
using System.IO;

namespace Infragistics.Win.AppStyling
{
    public partial class StyleManager
    {
        /// <summary>The style file last loaded, or null.</summary>
        public static string FileName { get; private set; }

        public static void Load(string fileName)
        {
            if (!File.Exists(fileName)) throw new FileNotFoundException("Style library not found.", fileName);
            FileName = fileName;
        }

        public static void Load(Stream stream) { FileName = null; }

        public static void Reset() { FileName = null; }
    }
}

namespace Infragistics.Win.AppStyling.Runtime
{
    public partial class AppStylistRuntime : Component
    {
        public AppStylistRuntime() { }
        public AppStylistRuntime(IContainer container) { if (container != null) container.Add(this); }
    }
}

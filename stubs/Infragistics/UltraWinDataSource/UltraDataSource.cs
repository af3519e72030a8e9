// Stand-in for Infragistics.Win.UltraWinDataSource.UltraDataSource: a design-time data source component (no columns are read from it).
using System.ComponentModel;

namespace Infragistics.Win.UltraWinDataSource
{
    public partial class UltraDataSource : Component, ISupportInitialize
    {
        public UltraDataSource() { }
        public UltraDataSource(IContainer container) { if (container != null) container.Add(this); }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }
}

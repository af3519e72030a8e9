// Stand-in for Infragistics.Win.UltraWinListBar: the scanner imports these namespaces but uses none of
// their types; one internal type keeps each namespace in the assembly.
namespace Infragistics.Win.UltraWinListBar { internal static class NamespaceMarker { } }
namespace Infragistics.Win.UltraWinListBar.Resizing { internal static class NamespaceMarker { } }

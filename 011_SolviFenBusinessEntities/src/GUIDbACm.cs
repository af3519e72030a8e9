// Stands in for the COM interop of the archive client's document types (GUIDbACm), which this
// part names as types only: no member of either is called.
namespace GUIDbACm
{
    public class cDocumentTypesClass { }
    public class cDocumentTypeClass { }
}

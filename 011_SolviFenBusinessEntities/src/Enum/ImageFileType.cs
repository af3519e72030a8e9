/*
 * Image formats numbered 0 to 3, with 0 for unknown. Overlay stores them as int.
 */
namespace SolviFen.BusinessEntities.Enum
{
    public enum ImageFileType
    {
        GFX_UNKNOWN = 0,
        GFX_PCX = 1,
        GFX_TIF = 2,
        GFX_BMP = 3
    }
}

/*
 * Ini-file identifiers numbered 1 to 5. FaxSetting's static FaxIniType and ModemIniType start as
 * members 1 and 3.
 */
namespace SolviFen.BusinessEntities.Enum
{
    public enum FaxInitType
    {
        FAX_INI_SOLVIFEN = 1,                  //SolviFen.ini
        FAX_INI_PRN2FAX = 2,
        FAX_INI_DBMODEM = 3,
        FAX_INI_EPSON = 4,
        FAX_INI_DBPERMS = 5
    }
}

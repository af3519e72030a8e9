namespace DbArchiveLib
{
    /// <summary>Field types as the archive server gives them (DbArchiveIF.FieldTypes FT_*), compared with int values.</summary>
    public static class ETypes
    {
        public const int edbcs_unknown = 0, edbcs_integer = 1, edbcs_int32 = 2, edbcs_int16 = 3, edbcs_int8 = 4, edbcs_byte = 5,
            edbcs_word = 6, edbcs_dword = 7, edbcs_float = 8, edbcs_string = 9, edbcs_date = 10, edbcs_time = 11,
            edbcs_blob = 12, edbcs_currency = 13, edbcs_ascii = 14, edbcs_utf8 = 15;
    }

    /// <summary>Field flag bits as the archive server gives them (DbArchiveIF.FieldFlags).</summary>
    public enum ELookupFlags
    {
        edbcs_field_hidden = 0x0002,
    }

    /// <summary>The registry "logmode" values: the Windows event log, the temp file, or both.</summary>
    public enum ETraceMode
    {
        TraceToWindows = 1,
        TraceToTempFile = 2,
        TraceToBoth = 3,
    }
}

namespace DbDeposit
{
    /// <summary>How far the connection to the archive has come, in order.</summary>
    public enum DbClientStates
    {
        DBCS_INITIALIZED = 0,
        DBCS_CONNECTED = 1,
        DBCS_INCOMPATIBLE_VER = 2,
        DBCS_RETRIEVED_DOCTYPE = 3,
        DBCS_SELECTEDDOCTYPE = 4,
        DBCS_CONFIGURED = 5,
    }

    /// <summary>BLOB types of a deposit: from the file (0), printer data (PCL), or a printer driver's document list (DL, JL).</summary>
    public enum BLOBType
    {
        BLOB_TYPE_DEFINE = 0,
        BLOB_TYPE_DOCUMENTDATA = 1,
        BLOB_TYPE_PRINTERDRIVE = 255,
        BLOB_TYPE_PRINTERDRIVE_ONLY = 257,
    }

    /// <summary>What a SID logon to the archive gives when it fails.</summary>
    public enum DbArchiveSIDMode
    {
        DBCS_SIDMODE_INCORRECT = 0,
    }

    /// <summary>What started a check or deposit.</summary>
    public enum ACTION
    {
        BUTTON = 1,
    }

    /// <summary>Tag.Status (1 valid, 2 failed) and DocumentDeposit.Status (1 success, 0 failure) values.</summary>
    public enum DbString
    {
        USER_FAIL = 0,
        USER_SUCCESS = 1,
        TAG_SUCCESS = 1,
        TAG_ERROR = 2,
    }

    /// <summary>Field types as DbArchiveIF.FieldTypes gives them.</summary>
    public enum DbTagType
    {
        TT_STRING = 9,
    }
}

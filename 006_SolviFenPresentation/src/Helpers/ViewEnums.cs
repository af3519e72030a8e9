namespace SolviFen.Presentation.Helpers
{
    /// <summary>
    /// The queue's Display Filter values as the registry stores them (3, own plus unprotected, has
    /// no button).
    /// </summary>
    public enum FilterFaxType
    {
        MyFaxes = 1,
        ClientFaxes = 2,
        AllFaxes = 4
    }

    /// <summary>
    /// The failReason codes DbCSLogon fills, in the server's order; 0 is a good logon.
    /// </summary>
    public enum CSLoginFailReason
    {
        LogInOK,
        InvalidUsernamePassword,
        LimitedConnection,
        NoDbArchiveAvailable,
        NoUserData,
        InvalidAccessLevel,
        InvalidArguments,
        CommonicationsError
    }

    /// <summary>
    /// FaxConfigurationView.ConfigFileType: -1 after Cancel, 0 when closed without a choice,
    /// otherwise the server ini type (3 is DbModem.ini).
    /// </summary>
    public enum ConfigurationType
    {
        NONE = -1,
        FOLDERS = 0,
        MODEM = 3
    }

    /// <summary>
    /// Index passed to GetTemporaryConfigFilePath: a non-zero index names the file without
    /// creating it.
    /// </summary>
    public enum FileFolderType
    {
        MAIN = 1
    }

    /// <summary>
    /// DbCSFax DLL and server version numbers.
    /// </summary>
    public enum ImageFormatVersion
    {
        cdfvV6FormatAll1 = 257
    }

    /// <summary>
    /// app.config UserPassword: 1 asks for a fax server login after connecting.
    /// </summary>
    public enum UserPassword
    {
        CheckEnable = 1
    }

    /// <summary>
    /// Server handle values; 0 is no connection.
    /// </summary>
    public enum Connection
    {
        Disconnect = 0
    }
}

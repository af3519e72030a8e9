namespace SyriRia
{
    /// <summary>
    /// Return codes of the DbLogin client calls.
    /// </summary>
    public class Errors
    {
        public const int DBLOGIN_S_OK = 0;
        public const int DBLOGIN_S_BUFFER_TOO_SMALL = 13;
    }

    /// <summary>
    /// The same codes under the names the admin console uses.
    /// </summary>
    public class DbErrCodes
    {
        public const int ERR_SUCCESS = Errors.DBLOGIN_S_OK;
        public const int ERR_NOT_ENOUGH_BFR_SPACE = Errors.DBLOGIN_S_BUFFER_TOO_SMALL;
    }
}

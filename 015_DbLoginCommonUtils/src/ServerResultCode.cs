namespace DbLogin.CommonUtils
{
    /// <summary>
    /// Result codes of the DbLogin server calls that the business classes test by name.
    /// </summary>
    public enum ServerResultCode
    {
        /// <summary>The buffer given is too small; the length needed comes back.</summary>
        ERROR_PASSWORD_INADEQUATE_SIZE = 13,
    }
}

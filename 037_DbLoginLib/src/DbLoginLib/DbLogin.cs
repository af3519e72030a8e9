namespace DbLoginLib
{
    /// <summary>
    /// DbLogin return codes the callers test: 0 is success, 13 a buffer too small (the needed
    /// length comes back in the length argument).
    /// </summary>
    public static class DbLogin
    {
        public enum EnErrorCode : int { Success = 0, ERR_BUF_OVERFLOW = 13 };
    }

    /// <summary>
    /// Results of Session.DbLIManualInterventionLogon other than a SID: 0 is a server error with
    /// its message, 1 a cancel with nothing changed, -1 a cancel after a failure or a refusal.
    /// </summary>
    public enum LogonRetValues : int { LOGON_DISMISSED = -1, LOGON_ERROR = 0, LOGON_NOCHANGE = 1 };
}

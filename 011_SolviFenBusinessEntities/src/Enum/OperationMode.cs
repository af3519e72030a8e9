namespace SolviFen.BusinessEntities.Enum
{
    /// <summary>
    /// Starts at 1, so an unset SolviFenConstants.OperationMode holds 0 and matches no member.
    /// </summary>
    public enum OperationMode
    {
        INVOKE_FAXADMIN = 1,
        INVOKE_FAXSENDPRDV = 2,
        INVOKE_FAXSEND = 3,
        LaunchFaxAdmin = INVOKE_FAXADMIN, LaunchFaxSend = INVOKE_FAXSENDPRDV, OperatorConsole = INVOKE_FAXSEND
    }
}

/*
 * Four send modes numbered 1 to 4. The later names are aliases that share those values, so
 * ToString on such a value may return either name.
 */
namespace SolviFen.BusinessEntities.Enum
{
    public enum FaxSendMode
    {
        FAX_NEW_OPERATION = 1,
        FAXDRIVER_OPERATION = 2,
        FAXREQUEUE_OPERATION = 3,
        FAXNEWREMOTE_OPERATION = 4,
        NEW = FAX_NEW_OPERATION, Service = FAXDRIVER_OPERATION, REQUEUE = FAXREQUEUE_OPERATION, OperatorConsole = FAXNEWREMOTE_OPERATION
    }
}

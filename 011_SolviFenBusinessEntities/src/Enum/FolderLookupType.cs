namespace SolviFen.BusinessEntities.Enum
{
    /// <summary>
    /// 3 equals LOCALRESOLVE | SYSTEMRESOLVE numerically. PhoneBookGroup defaults to LOCALRESOLVE.
    /// </summary>
    public enum FolderLookupType
    {
        LOCALRESOLVE = 1,
        SYSTEMRESOLVE = 2,
        LOCALSYSTEMRESOLVE = 3,
        MAPIRESOLVE = 4
    }
}

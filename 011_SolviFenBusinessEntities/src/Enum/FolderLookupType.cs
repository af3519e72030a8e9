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
        MAPIRESOLVE = 4,
        // The same values under the names other callers use.
        CurrentFolder = 1, ParentFolders = 2, SubFolders = 3, AnyFolder = 4,
        Local = 1, System = 2, LotusAddInDirectory = 3, LotusDatabase = 4,
        Folder = 1, Folder_User = 2, Group = 3, GroupWithFolder = 4
    }
}

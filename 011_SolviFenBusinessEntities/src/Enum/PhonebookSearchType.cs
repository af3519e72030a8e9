namespace SolviFen.BusinessEntities.Enum
{
    /// <summary>
    /// Order matches AddressContact's constructor arguments, and reordering changes the numbers
    /// noted beside them.
    /// </summary>
    public enum PhonebookSearchType
    {
        NickName,       //0
        Name,           //1
        Company,        //2
        FaxNo,          //3
        // The same values under the names other callers use.
        BY_ALIAS = NickName, BY_NAME = Name, BY_COMPANY = Company, Business = Company, SelectAll = FaxNo
    }
}

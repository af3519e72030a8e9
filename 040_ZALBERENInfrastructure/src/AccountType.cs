namespace ZALBEREN.Data.Enums
{
    /// <summary>
    /// Account kinds as the DbLogin server stores them in a user's ADUSER element.
    /// </summary>
    public static class AccountType
    {
        public const int DbLogin = 0;
        public const int Internal = DbLogin;
        public const int Windows = 1;
    }
}

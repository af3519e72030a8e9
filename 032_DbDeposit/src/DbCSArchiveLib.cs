namespace DbDeposit
{
    /// <summary>
    /// The DbCSArchive.dll call the program makes itself: the archive logon with the DbLogin session's SID,
    /// forwarded to the archive client stand-in. Gives the archive session token, or 0 with reply set.
    /// </summary>
    public static class DbCSArchiveLib
    {
        public static int DbCSSIDLogon(int connection, string sid, ref int reply) { return DbCSArchive.ArchiveClient.DbCSSIDLogon(connection, sid, ref reply); }
    }
}

namespace SolviFen.DataAccess
{
    /// <summary>
    /// Setting access mode
    /// </summary>
    public enum AccessMode
    {
        /// <summary>
        /// Public profile
        /// </summary>
        PublicProfile = 0,

        /// <summary>
        /// Private profile
        /// </summary>
        PrivateProfile = 1
    }
}

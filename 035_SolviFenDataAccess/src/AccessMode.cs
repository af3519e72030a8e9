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
        PrivateProfile = 1,

        // The names other callers use: the registry and the ini file under the same values, and a
        // registry read that does not store the default.
        WRITE_OVERRIDE_EXISTING_REGISTRY = PublicProfile,
        WRITE_OVERRIDE_EXISTING_INI_FILE = PrivateProfile,
        READ_REGISTRY_ONLY = 2
    }
}

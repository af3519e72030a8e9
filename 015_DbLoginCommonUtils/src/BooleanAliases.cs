namespace DbLogin.CommonUtils
{
    /// <summary>
    /// Accepted aliases for boolean values
    /// </summary>
    public enum BooleanAliases : int
    {
        /// <summary>
        /// Aliases share numeric values, so Vrai converts exactly like True and Faux like False.
        /// </summary>
        True = 1,
        Vrai = 1,
        False = 0,
        Faux = 0,
    }
}

namespace DbLoginLib.Util
{
    /// <summary>
    /// Callbacks the login library raises to its host: a status text, the environment chosen in
    /// frmChangeEnvironment and the language chosen in frmChangeLanguage.
    /// </summary>
    public delegate void UpdateStatus(string status);

    public delegate void ChangeEnvironment(string envName);

    public delegate void ChangeLanguage(string language);
}

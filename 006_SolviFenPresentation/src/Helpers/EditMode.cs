namespace SolviFen.Presentation.Helpers
{
    /// <summary>
    /// Edit mode of a dialog
    /// </summary>
    public enum EditMode
    {
        /// <summary>
        /// AddNew is 0, so a field of this type left unset reads as AddNew.
        /// </summary>
        AddNew,
        Edit,
        Delete,
        Insert = AddNew
    }
}

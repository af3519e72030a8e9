namespace SolviFen.Presentation
{
    /// <summary>
    /// Update dialog's delegate
    /// </summary>
    /// <param name="workingContact">The working AddressContact object</param>
    public delegate bool UpdateAddressContactListDelegate(Helpers.EditMode editMode, BusinessEntities.AddressContact workingContact);
}

using SolviFen.BusinessEntities;
using SolviFen.Presentation.Helpers;

namespace SolviFen.Presentation
{
    /// <summary>
    /// SelectionChanged event delegate for PhoneBookGroup.
    /// </summary>
    public delegate void PhoneBookGroup_SelectionChanged(BusinessEntities.PhoneBookGroup pbGroup);
}

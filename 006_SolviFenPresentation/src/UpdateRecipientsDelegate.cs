using System.Collections.Generic;
using SolviFen.BusinessEntities;

namespace SolviFen.Presentation
{
    /// <summary>
    /// Update Recipients delegate
    /// </summary>
    /// <param name="recipients">The working recipient list</param>
    public delegate void UpdateRecipientsDelegate(List<AddressContact> recipients);
}

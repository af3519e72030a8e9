using System;

namespace SolviFen.Presentation
{
    public delegate void UpdateDbModemOptionsDelegate(SolviFen.BusinessEntities.Enum.ModemConfigureType modemConfigureType, bool isViewModem);
}

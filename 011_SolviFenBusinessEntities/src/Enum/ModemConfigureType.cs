/*
 * Three actions valued 0, 1 and 2; the other names alias 0 or 1, so a default value means
 * RunDbModemAndRestartScheduler.
 */
namespace SolviFen.BusinessEntities.Enum
{
    public enum ModemConfigureType
    {
        RunDbModemAndRestartScheduler = 0,
        RunDbModem,
        Nothing,
        ModemAndRestart = RunDbModemAndRestartScheduler, OptionsClick = RunDbModemAndRestartScheduler,
        Modem = RunDbModem, ViewModemClick = RunDbModem
    }
}

/*
 * Eight file keys, numbered 0 through 7 in declaration order.
 */
using System.Windows.Forms;

namespace SolviFen.Presentation.Helpers
{
    public enum FileKey
    {
        INI, AUS, AUR, QUE, COV, OPX, OBM, SPB
    }
}

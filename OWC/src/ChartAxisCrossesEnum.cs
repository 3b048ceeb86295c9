/*
 * Two axis-crossing modes, automatic as 0 and custom as 3.
 */
using System.Runtime.InteropServices;

namespace OWC
{
    [Guid("C4548870-33BE-11D1-BEEE-006097DBEFEF")]
    public enum ChartAxisCrossesEnum
    {
        chAxisCrossesAutomatic = 0,
        chAxisCrossesCustom = 3,
    }
}

/*
 * Two negative sentinel values, automatic and none, for color indexes.
 */
using System.Runtime.InteropServices;

namespace OWC
{
    [Guid("C4548880-33BE-11D1-BEEE-006097DBEFEF")]
    public enum ChartColorIndexEnum
    {
        chColorAutomatic = -1,
        chColorNone = -2,
    }
}

/*
 * Distinguishes category axes (0) from value axes (1).
 */
using System.Runtime.InteropServices;

namespace OWC
{
    [Guid("C4548875-33BE-11D1-BEEE-006097DBEFEF")]
    public enum ChartAxisTypeEnum
    {
        chCategoryAxis = 0,
        chValueAxis = 1,
    }
}

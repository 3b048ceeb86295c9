/*
 * Lists axis positions as negative codes. The trailing comments give each value's 32-bit hex form,
 * for example -2 is 0xFFFFFFFE.
 */
using System.Runtime.InteropServices;

namespace OWC
{
    [Guid("C4548873-33BE-11D1-BEEE-006097DBEFEF")]
    public enum ChartAxisPositionEnum
    {
        chAxisPositionTop = -1,
        chAxisPositionBottom = -2, // 0xFFFFFFFE
        chAxisPositionLeft = -3, // 0xFFFFFFFD
        chAxisPositionRight = -4, // 0xFFFFFFFC
        chAxisPositionRadial = -5, // 0xFFFFFFFB
        chAxisPositionCircular = -6, // 0xFFFFFFFA
    }
}

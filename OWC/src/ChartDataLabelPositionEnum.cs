/*
 * Lists data label placements as consecutive codes 0 through 9, with 0 meaning automatic. The Guid
 * attribute gives the enum its type library identity.
 */
using System.Runtime.InteropServices;

namespace OWC
{
    [Guid("C4548878-33BE-11D1-BEEE-006097DBEFEF")]
    public enum ChartDataLabelPositionEnum
    {
        chLabelPositionAutomatic = 0,
        chLabelPositionCenter = 1,
        chLabelPositionInsideEnd = 2,
        chLabelPositionInsideBase = 3,
        chLabelPositionOutsideEnd = 4,
        chLabelPositionOutsideBase = 5,
        chLabelPositionLeft = 6,
        chLabelPositionRight = 7,
        chLabelPositionTop = 8,
        chLabelPositionBottom = 9,
    }
}

/*
 * Chart layout choices: automatic 0, horizontal 1 and vertical 2.
 */
using System.Runtime.InteropServices;

namespace OWC
{
    [Guid("C454888F-33BE-11D1-BEEE-006097DBEFEF")]
    public enum ChartChartLayoutEnum
    {
        chChartLayoutAutomatic = 0,
        chChartLayoutHorizontal = 1,
        chChartLayoutVertical = 2,
    }
}

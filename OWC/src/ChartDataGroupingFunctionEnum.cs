/*
 * Names the four aggregate functions, minimum, maximum, sum and average, as codes 0 to 3 for the
 * component.
 */
using System.Runtime.InteropServices;

namespace OWC
{
    [Guid("C4548882-33BE-11D1-BEEE-006097DBEFEF")]
    public enum ChartDataGroupingFunctionEnum
    {
        chDataGroupingFunctionMinimum = 0,
        chDataGroupingFunctionMaximum = 1,
        chDataGroupingFunctionSum = 2,
        chDataGroupingFunctionAverage = 3,
    }
}

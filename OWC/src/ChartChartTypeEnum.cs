/*
 * Lists chart types as fixed integer codes passed to the component. Declaration order does not
 * follow value order, so the numbers must not be renumbered. Combo alone is negative, and the
 * others run from 0 to 45.
 */
using System.Runtime.InteropServices;

namespace OWC
{
    [Guid("C4548884-33BE-11D1-BEEE-006097DBEFEF")]
    public enum ChartChartTypeEnum
    {
        /// <summary>
        /// The only negative chart type, set apart from the 0 to 45 range of concrete types.
        /// </summary>
        chChartTypeCombo = -1,
        chChartTypeColumnClustered = 0,
        chChartTypeColumnStacked = 1,
        chChartTypeColumnStacked100 = 2,
        chChartTypeBarClustered = 3,
        chChartTypeBarStacked = 4,
        chChartTypeBarStacked100 = 5,
        chChartTypeLine = 6,
        chChartTypeLineStacked = 8,
        chChartTypeLineStacked100 = 10, // 0x0000000A
        /// <summary>
        /// In the line and smooth-line families each marker variant is its plain form plus one. For
        /// example, Line is 6 and LineMarkers is 7, and SmoothLineStacked is 14 and
        /// SmoothLineStackedMarkers is 15.
        /// </summary>
        chChartTypeLineMarkers = 7,
        chChartTypeLineStackedMarkers = 9,
        chChartTypeLineStacked100Markers = 11, // 0x0000000B
        chChartTypeSmoothLine = 12, // 0x0000000C
        chChartTypeSmoothLineStacked = 14,
        chChartTypeSmoothLineStacked100 = 16, // 0x00000010
        chChartTypeSmoothLineMarkers = 13,
        chChartTypeSmoothLineStackedMarkers = 15,
        chChartTypeSmoothLineStacked100Markers = 17, // 0x00000011
        chChartTypePie = 18,
        chChartTypePieExploded = 19,
        chChartTypePieStacked = 20,
        /// <summary>
        /// The scatter codes 21 to 26 do not follow the plus-one marker rule, so each value has to
        /// be read as written.
        /// </summary>
        chChartTypeScatterMarkers = 21,
        chChartTypeScatterLine = 25,
        chChartTypeScatterLineMarkers = 24,
        chChartTypeScatterLineFilled = 26,
        chChartTypeScatterSmoothLine = 23,
        chChartTypeScatterSmoothLineMarkers = 22,
        chChartTypeBubble = 27,
        chChartTypeBubbleLine = 28,
        chChartTypeArea = 29,
        chChartTypeAreaStacked = 30,
        chChartTypeAreaStacked100 = 31,
        chChartTypeDoughnut = 32,
        chChartTypeDoughnutExploded = 33,
        chChartTypeRadarLine = 34,
        chChartTypeRadarLineMarkers = 35,
        chChartTypeRadarLineFilled = 36,
        chChartTypeRadarSmoothLine = 37,
        chChartTypeRadarSmoothLineMarkers = 38,
        chChartTypeStockHLC = 39,
        chChartTypeStockOHLC = 40,
        chChartTypePolarMarkers = 41,
        chChartTypePolarLine = 42,
        chChartTypePolarLineMarkers = 43,
        chChartTypePolarSmoothLine = 44,
        chChartTypePolarSmoothLineMarkers = 45,
    }
}

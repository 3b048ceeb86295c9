/*
 * Keeps the constructor's OWC.WCChartEventInfo argument in a public field that callers may later
 * overwrite.
 */
namespace AxOWC
{
    public class IWebChartEvents_KeyPressEvent
    {
        public OWC.WCChartEventInfo chartEventInfo;

        public IWebChartEvents_KeyPressEvent(OWC.WCChartEventInfo chartEventInfo)
        {
            this.chartEventInfo = chartEventInfo;
            return;
        }
    }
}

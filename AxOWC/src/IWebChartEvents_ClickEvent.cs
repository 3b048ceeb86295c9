/*
 * Wraps a single OWC.WCChartEventInfo value, stored as given in a public, writable field.
 */
namespace AxOWC
{
    public class IWebChartEvents_ClickEvent
    {
        public OWC.WCChartEventInfo chartEventInfo;

        public IWebChartEvents_ClickEvent(OWC.WCChartEventInfo chartEventInfo)
        {
            this.chartEventInfo = chartEventInfo;
            return;
        }
    }
}

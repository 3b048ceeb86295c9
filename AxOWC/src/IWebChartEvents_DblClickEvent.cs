/*
 * Carries one OWC.WCChartEventInfo, which the constructor stores unchecked and unchanged in a
 * public field.
 */
namespace AxOWC
{
    public class IWebChartEvents_DblClickEvent
    {
        public OWC.WCChartEventInfo chartEventInfo;

        public IWebChartEvents_DblClickEvent(OWC.WCChartEventInfo chartEventInfo)
        {
            this.chartEventInfo = chartEventInfo;
            return;
        }
    }
}

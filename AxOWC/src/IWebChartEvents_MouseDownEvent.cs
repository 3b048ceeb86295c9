/*
 * Packages one OWC.WCChartEventInfo as an object; its only state is the public field the
 * constructor fills.
 */
namespace AxOWC
{
    public class IWebChartEvents_MouseDownEvent
    {
        public OWC.WCChartEventInfo chartEventInfo;

        public IWebChartEvents_MouseDownEvent(OWC.WCChartEventInfo chartEventInfo)
        {
            this.chartEventInfo = chartEventInfo;
            return;
        }
    }
}

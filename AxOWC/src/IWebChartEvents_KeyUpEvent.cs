/*
 * Stores one OWC.WCChartEventInfo in a public field, assigned directly from the sole constructor
 * argument.
 */
namespace AxOWC
{
    public class IWebChartEvents_KeyUpEvent
    {
        public OWC.WCChartEventInfo chartEventInfo;

        public IWebChartEvents_KeyUpEvent(OWC.WCChartEventInfo chartEventInfo)
        {
            this.chartEventInfo = chartEventInfo;
            return;
        }
    }
}

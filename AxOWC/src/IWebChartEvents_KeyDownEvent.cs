/*
 * Holds the OWC.WCChartEventInfo passed to its constructor, storing even null as is, unchecked.
 */
namespace AxOWC
{
    public class IWebChartEvents_KeyDownEvent
    {
        public OWC.WCChartEventInfo chartEventInfo;

        public IWebChartEvents_KeyDownEvent(OWC.WCChartEventInfo chartEventInfo)
        {
            this.chartEventInfo = chartEventInfo;
            return;
        }
    }
}

// FENMEROEvent, used by 273's GetEventData programming point, which gives the scheduling calendar the event data of a
// quote (the default one is empty). 070's LineItemInfo lists its tasks.
namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class FENMEROEvent
    {
        public System.Collections.Generic.List<FENMEROTask> FENMEROTaskList { get; } = new System.Collections.Generic.List<FENMEROTask>();
    }
}

// FENMEROTask: missing from the first commit; written from its callers (070's LineItemInfo lists an event's tasks in its
// task combo and stores the chosen one's TaskID on the line): one task of a scheduling event, shown by its name.
namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class FENMEROTask
    {
        public int TaskID { get; set; }
        public string TaskName { get; set; }

        public override string ToString()
        {
            return TaskName ?? TaskID.ToString();
        }
    }
}

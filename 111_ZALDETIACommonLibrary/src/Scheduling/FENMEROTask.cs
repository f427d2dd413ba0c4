// FENMEROTask: one task of a scheduling event, shown by its name (070's LineItemInfo lists an event's tasks in its task
// combo and stores the chosen one's TaskID on the line).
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

// ThreadController: missing from the first commit; named only by the ControlledThreadStart delegate, and no code
// calls a member of it, so it has none.
namespace WeltaRia.ThreadManager
{
    public class ThreadController
    {
    }
}

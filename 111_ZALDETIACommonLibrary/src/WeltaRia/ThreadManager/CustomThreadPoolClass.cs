// CustomThreadPool: named only by the pool delegates in CustomThreadPool.cs, and no code creates one or calls a member
// of it, so it has none.
namespace WeltaRia.ThreadManager
{
    public class CustomThreadPool
    {
    }
}

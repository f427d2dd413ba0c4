// IView, used by 233's pricing preferences, which finds, among the controls a custom module puts in a region, the
// module's views by this interface and docks them.
namespace ZALDETIA.CustomUIFramework.Views
{
    /// <summary>
    /// A view (control) that a custom module shows in a region of a host screen.
    /// </summary>
    public interface IView
    {
    }
}

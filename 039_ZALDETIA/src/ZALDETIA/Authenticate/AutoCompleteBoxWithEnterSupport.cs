using System.Windows.Controls;
using System.Windows.Input;

namespace ZALDETIA.Authenticate
{
    /// <summary>
    /// The user name box of ucAuthControl: an AutoCompleteBox that leaves the Enter key unhandled, so that it
    /// reaches the default (OK) button.
    /// </summary>
    public class AutoCompleteBoxWithEnterSupport : AutoCompleteBox
    {
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Key == Key.Enter)
            {
                e.Handled = false;
            }
        }
    }
}

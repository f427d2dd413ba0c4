// ClickSelectableTextBoxWPF, used by 214's discount view: a WPF text box whose whole text is selected when it gets
// focus, by click or by keyboard.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace ZALDETIA.CommonLibrary.WPF
{
    public class ClickSelectableTextBoxWPF : TextBox
    {
        protected override void OnPreviewMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            // The first click only focuses the box; the focus handler selects the text.
            if (!IsKeyboardFocusWithin)
            {
                e.Handled = true;
                Focus();
            }
            base.OnPreviewMouseLeftButtonDown(e);
        }

        protected override void OnGotKeyboardFocus(KeyboardFocusChangedEventArgs e)
        {
            base.OnGotKeyboardFocus(e);
            SelectAll();
        }
    }
}

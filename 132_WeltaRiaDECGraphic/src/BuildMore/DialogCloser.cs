/*
 * Lets a view model close a dialog through binding: when the attached DialogResult value on a
 * Window changes, the window's own DialogResult is set to it, which closes a window shown with
 * ShowDialog.
 */
using System.Windows;

namespace WeltaRia.DECGraphic.BuildMore
{
    using Window = System.Windows.Window;
    public static class DialogCloser
    {
        public static readonly DependencyProperty DialogResultProperty =
            DependencyProperty.RegisterAttached(
                "DialogResult",
                typeof(bool?),
                typeof(DialogCloser),
                new PropertyMetadata(DialogResultChanged));

        private static void DialogResultChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var window = d as Window;
            // On anything other than a Window the value is stored but has no effect.
            if (window != null)
                window.DialogResult = e.NewValue as bool?;
        }
        public static void SetDialogResult(Window target, bool? value)
        {
            target.SetValue(DialogResultProperty, value);
        }
    }
}

/*
 * WPF user control code-behind: a static lock lets only one instance at a time run
 * InitializeComponent, and a handler raises LostFocus when keyboard focus leaves.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace ZALDETIA.AdministrativeUI.Views
{
    /// <summary>
    /// Interaction logic for EditDiscountView.xaml
    /// </summary>
    public partial class EditDiscountView : UserControl
    {
        private static object EditDiscountViewLock = new object();
        public EditDiscountView()
        {
            lock (EditDiscountViewLock)
            {
                InitializeComponent();
            }
        }

        /// <summary>
        /// Keyboard focus can leave without logical focus changing, so raising LostFocus here runs
        /// that event's handlers anyway.
        /// </summary>
        private void TextBox_LostKeyboardFocusRaiseLostFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            UIElement element = (UIElement)sender;
            if (element != null)
            {
                element.RaiseEvent(new RoutedEventArgs(UIElement.LostFocusEvent));
            }
        }
    }
}

using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.TouchQuote
{
    /// <summary>
    /// A button with an IsDarkened flag so its template can draw a darkening mask over a view.
    /// </summary>
    class ViewMaskButton : Button
    {
        public bool IsDarkened
        {
            get { return (bool)GetValue(IsDarkenedProperty); }
            set { SetValue(IsDarkenedProperty, value); }
        }
        // Using a DependencyProperty as the backing store for IsDarkened.  This enables animation, styling, binding, etc...
        public static DependencyProperty IsDarkenedProperty = DependencyProperty.Register("IsDarkened", typeof(bool), typeof(ViewMaskButton));
    }
}

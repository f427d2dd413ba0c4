using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace WeltaRia.TouchQuote
{
    /// <summary>
    /// A button carrying a Geometry value for its template to draw, such as an icon path.
    /// </summary>
    class MainMenuButton : Button
    {
        public Geometry Geometry
        {
            get { return (Geometry)GetValue(GeometryProperty); }
            set { SetValue(GeometryProperty, value); }
        }
        // Using a DependencyProperty as the backing store for Geometry. This enables animation, styling, binding, etc...
        public static DependencyProperty GeometryProperty = DependencyProperty.Register("Geometry", typeof(Geometry), typeof(MainMenuButton));
    }
}

/*
 * Draws a three-state marker inside a border: a grid holds a rectangle and an ellipse, each styled
 * from the supplied resource dictionary, and the IsChecked setter shows at most one of them.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Shapes;

namespace WeltaRia.TouchQuote
{
    using Rectangle = System.Windows.Shapes.Rectangle;
	class GridCheckBox : Border
	{
		public static DependencyProperty IsCheckedProperty = DependencyProperty.Register("IsChecked", typeof(bool?), typeof(GridCheckBox));

        Rectangle rectCheckBox;
        Ellipse ellipseCheckBox;

		internal GridCheckBox(bool? IsChecked, ResourceDictionary Styles)
		{
            Style = CommonLibrary.UIHelper.GetStyle(CommonLibrary.StyleTarget.Border, "GridCheckBox", Styles);
            Grid g = new Grid();
            rectCheckBox = new Rectangle();
            rectCheckBox.Style = CommonLibrary.UIHelper.GetStyle(CommonLibrary.StyleTarget.Rectangle, "GridCheckBox", Styles);
            g.Children.Add(rectCheckBox);
            ellipseCheckBox = new Ellipse();
            ellipseCheckBox.Style = CommonLibrary.UIHelper.GetStyle(CommonLibrary.StyleTarget.Ellipse, "GridCheckBox", Styles);
            g.Children.Add(ellipseCheckBox);
            Child = g;

            // Must run after both shapes exist, because the setter changes their visibility.
            this.IsChecked = IsChecked;
		}

		public bool? IsChecked
		{
			get { return (bool?)GetValue(IsCheckedProperty); }
			set
			{
				SetValue(IsCheckedProperty, value);
				// Null shows the rectangle, true shows the ellipse, and false collapses both,
				// leaving the border empty.
				rectCheckBox.Visibility = value == null ? Visibility.Visible : Visibility.Collapsed;
				ellipseCheckBox.Visibility = value != null && value.Value ? Visibility.Visible : Visibility.Collapsed;
			}
		}
	}
}

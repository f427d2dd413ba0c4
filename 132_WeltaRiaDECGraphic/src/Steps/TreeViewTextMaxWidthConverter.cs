/*
 * Converts a value to a width 75 units smaller by parsing its text, e.g. 300 gives 225 and 50
 * gives -25; text that fails to parse gives 0, and a null value throws on ToString.
 */
namespace WeltaRia.DECGraphic.Steps
{
    using System.Globalization;
    using System;
    using System.Windows.Data;

    public class TreeViewTextMaxWidthConverter : IValueConverter
    {
        #region IValueConverter Members
        object IValueConverter.Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            double width = 0;
            if (Double.TryParse(value.ToString(), out width))
            {
                width -= 75;
            }
            return width;
        }

        object IValueConverter.ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return null;
        }

        #endregion IValueConverter Members
    }
}

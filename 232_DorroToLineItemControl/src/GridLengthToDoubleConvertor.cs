using System;
using System.Windows;
using System.Globalization;
using System.Windows.Data;

namespace DorroTo.LineItemControl
{
    /// <summary>
    /// This class is used for converting value between GridLength and Double
    /// </summary>
    public class GridLengthToDoubleConvertor : IValueConverter
    {
        /// <summary>
        /// Converting value from GridLength to Double, or the other way aroun
        /// </summary>
        /// <param name="value">The value to be converted</param>
        /// <param name="targetType">type of target to be converted</param>
        /// <param name="parameter">an optional parameter</param>
        /// <param name="culture">the info of user's culture</param>
        /// <returns>the converted value</returns>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The direction follows targetType, not the method, so Convert and ConvertBack behave
            // the same. GridLength.Value drops the unit type: 2* gives 2.0 and Auto gives 1.0. A
            // double always comes back as a pixel length, so 2.0 becomes 2 pixels. Any other pair,
            // including a double? target, returns null.
            if (targetType == typeof(double) && value is GridLength)
            {
                return ((GridLength)value).Value;
            }
            else if (targetType == typeof(GridLength) && value is double)
            {
                return new GridLength((double)value);
            }

            return null;
        }

        /// <summary>
        /// Converting value from Double to GridLength, or the other way around
        /// </summary>
        /// <param name="value">The value to be converted</param>
        /// <param name="targetType">type of target to be converted</param>
        /// <param name="parameter">an optional parameter</param>
        /// <param name="culture">the info of user's culture</param>
        /// <returns>the converted value</returns>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Mirrors Convert exactly, so a round trip through a star or Auto length ends as a
            // pixel length.
            if (targetType == typeof(double) && value is GridLength)
            {
                return ((GridLength)value).Value;
            }
            else if (targetType == typeof(GridLength) && value is double)
            {
                return new GridLength((double)value);
            }

            return null;
        }
    }
}

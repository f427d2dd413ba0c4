using System;
using System.Windows.Data;
using System.Globalization;

namespace WeltaRia.DECGraphic
{
    //This converter is introduced because the TextBlock has differetn ActualWidth from the ActualWidth of its container.
    //There is no way I can find to set the TextBlock width to the container width minus other UI elements, 
    //except I defined the border thickness of the container and used the thickness value in the conversion
    public class MessageTextWidthConverter : IValueConverter
    {
        /// <summary>
        /// The parameter is the width to take off, given as a number or a string that parses. NaN,
        /// zero, negative and infinite widths are returned unchanged, so layout never gets a
        /// made-up value. Example: ActualWidth 300 with parameter 24 gives 276.
        /// </summary>
        public object Convert(object value,Type targetType, object parameter,CultureInfo culture)
        {
            double d = System.Convert.ToDouble(value);
            
            if (!(Double.IsNaN(d)) && d > 0 && d < double.MaxValue)
            {
                d = d - System.Convert.ToDouble(parameter);
            }

            return d; 
        }

        /// <summary>
        /// Only used one way, from the container width to the text width.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new System.NotImplementedException();
        }
    }
}

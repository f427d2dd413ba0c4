namespace WeltaRia.DECGraphic.Steps
{
    using System.Windows.Data;
    using System;
    using System.Windows;
    using System.Globalization;

    ///  <summary>
    ///  It takes in a number and returns the subtraction between 
    ///  that number and the number subtracted off the subtracted 
    ///  number.That is, if subtractedTo is 15, and subtractedOff
    ///  is 10, then it returns 5.
    ///  </summary>
    public class SubtractionConverter : IMultiValueConverter
    {
        /// <summary>
        /// Returns values[0] minus every later value, for example {200, 30, 20} gives 150. Null or
        /// empty input gives 0. An unset placeholder value gives DependencyProperty.UnsetValue.
        /// Otherwise each element must be a boxed double, or the cast throws.
        /// </summary>
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            double result = 0;
            if (values != null && values.Length > 0)
            {
                if (Array.IndexOf(values, DependencyProperty.UnsetValue) >= 0)
                {
                    return DependencyProperty.UnsetValue;
                }
                result = (double)values[0];
                if (values.Length > 1)
                {
                    for (int i = 1; i < values.Length; ++i)
                    {
                        result = result - (double)values[i];
                    }
                }
            }
            return result;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            // One-way only.
            return null;
        }
    }
}

using System;
using System.Windows;
using System.Windows.Data;

namespace WeltaRia.TouchQuote
{
    internal class TextVisibilityConverter : IValueConverter
    {
        #region IValueConverter Members

        /// <summary>
        /// this method will determine whether or not to show a text block, depending on if a string is empty.
        /// Text Blocks should use "ShowIfNotBlank" (assesment view) and "ShowIfBlank" (scheduling view)
        /// </summary>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // XOR with "parameter is not ShowIfBlank": with any other parameter, non-blank text is
            // visible; with ShowIfBlank, which is case-insensitive, blank text is visible. For
            // example, "" with ShowIfBlank gives true ^ false, which is Visible.
            return string.IsNullOrEmpty((string)value) ^ !string.Equals((parameter ?? string.Empty).ToString(), "ShowIfBlank", StringComparison.OrdinalIgnoreCase) ? Visibility.Visible : Visibility.Collapsed;
        }

        /// <summary>
        /// This is never used as this converter is only used for one way bindings, where visibility 
        /// is updated based on a text change.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Throwing here means the converter cannot be used on a TwoWay binding.
            throw new NotImplementedException();
        }

        #endregion
    }
}

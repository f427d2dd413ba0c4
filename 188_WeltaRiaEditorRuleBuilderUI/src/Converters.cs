/*
 * Turns an integer tree level into a WPF Thickness at ten units per level. One converter adds the
 * amount to the right margin. The other pulls content left by that amount and adds it back on the
 * right.
 */
using System;
using System.Windows.Data;
using System.Windows;


namespace WeltaRiaEditor.RuleBuilder.UI
{
#region Tree Indent Converters

    public class LevelToIndentFixupConverter : IValueConverter
    {
        private const double c_IndentSize = -10.0;

        public object Convert(object o, Type type,
            object parameter, System.Globalization.CultureInfo culture)
        {
            // Level 2 gives Thickness(-20, 0, 20, 0). The value must be a boxed int, or the
            // unboxing cast throws.
            return new Thickness((int)o * c_IndentSize, 0, -((int)o * c_IndentSize), 0);
        }

        public object ConvertBack(object o, Type type,
            object parameter, System.Globalization.CultureInfo culture)
        {
            // The converters only work one way.
            throw new NotSupportedException();
        }
    }

    public class LevelToIndentConverter : IValueConverter
    {
        private const double c_IndentSize = 10.0;

        public object Convert(object o, Type type,
            object parameter, System.Globalization.CultureInfo culture)
        {
            return new Thickness(0, 0, (int)o * c_IndentSize, 0);
        }

        public object ConvertBack(object o, Type type,
            object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    #endregion // Tree Indent Converters
}

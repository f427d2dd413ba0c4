/*
 * Converts a bound nullable boolean to a plain one for one-way bindings.
 */
using System;
using System.Windows.Data;

namespace WeltaRia.TouchQuote
{
	public class NullableBoolToBool : IValueConverter
	{
		private bool m_bDefaultValue;

		public NullableBoolToBool(bool DefaultValue)
		{
			m_bDefaultValue = DefaultValue;
		}
		
		public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			// A null value yields the default passed to the constructor; a value of any type other
			// than bool throws on the cast.
			return ((Nullable<bool>)value).GetValueOrDefault(m_bDefaultValue);
		}

		public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			throw new NotSupportedException();
		}
	}
}

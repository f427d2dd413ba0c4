using System;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>Checks on values typed or read back (screen positions, numbers in text).</summary>
    public static class Validation
    {
        /// <summary>
        /// The whole number a value stands for: an integer as it is, other numbers rounded, text
        /// parsed (invariant culture first, then the current one); 0 for null or anything not numeric.
        /// </summary>
        public static int NumericValue(object value)
        {
            if (value == null || value is DBNull) return 0;
            if (value is int) return (int)value;
            if (value is IConvertible && !(value is string))
            {
                try { return Convert.ToInt32(value, CultureInfo.InvariantCulture); }
                catch (FormatException) { return 0; }
                catch (InvalidCastException) { return 0; }
                catch (OverflowException) { return 0; }
            }
            string text = value.ToString().Trim();
            double number;
            if (double.TryParse(text, NumberStyles.Any, CultureInfo.InvariantCulture, out number) ||
                double.TryParse(text, NumberStyles.Any, CultureInfo.CurrentCulture, out number))
            {
                if (number >= int.MinValue && number <= int.MaxValue) return (int)Math.Round(number);
            }
            return 0;
        }
    }
}

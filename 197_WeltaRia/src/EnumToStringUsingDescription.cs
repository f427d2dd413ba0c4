/*
 * Converts enum values to display text: a value whose field carries a Description attribute shows
 * that description, and every other case goes through the base enum converter.
 */
using System;
using System.ComponentModel;
using System.Globalization;

namespace WeltaRia
{
    /// <summary>Type converter that shows an enum value by its Description attribute, or by its name where it has none.</summary>
    public class EnumToStringUsingDescription : EnumConverter
    {
        public EnumToStringUsingDescription(Type type) : base(type)
        {
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value != null)
            {
                // Combined flags or undefined numbers give a string that names no single field, so
                // GetField returns null and the base converter takes over.
                var field = value.GetType().GetField(value.ToString());
                var description = field == null ? null : (DescriptionAttribute)Attribute.GetCustomAttribute(field, typeof(DescriptionAttribute));
                if (description != null)
                {
                    return description.Description;
                }
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }
}

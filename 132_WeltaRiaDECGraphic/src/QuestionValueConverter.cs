/*
 * Value converter for WPF bindings that turns a numeric value into display text. It converts the
 * number from the backend measurement type to the display measurement type in its
 * NumericDisplayParameters. Conversion only runs one way.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    public class QuestionValueConverter : IValueConverter
    {
        /// <summary>
        /// Only the measurement types are read from here, so replacing it through DisplayParams
        /// changes how later Convert calls format values.
        /// </summary>
        private NumericDisplayParameters m_displayParams;
        public NumericDisplayParameters DisplayParams
        {
            get { return m_displayParams; }
            set { m_displayParams = value; }
        }
        public QuestionValueConverter()
        {
            m_displayParams = new NumericDisplayParameters(ManufacturerMeasurementTypes.Imperial, ManufacturerMeasurementTypes.Imperial, 0);
        }

        public QuestionValueConverter(NumericDisplayParameters DisplayParameters)
        {
            m_displayParams = DisplayParameters;
        }


        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            string sConvertedText = string.Empty;
            float fValue = 0f;

            // Conversion happens only when the binding asks for a string and the value's text
            // parses as a float. For example, 12.5 becomes "12.5", which is passed to
            // GeneralMath.MeasurementConversion. A null value returns an empty string.
            if (targetType == typeof(string) && value != null && float.TryParse(value.ToString(), out fValue))
            {
                // A value of -1 produces empty text instead of a converted number.
                if (fValue != -1)
                {
                    sConvertedText = GeneralMath.MeasurementConversion(fValue.ToString(), m_displayParams.BackendMeasurementType.ToString(), m_displayParams.DisplayMeasurementType.ToString());
                }
            }
            else if (value != null)
            {
                // Values that are not numeric, or any value bound to a target type other than
                // string, are shown with plain ToString and are not converted.
                sConvertedText = value.ToString();
            }

            return sConvertedText;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Edited text is never parsed back, so bindings using this converter must be one-way.
            throw new NotSupportedException();
        }
    }
}

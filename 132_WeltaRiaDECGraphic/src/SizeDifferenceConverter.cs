/*
 * Turns a bound value into display text for a one-way WPF binding. A value that parses as a float
 * and targets a string is run through GeneralMath.MeasurementConversion from the backend unit to
 * the display unit in DisplayParams. When the converter parameter reads as true, a leading sign is
 * added, or the whole result becomes " Exact" for a near-zero size. Text that does not parse
 * passes through unchanged, and null gives an empty string.
 */
using System;
using System.Text;
using System.Globalization;
using System.Windows.Data;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    public class SizeDifferenceConverter : IValueConverter
    {
        #region Members
        private NumericDisplayParameters m_displayParams;
        #endregion

        #region Properties
        public NumericDisplayParameters DisplayParams 
        {
            get
            {
                return this.m_displayParams;
            }
            set
            {
                this.m_displayParams = value;
            }
        }
        #endregion

        #region Constructors
        public SizeDifferenceConverter()
        { 
            //set the default parameters in case there are none in the appconfig
            m_displayParams = new NumericDisplayParameters(ManufacturerMeasurementTypes.Inch, ManufacturerMeasurementTypes.Inch, 0);
        }

        /// <summary>
        /// Stores the given parameters as they are; Convert reads both measurement types from them.
        /// </summary>
        public SizeDifferenceConverter(NumericDisplayParameters DisplayParameters)
        {
            this.m_displayParams = DisplayParameters;
        }
        #endregion

        #region Methods
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            StringBuilder sb = new StringBuilder();

            if (value != null)
            {
                float tempFloatSize;
                bool result = float.TryParse(value.ToString(), out tempFloatSize);
                if (result)
                {
                    //only attempt to convert size numbers if the binding converter is set to a string
                    if (targetType == typeof(string))
                    { 
                        float absSize = Math.Abs(tempFloatSize);
                        bool showDifference;
                        // The binding must supply a ConverterParameter here. Text that is not a
                        // boolean literal leaves showDifference false, which means no sign and no
                        // Exact check.
                        Boolean.TryParse(parameter.ToString(), out showDifference);
                        if (showDifference)
                        {
                            // Example: with the backend type at its enum default, 0.8 yields "
                            // Exact". With any other backend type only sizes up to 0.001 do, so
                            // 0.0005 is Exact and 0.8 gets a sign.
                            if (((this.m_displayParams.BackendMeasurementType == default(ManufacturerMeasurementTypes)) && (absSize <= 1)) ||
                                (absSize <= 0.001f))
                            {
                                sb.Append(" Exact");
                                return sb.ToString();
                            }
                        }
                        if (showDifference)
                        {
                            // Zero has already returned Exact above, so the minus branch only sees
                            // negative values.
                            if (tempFloatSize > 0)
                                sb.Append(" +");
                            else
                                sb.Append(" -");
                        }
                        string temp = GeneralMath.MeasurementConversion(tempFloatSize.ToString(), this.m_displayParams.BackendMeasurementType.ToString(), this.m_displayParams.DisplayMeasurementType.ToString());
                        sb.Append(temp);
                    }
                }
                else
                {
                    sb.Append(value.ToString());
                }
            }

            return sb.ToString();
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }

        #endregion
    }
}

/*
 * Carries one change to a configurable quote field to a programming point: the field title and
 * number, the new and old values, and the quote and application object handed to the base class.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterConfigurableDataChangedInfo: BaseQuoteProgrammingPointParams
    {
        public AfterConfigurableDataChangedInfo(string configurableField, int configurableFieldNumber, object newValue, object oldValue, clsQuotation quote, clsApplicationObject appObject)
            : base(appObject, quote)
        {
            ConfigurableField = configurableField;
            ConfigurableFieldNumber = configurableFieldNumber;
            NewValue = newValue;
            OldValue = oldValue;
        }

        /// <summary>
        /// The configurable quote field name. This gets set from ConfigurableData.Title. 
        /// Ex. cmdInstallationQuoteNumber.SetPropertyValue(ConfigurableData.Title, cmdInstallationQuoteNumber.Text); 
        /// </summary>
        public string ConfigurableField { get; set; }

        public int ConfigurableFieldNumber { get; set; }
        public object NewValue { get; set; }
        public object OldValue { get; set; }
        /// <summary>
        /// The constructor never sets this, so it starts false; it is the one member here not
        /// filled from a constructor argument.
        /// </summary>
        public bool RefreshQuote { get; set; }
    }
}

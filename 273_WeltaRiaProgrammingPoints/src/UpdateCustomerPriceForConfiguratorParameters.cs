using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Carries configurator data and a message from the hook.
    /// </summary>
    public class UpdateCustomerPriceForConfiguratorParameters : BaseQuoteProgrammingPointParams
    {
        #region Fields
        private string m_sMessage;
        #endregion

        public UpdateCustomerPriceForConfiguratorParameters(clsQuotation quote, clsApplicationObject appObject)
            : base(appObject, quote)
        {
        }

        #region Properties
        /// <summary>
        /// This data is stored here by the ConfiguratorCommon layer, to be re-used by the PerformAdditionalCalculations() method.
        /// </summary>
        public Object CacheForConfiguratorSession { get; set; }

        /// <summary>
        /// Stays null unless the hook sets a message.
        /// </summary>
        public string Message
        {
            get { return m_sMessage; }
            set { m_sMessage = value; }
        }
        #endregion

    }
}

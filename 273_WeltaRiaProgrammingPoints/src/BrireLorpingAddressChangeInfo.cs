using System;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Passed after the shipping address changes; carries editable shipping fields and callbacks to
    /// refresh lines and setup charges.
    /// </summary>
    public class BrireLorpingAddressChangeInfo : BaseQuoteProgrammingPointParams
    {
        #region Private Variables

        private string m_sCustom1;
        private string m_sCustom2;
        private string m_sCustom3;
        private string m_sInstructions;
        private OnRefreshLinesHander m_dRefreshLines;
        private OnCalculateSetupCharges m_dCalculateSetupCharges;
        private OnRefreshSetupCharges m_dRefreshSetupCharges;
        private QuoteShippingInfo m_oShippingInfo;
        #endregion

        #region Constructors

        public BrireLorpingAddressChangeInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
            : base(appObject, quote)
        {
            // A fresh empty shipping info object, not one taken from the quote.
            m_oShippingInfo = new QuoteShippingInfo();
            // Text fields start empty rather than null so handlers can read them without null
            // checks.
            m_sCustom1 = String.Empty;
            m_sCustom2 = String.Empty;
            m_sCustom3 = String.Empty;
            m_sInstructions = String.Empty;
            // No callbacks are passed in; they stay null unless assigned, so check before
            // invoking.
            m_dCalculateSetupCharges = null;
            m_dRefreshLines = null;
            m_dRefreshSetupCharges = null;
        }

        #endregion

        #region Accessors

        public QuoteShippingInfo ShippingInfo
        {
            get { return m_oShippingInfo; }
            set { m_oShippingInfo = value; }
        }

        public string Custom1
        {
            get { return m_sCustom1; }
            set { m_sCustom1 = value; }
        }

        public string Custom2
        {
            get { return m_sCustom2; }
            set { m_sCustom2 = value; }
        }

        public string Custom3
        {
            get { return m_sCustom3; }
            set { m_sCustom3 = value; }
        }

        public string Instructions
        {
            get { return m_sInstructions; }
            set { m_sInstructions = value; }
        }

        /// <summary>
        /// Null unless the caller assigns it.
        /// </summary>
        public OnRefreshLinesHander RefreshLines
        {
            get { return m_dRefreshLines; }
            set { m_dRefreshLines = value; }
        }

        public OnCalculateSetupCharges CalculateSetupCharges
        {
            get { return m_dCalculateSetupCharges; }
            set { m_dCalculateSetupCharges = value; }
        }

        public OnRefreshSetupCharges RefreshSetupCharges
        {
            get { return m_dRefreshSetupCharges; }
            set { m_dRefreshSetupCharges = value; }
        }
        /// <summary>
        /// Set to 'true' if you want to update the Quote Header after programming point is run
        /// Set to 'false' if you don't want to update the Quote Header after programming point is run
        /// </summary>
        public bool UpdateQuoteHeaderAfterProgrammingPointIsRun { get; set; }
        /// <summary>
        /// Set to 'true' if you want to RefreshShipDateRestrictions after programming point is run
        /// Set to 'false' if you don't want to update the RefreshShipDateRestrictions after programming point is run
        /// </summary>
        public bool UpdateShipDateRestrictionsAfterProgrammingPointIsRun { get; set; }

        #endregion
    }
}

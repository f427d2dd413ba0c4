/*
 * Parameter object built on the line-item base that carries the application object, the quote, a
 * selected line item and its master. It adds three handler values for refreshing lines and for
 * calculating and refreshing setup charges, each stored as passed and possibly null. Accepted
 * starts false, and only a setter call can make it true.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterCustomerCustomPricingFormInfo : BaseLineItemProgrammingPointParams
    {
        #region Private Variables

        /// <summary>
        /// Held by reference; the class never invokes any of these three handler fields itself.
        /// </summary>
        private OnRefreshLinesHander m_dRefreshLines;
        private OnCalculateSetupCharges m_dCalculateSetupCharges;
        private OnRefreshSetupCharges m_dRefreshSetupCharges;
        private bool m_bAccepted;

        #endregion

        #region Constructors

        /// <summary>
        /// Takes the line item before its master but hands them to the base in master-then-line
        /// order, so keep that swap if the signature changes.
        /// </summary>
        public AfterCustomerCustomPricingFormInfo(
            ZALDETIA.ApplicationObject.clsApplicationObject appObject,
            ZALDETIA.CommonLibrary.Quotation.clsQuotation quote,
            clsLineItem selectedLI,
            clsLineItemMaster selectedLIM,
            OnRefreshLinesHander refreshLines,
            OnCalculateSetupCharges calcSetupCharges,
            OnRefreshSetupCharges refreshSetupCharges) 
            : base(appObject, quote, selectedLIM, selectedLI)
        {
            m_dRefreshLines = refreshLines;
            m_dCalculateSetupCharges = calcSetupCharges;
            m_dRefreshSetupCharges = refreshSetupCharges;
            m_bAccepted = false;
        }

        #endregion

        #region Accessors

        public bool Accepted
        {
            get { return m_bAccepted; }
            set { m_bAccepted = value; }
        }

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

        #endregion
    }
}

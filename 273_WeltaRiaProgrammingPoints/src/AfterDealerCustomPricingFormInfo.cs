/*
 * Parameter object on the line-item base that adds three handler values and a discount entry to
 * the application object, quote, line item and master. The discount entry is an amount, a percent
 * and a flag for whether a discount was entered. The constructor copies each argument into a field
 * without checks or conversion, and it forces Accepted to false. All members are read-write, so
 * code receiving the object can adjust the discount or set Accepted on the same instance the
 * caller holds.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterDealerCustomPricingFormInfo : BaseLineItemProgrammingPointParams
    {
        #region Private Variables

        private OnRefreshLinesHander m_dRefreshLines;
        private OnCalculateSetupCharges m_dCalculateSetupCharges;
        private OnRefreshSetupCharges m_dRefreshSetupCharges;
        private float m_fDiscountAmount;
        private float m_fDiscountPercent;
        private bool m_bDiscountEntered;
        private bool m_bAccepted;

        #endregion

        #region Constructors

        /// <summary>
        /// Same argument order as the customer-side variant: the line item comes before the master,
        /// and they are swapped into master-then-line order for the base constructor.
        /// </summary>
        public AfterDealerCustomPricingFormInfo(
            ZALDETIA.ApplicationObject.clsApplicationObject appObject,
            ZALDETIA.CommonLibrary.Quotation.clsQuotation quote,
            clsLineItem selectedLI,
            clsLineItemMaster selectedLIM,
            OnRefreshLinesHander refreshLines,
            OnCalculateSetupCharges calcSetupCharges,
            OnRefreshSetupCharges refreshSetupCharges,
            float discountAmount,
            float discountPercent,
            bool discountEntered
            ) : base(appObject, quote, selectedLIM, selectedLI)
        {
            m_dRefreshLines = refreshLines;
            m_dCalculateSetupCharges = calcSetupCharges;
            m_dRefreshSetupCharges = refreshSetupCharges;
            // Amount and percent are stored independently, and nothing here keeps one consistent
            // with the other or checks the range, so zero and negative values pass through
            // unchanged.
            m_fDiscountAmount = discountAmount;
            m_fDiscountPercent = discountPercent;
            m_bDiscountEntered = discountEntered;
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

        public float DiscountAmount
        {
            get { return m_fDiscountAmount; }
            set { m_fDiscountAmount = value; }
        }

        public float DiscountPercent
        {
            get { return m_fDiscountPercent; }
            set { m_fDiscountPercent = value; }
        }

        public bool DiscountEntered
        {
            get { return m_bDiscountEntered; }
            set { m_bDiscountEntered = value; }
        }

        #endregion
    }
}

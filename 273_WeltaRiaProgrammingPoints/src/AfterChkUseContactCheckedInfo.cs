/*
 * Parameter object that pairs the application object and quote, which go to the base constructor,
 * with two values of the setup-charge handler types and a checked flag. The constructor stores
 * each argument as given, with no null checks. Every member has a public setter, so code that
 * receives the instance can replace any of them.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterChkUseContactCheckedInfo : BaseQuoteProgrammingPointParams
    {
        #region Private Variables

        private OnCalculateSetupCharges m_dCalculateSetupCharges;
        private OnRefreshSetupCharges m_dRefreshSetupCharges;
        private bool m_bIsChecked;
        #endregion

        #region Constructors

        public AfterChkUseContactCheckedInfo(
            ZALDETIA.ApplicationObject.clsApplicationObject appObject,
            ZALDETIA.CommonLibrary.Quotation.clsQuotation quote,
            OnCalculateSetupCharges calcSetupCharges,
            OnRefreshSetupCharges refreshSetupCharges,
            bool bIsChecked)
            : base(appObject, quote)
        {
            m_dCalculateSetupCharges = calcSetupCharges;
            m_dRefreshSetupCharges = refreshSetupCharges;
            // The flag has no default of its own and is fixed only by the caller's argument.
            m_bIsChecked = bIsChecked;
        }

        #endregion

        #region Accessors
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

        public bool IsChecked
        {
            get { return m_bIsChecked;}
            set { m_bIsChecked = value;}
        }

        #endregion
    }
}

/*
 * Quote-level parameter object that carries an untyped ArrayList of line item masters. It adds
 * slots for price changes, two setup-charge handler values, an affected line item master and a
 * result flag. Only the collection comes from the constructor; the price changes and both handlers
 * are explicitly set to null, and the remaining members take their defaults. Every member is
 * read-write, so receivers can fill the empty slots on the shared instance.
 */
using System.Collections;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Global pricing changes info class
    /// </summary>
    public class GlobalPricingChangesInfo : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// ArrayList has no element typing, so readers must cast each entry, and a wrong type shows
        /// up only when the cast runs.
        /// </summary>
        private ArrayList m_oLIMCollection;
        private PriceChanges m_oPriceChanges;
        private OnCalculateSetupCharges m_dCalcSetupCharges;
        private OnRefreshSetupCharges m_dRefreshSetupCharges;

        #region Constructors
        public GlobalPricingChangesInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ArrayList limCollection)
            : base(appObject, quote)
        {
            m_oLIMCollection = limCollection;
            m_oPriceChanges = null;
            m_dCalcSetupCharges = null;
            m_dRefreshSetupCharges = null;
        }
        #endregion

        #region Accessors
        public ArrayList LIMCollection
        {
            get { return m_oLIMCollection; }
            set { m_oLIMCollection = value; }
        }
        public PriceChanges PriceChanges
        {
            get { return m_oPriceChanges; }
            set { m_oPriceChanges = value; }
        }
        public OnCalculateSetupCharges CalcSetupCharges
        {
            get { return m_dCalcSetupCharges; }
            set { m_dCalcSetupCharges = value; }
        }
        public OnRefreshSetupCharges RefreshSetupCharges
        {
            get { return m_dRefreshSetupCharges; }
            set { m_dRefreshSetupCharges = value; }
        }

        /// <summary>
        /// Line item master whose pricing is changed
        /// </summary>
        /// <remarks>
        /// This should be filled in by programming points running after SetAmountFromGrid in the call stack (currently ApplyGlobalChanges and ApplyLocalChanges)
        /// </remarks>
        public clsLineItemMaster AffectedLineItemMaster { get; set; }

        /// <summary>
        /// Starts false, and nothing in this class derives it from the other members.
        /// </summary>
        public bool CurrentResult { get; set; }
        #endregion
    }
}

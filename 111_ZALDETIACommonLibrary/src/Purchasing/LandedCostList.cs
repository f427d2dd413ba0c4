/*
 * A list of LandedCost items that also carries a CurrentPurchasedPartsGroup reference, with a
 * Clone that deep-copies the items.
 */
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Purchasing
{
    public class LandedCostList :List<LandedCost>
    {
        public PurchasedPartsGroup CurrentPurchasedPartsGroup
        {
            get { return m_oCurrentPurchasedPartsGroup; }
            set { m_oCurrentPurchasedPartsGroup = value; }
        }
        private PurchasedPartsGroup m_oCurrentPurchasedPartsGroup;
        /// <summary>
        /// Items are cloned through LandedCost.Clone, but CurrentPurchasedPartsGroup refers to the
        /// same object in both lists.
        /// </summary>
        public LandedCostList Clone()
        {
            var Result = new LandedCostList();
            Result.CurrentPurchasedPartsGroup = m_oCurrentPurchasedPartsGroup;
            foreach (LandedCost lc in this)
            {
                var landedCost = (LandedCost)lc.Clone();
                Result.Add(landedCost);
            }
            return Result;
        }
    }
}

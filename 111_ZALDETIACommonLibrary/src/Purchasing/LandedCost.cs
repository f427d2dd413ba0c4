/*
 * Models one landed cost line of a purchase order: cost, cost type, rate type, distribution method
 * and related settings, a list of LandedCostFilter objects, and a DistributedCosts map from
 * PurchasedPartsGroup to a decimal amount. LandedCostLib.CreateLandedCostFromDataRow builds
 * instances from data rows, and LandedCostList.Clone copies them through Clone. UpdatePPGFilterIDs
 * is called once purchased parts groups carry IDs, so that group filters still holding ID 0 pick
 * those IDs up. Clone gives the copy its own dictionary, filter list and cloned groups, so edits
 * to the copy's collections do not reach the original.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Purchasing
{
    /// <summary>
    /// Setters do no validation and accept null for Filters and DistributedCosts, which Clone and
    /// UpdatePPGFilterIDs then cannot iterate.
    /// </summary>
    public class LandedCost
    {
        #region Public Methods
        /// <summary>
        /// Returns object, so callers cast the result, as LandedCostList.Clone does. Scalars are
        /// copied by assignment, but LandedCostID is not among them, so the copy keeps the default
        /// 0.
        /// </summary>
        public object Clone()
        {
            var Result = new LandedCost();
            Result.CalculatedCost = m_fCalculatedCost;
            Result.Cost = m_fCost;
            Result.CostType = m_enuCostType;
            Result.Description = m_sDescription;
            Result.DistributionMethod = m_enuDistributionMethod;
            Result.LandedCostTemplateID = m_iLandedCostTemplateID;
            Result.Name = m_sName;
            Result.Order = m_iOrder;
            Result.Overridden = m_Overridden;
            Result.PurchaseOrderID = m_iPurchaseOrderID;
            Result.RateType = m_enuRateType;
            Result.PartInstructionForDistribution = m_sPartInstructionForDistribution;
            Result.PartInstructionForRateType = m_sPartInstructionForRateType;
            Result.CalculateAcrossShipment = m_CalculateAcrossShipment;
            Result.TotalShipmentLandedCost = m_dTotalShipmentLandedCost;
            Result.PartInstructionError = m_sPartInstructionError;


            // Each key is replaced by the result of PurchasedPartsGroup.Clone. If that returns a
            // new object, looking up the copy with the original group instances succeeds only when
            // PurchasedPartsGroup equality compares contents rather than references.
            Result.DistributedCosts = new Dictionary<PurchasedPartsGroup, decimal>();
            foreach (KeyValuePair<PurchasedPartsGroup, decimal> kvp in m_dicDistributedCosts)
            {
                var p = (PurchasedPartsGroup)kvp.Key.Clone();
                Result.DistributedCosts.Add(p, kvp.Value);
            }
            // Each filter is cloned on its own, which also clones its PPGFilter, so
            // UpdatePPGFilterIDs on the copy leaves the original's groups unchanged.
            var lfs = new List<LandedCostFilter>();
            foreach (var lf in m_lFilters)
            {
                var g = (LandedCostFilter)lf.Clone();
                lfs.Add(g);
            }
            Result.Filters = lfs;
            return Result;
        }

        /// <summary>
        /// For each parts-group filter whose PPGFilter still has ID 0, copies the ID of the first
        /// group in lPurchasedPartsGroups that PurchaseLib.PurchasedPartGroupsAreIdentical matches.
        /// Filters of other types, filters with a nonzero ID and filters with no match are left as
        /// they are, and an empty list changes nothing.
        /// </summary>
        public void UpdatePPGFilterIDs(List<PurchasedPartsGroup > lPurchasedPartsGroups, bool IsStock)
        {
            foreach (LandedCostFilter Filter in this.Filters)
            {
                if (Filter.FilterType == LandedCostFilterType.PurchasedPartsGroup && Filter.PPGFilter != null && Filter.PPGFilter.PurchasedPartsGroupID == 0)
                {
                    foreach (var g in lPurchasedPartsGroups)
                    {
                        // The stock flag passed to the comparison comes from each candidate
                        // group's own Type, so a list that mixes stock and non-stock groups is
                        // compared group by group.
                        if (PurchaseLib.PurchasedPartGroupsAreIdentical(g, Filter.PPGFilter, g.Type == PurchaseOrderType.Stock))
                        {
                            Filter.PPGFilter.PurchasedPartsGroupID = g.PurchasedPartsGroupID;
                            // Stop at the first match, so when several groups are identical, the
                            // earliest one in the list supplies the ID.
                            break;
                        }
                    }
                }
            }
        }
        #endregion

        #region Public Properties
        public int PurchaseOrderID
        {
            get { return m_iPurchaseOrderID; }
            set { m_iPurchaseOrderID = value; }
        }

        public int LandedCostID
        {
            get { return m_iLandedCostID; }
            set { m_iLandedCostID = value; }
        }

        public int LandedCostTemplateID
        {
            get { return m_iLandedCostTemplateID; }
            set { m_iLandedCostTemplateID = value; }
        }


        public bool Overridden
        {
            get { return m_Overridden; }
            set { m_Overridden = value; }
        }

        public LandedCostDistributionMethod DistributionMethod
        {
            get { return m_enuDistributionMethod; }
            set { m_enuDistributionMethod = value; }
        }

        public LandedCostCostType CostType
        {
            get { return m_enuCostType; }
            set { m_enuCostType = value; }
        }

        public decimal Cost
        {
            get { return m_fCost; }
            set { m_fCost = value; }
        }

        public LandedCostRateType RateType
        {
            get { return m_enuRateType; }
            set { m_enuRateType = value; }
        }

        public int Order
        {
            get { return m_iOrder; }
            set { m_iOrder = value; }
        }

        public decimal CalculatedCost
        {
            get { return m_fCalculatedCost; }
            set { m_fCalculatedCost = value; }
        }

        public List<LandedCostFilter> Filters
        {
            get { return m_lFilters; }
            set { m_lFilters = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }

        public Dictionary<PurchasedPartsGroup, decimal> DistributedCosts
        {
            get { return m_dicDistributedCosts; }
            set { m_dicDistributedCosts = value; }
        }

        public string PartInstructionForDistribution
        {
            get { return m_sPartInstructionForDistribution; }
            set { m_sPartInstructionForDistribution = value; }
        }

        public string PartInstructionForRateType
        {
            get { return m_sPartInstructionForRateType; }
            set { m_sPartInstructionForRateType = value; }
        }

        public bool CalculateAcrossShipment
        {
            get { return m_CalculateAcrossShipment; }
            set { m_CalculateAcrossShipment = value; }
        }

        public decimal TotalShipmentLandedCost
        {
            get { return m_dTotalShipmentLandedCost; }
            set { m_dTotalShipmentLandedCost = value; }
        }
        public string PartInstructionError
        {
            get { return m_sPartInstructionError; }
            set { m_sPartInstructionError = value; }
        }

        #endregion

        #region Private Data

        private int m_iPurchaseOrderID;
        private int m_iLandedCostID;
        private int m_iLandedCostTemplateID;
        private bool m_Overridden;
        private LandedCostDistributionMethod m_enuDistributionMethod;
        /// <summary>
        /// A new instance defaults to a fixed cost with rate type None, and the data-row loader
        /// overrides these only when the row has values for them.
        /// </summary>
        private LandedCostCostType m_enuCostType = LandedCostCostType.Fixed;
        private decimal m_fCost;
        private LandedCostRateType m_enuRateType = LandedCostRateType.None;
        /// <summary>
        /// Order stays -1 until it is set, for example from the LandedCostOrder column by the
        /// loader.
        /// </summary>
        private int m_iOrder = -1;
        private decimal m_fCalculatedCost;
        /// <summary>
        /// This list and the DistributedCosts dictionary both start non-null, so a new instance can
        /// be cloned or have its filter IDs updated without any setup.
        /// </summary>
        private List<LandedCostFilter> m_lFilters = new List<LandedCostFilter>();
        private string m_sName = "";
        private string m_sDescription = "";
        private Dictionary<PurchasedPartsGroup, decimal> m_dicDistributedCosts = new Dictionary<PurchasedPartsGroup, decimal>();
        private string m_sPartInstructionForDistribution = string.Empty;
        private string m_sPartInstructionForRateType = string.Empty;
        private bool m_CalculateAcrossShipment = false;
        private decimal m_dTotalShipmentLandedCost = 0.0m;
        private string m_sPartInstructionError = string.Empty;
        #endregion
    }
}

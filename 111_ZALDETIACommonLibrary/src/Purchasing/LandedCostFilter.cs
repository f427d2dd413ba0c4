/*
 * Holds one filter of a landed cost: a filter type, an optional numeric range with nullable
 * bounds, an item filter type and value, and an optional PurchasedPartsGroup with an inclusive
 * flag. Clone returns a copy whose PPGFilter is a separate clone. This lets LandedCost.Clone hand
 * out filters whose groups can be changed independently, for example when
 * LandedCost.UpdatePPGFilterIDs assigns group IDs.
 */
namespace ZALDETIA.CommonLibrary.Purchasing
{
    public class LandedCostFilter
    {
        #region Public Methods

        /// <summary>
        /// Unlike LandedCost.Clone, this copies the row ID. When PPGFilter is null, the copy's
        /// PPGFilter stays null rather than becoming an empty group.
        /// </summary>
        public object Clone()
        {
            var Result = new LandedCostFilter();
            Result.FilterType = m_enuFilterType;
            Result.ItemFilterType = m_enuItemFilterType;
            Result.ItemFilterValue = m_sItemFilterValue;
            Result.LandedCostFilterID = m_iLandedCostFilterID;
            Result.LandedCostTemplateID = m_iLandedCostTemplateID;
            Result.Name = m_sName;
            Result.RangeFilterMethod = m_enuRangeFilterMethod;
            Result.RangeMax = m_fRangeMax;
            Result.RangeMin = m_fRangeMin;
            Result.PPGFilterInclusive = m_PPGFilterInclusive;
            if (m_oPPGFilter != null)
            {
                Result.PPGFilter = (PurchasedPartsGroup)m_oPPGFilter.Clone();
            }
            return Result;
        }
        #endregion
        #region Public Properties

        public int LandedCostFilterID
        {
            get { return m_iLandedCostFilterID; }
            set { m_iLandedCostFilterID = value; }
        }

        public int LandedCostTemplateID
        {
            get { return m_iLandedCostTemplateID; }
            set { m_iLandedCostTemplateID = value; }
        }

        public LandedCostFilterType FilterType
        {
            get { return m_enuFilterType; }
            set { m_enuFilterType = value; }
        }

        public LandedCostRangeFilterMethod RangeFilterMethod
        {
            get { return m_enuRangeFilterMethod; }
            set { m_enuRangeFilterMethod = value; }
        }

        /// <summary>
        /// Null unless set. CreateLandedCostFromDataRow leaves a bound null when its column is
        /// DBNull, so a filter can carry one bound, both or neither.
        /// </summary>
        public decimal? RangeMin
        {
            get { return m_fRangeMin; }
            set { m_fRangeMin = value; }
        }

        public decimal? RangeMax
        {
            get { return m_fRangeMax; }
            set { m_fRangeMax = value; }
        }

        public LandedCostItemFilterType ItemFilterType
        {
            get { return m_enuItemFilterType; }
            set { m_enuItemFilterType = value; }
        }
        public string ItemFilterValue
        {
            get { return m_sItemFilterValue; }
            set { m_sItemFilterValue = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public bool PPGFilterInclusive
        {
            get { return m_PPGFilterInclusive; }
            set { m_PPGFilterInclusive = value; }
        }

        /// <summary>
        /// A PPGFilter whose PurchasedPartsGroupID is 0 is the case that
        /// LandedCost.UpdatePPGFilterIDs fills in from a matching group.
        /// </summary>
        public PurchasedPartsGroup PPGFilter
        {
            get { return m_oPPGFilter; }
            set { m_oPPGFilter = value; }
        }

        #endregion

        #region Private Data

        private int m_iLandedCostFilterID;
        private int m_iLandedCostTemplateID;
        private LandedCostFilterType m_enuFilterType;
        private LandedCostRangeFilterMethod m_enuRangeFilterMethod;
        private decimal? m_fRangeMin;
        private decimal? m_fRangeMax;
        private LandedCostItemFilterType m_enuItemFilterType;
        private string m_sItemFilterValue = "";
        private string m_sName = "";
        /// <summary>
        /// Defaults to true. The data-row loader never reads this value, so the filters it builds
        /// keep true.
        /// </summary>
        private bool m_PPGFilterInclusive = true;
        private PurchasedPartsGroup m_oPPGFilter;

        #endregion                
    }
}

using System;

namespace ZALDETIA.StockUnitManagement
{
    /// <summary>
    /// What a stock unit compare run compares: the chosen saved values against those the PK version
    /// (at its effective date) gives, or, with CompareTwoVersions, the values of two PK versions and
    /// dates against each other.
    /// </summary>
    public class StockUnitCompareOptions
    {
        public bool CompareHashCodes { get; set; }
        public bool CompareOverridePricing { get; set; }
        public bool CompareStandardDescriptions { get; set; }
        public bool CompareStandardPricing { get; set; }
        public bool CompareUnitConfiguration { get; set; }
        public bool CompareTwoVersions { get; set; }
        public DateTime EffectiveDate { get; set; }
        public int PKVersion { get; set; }
        /// <summary>Read only when CompareTwoVersions is set.</summary>
        public DateTime EffectiveDate2 { get; set; }
        /// <summary>Read only when CompareTwoVersions is set.</summary>
        public int PKVersion2 { get; set; }
    }
}

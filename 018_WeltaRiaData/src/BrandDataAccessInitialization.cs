/*
 * Holds the inputs for a brand's data setup as settable properties: a brand ID, quotation, client,
 * discount, promotion and warranty data, preferences, two database strings, several paths, a PK
 * data method and a PK version. It only stores values and checks none of them.
 */
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.Data
{
    public class BrandDataAccessInitialization
    {
        public int BrandID { get; set; }
        public clsQuotation Quote { get; set; }
        public ClientInfo Client { get; set; }
        public DiscountInfoList Discounts { get; set; }
        public PromotionList Promotions { get; set; }
        public AppliedPromotionList AppliedPromotions { get; set; }
        public WarrantyList Warranties { get; set; }
        /// <summary>
        /// Reference-type properties here have no default, so any string or list that is never set
        /// stays null.
        /// </summary>
        public string CPDatabaseString { get; set; }
        public clsPreferencesList Preferences { get; set; }
        public string WorkingPath { get; set; }
        public string PKPath { get; set; }
        public string PKMDBPath { get; set; }
        public string PPDatabaseString { get; set; }
        public string ConfiguratorImagesPath { get; set; }
        public PKDataMethods PKDataMethod { get; set; }
        public int PKVersion { get; set; }
    }
}

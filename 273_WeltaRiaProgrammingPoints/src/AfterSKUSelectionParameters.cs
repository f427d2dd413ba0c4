using System;
using ZALDETIA.ApplicationObject;
namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Sends a SKU and brand to a hook, which fills in prices and availability.
    /// </summary>
    public class AfterSKUSelectionParameters : BaseProgrammingPointParams
    {
        #region constructors
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="skunumber"></param>
        public AfterSKUSelectionParameters(string skunumber, clsApplicationObject appObject, int brandid)
            : base(appObject)
        {
            SKUNumber = skunumber;
            BrandID = brandid;
            // Prices start at zero and Available false, so a hook that does nothing reports the
            // SKU as unavailable with no price.
            SellPrice = 0;
            SalePrice = 0;
            Available = false;
        }
        #endregion

        #region public properties
        /// <summary>
        /// SKU number
        /// </summary>
        public string SKUNumber { get; private set; }

        /// <summary>
        /// Brand ID
        /// </summary>
        public int BrandID { get; private set; }

        /// <summary>
        /// Sell Price
        /// </summary>
        public Double SellPrice { get; set; }

        /// <summary>
        /// Sale Price
        /// </summary>
        public Double SalePrice { get; set; }

        /// <summary>
        /// whether the sku is available for sale.
        /// </summary>
        public bool Available { get; set; }

        #endregion
    }
}

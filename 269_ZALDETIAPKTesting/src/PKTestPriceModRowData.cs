using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;


namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// A helper class for passing mod,custumer mod nameValues for a row
    /// </summary>
    class PKTestPriceModRowData
    {
        /// <summary>
        /// Gets or sets the mod.
        /// </summary>
        /// <value>The mod.</value>
        public PKTestPriceMod Mod { get; set; }
        
        /// <summary>
        /// Gets or sets the customer mod.
        /// </summary>
        /// <value>The customer mod.</value>
        public PKTestPriceMod CustomerMod { get; set; }
        
        /// <summary>
        /// Gets or sets the PK1 mod.
        /// </summary>
        /// <value>The PK1 mod.</value>
        public clsNameValueVisible PK1Mod { get; set; }

        /// <summary>
        /// Gets or sets the PK2 mod.
        /// </summary>
        /// <value>The PK2 mod.</value>
        public clsNameValueVisible PK2Mod { get; set; }

        /// <summary>
        /// Gets or sets the PK1 customer mod.
        /// </summary>
        /// <value>The PK1 customer mod.</value>
        public clsNameValueVisible PK1CustomerMod { get; set; }

        /// <summary>
        /// Gets or sets the PK2 customer mod.
        /// </summary>
        /// <value>The PK2 customer mod.</value>
        public clsNameValueVisible PK2CustomerMod { get; set; }
    }
}

using System.ComponentModel;

namespace ZALDETIA.ProductConfigurator360
{
    /// <summary>
    /// User editable values in the configurator.
    /// </summary>
    public interface IProductConfigurator360Line :IDataErrorInfo
    {
        /// <summary>
        /// Gets or sets the Description.
        /// </summary>
        string Description { get; set; }

        /// <summary>
        /// Gets or sets the Quantity.
        /// </summary>
        int Quantity { get; set; }

        /// <summary>
        /// Gets or sets the ListPrice.
        /// </summary>
        double? ListPrice { get; set; }

        /// <summary>
        /// Gets or sets the DealerPrice.
        /// </summary>
        double? DealerPrice { get; set; }

        /// <summary>
        /// Gets or sets the CustomerPrice.
        /// </summary>
        double? CustomerPrice { get; set; }
    }
}

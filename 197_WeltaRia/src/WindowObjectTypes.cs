using System.Windows;

using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    #region WindowObjectTypes
    /// <summary>
    /// Identifies the role of a window object
    /// </summary>
    public enum WindowObjectTypes
    {
        /// <summary>
        /// A normal window
        /// </summary>
        Normal,
        /// <summary>
        /// Designates this window object as a template window for a
        /// particular series of windows
        /// </summary>
        SeriesTemplate,
        /// <summary>
        /// Designates this window object as a template for a specific product type within a series
        /// </summary>
        ProductTypeTemplate,
        /// <summary>
        /// Designates this window object as a template for a specific shape window within a product type
        /// </summary>
        ShapeTemplate,
        /// <summary>
        /// Designates this window object as a template for a specific configuration within a specific shape window
        /// </summary>
        ProductConfigurationTemplate,
        /// <summary>
        /// Designates this window object as a template for a specific product type within a series that is a combination of distinct subunits
        /// </summary>
        BaseProductTypeTemplate,
        /// <summary>
        /// Designates this window object as a template for a subunit shape within a composite base product type
        /// </summary>
        SubUnitTemplate,
        Modular,
    }
    #endregion
}

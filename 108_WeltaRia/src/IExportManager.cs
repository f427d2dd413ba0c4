using System;
using ApplicationObject = ZALDETIA.ApplicationObject;

namespace WeltaRia
{
    /// <summary>
    /// An exporter that ExportManager loads from ExportManager.config (Assembly, Class) and tells of
    /// certified and order-acknowledged quotes. A Form-type exporter is a UserControl that
    /// FormExportMain shows on its own tab.
    /// </summary>
    public interface IExportManager
    {
        ApplicationObject.clsApplicationObject AppObject { get; set; }

        /// <summary>The config's DisplayName: the tab text and control name.</summary>
        string DisplayName { get; set; }

        /// <summary>The config's Type.</summary>
        ExportObjectType ObjectType { get; set; }

        /// <summary>The config's ProductCodeType (0 when absent).</summary>
        ProductCodeFields ProductCodeField { get; set; }

        void QuoteCertified(Guid QuoteID);

        void QuoteOrderAck(Guid QuoteID);

        /// <summary>Called once the exporter's control is on its tab.</summary>
        void ReFreshData();
    }

    /// <summary>What kind of exporter a config entry is (its Type number).</summary>
    public enum ExportObjectType
    {
        Form
    }

    /// <summary>Which product code field an exporter uses (the config's ProductCodeType number, passed through).</summary>
    public enum ProductCodeFields
    {
    }
}

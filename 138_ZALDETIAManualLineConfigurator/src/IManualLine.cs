/*
 * Describes an editable manual quote line whose prices are optional and whose field errors are
 * reported through IDataErrorInfo.
 */
using System.ComponentModel;

namespace ZALDETIA.ManualLineConfigurator
{
    public interface IManualLine : IDataErrorInfo
    {
        string Description { get; set; }
        int Quantity { get; set; }
        double? DealerPrice { get; set; }
        double? CustomerPrice { get; set; }
        double? ListPrice { get; set; }
    }
}

// IOrderIntegration, used by Form1.DeleteImportAndServiceOrders and Form1.OrderIntegrationAndLogOff. The order
// integration export that a dealer's own assembly supplies (ClientOrderIntegrationData names its assembly and class).
namespace WeltaRia.ClientApplication
{
    public interface IOrderIntegration
    {
        ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote { get; set; }
        ZALDETIA.ApplicationObject.clsApplicationObject AppObject { get; set; }
        bool RunIntegration(string exportPath, out string errorMessage);
    }
}

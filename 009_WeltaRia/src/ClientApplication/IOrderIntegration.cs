// IOrderIntegration: missing from the first commit; written from its callers (Form1.28, Form1.31). The order integration
// export that a dealer's own assembly supplies (ClientOrderIntegrationData names its assembly and class).
namespace WeltaRia.ClientApplication
{
    public interface IOrderIntegration
    {
        ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote { get; set; }
        ZALDETIA.ApplicationObject.clsApplicationObject AppObject { get; set; }
        bool RunIntegration(string exportPath, out string errorMessage);
    }
}

// The BaseCamp web reference that AutoloaderWebDataAccess uses: the one call it makes.
namespace ZALDETIA.AutoloaderLib.sBaseCamp {

    [System.Web.Services.WebServiceBindingAttribute(Name="Service1Soap", Namespace="http://tempuri.org/")]
    public partial class Service1 : System.Web.Services.Protocols.SoapHttpClientProtocol {

        /// <summary>
        /// Sends the XML string as the single request element and blocks until the server answers.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendPerformanceData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SendPerformanceData(string XML) {
            // The operation returns nothing, so Invoke's result array is ignored, and only a
            // thrown exception signals failure.
            this.Invoke("SendPerformanceData", new object[] { XML });
        }
    }
}

using System;
using System.IO;
using System.Reflection;
using System.Xml;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IInvoiceCreator;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.User;

namespace Suite.Tests
{
    // The invoice XML creator, created as the certify report (009) and PrintQuoteReport (174) create it: the assembly and
    // class the settings name (InvoiceXMLAssembly, InvoiceXMLClass), cast to IInvoiceCreator.
    public class BaseInvoiceCreatorTests : IDisposable
    {
        private readonly string m_sDir = Path.Combine(Path.GetTempPath(), "invoice-" + Guid.NewGuid().ToString("N"));

        public BaseInvoiceCreatorTests() { Directory.CreateDirectory(m_sDir); }

        public void Dispose() { Directory.Delete(m_sDir, true); }

        private clsApplicationConfiguration Config(string className)
        {
            new Encryption().Encrypt("<CONFIGURATION><config InvoiceXMLAssembly=\"BaseInvoiceCreator\"/><config InvoiceXMLClass=\"" + className + "\"/></CONFIGURATION>",
                Path.Combine(m_sDir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(m_sDir, "paradigmIP.config"), "<CONFIGURATION/>");
            return new clsApplicationConfiguration(m_sDir);
        }

        private static IInvoiceCreator Create(clsApplicationConfiguration config)
        {
            IInvoiceCreator creator = (IInvoiceCreator)Assembly.Load(config.InvoiceXMLAssembly).CreateInstance(config.InvoiceXMLClass, true);
            if (creator == null)
                throw new ApplicationException("Could not create Invoice XML object " + config.InvoiceXMLAssembly + "." + config.InvoiceXMLClass);
            return creator;
        }

        // The quote is written as the invoice XML the reports read, from a dealer's session (the local database as its
        // data access): its number, name and PO under the quote's header.
        [Fact]
        public void WritesTheInvoiceXmlOfAQuote()
        {
            clsApplicationConfiguration config = Config("WeltaRia.BaseInvoiceCreator");
            IInvoiceCreator creator = Create(config);
            clsDataAccess data = new clsDataAccess(config.ClientTaxCodeLocation, m_sDir, config.BrandFilter, config);
            data.Initialize(m_sDir + @"\centerpoint.db3");
            clsQuotation quote = new clsQuotation { QuotationID = Guid.NewGuid(), UserQuoteNumber = "Q-1042", QuotationName = "Kitchen", PONumber = "PO-77" };
            string path = Path.Combine(m_sDir, "invoice.xml");

            creator.PackageQuote(path, quote, new clsUser { UserID = Guid.NewGuid(), UserName = "ann" }, data, config);
            data.Dispose();

            string xml = File.ReadAllText(path);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            Assert.Contains("Q-1042", xml);
            Assert.Contains("Kitchen", xml);
            Assert.Contains("PO-77", xml);
        }

        // A quote copied for another client has no header XML (CopyQuoteHelper sets it to null); a dealer's creator, which
        // reads its own fields from that XML, writes it all the same.
        [Fact]
        public void ADealersCreatorWritesAQuoteWithoutHeaderXml()
        {
            clsApplicationConfiguration config = Config("WeltaRia.LanrevelInvoiceCreator");
            IInvoiceCreator creator = Create(config);
            clsDataAccess data = new clsDataAccess(config.ClientTaxCodeLocation, m_sDir, config.BrandFilter, config);
            data.Initialize(m_sDir + @"\centerpoint.db3");
            clsQuotation quote = new clsQuotation { QuotationID = Guid.NewGuid(), UserQuoteNumber = "Q-2051" };
            quote.QuoteHeader.QuoteHeaderXML = null;
            string path = Path.Combine(m_sDir, "invoice.xml");

            creator.PackageQuote(path, quote, new clsUser { UserID = Guid.NewGuid(), UserName = "ann" }, data, config);
            data.Dispose();

            Assert.Contains("Q-2051", File.ReadAllText(path));
        }

        // A class the assembly does not hold is the caller's error, as 009 and 174 report it.
        [Fact]
        public void AClassTheAssemblyDoesNotHoldIsReported()
        {
            Assert.Throws<ApplicationException>(() => Create(Config("WeltaRia.NoSuchInvoiceCreator")));
        }
    }
}

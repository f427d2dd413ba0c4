// The stand-in's answers to the BaseCamp dealer integration's own calls (QuoteService.asmx): the names a downloaded quote
// refers to by id (its "stray info"), and the quote's dealer integration flag. In SERVERFOLDER it reads
// quotes/QUOTEID/quote.xml (the quote the server holds, see ServerJobs.cs: its clientid and userid), users.txt (the
// quote's user's name) and clients/*.xml (its client, by clientid: clientname and extrafield1 ... extrafield25, see
// Sync.cs). The server keeps no currencies, tax codes, shipping branches, methods or zones and no customer list price
// codes: their names come back empty and the setting off, as the service answers for a quote that names none.
// Written here: the flag, as the quote's dealerintegrationflag field in its quote.xml.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using WeltaRia.WebCommon;

namespace AutoloaderServices
{
    public static partial class Program
    {
        private static void AddBaseCampHandlers()
        {
            Handlers.Add("GetBaseCampDealerIntegrationStrayInfo", a => {
                Guid gQuote = XmlPropertySerialization.LoadSerialization<BaseCampDealerIntegrationStrayInfoInput>(Inflated(a["data"])).QuoteID;
                if (!File.Exists(QuoteFile(gQuote)))
                    return new object[] { "DataNotFoundInDatabase", "OutputSerialized", "" };
                XElement oClient = QuoteClient(new Guid(QuoteField(gQuote, "clientid") ?? Guid.Empty.ToString()));
                BaseCampDealerIntegrationStrayInfoOutput oOutput = new BaseCampDealerIntegrationStrayInfoOutput
                {
                    ClientName = oClient == null ? "" : (string)oClient.Element("clientname") ?? "",
                    UserName = UserName(new Guid(QuoteField(gQuote, "userid") ?? Guid.Empty.ToString())) ?? "",
                    ClientExtraFields = Enumerable.Range(1, 25).Select(i => oClient == null ? "" : (string)oClient.Element("extrafield" + i) ?? "").ToArray(),
                    CurrencyName = "", TaxCodeName = "", ShippingBranchName = "", ShippingMethodName = "", ShippingZoneName = ""
                };
                return new object[] { "Success", "OutputSerialized", Compressed(XmlPropertySerialization.GetSerialization(oOutput)) }; });
            Handlers.Add("UpdateQuoteDealerIntegrationFlag2", a => {
                Guid gQuote = new Guid(a["QuoteID"]);
                if (!File.Exists(QuoteFile(gQuote)))
                    return new object[] { "DataNotFoundInDatabase", "ErrorMessage", "" };
                XElement oQuote = XElement.Load(QuoteFile(gQuote));
                SetField(oQuote, "dealerintegrationflag", a["DealerIntegrationFlag"]);
                oQuote.Save(QuoteFile(gQuote));
                return new object[] { "Success", "ErrorMessage", "" }; });
        }

        /// <summary>The client of that id among the clients the server holds (clients/*.xml), null when it holds none such.</summary>
        private static XElement QuoteClient(Guid gClient)
        {
            string sFolder = Path.Combine(s_sFolder, "clients");
            return (Directory.Exists(sFolder) ? Directory.GetFiles(sFolder, "*.xml") : new string[0]).SelectMany(f => XDocument.Load(f).Root.Elements())
                .FirstOrDefault(c => gClient != Guid.Empty && new Guid((string)c.Element("clientid")) == gClient);
        }

        /// <summary>Text as the client compresses it: deflated, in base 64, UTF-8 after its byte order mark or the machine's encoding.</summary>
        private static string Inflated(string sBase64)
        {
            using (StreamReader oReader = new StreamReader(new DeflateStream(new MemoryStream(Convert.FromBase64String(sBase64)), CompressionMode.Decompress), Encoding.Default, true))
                return oReader.ReadToEnd();
        }
    }
}

using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// The parameters of the quote service's GetAllABTests: the client's service level, as XML.
    /// </summary>
    public static class GetAllABTestsParameters
    {
        public static string Create(int version)
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                writer.WriteStartElement("GetAllABTestsParameters");
                writer.WriteAttributeString("Version", version.ToString(CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }
            return sb.ToString();
        }
    }

    /// <summary>
    /// The quotes a tablet user already has (ID and last change), sent to LoadTouchQuoteForWindowsQuotesToDownload,
    /// in the "i" / "Quotes" / "Quote" form its outputs use.
    /// </summary>
    public class LoadTouchQuoteForWindowsQuotesToDownloadInputs
    {
        public Guid UserID { get; set; }
        public List<Tuple<Guid, DateTime>> KnownQuotes { get; set; }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                writer.WriteStartElement("i");
                writer.WriteElementString("UserID", UserID.ToString());
                writer.WriteStartElement("Quotes");
                foreach (Tuple<Guid, DateTime> quote in KnownQuotes ?? new List<Tuple<Guid, DateTime>>())
                {
                    writer.WriteStartElement("Quote");
                    writer.WriteAttributeString("QuoteID", quote.Item1.ToString());
                    writer.WriteAttributeString("LastUpdate", XmlConvert.ToString(quote.Item2, XmlDateTimeSerializationMode.RoundtripKind));
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
                writer.WriteEndElement();
            }
            return sb.ToString();
        }
    }

    internal static class ListSerializationExtensions
    {
        /// <summary>
        /// The IntList XML of CommonLibrary's BaseSerializationHelper (brand lists sent to the services).
        /// </summary>
        public static string GetSerialization(this List<int> list)
        {
            return ZALDETIA.CommonLibrary.BaseSerializationHelper.GetSerialization(list);
        }
    }
}

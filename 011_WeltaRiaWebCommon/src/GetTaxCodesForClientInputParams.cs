/*
 * Holds a client Guid and an earliest-change DateTime as request input and converts them to and
 * from XML. GetSerialization writes both as text children of one root. LoadSerialization(XmlNode)
 * reads them back by name, in any order. The date uses one fixed invariant pattern on both sides,
 * so only whole seconds survive the round trip.
 */
using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {
  public class GetTaxCodesForClientInputParams
  {
    public const string SerializationName = "GetTaxCodesForClientInputParams";

    #region Constructor
    public GetTaxCodesForClientInputParams()
    {
      // Only the date gets an explicit default here; ClientID stays Guid.Empty.
      this.EarliestChangeDate = DateTime.MinValue;
    }

    public GetTaxCodesForClientInputParams(DateTime earliestChangeDate, Guid clientID) {
      this.EarliestChangeDate = earliestChangeDate;
      this.ClientID = clientID;
    }
    #endregion
    #region Properties
    public Guid ClientID { get; set; }

    public DateTime EarliestChangeDate { get; set; }
    #endregion
    #region Serialization Methods
    public string GetSerialization() {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      using (XmlWriter writer = XmlWriter.Create(sb, settings)) {
        System.IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;
        writer.WriteStartElement(SerializationName);
        writer.WriteStartElement("ClientID");
        writer.WriteString(this.ClientID.ToString());
        writer.WriteEndElement();

        writer.WriteStartElement("EarliestChangeDate");
        // The fixed pattern with InvariantCulture gives a four-digit year, month and day, then a
        // 24-hour time, regardless of the current culture.
        writer.WriteString(this.EarliestChangeDate.ToString("yyyy-MM-dd HH:mm:ss", format));
        writer.WriteEndElement();

        writer.WriteEndElement(); // End Serialization
        writer.Flush();
        writer.Close();
      }
      return sb.ToString();
    }

    public void LoadSerialization(string xml) {
      if (String.IsNullOrEmpty(xml)) {
        return;
      }
      XmlDocument doc = new XmlDocument();
      doc.LoadXml(xml);
      this.LoadSerialization(doc.DocumentElement);
    }

    public void LoadSerialization(XmlNode rootNode) {
      // Malformed fields throw instead of being skipped: new Guid rejects bad ClientID text, and
      // ParseExact rejects a date that does not match the pattern. Unknown child names are
      // ignored.
      System.IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;
      foreach(XmlNode node in rootNode.ChildNodes) {
        if (node.NodeType == XmlNodeType.Element) {
          switch(node.Name) {
            case "ClientID":
              this.ClientID = new Guid(node.InnerText);
              break;
            case "EarliestChangeDate":
              this.EarliestChangeDate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", format);
              break;
            default:
              break;
            }
        }
      }
    }
    #endregion
  }
}

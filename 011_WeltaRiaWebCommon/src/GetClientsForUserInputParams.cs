/*
 * Holds a client Guid and an integer vendor key as request parameters and converts them to and
 * from an XML string. GetSerialization writes a root element with one text child per property. The
 * string constructor and LoadSerialization(string) parse such text and pass its root element to
 * LoadSerialization(XmlNode), which fills the properties by child name.
 */
using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {
  public class GetClientsForUserInputParams
  {
    public const string SerializationName = "GetClientsForUserInputParams";

    #region Constructor
    public GetClientsForUserInputParams()
    {
    }
    /// <summary>
    /// Builds the object straight from XML text. Null or empty text leaves ClientID as Guid.Empty
    /// and PKVendorID as 0.
    /// </summary>
    public GetClientsForUserInputParams(string serialization)
    {
      this.LoadSerialization(serialization);
    }
    public GetClientsForUserInputParams(Guid clientID, int pkVendorID)
    {
      this.ClientID = clientID;
      this.PKVendorID = pkVendorID;
    }
    #endregion

    #region Properties
    public Guid ClientID { get; set; }
    public int PKVendorID { get; set; }
    #endregion

    #region Serialization Methods
    public string GetSerialization() {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      using (XmlWriter writer = XmlWriter.Create(sb, settings)) {
        writer.WriteStartElement(SerializationName);
        writer.WriteStartElement("ClientID");
        // Guid.ToString gives the hyphenated 32-hex-digit form, which the Guid constructor in the
        // loader parses back.
        writer.WriteString(this.ClientID.ToString());
        writer.WriteEndElement();

        writer.WriteStartElement("PKVendorID");
        writer.WriteString(this.PKVendorID.ToString());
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
      foreach(XmlNode node in rootNode.ChildNodes) {
        if (node.NodeType == XmlNodeType.Element) {
          switch(node.Name) {
            case "ClientID":
              // new Guid throws on malformed text, so a bad ClientID stops the load, and any
              // properties read before it stay set.
              this.ClientID = new Guid(node.InnerText);
              break;
            case "PKVendorID":
              // A non-numeric vendor key does not stop the load: if TryParse fails, for example on
              // "abc", PKVendorID keeps its previous value.
              int temp = 0;
              if (int.TryParse(node.InnerText, out temp)) {
                this.PKVendorID = temp;
              }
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

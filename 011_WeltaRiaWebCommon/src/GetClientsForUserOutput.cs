/*
 * Carries a block of client XML as one string and moves it, as CDATA inside a single element, in
 * and out of an outer XML document. The write and load paths match each other, and
 * LoadSerialization(string) passes the parsed root to the node overload.
 */
using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {
  public class GetClientsForUserOutput
  {
    public const string SerializationName = "GetClientsForUserOutput";

    #region Constructor
    public GetClientsForUserOutput()
    {
    }
    /// <summary>
    /// Parses the given text at once; null or empty text leaves ClientsXML null.
    /// </summary>
    public GetClientsForUserOutput(string serialization)
    {
      this.LoadSerialization(serialization);
    }
    #endregion

    #region Properties
    public string ClientsXML { get; set; }
    #endregion

    #region Serialization Methods
    public string GetSerialization() {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      using (XmlWriter writer = XmlWriter.Create(sb, settings)) {
        writer.WriteStartElement(SerializationName);
        writer.WriteStartElement("ClientsXML");
        // CDATA carries the nested XML as raw text, so its markup is neither escaped nor read as
        // child elements. A value that contains the CDATA end marker cannot be written this way.
        writer.WriteCData(this.ClientsXML);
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
          if(node.Name == "ClientsXML") {
            // The element's InnerText returns the CDATA content unchanged, which gives back the
            // original string.
            this.ClientsXML = node.InnerText;
          }
        }
      }
    }
    #endregion
  }
}

/*
 * Carries a list of integer business segment IDs and converts it to and from XML: a root element,
 * a BusinessSegmentIDs wrapper, and one BusinessSegmentID child per value. For example, IDs 3 and
 * 7 become two BusinessSegmentID elements with the texts 3 and 7, and loading reads them back in
 * document order. The wrapper is written only for a non-empty list, so an empty list reloads as
 * null.
 */
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {
  public class GetUserBusinessSegmentsOutput {
    public const string SerializationName = "GetUserBusinessSegmentsOutput";

    #region Constructor
    public GetUserBusinessSegmentsOutput() {
    }

    public GetUserBusinessSegmentsOutput(string serialization) {
      LoadSerialization(serialization);
    }
    #endregion

    #region Properties

    public List<int> BusinessSegmentIDs { get; set; } 
    #endregion

    public string GetSerialization() {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      using (XmlWriter writer = XmlWriter.Create(sb, settings)) {
        writer.WriteStartElement(SerializationName);
        if (BusinessSegmentIDs != null && BusinessSegmentIDs.Count > 0) {
          writer.WriteStartElement("BusinessSegmentIDs");
          // Duplicate IDs are kept; each value gets its own element, in list order.
          foreach (int businessSegmentID in BusinessSegmentIDs) {
            writer.WriteStartElement("BusinessSegmentID");
            writer.WriteString(businessSegmentID.ToString());
            writer.WriteEndElement();
          }
          writer.WriteEndElement(); // End BusinessSegmentIDs
        }
        writer.WriteEndElement(); // End Serialization

        writer.Flush();
        writer.Close();
      }
      return sb.ToString();
    }

    public void LoadSerialization(string xml) {
      if (string.IsNullOrEmpty(xml)) {
        return;
      }
      XmlDocument doc = new XmlDocument();
      doc.LoadXml(xml);
      LoadSerialization(doc.DocumentElement);
    }

    public void LoadSerialization(XmlNode rootNode) {
      foreach (XmlNode node in rootNode.ChildNodes) {
        if (node.NodeType == XmlNodeType.Element && node.Name == "BusinessSegmentIDs") {
          // A new list is created per wrapper, so a repeated BusinessSegmentIDs element replaces
          // the earlier values.
          BusinessSegmentIDs = new List<int>();
          foreach (XmlNode businessSegmentNode in node.ChildNodes) {
            // Both node type and name are checked here, so comments and other element names inside
            // the wrapper are skipped. Convert.ToInt32 throws on non-numeric text.
            if (businessSegmentNode.NodeType == XmlNodeType.Element && businessSegmentNode.Name == "BusinessSegmentID") {
              BusinessSegmentIDs.Add(System.Convert.ToInt32(businessSegmentNode.InnerText));
            }
          }
        }
      }
    }
  }
}

/*
 * Holds one custom line type (an integer ID, a name and an AllowNegative flag) and converts it to
 * and from a small XML element. GetSerialization wraps WriteSerialization in an indented writer
 * that omits the XML declaration, while WriteSerialization on its own lets a containing object
 * write this element into its own stream. The two LoadSerialization overloads mirror that: the
 * string form parses a document and passes its root to the node form, which reads the child
 * elements by name.
 */
using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {

  /// <summary>
  /// CustomLineType  transfer object.
  /// </summary>
  public class CustomLineType
  {
    public const string SerializationName ="GetCustomLineTypesOutput";

    /// <summary>
    /// Constructor.
    /// </summary>
    public CustomLineType() {}

    #region Constructor
    #endregion

    #region Properties
    public int ID { get; set; }
    public string Name { get; set; }
    public bool AllowNegative { get; set; }
    #endregion

    #region Serialization
    /// <summary>
    /// Returns only this object's element as text; the StringBuilder holds the full result only
    /// after the writer is flushed and closed inside the using block.
    /// </summary>
    public string GetSerialization() {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      using (XmlWriter writer = XmlWriter.Create(sb, settings)) {
        WriteSerialization(writer);
        writer.Flush();
        writer.Close();
      }
      return sb.ToString();
    }

    /// <summary>
    /// Writes the element named by SerializationName and leaves the writer open, so a caller can
    /// write sibling elements after it. AllowNegative is written as its ToString text, "True" or
    /// "False", which Convert.ToBoolean reads back.
    /// </summary>
    public void WriteSerialization(XmlWriter writer) {
      writer.WriteStartElement(SerializationName);
      writer.WriteStartElement("ID");
      writer.WriteString(this.ID.ToString());
      writer.WriteEndElement();
      writer.WriteStartElement("Name");
      writer.WriteString(this.Name);
      writer.WriteEndElement();
      writer.WriteStartElement("AllowNegative");
      writer.WriteString(this.AllowNegative.ToString());
      writer.WriteEndElement();
      writer.WriteEndElement(); // End Serialization
    }

    /// <summary>
    /// Null or empty input returns early and leaves every property as it was.
    /// </summary>
    public void LoadSerialization(string xml) {
      if (String.IsNullOrEmpty(xml)) {
        return;
      }
      XmlDocument doc = new XmlDocument();
      doc.LoadXml(xml);
      this.LoadSerialization(doc.DocumentElement);
    }

    /// <summary>
    /// Reads children in any order. A missing child keeps the current value, an unknown one is
    /// skipped, and a repeated one is overwritten by the last. Convert.ToInt32 throws on
    /// non-numeric ID text.
    /// </summary>
    public void LoadSerialization(XmlNode rootNode) {
      foreach(XmlNode node in rootNode.ChildNodes) {
        if (node.NodeType == XmlNodeType.Element) {
          switch(node.Name) {
            case "ID":
              this.ID = Convert.ToInt32(node.InnerText);
              break;
            case "Name":
              this.Name = node.InnerText;
              break;
            case "AllowNegative":
              this.AllowNegative = Convert.ToBoolean(node.InnerText);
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

/*
 * Holds one user group (Guid ID, name, description, integer security level and a block of security
 * XML) and converts it to and from an XML element. WriteSerialization writes the fields in a fixed
 * order, with the security XML as CDATA, and leaves the writer open for use inside a containing
 * list. GetSerialization wraps it for standalone text. The string loader parses a document and
 * passes its root to the node loader, which fills the fields by child name.
 */
using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {

	/// <summary>
	/// UserGroup  transfer object.
	/// </summary>
	public class UserGroup
	{
    public const string SerializationName = "UserGroup";

    #region Serialization Properties

    public Guid GroupID { get; set; }
    public string Name { get; set; }
    public string SecurityXML { get; set; }
    public string Description { get; set; }
    public Int32 SecurityLevel { get; set; }

    #endregion

    #region Serialization Methods
    /// <summary>
    /// Returns indented text without an XML declaration, and reads the builder only after the
    /// writer is closed.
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
    /// The child order is fixed: GroupID, Name, Description, SecurityLevel, then SecurityXML. The
    /// loader matches children by name, so it does not depend on this order.
    /// </summary>
    public void WriteSerialization(XmlWriter writer) {
      writer.WriteStartElement(SerializationName);
      writer.WriteStartElement("GroupID");
      writer.WriteString(this.GroupID.ToString());
      writer.WriteEndElement();
      writer.WriteStartElement("Name");
      writer.WriteString(this.Name);
      writer.WriteEndElement();
      writer.WriteStartElement("Description");
      writer.WriteString(this.Description);
      writer.WriteEndElement();
      writer.WriteStartElement("SecurityLevel");
      writer.WriteString(this.SecurityLevel.ToString());
      writer.WriteEndElement();
      writer.WriteStartElement("SecurityXML");
      // CDATA keeps the nested security XML as raw text instead of child elements, and InnerText
      // returns it unchanged on load. A value containing the CDATA end marker cannot be written
      // this way.
      writer.WriteCData(this.SecurityXML);
      writer.WriteEndElement();
      writer.WriteEndElement(); // End Serialization
    }

    /// <summary>
    /// Parses the whole text and loads from its root element, without a null-or-empty check first.
    /// </summary>
    public void LoadSerialization(string serializedData) {
      var serialization = new XmlDocument();
      serialization.LoadXml(serializedData);
      XmlNode root = serialization.DocumentElement;
      LoadSerialization(root);
    }

    public void LoadSerialization(XmlNode rootNode) {
      int temp = 0;
      foreach (XmlNode node in rootNode.ChildNodes) {
        if(node.NodeType == XmlNodeType.Element) {
          switch(node.Name) {
            case "GroupID":
              // new Guid throws on malformed text and stops the load with earlier fields already
              // set.
              this.GroupID = new Guid(node.InnerText);
              break;
            case "Name":
              this.Name = node.InnerText;
              break;
            case "Description":
              this.Description = node.InnerText;
              break;
            case "SecurityLevel":
              // temp is reset for each SecurityLevel element. If the text is not a number,
              // continue moves on to the next child and keeps the previous SecurityLevel. For
              // example, "abc" leaves the level unchanged, while "5" sets it to 5.
              temp = 0;
              if(!Int32.TryParse(node.InnerText, out temp))
                continue;
              this.SecurityLevel = temp;
              break;
            case "SecurityXML":
              this.SecurityXML = node.InnerText;
              break;
          }
        }
      }
    }
    #endregion
  }
}

/*
 * Holds one client-to-tax-code link (client Guid, tax code ID, and Deleted and DisplayTaxCode
 * flags) and converts it to and from a flat XML element. WriteSerialization writes the four
 * children in a fixed order and leaves the writer open, so a containing list can write many of
 * these into one stream. GetSerialization wraps it to produce standalone text. The string loader
 * parses a document and passes its root to the node loader, which matches children by name.
 */
using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {

	/// <summary>
	/// TaxCodeClient  transfer object.
	/// </summary>
	public class TaxCodeClient2 {

    /// <summary>
    /// Transfer object common name.
    /// </summary>
    public const string SerializationName = "TaxCodeClient2";

    #region Constructor
    /// <summary>
    /// Constructor.
    /// </summary>
    public TaxCodeClient2()
    {
    }
    #endregion
    #region Properties
    public Guid ClientID { get; set; }
    
    public int TaxCodeID { get; set; }

    /// <summary>
    /// Deleted is a boolean here, written as "True" or "False" and read back with
    /// Convert.ToBoolean.
    /// </summary>
    public bool Deleted { get; set; }

    public bool DisplayTaxCode { get; set; }
    #endregion
    #region Serialization
    /// <summary>
    /// Returns indented text without an XML declaration; the builder is read only after the writer
    /// is closed.
    /// </summary>
    public string GetSerialization()
    {
      var sb = new StringBuilder();
      var settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      using (var writer = XmlWriter.Create(sb, settings))
      {
        WriteSerialization(writer);
        writer.Flush();
        writer.Close();
      }
      return sb.ToString();
    }
    /// <summary>
    /// The child order is fixed, but the loader does not depend on it. The Guid is written in its
    /// default hyphenated form, which the loader's Guid constructor parses.
    /// </summary>
    public void WriteSerialization(XmlWriter writer) {
      writer.WriteStartElement(SerializationName);
      writer.WriteStartElement("ClientID");
      writer.WriteString(ClientID.ToString());
      writer.WriteEndElement();
      writer.WriteStartElement("TaxCodeID");
      writer.WriteString(TaxCodeID.ToString());
      writer.WriteEndElement();
      writer.WriteStartElement("Deleted");
      writer.WriteString(Deleted.ToString());
      writer.WriteEndElement();
      writer.WriteStartElement("DisplayTaxCode");
      writer.WriteString(DisplayTaxCode.ToString());
      writer.WriteEndElement();
      
      writer.WriteEndElement(); // End Serialization
    }

    /// <summary>
    /// Parses the full text and loads from its root element; there is no empty-input shortcut, so
    /// the text must be well-formed XML.
    /// </summary>
    public void LoadSerialization(string serializedData)
    {
      var serialization = new XmlDocument();
      serialization.LoadXml(serializedData);
      XmlNode root = serialization.DocumentElement;
      LoadSerialization(root);
    }

    /// <summary>
    /// Unknown children are ignored, missing ones keep their current values, and a malformed Guid,
    /// integer or boolean throws and stops the load partway through.
    /// </summary>
    public void LoadSerialization(XmlNode rootNode)
    {
      foreach (XmlNode node in rootNode.ChildNodes)
      {
        if (node.NodeType == XmlNodeType.Element)
        {
          switch (node.Name)
          {
            case "ClientID":
              ClientID = new Guid(node.InnerText);
              break;
            case "TaxCodeID":
              TaxCodeID = Convert.ToInt32(node.InnerText);
              break;
            case "Deleted":
              Deleted = Convert.ToBoolean(node.InnerText);
              break;
            case "DisplayTaxCode":
              DisplayTaxCode = Convert.ToBoolean(node.InnerText);
              break;
          }
        }
      }
    }

    #endregion  
  }  
}

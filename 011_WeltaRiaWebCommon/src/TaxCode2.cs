/*
 * Holds one tax code record (ID, code, description, basis code, type, several flags and an integer
 * Deleted value) and converts it to and from a flat XML element. WriteSerialization emits the
 * children in a fixed order and leaves the writer open, so list containers can write many records
 * into one stream. GetSerialization wraps it to produce standalone text. On load, the string
 * overload parses a document and passes its root to the node overload, which matches children by
 * name in any order.
 */
using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {

	/// <summary>
	/// TaxCode  transfer object.
	/// </summary>
	public class TaxCode2 {

    public const string SerializationName = "TaxCode2";

    #region Constructor
    /// <summary> 
    /// Constructor.   
    /// </summary>
    public TaxCode2()
    {
    }
    #endregion

    #region Properties
      public int TaxCodeID { get; set; }
      public string Code { get; set; }
      public string Description { get; set; }
      public bool Active { get; set; }
      public bool GroupCode { get; set; }
      public string BasisCode { get; set; }
      public string Type { get; set; }
      /// <summary>
      /// Deleted is an integer here, written with ToString and read back with Convert.ToInt32.
      /// </summary>
      public int Deleted { get; set; }
      public bool MustTax { get; set; }

    #endregion

    #region Serialization
    /// <summary>
    /// Produces the standalone element text, indented and without an XML declaration; the writer is
    /// flushed and closed before the builder is read.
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
    /// The element name comes from SerializationName, and the children follow a fixed order that
    /// the loader does not depend on. Booleans are written as "True" or "False".
    /// </summary>
    public void WriteSerialization(XmlWriter writer)
    {
      writer.WriteStartElement(SerializationName);
      writer.WriteStartElement("TaxCodeID");
      writer.WriteString(TaxCodeID.ToString());
      writer.WriteEndElement();
      writer.WriteStartElement("Code");
      writer.WriteString(Code);
      writer.WriteEndElement();
      writer.WriteStartElement("Description");
      writer.WriteString(Description);
      writer.WriteEndElement();
      writer.WriteStartElement("Active");
      writer.WriteString(Active.ToString());
      writer.WriteEndElement();
      writer.WriteStartElement("GroupCode");
      writer.WriteString(GroupCode.ToString());
      writer.WriteEndElement();
      writer.WriteStartElement("BasisCode");
      writer.WriteString(BasisCode);
      writer.WriteEndElement();
      writer.WriteStartElement("Type");
      writer.WriteString(Type);
      writer.WriteEndElement();
      writer.WriteStartElement("Deleted");
      writer.WriteString(Deleted.ToString());
      writer.WriteEndElement();
      writer.WriteStartElement("MustTax");
      writer.WriteString(MustTax.ToString());
      writer.WriteEndElement();
      
      writer.WriteEndElement(); // End Serialization
    }

    /// <summary>
    /// Parses the whole text as a document and loads from its root element. No null-or-empty check
    /// comes first, so the text must be well-formed XML.
    /// </summary>
    public void LoadSerialization(string serializedData)
    {
      var serialization = new XmlDocument();
      serialization.LoadXml(serializedData);
      XmlNode root = serialization.DocumentElement;
      LoadSerialization(root);
    }

    /// <summary>
    /// The switch has no default case: unknown children are ignored, missing ones keep their
    /// current values, and a repeated child is overwritten by the last occurrence.
    /// </summary>
    public void LoadSerialization(XmlNode rootNode)
    {
      foreach (XmlNode node in rootNode.ChildNodes)
      {
        if (node.NodeType == XmlNodeType.Element)
        {
          switch (node.Name)
          {
            case "TaxCodeID":
              // Convert.ToInt32 throws FormatException on non-numeric text, and that stops the
              // load.
              TaxCodeID = Convert.ToInt32(node.InnerText);
              break;
            case "Code":
              Code = node.InnerText;
              break;
            case "Description":
              Description = node.InnerText;
              break;
            case "Active":
              // Convert.ToBoolean accepts "True" or "False" in any letter case and throws on any
              // other text.
              Active = Convert.ToBoolean(node.InnerText);
              break;
            case "GroupCode":
              GroupCode = Convert.ToBoolean(node.InnerText);
              break;
            case "BasisCode":
              BasisCode = node.InnerText;
              break;
            case "Type":
              Type = node.InnerText;
              break;
            case "Deleted":
              Deleted = Convert.ToInt32(node.InnerText);
              break;
            case "MustTax":
              MustTax = Convert.ToBoolean(node.InnerText);
              break;
          }
        }
      }
    }
    #endregion
  }  
}

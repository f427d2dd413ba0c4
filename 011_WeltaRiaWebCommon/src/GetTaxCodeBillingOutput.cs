/*
 * Carries a list of TaxCode2 records and converts it to and from XML. The root is named by
 * SerializationName and contains a TaxCodes element with one TaxCode2 element per record. Each
 * record writes itself through TaxCode2.WriteSerialization on the same writer. On load, each child
 * of TaxCodes becomes a new TaxCode2 filled by its own node loader. The wrapper is written only
 * for a non-empty list, so an empty list reloads as null.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {
  /// <summary>
  /// GetTaxCodeBillingOutput  transfer object.
  /// </summary>
  public class GetTaxCodeBillingOutput
  {
    public const string SerializationName = "GetTaxCodeBillingByDateOutput";

    #region Constructor
    public GetTaxCodeBillingOutput() {
    }

    /// <summary>
    /// Loads from text during construction; null or empty text leaves TaxCodes null.
    /// </summary>
    public GetTaxCodeBillingOutput(string serialization) {
      this.LoadSerialization(serialization);
    }
    #endregion

    #region Properties
    public List<TaxCode2> TaxCodes { get; set; }
    #endregion

    #region Serialization
    public string GetSerialization() {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      using (XmlWriter writer = XmlWriter.Create(sb, settings)) {
        writer.WriteStartElement(SerializationName);
        // The wrapper is omitted for a null or empty list, and the loader then never creates a
        // list.
        if (this.TaxCodes != null && this.TaxCodes.Count > 0) {
          writer.WriteStartElement("TaxCodes");
          foreach (TaxCode2 taxCode in this.TaxCodes) {
            taxCode.WriteSerialization(writer);
          }
          writer.WriteEndElement(); // End TaxCodes
        }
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

    /// <summary>
    /// The root's name is not checked. Only its children are matched by name, and unknown ones fall
    /// to the default case.
    /// </summary>
    public void LoadSerialization(XmlNode rootNode) {
      foreach (XmlNode node in rootNode.ChildNodes) {
        if (node.NodeType == XmlNodeType.Element) {
          switch (node.Name) {
            case "TaxCodes":
              // Each TaxCodes element starts a new list and drops the records from any earlier
              // one.
              this.TaxCodes = new List<TaxCode2>();
              foreach (XmlNode taxCodeNode in node.ChildNodes) {
                if (node.NodeType == XmlNodeType.Element) {
                  TaxCode2 taxCode = new TaxCode2();
                  taxCode.LoadSerialization(taxCodeNode);
                  this.TaxCodes.Add(taxCode);
                }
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

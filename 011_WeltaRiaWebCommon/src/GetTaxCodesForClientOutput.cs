/*
 * Carries a list of TaxCodeClient2 records and converts it to and from XML: a root element, a
 * TaxCodes wrapper, and one TaxCodeClient2 element per record. Records write themselves through
 * WriteSerialization on the shared writer. On load, each child of the wrapper becomes a new record
 * filled by its own node loader. Because the wrapper is skipped for a null or empty list, an empty
 * list reloads as null.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {
  /// <summary>
  /// GetTaxCodesForClientOutput  transfer object.
  /// </summary>
  public class GetTaxCodesForClientOutput
  {
    public const string SerializationName = "GetTaxCodesForClientOutput";

    #region Constructor
    public GetTaxCodesForClientOutput() {
    }

    /// <summary>
    /// Parses the text at once; null or empty text leaves TaxCodes null.
    /// </summary>
    public GetTaxCodesForClientOutput(string serialization) {
      this.LoadSerialization(serialization);
    }
    #endregion
    #region Properties
    public List<TaxCodeClient2> TaxCodes { get; set; }
    #endregion
    #region Serialization
    public string GetSerialization() {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      using (XmlWriter writer = XmlWriter.Create(sb, settings)) {
        writer.WriteStartElement(SerializationName);
        // The wrapper appears only when there is at least one record, so the loader sees no
        // TaxCodes element for an empty list.
        if (this.TaxCodes != null && this.TaxCodes.Count > 0) {
          writer.WriteStartElement("TaxCodes");
          foreach (TaxCodeClient2 taxCode in this.TaxCodes) {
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

    public void LoadSerialization(XmlNode rootNode) {
      foreach (XmlNode node in rootNode.ChildNodes) {
        if (node.NodeType == XmlNodeType.Element && node.Name == "TaxCodes") {
          // Each TaxCodes element found replaces the list, so only the last wrapper's records
          // remain.
          this.TaxCodes = new List<TaxCodeClient2>();
          foreach (XmlNode taxCodeNode in node.ChildNodes) {
            if (node.NodeType == XmlNodeType.Element) {
              // The child node is passed to TaxCodeClient2's loader, which reads ClientID,
              // TaxCodeID, Deleted and DisplayTaxCode by name.
              TaxCodeClient2 taxCode = new TaxCodeClient2();
              taxCode.LoadSerialization(taxCodeNode);
              this.TaxCodes.Add(taxCode);
            }
          }
        }
      }
    }
    #endregion
  }
}

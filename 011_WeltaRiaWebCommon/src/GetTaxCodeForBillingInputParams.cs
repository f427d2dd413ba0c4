/*
 * Holds one cutoff DateTime as request input and serializes it to an XML element in a fixed,
 * culture-independent text format. Writing and loading use the same "yyyy-MM-dd HH:mm:ss" pattern,
 * so the value round-trips only to whole seconds. Fractions of a second and the DateTime kind are
 * dropped.
 */
using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {
  /// <summary>
  /// GetTaxCodeForBillingInputParams  transfer object.
  /// </summary>
  public class GetTaxCodeForBillingInputParams
  {
    public const string SerializationName = "GetTaxCodeForBillingInputParams";

    #region Constructor
    /// <summary>
    /// Constructor.   
    /// </summary>
    public GetTaxCodeForBillingInputParams()
    {
      // DateTime.MinValue is the default when no date is given.
      EarliestChangeDate = DateTime.MinValue;
    }

    /// <summary>
    /// Constructor.
    /// </summary>
    public GetTaxCodeForBillingInputParams(DateTime earliestChangeDate) {
      this.EarliestChangeDate = earliestChangeDate;
    }
    #endregion
    #region Properties
    public DateTime EarliestChangeDate { get; set; }
    #endregion

    #region Serialization Methods
    public string GetSerialization() {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      using (XmlWriter writer = XmlWriter.Create(sb, settings)) {
        // InvariantCulture keeps the digits and separators the same whatever the current culture
        // is, so the loader's ParseExact can read the text back.
        System.IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;
        writer.WriteStartElement(SerializationName);
        writer.WriteStartElement("EarliestChangeDate");
        writer.WriteString(this.EarliestChangeDate.ToString("yyyy-MM-dd HH:mm:ss", format));
        writer.WriteEndElement();

        writer.WriteEndElement(); // End Serialization
        writer.Flush();
        writer.Close();
      }
      return sb.ToString();
    }

    public void LoadSerialization(string xml) {
      // Null or empty text returns at once and keeps the current date.
      if (String.IsNullOrEmpty(xml)) {
        return;
      }
      XmlDocument doc = new XmlDocument();
      doc.LoadXml(xml);
      this.LoadSerialization(doc.DocumentElement);
    }

    public void LoadSerialization(XmlNode rootNode) {
      System.IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;
      foreach(XmlNode node in rootNode.ChildNodes) {
        if (node.NodeType == XmlNodeType.Element && node.Name == "EarliestChangeDate") {
          // ParseExact accepts only the exact pattern. Any other shape, such as text with an added
          // fractional-second part, throws FormatException.
          this.EarliestChangeDate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", format);
        }
      }
    }
    #endregion
  }
}

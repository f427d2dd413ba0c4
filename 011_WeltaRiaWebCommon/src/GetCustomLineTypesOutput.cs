/*
 * Carries a list of CustomLineType items and serializes them as one root element with a
 * CustomLineTypes child that holds each item's element. Writing hands the shared writer to
 * CustomLineType.WriteSerialization for each item. Loading builds a new CustomLineType for each
 * child of the wrapper and lets it read itself. A null or empty list writes no wrapper, so an
 * empty list comes back as null after a round trip.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon {
  /// <summary>
  /// GetCustomLineTypesOutput  transfer object.
  /// </summary>
  public class GetCustomLineTypesOutput
  {
    public const string SerializationName = "GetCustomLineTypesOutput";

    /// <summary>
    /// Constructor.
    /// </summary>
    public GetCustomLineTypesOutput() {}

    /// <summary>
    /// Constructor.
    /// </summary>
    public GetCustomLineTypesOutput(string serialization) {
      this.LoadSerialization(serialization);
    }

    #region Constructor
    #endregion

    #region Properties
    public List<CustomLineType> CustomLineTypes { get; set; }

    #endregion

    #region Serialization
    public string GetSerialization() {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      using (XmlWriter writer = XmlWriter.Create(sb, settings)) {
        writer.WriteStartElement(SerializationName);

        // A null list and an empty list both skip the wrapper. The root is still written, as an
        // element with no children.
        if (this.CustomLineTypes != null && this.CustomLineTypes.Count > 0) {
          writer.WriteStartElement("CustomLineTypes");
          foreach (CustomLineType customLineType in this.CustomLineTypes) {
            customLineType.WriteSerialization(writer);
          }
          writer.WriteEndElement(); // End CustomLineTypes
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
    /// Only the children of the root are matched; the root's own name is not checked.
    /// </summary>
    public void LoadSerialization(XmlNode rootNode) {
      foreach (XmlNode node in rootNode.ChildNodes) {
        if (node.NodeType == XmlNodeType.Element && node.Name == "CustomLineTypes") {
          // A new list is created for each CustomLineTypes wrapper found, so a second wrapper
          // replaces the items of the first instead of adding to them.
          this.CustomLineTypes = new List<CustomLineType>();
          foreach (XmlNode customLineTypeNode in node.ChildNodes) {
            if (node.NodeType == XmlNodeType.Element) {
              // Each child is passed to CustomLineType's node loader, which fills only the fields
              // whose names it recognizes.
              CustomLineType customLineType = new CustomLineType();
              customLineType.LoadSerialization(customLineTypeNode);
              this.CustomLineTypes.Add(customLineType);
            }
          }
        }
      }
    }

    #endregion

  }
}

using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.UserManagement
{
  /// <summary>
  /// Reply to a delete request. DeleteResult is always written, so false can be told apart from a
  /// missing value only by the XML text.
  /// </summary>
  public class DeletePricingProfileOutputParams
  {
    public const string SerializationName = "DeletePricingProfileOutputParams";
    public const int SerializationVersion = 1;

    public bool DeleteResult { get; set; }

    /// <summary>
    /// Returns serialization of current object.
    /// </summary>
    public string GetSerialization()
    {
      // create and initialize a StringBuilder object
      XmlWriterSettings settings = XmlSettingHelper.GetSettings();
      StringBuilder stringBuilder = new StringBuilder();
      var currentCulture = CultureInfo.InvariantCulture;

      // create and atatch an XmlWriter to the StringBuilder
      using (XmlWriter writer = XmlWriter.Create(stringBuilder, settings))
      {
        writer.WriteStartElement(SerializationName);

        writer.WriteStartElement("DeleteResult");
        // WriteValue writes lowercase "true" or "false", which bool.TryParse accepts.
        writer.WriteValue(DeleteResult);
        writer.WriteEndElement();

        // close out our xml tag and return
        writer.WriteEndElement();
      }

      return stringBuilder.ToString();
    }

    /// <summary>
    /// Loads an object using a serialized header.
    /// </summary>
    public void LoadSerialization(string xml)
    {
      if (string.IsNullOrEmpty(xml))
        return;

      XmlDocument xd = new XmlDocument();
      xd.LoadXml(xml);
      LoadSerialization(xd.DocumentElement);
    }

    /// <summary>
    /// Loads an object from using an object's serialization.
    /// </summary>
    public void LoadSerialization(XmlNode rootNode)
    {
      // make sure we have an XML document to parse
      if (rootNode == null)
        return;

      // declare our local variables
      var currentCulture = CultureInfo.InvariantCulture;

      bool bTemp = false;
      foreach (XmlNode node in rootNode.ChildNodes)
      {
        if (node.NodeType != XmlNodeType.Element)
          continue;

        // An invalid value leaves DeleteResult unchanged, which is false by default.
        if (node.Name == "DeleteResult" && bool.TryParse(node.InnerText, out bTemp))
            DeleteResult = bTemp;
      }
    }
  }
}

using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.UserManagement
{
  /// <summary>
  /// Request to delete a pricing profile by ID. Its wire format is the same as
  /// GetPricingProfileInputParams except for the root name.
  /// </summary>
  public class DeletePricingProfileInputParams
  {
    public const string SerializationName = "DeletePricingProfileInputParams";
    public const int SerializationVersion = 1;

    public int PricingProfileId { get; set; }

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

        writer.WriteStartElement("PricingProfileId");
        // The ID is always written, even when it is 0.
        writer.WriteValue(PricingProfileId);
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

      int iTemp = 0;
      foreach (XmlNode node in rootNode.ChildNodes)
      {
        if (node.NodeType != XmlNodeType.Element)
          continue;

        // An unparsable or missing ID leaves PricingProfileId at 0 on a new instance.
        if (node.Name == "PricingProfileId" && int.TryParse(node.InnerText, out iTemp))
          PricingProfileId = iTemp;
      }
    }
  }
}

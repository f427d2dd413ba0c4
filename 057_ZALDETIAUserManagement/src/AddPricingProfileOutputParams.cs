using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.UserManagement
{
  /// <summary>
  /// Reply to an add request. It carries the success flag and the new profile's ID; both are always
  /// written.
  /// </summary>
  public class AddPricingProfileOutputParams
  {
    public const string SerializationName = "AddPricingProfileOutputParams";
    public const int SerializationVersion = 1;

    public bool AddResult { get; set; }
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

        writer.WriteStartElement("AddResult");
        writer.WriteValue(AddResult);
        writer.WriteEndElement();

        // The ID is written even when the add fails, and then it is usually 0.
        writer.WriteStartElement("PricingProfileId");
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

      foreach (XmlNode node in rootNode.ChildNodes)
      {
        if (node.NodeType != XmlNodeType.Element)
          continue;

        // Unknown elements are ignored. A value that fails to parse keeps the property's earlier
        // value.
        switch (node.Name)
        {
          case "AddResult":
            var tTemp = false;
            if (bool.TryParse(node.InnerText, out tTemp))
              AddResult = tTemp;
            break;

          case "PricingProfileId":
            var uTemp = 0;
            if (int.TryParse(node.InnerText, out uTemp))
              PricingProfileId = uTemp;
            break;
        }
      }
    }
  }
}

using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.UserManagement
{
  /// <summary>
  /// Reply to an update request. UpdateResult is always written.
  /// </summary>
  public class UpdatePricingProfileOutputParams
  {
    public const string SerializationName = "UpdatePricingProfileOutputParams";
    public const int SerializationVersion = 1;

    public bool UpdateResult { get; set; }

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

        writer.WriteStartElement("UpdateResult");
        // WriteValue writes lowercase booleans, and the reader below accepts them.
        writer.WriteValue(UpdateResult);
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

        // A value that fails to parse leaves UpdateResult at its earlier value, which is false on
        // a new instance.
        if (node.Name == "UpdateResult" && bool.TryParse(node.InnerText, out bTemp))
            UpdateResult = bTemp;
      }
    }
  }
}

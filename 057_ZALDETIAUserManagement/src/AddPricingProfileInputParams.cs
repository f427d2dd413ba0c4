using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;

namespace ZALDETIA.UserManagement
{
  /// <summary>
  /// Request carrying a new profile. Its XML matches UpdatePricingProfileInputParams except for the
  /// root element name.
  /// </summary>
  public class AddPricingProfileInputParams
  {
    public const string SerializationName = "AddPricingProfileInputParams";
    public const int SerializationVersion = 1;

    public PricingProfile PricingProfile { get; set; }

    public AddPricingProfileInputParams()
    {
      PricingProfile = new PricingProfile();
    }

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
        // Both flags are false, as in the Update request.
        PricingProfile.GetSerialization(writer, false, false);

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

      // Each child node is forwarded to PricingProfile without checking its name.
      foreach (XmlNode node in rootNode.ChildNodes)
      {
        PricingProfile.LoadSerialization(node);
      }
    }
  }
}

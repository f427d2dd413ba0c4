using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;

namespace ZALDETIA.UserManagement
{
  /// <summary>
  /// Response that holds a list of pricing profiles. The constructor fills it so GetSerialization
  /// never meets a null list.
  /// </summary>
  public class GetUserPricingProfilesOutputParams
  {
    public const string SerializationName = "GetUserPricingProfilesOutputParams";
    public const int SerializationVersion = 1;

    public PricingProfiles PricingProfiles { get; set; }

    public GetUserPricingProfilesOutputParams()
    {
      PricingProfiles = new PricingProfiles();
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

        // The list writes its own child element or elements inside this root.
        PricingProfiles.GetSerialization(writer);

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

      // Every child node, including whitespace and comments, goes to the list's loader, which must
      // ignore nodes it does not own.
      foreach (XmlNode node in rootNode.ChildNodes)
      {
        PricingProfiles.LoadSerialization(node);
      }
    }
  }
}

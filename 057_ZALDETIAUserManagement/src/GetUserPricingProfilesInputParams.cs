using System;
using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.UserManagement
{
  /// <summary>
  /// Request for one user's pricing profiles. Both fields are always written, even when they hold
  /// default values.
  /// </summary>
  public class GetUserPricingProfilesInputParams
  {
    public const string SerializationName = "GetUserPricingProfilesInputParams";
    public const int SerializationVersion = 1;

    public Guid UserID { get; set; }

    public bool ActiveOnly { get; set; }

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

        // Guid.Empty is written too; the request never leaves out the user.
        writer.WriteStartElement("UserID");
        writer.WriteString(UserID.ToString());
        writer.WriteEndElement();

        writer.WriteStartElement("ActiveOnly");
        // WriteValue writes lowercase "true" or "false", and bool.TryParse reads either case.
        writer.WriteValue(ActiveOnly);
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

        switch (node.Name)
        {
          case "UserID":
            // A bad GUID throws, but a bad ActiveOnly value leaves the previous value unchanged.
            UserID = new Guid(node.InnerText);
            break;

          case "ActiveOnly":
            if (bool.TryParse(node.InnerText, out bTemp))
              ActiveOnly = bTemp;
            break;
        }
      }
    }
  }
}

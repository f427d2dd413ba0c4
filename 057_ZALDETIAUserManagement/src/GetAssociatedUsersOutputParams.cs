using System;
using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.UserManagement
{
  /// <summary>
  /// Response message for the associated-users lookup. It carries the user list as one string,
  /// which the writer escapes as element text.
  /// </summary>
  public class GetAssociatedUsersOutputParams
  {
    public const string SerializationName = "GetAssociatedUsersOutputParams";
    public const int SerializationVersion = 1;

    public string SerializedUsers { get; set; }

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

        // An empty string is not written, so after a reload the property stays null instead of
        // empty.
        if (!String.IsNullOrEmpty(SerializedUsers))
        {
          writer.WriteStartElement("SerializedUsers");
          writer.WriteString(SerializedUsers);
          writer.WriteEndElement();
        }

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

        // InnerText brings back the unescaped text, which undoes the escaping done by WriteString.
        if (node.Name == "SerializedUsers")
          SerializedUsers = (node.InnerText);
      }
    }
  }
}

/*
 * Holds the criteria for an associated-user search and carries them to and from XML.
 * GetSerialization writes only values that differ from their defaults: non-empty Guids, true flags
 * and non-empty patterns. LoadSerialization(string) parses the text and hands the root element to
 * the node overload, which matches each child element by name. Any element that is missing leaves
 * its property at whatever value it had before the load.
 */
using System;
using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.UserManagement
{
  public class GetAssociatedUsersInputParams
  {
    public const string SerializationName = "GetAssociatedUsersInputParams";
    public const int SerializationVersion = 1;

    public Guid UserID { get; set; }

    public bool Manufacturer { get; set; }

    public string UserNamePattern { get; set; }

    public string FullNamePattern { get; set; }

    public string CompanyNamePattern { get; set; }
    
    public Guid GroupID { get; set; }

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

        // add to the output if this isn't a new object
        if (UserID != Guid.Empty)
        {
          // An empty Guid is left out, so after a load UserID stays empty or keeps its earlier
          // value.
          writer.WriteStartElement("UserID");
          writer.WriteString(UserID.ToString());
          writer.WriteEndElement();
        }

        // A true flag is written as "True" by ToString, and bool.TryParse reads that back
        // case-insensitively. A false flag writes nothing, so it stays false only on a freshly
        // constructed object.
        if (Manufacturer)
        {
          writer.WriteStartElement("Manufacturer");
          writer.WriteString(Manufacturer.ToString());
          writer.WriteEndElement();
        }

        // Null and empty patterns are both left out, so an empty pattern comes back as null on a
        // fresh object.
        if (!String.IsNullOrEmpty(UserNamePattern))
        {
          writer.WriteStartElement("UserNamePattern");
          writer.WriteString(UserNamePattern);
          writer.WriteEndElement();
        }

        if (!String.IsNullOrEmpty(FullNamePattern))
        {
          writer.WriteStartElement("FullNamePattern");
          writer.WriteString(FullNamePattern);
          writer.WriteEndElement();
        }

        if (!String.IsNullOrEmpty(CompanyNamePattern))
        {
          writer.WriteStartElement("CompanyNamePattern");
          writer.WriteString(CompanyNamePattern);
          writer.WriteEndElement();
        }

        if (GroupID != Guid.Empty)
        {
          writer.WriteStartElement("GroupID");
          writer.WriteString(GroupID.ToString());
          writer.WriteEndElement();
        }

        if (ActiveOnly)
        {
          writer.WriteStartElement("ActiveOnly");
          writer.WriteString(ActiveOnly.ToString());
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
      // Null or empty input leaves the object unchanged, but malformed XML makes LoadXml throw.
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

      // Only direct children are read, and unknown names are ignored. If a name repeats, the last
      // valid value wins.
      foreach (XmlNode node in rootNode.ChildNodes)
      {
        if (node.NodeType != XmlNodeType.Element)
          continue;

        switch (node.Name)
        {
          case "UserID":
            // new Guid throws a FormatException on text that isn't a Guid, whereas the bool cases
            // skip bad text silently.
            UserID = new Guid(node.InnerText);
            break;

          case "Manufacturer":
            // bTemp lives in the scope shared by the whole switch block, which lets the ActiveOnly
            // case reuse it.
            bool bTemp;
            if (bool.TryParse(node.InnerText, out bTemp))
              Manufacturer = bTemp;
            break;

          case "UserNamePattern":
            // An empty element yields an empty string here, not null.
            UserNamePattern = (node.InnerText);
            break;

          case "FullNamePattern":
            FullNamePattern = (node.InnerText);
            break;

          case "CompanyNamePattern":
            CompanyNamePattern = (node.InnerText);
            break;

          case "GroupID":
            GroupID = new Guid(node.InnerText);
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

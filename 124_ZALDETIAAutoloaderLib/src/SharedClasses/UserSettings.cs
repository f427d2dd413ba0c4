/*
 * Stores a user ID and a three-state SCCM flag and converts them to and from XML, where each
 * setting is a child element carrying its value in a Value attribute. LoadSerialization returns a
 * new instance built from the XML rather than filling the instance it is called on.
 */
using System;
using System.Xml;
using System.Text;

namespace ZALDETIA.AutoloaderLib.SharedClasses
{
  public class UserSettings
  {
    #region Class Properties
    public Guid UserID { get; set; }

    /// <summary>
    /// Defines which environment, if any, should be launched by the 
    /// SCCM Multiplexer
    /// </summary>
    public bool? UseSCCM { get; set; }
    #endregion

    #region Constructors
    public UserSettings()
    {
      this.UserID = Guid.Empty;
      this.UseSCCM = null;
    }
    #endregion

    #region Methods
    public UserSettings LoadSerialization(string userSettingsXML)
    {
      // Null or empty input gives a default instance: an empty Guid and UseSCCM null.
      UserSettings tmpUserSettings = new UserSettings();

      if (!String.IsNullOrEmpty(userSettingsXML))
      {
        bool tmpResult = false;

        XmlDocument doc = new XmlDocument();
        doc.LoadXml(userSettingsXML);

        foreach (XmlNode node in doc.DocumentElement.ChildNodes)
        {
          if (node.NodeType == XmlNodeType.Element)
          {
            switch (node.Name)
            {
              case "UserID":
                tmpUserSettings.UserID = new Guid(this.GetAttrValue(node, 0));
                break;
              case "UseSCCM":
                tmpResult = false;
                // A null UseSCCM is written as an empty Value. TryParse fails on that, so the
                // property stays null and all three states survive a round trip.
                if (Boolean.TryParse(this.GetAttrValue(node, 0), out tmpResult))
                  tmpUserSettings.UseSCCM = tmpResult;
                break;
            }
          }
        }
      }
            
      return tmpUserSettings;
    }

    public string GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      settings.ConformanceLevel = ConformanceLevel.Auto;

      XmlWriter writer = XmlWriter.Create(sb, settings);

      writer.WriteStartElement("UserSettings");

      writer.WriteStartElement("UserID");
      writer.WriteAttributeString("Value", this.UserID.ToString());
      writer.WriteEndElement();

      writer.WriteStartElement("UseSCCM");
      writer.WriteAttributeString("Value", this.UseSCCM.ToString());
      writer.WriteEndElement();

      writer.WriteEndElement();
      writer.Flush();
      writer.Close();

      return sb.ToString();
    }

    /// <summary>
    /// Reads the attribute at position Count, not by name. GetSerialization writes only Value, so
    /// index 0 is that attribute, and an element with no attributes makes this throw.
    /// </summary>
    private string GetAttrValue(XmlNode node, int Count)
    {
      return node.Attributes.Item(Count).Value;
    }
    #endregion
  }
}

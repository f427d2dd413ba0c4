/*
 * Carries an application version, a custom version and an autoloader flag and turns them into a
 * versioned XML element and back. Child elements this class does not recognise are kept verbatim
 * in ConversionData when loading and written back raw when serializing, so they survive a round
 * trip. GetVersionedSerialization brackets serialization with ConvertToPreviousVersion and
 * RevertFromPreviousConversion for a target version. Both of those are empty here, so the result
 * matches GetSerialization.
 */
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib.Versioning
{
  public class VersioningInitializationInput : IVersionConvertable
  {
    public const string SerializationName = "VersioningInitializationInput";
    public const int SerializationVersion = 1;

    public VersioningInitializationInput() { }

    public string ApplicationVersion { get; set; }
    public string ApplicationCustomVersion { get; set; }
    public bool ForAutoloader { get; set; }

    public string GetSerialization()
    {
      var settings = new XmlWriterSettings
      {
        Indent = true,
        OmitXmlDeclaration = true,
        ConformanceLevel = ConformanceLevel.Auto
      };

      var sb = new StringBuilder();
      using (var writer = XmlWriter.Create(sb, settings))
      {
        writer.WriteStartElement(SerializationName);
        // The root carries the format number in a version attribute, which is 1.
        writer.WriteAttributeString("version", SerializationVersion.ToString());

        if (!String.IsNullOrEmpty(this.ApplicationVersion) && (this.ApplicationVersion != "0.0.0.0"))
        {
          writer.WriteStartElement("AppVersion");
          writer.WriteString(this.ApplicationVersion);
          writer.WriteEndElement();
        }
        if (!String.IsNullOrEmpty(this.ApplicationCustomVersion) && (this.ApplicationCustomVersion != "0.0.0.0"))
        {
          writer.WriteStartElement("AppCustomVersion");
          writer.WriteString(this.ApplicationCustomVersion);
          writer.WriteEndElement();
        }
        if (this.ForAutoloader)
        {
          writer.WriteStartElement("ForAutoloader");
          writer.WriteString(this.ForAutoloader.ToString());
          writer.WriteEndElement();
        }

        if (!string.IsNullOrEmpty(this.ConversionData))
        {
          writer.WriteRaw(this.ConversionData);
        }

        writer.WriteEndElement(); // end version serialization
      }

      return sb.ToString();
    }

    public void LoadSerialization(string xml)
    {
      // Empty input only clears ConversionData; the three properties keep whatever values they
      // held.
      if (string.IsNullOrEmpty(xml))
      {
        ConversionData = string.Empty;
        return;
      }

      var doc = new XmlDocument();
      doc.LoadXml(xml);
      LoadSerialization(doc.DocumentElement);
    }

    public void LoadSerialization(XmlNode rootNode)
    {
      ConversionData = string.Empty;

      if (rootNode == null)
        return;

      // Properties whose elements are absent are not reset, and ForAutoloader text that fails to
      // parse leaves the flag unchanged.
      foreach (XmlNode xmlNode in rootNode.ChildNodes)
      {
        if (xmlNode.NodeType == XmlNodeType.Element)
        {
          switch (xmlNode.Name)
          {
            case "AppVersion":
              this.ApplicationVersion = xmlNode.InnerText;
              break;
            case "AppCustomVersion":
              this.ApplicationCustomVersion = xmlNode.InnerText;
              break;
            case "ForAutoloader":
              bool boolVal;
              if (bool.TryParse(xmlNode.InnerText, out boolVal))
                this.ForAutoloader = boolVal;
              break;
            default:
              // For example, an unknown <Extra>1</Extra> child is appended here as that exact
              // markup and later reinserted by GetSerialization.
              ConversionData += xmlNode.OuterXml;
              break;
          }
        }
      }
    }

    public string VersioningName
    {
      get { return SerializationName; }
    }

    public int VersioningNumber
    {
      get { return SerializationVersion; }
    }

    public string ConversionData { get; private set; }

    public string GetVersionedSerialization()
    {
      // Asks ApplicationVersioning.CheckForVersionOverride for a target version keyed by this
      // serialization name.
      return GetVersionedSerialization(ApplicationVersioning.CheckForVersionOverride(SerializationName));
    }

    /// <summary>
    /// Conversion runs before serializing and is reverted afterwards, so the object is back in its
    /// normal state once the string is produced.
    /// </summary>
    public string GetVersionedSerialization(int? targetVersion)
    {
      ConvertToPreviousVersion(targetVersion);
      string s = GetSerialization();
      RevertFromPreviousConversion(targetVersion);

      return s;
    }

    public void ConvertToPreviousVersion(int? previousVersion)
    {
      // This API is strictly for backwards compatibility during a rollback
    }

    public void RevertFromPreviousConversion(int? previousVersion)
    {
      // This function does nothing because no conversion happened
      // during the generation of the serialization
    }
  }
}

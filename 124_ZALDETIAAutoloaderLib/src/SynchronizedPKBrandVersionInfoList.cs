/*
 * Serializes a list of release entries, each with a configurator type, version, brand ID,
 * transformation flag and release date, to and from XML. The list wraps raw entry fragments in a
 * SynchronizedPKBrandVersionInfoList element. Loading picks only root children with the entry
 * element name and hands each one to the entry's node loader. Numbers, the flag and the date are
 * written and read with the invariant culture, so the text does not depend on machine settings.
 */
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System;

namespace ZALDETIA.AutoloaderLib
{
  public class SynchronizedPKBrandVersionInfoList : List<SynchronizedPKBrandVersionInfoEntry>
  {
    public string GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;

      System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(sb, settings);

      writer.WriteStartElement("SynchronizedPKBrandVersionInfoList");
      foreach (SynchronizedPKBrandVersionInfoEntry entry in this)
      {
        writer.WriteRaw(entry.GetSerialization());
      }

      writer.WriteEndElement();

      writer.Flush();
      writer.Close();

      return sb.ToString();
    }


    public void LoadSerialization(string sXML)
    {
      XmlDocument doc = new XmlDocument();
      doc.LoadXml(sXML);

      // Only children named SynchronizedPKBrandVersionInfoEntry are read, so other elements under
      // the root are ignored; loaded entries are appended to existing items.
      foreach (XmlNode node in doc.DocumentElement.SelectNodes("SynchronizedPKBrandVersionInfoEntry"))
      {
        SynchronizedPKBrandVersionInfoEntry entry = new SynchronizedPKBrandVersionInfoEntry();
        entry.LoadSerialization(node);
        base.Add(entry);
      }
    }
  }

  public class SynchronizedPKBrandVersionInfoEntry
  {
    public int ConfiguratorType { get; set; }
    public int PKVersion { get; set; }
    public int BrandID { get; set; }
    public bool IsTransformationRelease { get; set; }
    public DateTime DateReleased { get; set; }

    public string GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;

      System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(sb, settings);

      writer.WriteStartElement("SynchronizedPKBrandVersionInfoEntry");
      writer.WriteStartElement("ConfiguratorType");
      writer.WriteString(this.ConfiguratorType.ToString(System.Globalization.CultureInfo.InvariantCulture));
      writer.WriteEndElement();

      writer.WriteStartElement("PKVersion");
      writer.WriteString(this.PKVersion.ToString(System.Globalization.CultureInfo.InvariantCulture));
      writer.WriteEndElement();

      writer.WriteStartElement("BrandID");
      writer.WriteString(this.BrandID.ToString(System.Globalization.CultureInfo.InvariantCulture));
      writer.WriteEndElement();

      writer.WriteStartElement("IsTransformationRelease");
      writer.WriteString(this.IsTransformationRelease.ToString(System.Globalization.CultureInfo.InvariantCulture));
      writer.WriteEndElement();

      writer.WriteStartElement("DateReleased");
      // The invariant format is month/day/year with whole seconds, so milliseconds and the
      // DateTime kind are not kept, and the value loads back with an unspecified kind.
      writer.WriteString(this.DateReleased.ToString(System.Globalization.CultureInfo.InvariantCulture));
      writer.WriteEndElement();

      writer.WriteEndElement();

      writer.Flush();
      writer.Close();

      return sb.ToString();
    }

    public void LoadSerialization(System.Xml.XmlNode node)
    {
      // Text that fails to parse yields 0 or false instead of an error. A missing element still
      // throws, because SelectSingleNode returns null.
      Int32 temp = 0;
      Int32.TryParse(node.SelectSingleNode("ConfiguratorType").InnerText, out temp);
      this.ConfiguratorType = temp;

      temp = 0;
      Int32.TryParse(node.SelectSingleNode("PKVersion").InnerText, out temp);
      this.PKVersion = temp;

      temp = 0;
      Int32.TryParse(node.SelectSingleNode("BrandID").InnerText, out temp);
      this.BrandID = temp;

      Boolean boolval = false;
      Boolean.TryParse(node.SelectSingleNode("IsTransformationRelease").InnerText, out boolval);
      this.IsTransformationRelease = boolval;
            
      DateTime dateval;
      // If the date text does not parse, TryParse sets dateval to DateTime.MinValue.
      DateTime.TryParse(node.SelectSingleNode("DateReleased").InnerText, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out dateval);
      this.DateReleased = dateval;
    }
  }
}

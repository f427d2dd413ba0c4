/*
 * Holds four integer fields describing a dependency and converts them to and from small XML
 * fragments, with each value written as a child element's text under a PKDependency element.
 * PKDependencyList wraps the fragments of all its entries in a PKDependencyList element. Its
 * LoadSerialization rebuilds entries by handing each child node of the root to
 * PKDependency.LoadSerialization(XmlNode), and the string overload on PKDependency parses a whole
 * document and delegates to that same node overload.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
  public class PKDependency
  {
    public int ConfiguratorType { get; set; }
    public int PKVersion { get; set; }
    public int BrandID { get; set; }
    public int PKDependentOn { get; set; }

    public string GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      // The declaration is omitted so the fragment can be inserted verbatim into the list's
      // output.
      settings.OmitXmlDeclaration = true;

      System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(sb, settings);

      writer.WriteStartElement("PKDependency");

      writer.WriteStartElement("ConfiguratorType");
      writer.WriteString(ConfiguratorType.ToString());
      writer.WriteEndElement();

      writer.WriteStartElement("PKVersion");
      writer.WriteString(PKVersion.ToString());
      writer.WriteEndElement();

      writer.WriteStartElement("BrandID");
      writer.WriteString(BrandID.ToString());
      writer.WriteEndElement();

      writer.WriteStartElement("PKDependentOn");
      writer.WriteString(PKDependentOn.ToString());
      writer.WriteEndElement();

      writer.WriteEndElement();
      writer.Flush();
      writer.Close();

      return sb.ToString();
    }


    public void LoadSerialization(string serialization)
    {
      // Null or empty input leaves all four properties at their current values.
      if (String.IsNullOrEmpty(serialization))
        return;

      System.Xml.XmlDocument xmldoc = new System.Xml.XmlDocument();
      xmldoc.LoadXml(serialization);
      System.Xml.XmlElement root = xmldoc.DocumentElement;

      LoadSerialization(root);
    }

    public void LoadSerialization(System.Xml.XmlNode Root)
    {
      System.Xml.XmlNode Node = null;

      // Each child must be present and hold an integer. A missing element makes Node null and the
      // InnerText access throws, and text such as "abc" makes Convert.ToInt32 throw.
      Node = Root.SelectSingleNode("ConfiguratorType");
      this.ConfiguratorType = Convert.ToInt32(Node.InnerText);

      Node = Root.SelectSingleNode("PKVersion");
      this.PKVersion = Convert.ToInt32(Node.InnerText);

      Node = Root.SelectSingleNode("BrandID");
      this.BrandID = Convert.ToInt32(Node.InnerText);

      Node = Root.SelectSingleNode("PKDependentOn");
      this.PKDependentOn = Convert.ToInt32(Node.InnerText);
    }
  }

  public class PKDependencyList : List<PKDependency>
  {
    public string GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;

      System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(sb, settings);

      writer.WriteStartElement("PKDependencyList");
      foreach (PKDependency entry in this)
      {
        // WriteRaw copies the entry's XML without escaping; an empty list yields just an empty
        // PKDependencyList element.
        writer.WriteRaw(entry.GetSerialization());
      }
      
      writer.WriteEndElement();
      writer.Flush();
      writer.Close();

      return sb.ToString();
    }


    public void LoadSerialization(string sXML)
    {
      if (String.IsNullOrEmpty(sXML))
        return;

      XmlDocument doc = new XmlDocument();
      doc.LoadXml(sXML);

      // Every child node of the root becomes an entry, and entries are appended to whatever the
      // list already holds, so loading twice doubles it.
      foreach (XmlNode node in doc.DocumentElement.ChildNodes)
      {
        PKDependency entry = new PKDependency();
        entry.LoadSerialization(node);
        base.Add(entry);
      }
    }
  }
}

/*
 * Describes one incremental update by ID, version, chunk count, total size and a Base64 flag, and
 * converts it to and from an IncrementalUpdate XML fragment whose child elements hold the values
 * as text. The string overload of LoadSerialization parses a document and delegates to the node
 * overload.
 */
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
  public class SqlToAccessIncrementalUpdate
  {
    public int UpdateID = 0;
    public int Version = 0;
    public int ChunkCount = 0;
    public int TotalSize = 0;
    public string ZippedFileLocation;
    public string FileLocation;
    public bool Base64 = false;
    /// <summary>
    /// Only UpdateID, ChunkCount, TotalSize, Version and Base64 are written; ZippedFileLocation and
    /// FileLocation are not part of the XML.
    /// </summary>
    public string GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;

      System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(sb, settings);

      writer.WriteStartElement("IncrementalUpdate");

      writer.WriteStartElement("UpdateID");
      writer.WriteString(this.UpdateID.ToString());
      writer.WriteEndElement();

      writer.WriteStartElement("ChunkCount");
      writer.WriteString(this.ChunkCount.ToString());
      writer.WriteEndElement();

      writer.WriteStartElement("TotalSize");
      writer.WriteString(this.TotalSize.ToString());
      writer.WriteEndElement();

      writer.WriteStartElement("Version");
      writer.WriteString(this.Version.ToString());
      writer.WriteEndElement();

      writer.WriteStartElement("Base64");
      writer.WriteString(this.Base64.ToString());
      writer.WriteEndElement();

      writer.WriteEndElement();
      writer.Flush();
      writer.Close();

      return sb.ToString();
    }

    public void LoadSerialization(string serialization)
    {
      // There is no empty-string guard here, so the input goes straight to the XML parser.
      System.Xml.XmlDocument xmldoc = new System.Xml.XmlDocument();
      xmldoc.LoadXml(serialization);
      System.Xml.XmlElement root = xmldoc.DocumentElement;

      LoadSerialization(root);
    }

    public void LoadSerialization(System.Xml.XmlNode node)
    {
      System.Xml.XmlNode Node = null;

      Node = node.SelectSingleNode("UpdateID");
      this.UpdateID = int.Parse(Node.InnerText);

      Node = node.SelectSingleNode("ChunkCount");
      this.ChunkCount = int.Parse(Node.InnerText);

      Node = node.SelectSingleNode("TotalSize");
      this.TotalSize = int.Parse(Node.InnerText);

      Node = node.SelectSingleNode("Version");
      this.Version = int.Parse(Node.InnerText);

      // Base64 was written by bool.ToString as True or False, which bool.Parse accepts. Any
      // missing element or non-numeric text makes these parses throw.
      Node = node.SelectSingleNode("Base64");
      this.Base64 = bool.Parse(Node.InnerText);
    }
  }
}

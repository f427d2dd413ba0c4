/*
 * Collects incremental updates and serializes them by wrapping each entry's fragment, inserted
 * raw, in an IncrementalUpdateList element.
 */
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
  public class SqlToAccessIncrementalUpdateList : List<SqlToAccessIncrementalUpdate>
  {
    public string GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;

      System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(sb, settings);

      writer.WriteStartElement("IncrementalUpdateList");
      // An empty list yields just the empty wrapper element.
      foreach (SqlToAccessIncrementalUpdate update in this)
      {
        writer.WriteRaw(update.GetSerialization());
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

      // Every child of the root is parsed as an update and appended, so existing items are kept
      // and the list is not cleared first.
      foreach (XmlNode node in doc.DocumentElement.ChildNodes)
      {
        SqlToAccessIncrementalUpdate update = new SqlToAccessIncrementalUpdate();
        update.LoadSerialization(node);
        base.Add(update);
      }
    }
  }
}

/*
 * Keeps a list of purge folders, turns it into XML and builds it back from that XML. The XML is a
 * PurgeFolderList element wrapping a Children element that holds each folder's own element. Both
 * write paths produce that same shape: the string form owns and closes its writer, while the
 * internal form writes into a writer supplied by the caller.
 */
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.Autoloader
{
	public class PurgeFolderList : List<PurgeFolder>
	{
		public PurgeFolderList()
		{ }

		#region Serialization
		public string GetSerialization()
		{
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			// Auto conformance together with the omitted declaration yields a bare fragment that
			// starts at PurgeFolderList.
			settings.ConformanceLevel = ConformanceLevel.Auto;
			StringBuilder result = new StringBuilder();
			XmlWriter writer = XmlWriter.Create(result, settings);
			writer.WriteStartElement("PurgeFolderList");
			writer.WriteStartElement("Children");
			foreach (PurgeFolder child in this)
				child.GetSerialization(writer);
			writer.WriteEndElement();
			writer.WriteEndElement();
			// Flushing and closing before reading the builder ensures all buffered output has
			// reached the string.
			writer.Flush();
			writer.Close();
			return result.ToString();
		}

		internal void GetSerialization(XmlWriter writer)
		{
			writer.WriteStartElement("PurgeFolderList");
			writer.WriteStartElement("Children");
			foreach (PurgeFolder child in this)
				child.GetSerialization(writer);
			writer.WriteEndElement();
			writer.WriteEndElement();
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
			LoadSerialization(doc.DocumentElement);
		}

		/// <summary>
		/// Each child node under Children becomes a new folder appended after the current contents;
		/// existing entries are not cleared first, so loading the same XML twice doubles the list.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
			foreach (XmlNode childnode in node.SelectSingleNode("Children").ChildNodes)
			{
				PurgeFolder child = new PurgeFolder();
				child.LoadSerialization(childnode);
				this.Add(child);
			}
		}
		#endregion
	}

}

/*
 * Holds one file entry (relative path, hash, optional timestamp) and converts lists of entries to
 * and from XML. Writing produces an AutoloaderFiles element with one AutoloaderFile element per
 * entry, carrying the fields as attributes; reading takes every element child of the list node and
 * fills an entry from its attributes. Both sides use the same time pattern in invariant culture,
 * in UTC.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
	public class AutoloaderFile
	{
		public string FileRelativePath;
		public string HashValue;
		public DateTime? TimeStamp;

		//Constructors
		public AutoloaderFile()
		{
			this.FileRelativePath = string.Empty;
			this.HashValue = string.Empty;
			this.TimeStamp = null;
		}

		public AutoloaderFile(string FileRelativePath, string HashValue, DateTime TimeStamp) : this()
		{
			this.FileRelativePath = FileRelativePath;
			this.HashValue = HashValue;
			this.TimeStamp = TimeStamp;
		}

		public AutoloaderFile(XmlNode Node) : this()
		{
			// Unknown attributes are ignored, and any that are absent keep the defaults: empty
			// strings and a null timestamp.
			foreach (XmlAttribute attrib in Node.Attributes)
			{
				string strValue = attrib.Value;
				switch (attrib.Name)
				{
					case "path":
						this.FileRelativePath = strValue;
						break;
					case "hash":
						this.HashValue = strValue;
						break;
					case "time":
						// The pattern has no fraction, so times read back are whole seconds.
						this.TimeStamp = DateTime.ParseExact(strValue, "yyyy-MM-dd HH:mm:ssZ", CultureInfo.InvariantCulture).ToUniversalTime();
						break;
				}
			}
		}

		/// <summary>
		/// Serializes the AutoloaderFiles
		/// </summary>
		public static void GetSerialization(List<AutoloaderFile> AutoloaderFiles, XmlWriter Writer)
		{
			Writer.WriteStartElement("AutoloaderFiles");
			foreach (AutoloaderFile af in AutoloaderFiles)
			{
				af.GetSerialization(Writer);
			}
			Writer.WriteEndElement();
		}

		/// <summary>
		/// Serializes the AutoloaderFile into XML attributes
		/// </summary>
		public void GetSerialization(XmlWriter Writer)
		{
			Writer.WriteStartElement("AutoloaderFile");
			Writer.WriteAttributeString("path", this.FileRelativePath);
			Writer.WriteAttributeString("hash", this.HashValue);
			// A null timestamp writes no time attribute, which reading turns back into null.
			if (this.TimeStamp != null)
			{
				Writer.WriteAttributeString("time", ((DateTime)this.TimeStamp).ToUniversalTime().ToString("yyyy-MM-dd HH:mm:ssZ", CultureInfo.InvariantCulture));
			}
			Writer.WriteEndElement();
		}

		/// <summary>
		/// Creates a new Autoloader File List object based on the serialization given
		/// </summary>
		public static List<AutoloaderFile> LoadListSerialization(string Serialization)
		{
			XmlDocument doc = new XmlDocument();
			// Throws on malformed XML; the root element is taken as the list node.
			doc.LoadXml(Serialization);
			return AutoloaderFile.LoadListSerialization(doc.DocumentElement);
		}

		/// <summary>
		/// Creates a new Autoloader File List object based on the serialization given
		/// </summary>
		public static List<AutoloaderFile> LoadListSerialization(XmlNode ListNode)
		{
			List<AutoloaderFile> ret = new List<AutoloaderFile>();
			foreach (XmlNode n in ListNode.ChildNodes)
			{
				// Skips whitespace, comments and other non-element nodes; element names are not
				// checked.
				if (n.NodeType == XmlNodeType.Element)
				{
					ret.Add(new AutoloaderFile(n));
				}
			}
			return ret;
		}
	}
}

/*
 * Holds one purge folder entry, a numeric folder type and a path, and writes or reads it as a
 * PurgeFolder XML element with one child element per property.
 */
using System;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.Autoloader
{
	public class PurgeFolder
	{

		#region Constructors
		public  PurgeFolder():this(0,string.Empty)
		{
		}
		public PurgeFolder(int ID, string Name)
		{
			FolderTypeID = ID;
			FolderPath = Name;
		}
		#endregion



		public int FolderTypeID { get; set;}
		public string FolderPath { get; set;}

		#region Serialization
		internal void GetSerialization(XmlWriter writer)
		{
			writer.WriteStartElement("PurgeFolder");

			writer.WriteStartElement("FolderTypeID");
			// Invariant culture writes the number in the same digits whatever the machine's
			// locale, so LoadSerialization can parse it back with the same culture.
			writer.WriteString(FolderTypeID.ToString(CultureInfo.InvariantCulture));
			writer.WriteEndElement();

			writer.WriteStartElement("FolderPath");
			writer.WriteString(FolderPath.ToString(CultureInfo.InvariantCulture));
			writer.WriteEndElement();

			writer.WriteEndElement();
		}

		/// <summary>
		/// A missing child element leaves the current value untouched, so a node without FolderPath
		/// keeps the empty path set by the default constructor.
		/// </summary>
		internal void LoadSerialization(XmlNode node)
		{
			XmlNode child;
			child = node.SelectSingleNode("FolderTypeID");
			if (child!=null)
				FolderTypeID = Convert.ToInt32(child.InnerText,CultureInfo.InvariantCulture);
			child = node.SelectSingleNode("FolderPath");
			if (child!=null)
				FolderPath = child.InnerText;
		}

		#endregion

	}
}

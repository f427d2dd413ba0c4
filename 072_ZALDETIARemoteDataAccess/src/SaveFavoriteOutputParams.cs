/*
 * Returns the ID of a saved favorite, writing it to an XML element named by SerializationName and
 * reading it back. The string overload of LoadSerialization parses the text and passes the root
 * element to the node overload.
 */
using System;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using System.Text;

namespace ZALDETIA.RemoteDataAccess
{
	public class SaveFavoriteOutputParams
	{
		#region Constructor

		/// <summary>
		/// FavoriteID is 0 until set, and stays 0 after loading XML that has no FavoriteID element.
		/// </summary>
		public SaveFavoriteOutputParams()
		{
			this.FavoriteID = 0;
		}

		#endregion Constructor

		#region Public Properties

		public int FavoriteID { get; set; }
		
		#endregion Public Properties

		#region Serialization Methods

		public const string SerializationName = "SaveFavoriteOutputParams";
		public const int SerializationVersion = 1;

		public string GetSerialization()
		{
			var settings = XmlSettingHelper.GetSettings();
			var serialization = new StringBuilder();

			using (XmlWriter output = XmlWriter.Create(serialization, settings))
			{
				CultureInfo culture = CultureInfo.InvariantCulture;

				output.WriteStartElement(SerializationName);

				output.WriteStartElement("FavoriteID");
				output.WriteString(this.FavoriteID.ToString());
				output.WriteEndElement();

				output.WriteEndElement();
			}
			return serialization.ToString();
		}

		public void LoadSerialization(string xml)
		{
			// Null or empty text returns at once, and malformed XML makes LoadXml throw
			// XmlException.
			if (string.IsNullOrEmpty(xml)) return;

			var document = new XmlDocument();
			document.LoadXml(xml);
			this.LoadSerialization(document.DocumentElement);
		}

		public void LoadSerialization(XmlNode rootNode)
		{
			if (rootNode == null) return;

			CultureInfo culture = CultureInfo.InvariantCulture;

			foreach (XmlNode node in rootNode.ChildNodes)
			{
				if (node.NodeType != XmlNodeType.Element) continue;

				switch (node.Name)
				{
					case "FavoriteID":
						// Convert.ToInt32 throws FormatException on non-numeric text and
						// OverflowException beyond the int range.
						FavoriteID = Convert.ToInt32(node.InnerText);
						break;

				}
			}
		}

		#endregion Serialization Methods
	}
}

/*
 * Carries the user and favorite identifiers for a delete request and turns them into XML and back.
 * GetSerialization writes a root element named by SerializationName with UserID and FavoriteID
 * children. The string overload of LoadSerialization parses the text and passes the root element
 * to the node overload, which fills properties from matching child elements.
 */
using System;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using System.Text;

namespace ZALDETIA.RemoteDataAccess
{
	public class DeleteFavoriteInputParams
	{
		#region Constructor

		/// <summary>
		/// Guid.Empty and 0 are what a load leaves in place for any element missing from the XML.
		/// </summary>
		public DeleteFavoriteInputParams()
		{
			this.UserID = Guid.Empty;
			this.FavoriteID = 0;
		}

		#endregion Constructor

		#region Public Properties

		public Guid UserID { get; set; }

		public int FavoriteID { get; set; }

		#endregion Public Properties

		#region Serialization Methods

		public const string SerializationName = "DeleteFavoriteInputParams";
		public const int SerializationVersion = 1;

		public string GetSerialization()
		{
			var settings = XmlSettingHelper.GetSettings();
			var serialization = new StringBuilder();

			using (XmlWriter output = XmlWriter.Create(serialization, settings))
			{
				CultureInfo culture = CultureInfo.InvariantCulture;

				output.WriteStartElement(SerializationName);

				output.WriteStartElement("UserID");
				output.WriteString(this.UserID.ToString());
				output.WriteEndElement();

				output.WriteStartElement("FavoriteID");
				output.WriteString(this.FavoriteID.ToString());
				output.WriteEndElement();

				output.WriteEndElement();
			}
			return serialization.ToString();
		}

		/// <summary>
		/// Null or empty text returns with no change, while malformed XML makes LoadXml throw
		/// XmlException.
		/// </summary>
		public void LoadSerialization(string xml)
		{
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
					// new Guid throws FormatException on text that is not a GUID, which stops the
					// load with earlier elements already applied.
					case "UserID":
						UserID = new Guid(node.InnerText);
						break;

					case "FavoriteID":
						FavoriteID = Convert.ToInt32(node.InnerText);
						break;

				}
			}
		}

		#endregion Serialization Methods
	}
}

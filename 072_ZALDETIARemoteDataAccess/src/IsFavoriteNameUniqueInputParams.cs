/*
 * Carries a user ID and a proposed favorite name for a uniqueness check, converting them to an XML
 * element named by SerializationName and back. The string overload of LoadSerialization parses the
 * text and passes the root element to the node overload, which copies each matching child into its
 * property.
 */
using System;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using System.Text;

namespace ZALDETIA.RemoteDataAccess
{
	public class IsFavoriteNameUniqueInputParams
	{
		#region Constructor

		/// <summary>
		/// FavoriteName starts empty rather than null, which GetSerialization depends on.
		/// </summary>
		public IsFavoriteNameUniqueInputParams()
		{
			this.UserID = Guid.Empty;
			this.FavoriteName = string.Empty;
		}

		#endregion Constructor

		#region Public Properties

		public Guid UserID { get; set; }

		public string FavoriteName { get; set; }

		#endregion Public Properties

		#region Serialization Methods

		public const string SerializationName = "IsFavoriteNameUniqueInputParams";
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

				output.WriteStartElement("FavoriteName");
				// ToString is called on FavoriteName, so it must not be null when serializing. The
				// constructor's empty default meets that.
				output.WriteString(this.FavoriteName.ToString());
				output.WriteEndElement();

				output.WriteEndElement();
			}
			return serialization.ToString();
		}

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
					case "UserID":
						// new Guid throws FormatException on text that is not a GUID.
						UserID = new Guid(node.InnerText);
						break;

					case "FavoriteName":
						// Takes the element text as is, so an empty element gives an empty name.
						FavoriteName = node.InnerText;
						break;

				}
			}
		}

		#endregion Serialization Methods
	}
}

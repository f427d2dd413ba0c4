/*
 * Wraps the user whose favorite count is requested and converts it to an XML element named by
 * SerializationName and back. The string overload of LoadSerialization parses the text and passes
 * the root element to the node overload, which reads the UserID child.
 */
using System;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using System.Text;

namespace ZALDETIA.RemoteDataAccess
{
	public class GetUserFavoriteCountInputParams
	{
		#region Constructor

		/// <summary>
		/// Guid.Empty stays in place when the XML has no UserID element.
		/// </summary>
		public GetUserFavoriteCountInputParams()
		{
			this.UserID = Guid.Empty;
		}

		#endregion Constructor

		#region Public Properties

		public Guid UserID { get; set; }

		#endregion Public Properties
		
		#region Serialization Methods

		public const string SerializationName = "GetUserFavoriteCountInputParams";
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

				output.WriteEndElement();
			}
			return serialization.ToString();
		}

		public void LoadSerialization(string xml)
		{
			// Null or empty input returns without change, and malformed XML makes LoadXml throw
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
					case "UserID":
						// new Guid throws FormatException on text that is not a GUID.
						UserID = new Guid(node.InnerText);
						break;

				}
			}
		}

		#endregion Serialization Methods
	}
}

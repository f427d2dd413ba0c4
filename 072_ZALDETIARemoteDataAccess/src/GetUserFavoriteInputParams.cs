/*
 * Names one favorite by ID and says whether its configuration should be loaded, writing both to an
 * XML element named by SerializationName and back. The string overload of LoadSerialization parses
 * the text and hands the root element to the node overload, which fills each property from its
 * matching child.
 */
using System;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using System.Text;

namespace ZALDETIA.RemoteDataAccess
{
	public class GetUserFavoriteInputParams
	{
		#region Constructor

		/// <summary>
		/// FavoriteID starts at 0 and LoadConfiguration at true, which a load keeps for any element
		/// it does not find.
		/// </summary>
		public GetUserFavoriteInputParams()
		{
			this.FavoriteID = 0;
			this.LoadConfiguration = true;
		}

		#endregion Constructor

		#region Public Properties

		public int FavoriteID { get; set; }

		public bool LoadConfiguration { get; set; }

		#endregion Public Properties

		#region Serialization Methods

		public const string SerializationName = "GetUserFavoriteInputParams";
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

				output.WriteStartElement("LoadConfiguration");
				output.WriteString(this.LoadConfiguration.ToString());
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
					case "FavoriteID":
						// Convert.ToInt32 throws FormatException on non-numeric text, so a bad
						// FavoriteID stops the load before later elements.
						FavoriteID = Convert.ToInt32(node.InnerText);
						break;

					case "LoadConfiguration":
						// Accepts "True" or "False" in any letter case, as written by
						// bool.ToString, and throws FormatException on anything else.
						LoadConfiguration = Convert.ToBoolean(node.InnerText);
						break;

				}
			}
		}

		#endregion Serialization Methods
	}
}

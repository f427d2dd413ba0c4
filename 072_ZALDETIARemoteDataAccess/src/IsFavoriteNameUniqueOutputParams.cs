/*
 * Returns whether a favorite name is unique, writing the flag to an XML element named by
 * SerializationName and reading it back. The string overload of LoadSerialization parses the text
 * and passes the root element to the node overload.
 */
using System;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using System.Text;

namespace ZALDETIA.RemoteDataAccess
{
	public class IsFavoriteNameUniqueOutputParams
	{
		#region Constructor

		/// <summary>
		/// Starts as false, so a response with no IsFavoriteNameUnique element reads as not unique.
		/// </summary>
		public IsFavoriteNameUniqueOutputParams()
		{
			this.IsFavoriteNameUnique = false;
		}

		#endregion Constructor

		#region Public Properties

		public bool IsFavoriteNameUnique { get; set; }
		
		#endregion Public Properties

		#region Serialization Methods

		public const string SerializationName = "IsFavoriteNameUniqueOutputParams";
		public const int SerializationVersion = 1;

		public string GetSerialization()
		{
			var settings = XmlSettingHelper.GetSettings();
			var serialization = new StringBuilder();

			using (XmlWriter output = XmlWriter.Create(serialization, settings))
			{
				CultureInfo culture = CultureInfo.InvariantCulture;

				output.WriteStartElement(SerializationName);

				output.WriteStartElement("IsFavoriteNameUnique");
				// bool.ToString writes "True" or "False", which Convert.ToBoolean reads back
				// below.
				output.WriteString(this.IsFavoriteNameUnique.ToString());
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
					case "IsFavoriteNameUnique":
						// Convert.ToBoolean ignores letter case but throws FormatException on text
						// other than true or false.
						IsFavoriteNameUnique = Convert.ToBoolean (node.InnerText);
						break;

				}
			}
		}

		#endregion Serialization Methods
	}
}

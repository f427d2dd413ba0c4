/*
 * Returns a favorite count as an XML element named by SerializationName and reads it back.
 * GetSerialization always writes the FavoriteCount child. The string overload of LoadSerialization
 * parses the text and hands the root element to the node overload.
 */
using System;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using System.Text;

namespace ZALDETIA.RemoteDataAccess
{
	public class GetUserFavoriteCountOutputParams
	{
		#region Constructor

		/// <summary>
		/// The count starts at 0 and keeps that value when the XML has no FavoriteCount element.
		/// </summary>
		public GetUserFavoriteCountOutputParams()
		{
			this.FavoriteCount = 0;
		}

		#endregion Constructor

		#region Public Properties

		public int FavoriteCount { get; set; }

		#endregion Public Properties

        #region Serialization Methods

        public const string SerializationName = "GetUserFavoriteCountOutputParams";
        public const int SerializationVersion = 1;

        public string GetSerialization()
        {
            var settings = XmlSettingHelper.GetSettings();
            var serialization = new StringBuilder();

            using (XmlWriter output = XmlWriter.Create(serialization, settings))
            {
                CultureInfo culture = CultureInfo.InvariantCulture;

                output.WriteStartElement(SerializationName);

                output.WriteStartElement("FavoriteCount");
                output.WriteString(this.FavoriteCount.ToString());
                output.WriteEndElement();

                output.WriteEndElement();
            }
            return serialization.ToString();
        }

        public void LoadSerialization(string xml)
        {
            // Null or empty text returns at once, leaving the current count.
            if (string.IsNullOrEmpty(xml)) return;

            XmlDocument document = new XmlDocument();
            document.LoadXml(xml);
            LoadSerialization(document.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null) return;

            CultureInfo culture = CultureInfo.InvariantCulture;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element) continue;

                // Elements with any other name are ignored, and names are matched
                // case-sensitively.
                switch (node.Name)
                {
                    case "FavoriteCount":
                        // Convert.ToInt32 throws FormatException on non-numeric text and
                        // OverflowException past the int range, for example "3000000000". Either
                        // one ends the load.
                        FavoriteCount = Convert.ToInt32(node.InnerText);
                        break;
                }
            }
        }

        #endregion Serialization Methods
	}
}

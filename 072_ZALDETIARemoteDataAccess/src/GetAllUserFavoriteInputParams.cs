/*
 * Holds the user whose favorites are requested and a flag about loading configuration, and writes
 * both to an XML element named by SerializationName and back. The string overload of
 * LoadSerialization parses the text and hands the root element to the node overload, which copies
 * each known child element into its property.
 */
using System;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using System.Text;

namespace ZALDETIA.RemoteDataAccess
{
	public class GetAllUserFavoriteInputParams
	{
		public Guid UserID { get; set; }

		public bool LoadConfiguration { get; set; }

        /// <summary>
        /// LoadConfiguration starts as true, so XML with no LoadConfiguration element leaves it
        /// true after a load.
        /// </summary>
        public GetAllUserFavoriteInputParams()
        {
            this.UserID = Guid.Empty;
            this.LoadConfiguration = true;
        }

        public const string SerializationName = "GetAllUserFavoriteInputParams";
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

				output.WriteStartElement("LoadConfiguration");
				// bool.ToString writes "True" or "False", which Convert.ToBoolean reads back
				// whatever the letter case.
				output.WriteString(this.LoadConfiguration.ToString());
				output.WriteEndElement();

                output.WriteEndElement();
            }
            return serialization.ToString();
        }

        public void LoadSerialization(string xml)
        {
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

                // Names are matched case-sensitively, and elements with any other name are
                // skipped.
                switch (node.Name)
                {
                    case "UserID":
                            UserID = new Guid(node.InnerText);
                        break;

					case "LoadConfiguration":
							// Convert.ToBoolean throws FormatException on text such as "1" or
							// "yes", ending the load part way.
							LoadConfiguration = Convert.ToBoolean(node.InnerText);
						break;
                }
            }
        }
	}
}

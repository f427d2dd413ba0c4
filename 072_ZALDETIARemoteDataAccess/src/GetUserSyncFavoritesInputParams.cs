using System;
using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    //************************* Serialization Specification ************************
    ///   The XML schema for this serialization is stored in RemoteDataAccess\Serializables\xsd.
    /// 
    ///   VERSION   DESCRIPTION
    ///   1         Initial version
    ///           
    /// GetUserSyncFavoritesInputParams class provides a way to serialize and load
    /// data retrieved from database.
    /// </summary>
    public class GetUserSyncFavoritesInputParams
    {
        /// <summary>
        /// Class name for Serialization routines
        /// </summary>
        public const string SerializationName = "GetUserSyncFavoritesInputParams";

        /// <summary>
        /// Serialization version number
        /// </summary>
        public const int SerializationVersion = 1;

        #region Properties

        /// <summary>
        /// userID 
        /// </summary>
        public Guid UserID { get; set; }

        /// <summary>
        /// Use for returning the fovorites with the case where user is validated.
        /// </summary>
        public Favorites Favorites { get; set; }

        #endregion

        /// <summary>
        /// Default constructor
        /// </summary>
        public GetUserSyncFavoritesInputParams()
        {
            // Guid.Empty marks "no user set"; it serializes as the all-zero Guid text, which the
            // loader parses back to the same value.
            UserID = Guid.Empty;
            // Favorites is created here so that LoadSerialization can call
            // Favorites.LoadSerialization without a null check.
            Favorites = new Favorites();
        }

        #region Serialization

        /// <summary>
        /// This method serializes this object in XML format.
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();

            StringBuilder sb = new StringBuilder();
            using (System.Xml.XmlWriter myXmlWriter = System.Xml.XmlWriter.Create(sb, settings))
            {
                NumberFormatInfo numberFormat = CultureInfo.InvariantCulture.NumberFormat;
                //set the root element 
                myXmlWriter.WriteStartElement(SerializationName);

                myXmlWriter.WriteStartElement("UserID");
                myXmlWriter.WriteString(UserID.ToString());
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("Favorites");
                // WriteString escapes the nested Favorites XML, so it travels as text inside this
                // element rather than as child elements.
                myXmlWriter.WriteString(Favorites.GetSerialization());
                myXmlWriter.WriteEndElement();
                myXmlWriter.WriteEndElement();
            }

            return sb.ToString();
        }


        /// <summary>
        /// This method deserializes this object (it only contains primitive members).
        /// </summary>
        /// <param name="xml"></param>
        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// This method deserializes this object from an XML node
        /// (it only contains primitive members).
        /// </summary>
        /// <param name="rootNode">
        /// The node to deserialize from.
        /// </param>
        /// <remarks>
        /// Use this method when you want to deserialize only this object from the
        /// XML.  If other information is in the same XML as this object's
        /// serialization and you wish to deserialize that other information too,
        /// then use the LoadSerialization(string xml) method because it handles
        /// deserializing the other info.
        /// </remarks>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            NumberFormatInfo numberFormat = CultureInfo.InvariantCulture.NumberFormat;

            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                if (childNode.NodeType != XmlNodeType.Element)
                    continue;
                switch (childNode.Name)
                {
                    case "UserID":
                        // The Guid constructor throws FormatException on empty or malformed text,
                        // so a blank UserID element aborts the whole load.
                        UserID = new System.Guid(childNode.InnerText);
                        break;
                    case "Favorites":
                        // InnerText reverses the escaping done on write, giving back the nested
                        // XML string for Favorites to parse itself.
                        this.Favorites.LoadSerialization(childNode.InnerText);
                        break;
                }
            }
        }

        #endregion Serialization
    }
}

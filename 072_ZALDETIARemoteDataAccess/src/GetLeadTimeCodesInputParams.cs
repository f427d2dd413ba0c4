using System;
using System.Xml;
using System.Text;
using System.Globalization;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// This class defines an object used to contain input parameters
    /// to the GetLeadTimeCodes method on the IRemoteDataAccess interface
    /// </summary>
    public class GetLeadTimeCodesInputParams
    {
        #region static stuff


        #endregion

        #region private members

        #endregion

        #region constructors

        #endregion

        #region properties
        /// <summary>
        /// Gets and sets the class label name that corresponds the static attribute name.
        /// </summary>
        public const string SerializationName = "GetLeadTimeCodesInputParams";
        public const int SerializationVersion = 1;

        #endregion

        #region public methods

        /// <summary>
		/// Serializes the class to xml.
		/// </summary>
		/// <returns>Returns a string that represents the serialized class.</returns>
        public String GetSerialization()
        {
            // This request has no parameters, so it serializes to an empty string;
            // LoadSerialization returns at once on that value.
            return String.Empty;
        }

        /// <summary>
		/// Loads up the class based on the serialized xml string.
		/// </summary>
		/// <param name="xml">string that contains the serialized class </param>
        public void LoadSerialization(string xml)
        {
            if (String.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
		/// Loads up the class based on the parent node of the serialized xml.  This is particularly useful 
		/// when a class XmlNodeType is embedded in other nodes.
		/// </summary>
		/// <param name="rootNode">The XmlNode that contains the serialized class.</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    string nodeName = node.Name;
                    // No fields to read; the empty switch only keeps the shape of the other
                    // containers.
                    switch (nodeName)
                    {
                    }
                }
            }
        }

        #endregion
    }

    /// <summary>
    /// This class defines an object used to contain output parameters
    /// from the GetLeadTimeCodes method on the IRemoteDataAccess interface
    /// </summary>
    public class GetLeadTimeCodesOutputParams
    {
        #region static stuff


        #endregion

        #region private members

        #endregion

        #region constructors

        #endregion

        #region properties
        /// <summary>
        /// Gets and sets the class label name that corresponds the static attribute name.
        /// </summary>
        public const string SerializationName = "GetLeadTimeCodesOutputParams";
        public const int SerializationVersion = 1;

        public string CompressedLeadTimeCodeListXml { get; set; }
        #endregion

        #region public methods

        /// <summary>
		/// Serializes the class to xml.
		/// </summary>
		/// <returns>Returns a string that represents the serialized class.</returns>
        public String GetSerialization()
        {
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            StringBuilder builder = new StringBuilder();

            using (XmlWriter writer = System.Xml.XmlWriter.Create(builder, settings))
            {
                IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

                writer.WriteStartElement(SerializationName);

                // Null and empty are both omitted, so after a round trip an empty string comes
                // back as null.
                if (!String.IsNullOrEmpty(CompressedLeadTimeCodeListXml))
                {
                    writer.WriteStartElement("CompressedLeadTimeCodeListXml");
                    writer.WriteString(CompressedLeadTimeCodeListXml);
                    writer.WriteEndElement();
                }

                writer.WriteEndElement();
            }

            return builder.ToString();
        }

        /// <summary>
		/// Loads up the class based on the serialized xml string.
		/// </summary>
		/// <param name="xml">string that contains the serialized class </param>
        public void LoadSerialization(string xml)
        {
            if (String.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
		/// Loads up the class based on the parent node of the serialized xml.  This is particularly useful 
		/// when a class XmlNodeType is embedded in other nodes.
		/// </summary>
		/// <param name="rootNode">The XmlNode that contains the serialized class.</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    string nodeName = node.Name;
                    switch (nodeName)
                    {
                        case "CompressedLeadTimeCodeListXml":
                            // InnerText returns the unescaped text, so markup written by
                            // WriteString is restored as the original string.
                            CompressedLeadTimeCodeListXml = node.InnerText;
                            break;
                    }
                }
            }
        }

        #endregion
    }
}

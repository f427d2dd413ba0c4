using System;
using System.Xml;
using System.Text;
using System.Globalization;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// This class defines an object used to contain input parameters
    /// to the GetUpdatePKResultsForQuote method on the IRemoteDataAccess interface
    /// </summary>
    public class GetUpdatePKResultsForQuoteInputParams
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
        public const string SerializationName = "GetUpdatePKResultsForQuoteInputParams";
        public const int SerializationVersion = 1;

        public Guid QuoteID { get; set; }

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

                writer.WriteStartElement("QuoteID");
                writer.WriteString(this.QuoteID.ToString());
                writer.WriteEndElement();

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

            // TryParse writes Guid.Empty on failure, so the property is assigned only on success
            // and a bad value leaves the existing QuoteID.
            Guid quoteID = Guid.Empty;
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    string nodeName = node.Name;
                    switch (nodeName)
                    {
                        case "QuoteID":
                            if (Guid.TryParse(node.InnerText, out quoteID))
                                this.QuoteID = quoteID;
                            break;
                    }
                }
            }
        }

        #endregion
    }

    /// <summary>
    /// This class defines an object used to contain output parameters
    /// from the GetUpdatePKResultsForQuote method on the IRemoteDataAccess interface
    /// </summary>
    public class GetUpdatePKResultsForQuoteOutputParams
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
        public const string SerializationName = "GetUpdatePKResultsForQuoteOutputParams";
        public const int SerializationVersion = 1;

        public string CompressedUpdatePKResultsDataXml { get; set; }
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
                // Null and empty are both omitted, so an empty string round-trips as null.
                if (!String.IsNullOrEmpty(CompressedUpdatePKResultsDataXml))
                {
                    writer.WriteStartElement("CompressedUpdatePKResultsDataXml");
                    writer.WriteString(CompressedUpdatePKResultsDataXml);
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
                        case "CompressedUpdatePKResultsDataXml":
                            this.CompressedUpdatePKResultsDataXml = node.InnerText;
                            break;
                    }
                }
            }
        }

        #endregion
    }

}

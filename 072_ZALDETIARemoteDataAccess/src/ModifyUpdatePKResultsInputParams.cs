using System;
using System.Xml;
using System.Text;
using System.Globalization;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// This class defines an object used to contain input parameters
    /// to the ModifyUpdatePKResults method on the IRemoteDataAccess interface
    /// </summary>
    public class ModifyUpdatePKResultsInputParams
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
        public const string SerializationName = "ModifyUpdatePKResultsInputParams";
        public const int SerializationVersion = 1;

        public Guid LineItemMasterID { get; set; }
        public bool MarkAsViewed { get; set; }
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

                writer.WriteStartElement("LineItemMasterID");
                writer.WriteString(this.LineItemMasterID.ToString());
                writer.WriteEndElement();

                // The element is named HasBeenViewed although the property is MarkAsViewed; the
                // loader reads the same name.
                writer.WriteStartElement("HasBeenViewed");
                // bool.ToString gives "True" or "False", which bool.TryParse in the loader accepts
                // case-insensitively.
                writer.WriteString(this.MarkAsViewed.ToString());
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

            // Each field is assigned only when its text parses, so a missing or malformed element
            // keeps the current value instead of resetting it.
            Guid updatePKId = Guid.Empty;
            bool hasBeenViewed = false;
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    string nodeName = node.Name;
                    switch (nodeName)
                    {
                        case "LineItemMasterID":
                            if (Guid.TryParse(node.InnerText, out updatePKId))
                                this.LineItemMasterID = updatePKId;
                            break;
                        case "HasBeenViewed":
                            if (bool.TryParse(node.InnerText, out hasBeenViewed))
                                MarkAsViewed = hasBeenViewed;
                            break;
                    }
                }
            }
        }

        #endregion
    }

    /// <summary>
    /// This class defines an object used to contain output parameters
    /// from the ModifyUpdatePKResults method on the IRemoteDataAccess interface
    /// </summary>
    public class ModifyUpdatePKResultsOutputParams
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
        public const string SerializationName = "ModifyUpdatePKResultsOutputParams";
        public const int SerializationVersion = 1;


        #endregion

        #region public methods

        /// <summary>
		/// Serializes the class to xml.
		/// </summary>
		/// <returns>Returns a string that represents the serialized class.</returns>
        public String GetSerialization()
        {
            // This response carries no data, so it serializes to an empty string, which
            // LoadSerialization skips.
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
                    switch (nodeName)
                    {
                    }
                }
            }
        }

        #endregion
    }

}

using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// Request parameters that carry a single integer TemplateID, serialized as XML with a version
    /// attribute.
    /// </summary>
    public class GetTemplateByIDInputParams
    {
        /// <summary>
        /// Class name for Serialization routines
        /// </summary>
        public const string SerializationName = "GetTemplateByIDInputParams";

        /// <summary>
        /// Serialization version number
        /// </summary>
        public const int SerializationVersion = 1;

        #region Properties

        /// <summary>
        /// DocumentTemplateInfo_ID
        /// </summary>
        public int TemplateID { get; set; }

        #endregion


        /// <summary>
        /// Class constructor
        /// </summary>
        public GetTemplateByIDInputParams()
        {}

        /// <summary>
        /// Constructor to initialize class with properties
        /// </summary>
        public GetTemplateByIDInputParams(int templateID)
        {
            this.TemplateID = templateID;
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
                myXmlWriter.WriteStartElement(SerializationName);
                //set the root element 
                myXmlWriter.WriteAttributeString("version", SerializationVersion.ToString());

                myXmlWriter.WriteStartElement("TemplateID");
                // Written with the current culture; Convert.ToInt32 reads it back with the current
                // culture as well.
                myXmlWriter.WriteString(this.TemplateID.ToString());
                myXmlWriter.WriteEndElement();
                myXmlWriter.WriteEndElement();

                myXmlWriter.Flush();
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
                if (childNode.Name == "TemplateID")
                {
                    // Empty or non-numeric text throws FormatException, and a value outside the
                    // Int32 range throws OverflowException.
                    this.TemplateID = Convert.ToInt32(childNode.InnerText);
                }
            }
        }

        #endregion Serialization
    }
}

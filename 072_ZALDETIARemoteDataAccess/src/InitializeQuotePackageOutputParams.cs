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
    /// InitializeQuotePackageOutputParams class provides a way to serialize and load
    /// data retrieved from database.
    /// </summary>
    public class InitializeQuotePackageOutputParams
    {
        /// <summary>
        /// Class name for Serialization routines
        /// </summary>
        public const string SerializationName = "InitializeQuotePackageOutputParams";

        /// <summary>
        /// Serialization version number
        /// </summary>
        public const int SerializationVersion = 1;


        #region Properties

        /// <summary>
        /// THe amount of keys in the return values
        /// </summary>
        public int KeyCount { get; set; }

        /// <summary>
        /// Used for loading the XML input because it could be large
        /// </summary>
        private string KeyXML { get; set; }

        /// <summary>
        /// The service generated some new keys on some operation so we need to refresh the
        /// client's keys as well. If this is not null, this should be reset in the quote and other objects.
        /// </summary>
        public Guid[] Keys { get; set; }

        /// <summary>
        /// Used for setting errors if there were any when initializing the quote
        /// </summary>
        public string ErrorXML { get; set; }


        #endregion

        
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

                // KeyCount and KeyXML are written only for a non-null Keys array.
                if (this.Keys != null)
                {
                    myXmlWriter.WriteStartElement("KeyCount");
                    myXmlWriter.WriteString(this.Keys.Length.ToString(numberFormat));
                    myXmlWriter.WriteEndElement();
                    myXmlWriter.WriteStartElement("KeyXML");
                    foreach (Guid g in this.Keys)
                    {
                        myXmlWriter.WriteStartElement("Key");
                        myXmlWriter.WriteString(g.ToString());
                        myXmlWriter.WriteEndElement();
                    }
                    myXmlWriter.WriteEndElement();
                }
                myXmlWriter.WriteStartElement("ErrorXML");
                myXmlWriter.WriteString(this.ErrorXML);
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
                    case "KeyCount":
                        int count = 0;
                        // A negative or non-numeric KeyCount is ignored and Keys stays as it was.
                        if (!int.TryParse(childNode.InnerText, out count) || count < 0)
                            continue;
                        XmlNode keysNode = rootNode["KeyXML"];
                        // The count is capped at the number of KeyXML children, e.g. KeyCount 4
                        // with 2 Key nodes gives a 2-element array.
                        int availableKeys = keysNode != null ? keysNode.ChildNodes.Count : 0;
                        if (count > availableKeys)
                            count = availableKeys;
                        this.KeyCount = count;
                        this.Keys = new Guid[count];
                        // KeyXML may come before KeyCount; in that case its stored XML is loaded
                        // as soon as the array exists.
                        if (!string.IsNullOrEmpty(this.KeyXML))
                        {
                            this.LoadKeyXML();
                        }
                        break;
                    case "KeyXML":
                        this.KeyXML = childNode.OuterXml;
                        // Without a count there is no array yet, so the XML is only stored and is
                        // loaded later by the KeyCount case.
                        if (this.Keys == null)
                            continue;
                        this.LoadKeyXML();
                        break;
                    case "ErrorXML":
                        this.ErrorXML = childNode.InnerText;
                        break;
                }
            }
        }

        /// <summary>
        /// Copies Key Guids in document order into Keys, stopping at the array length or KeyCount.
        /// </summary>
        private void LoadKeyXML()
        {
            XmlDocument xDoc = new XmlDocument();
            // The stored OuterXml keeps the KeyXML wrapper element, so the Key siblings form
            // one document.
            xDoc.LoadXml(this.KeyXML);
            int index = 0;
            foreach (XmlNode childNode in xDoc.DocumentElement)
            {
                if (index >= this.Keys.Length)
                    break;
                // Any child node, not only a Key element, is parsed here and must hold a valid
                // Guid.
                this.Keys[index] = new System.Guid(childNode.InnerText);
                index++;
                if (index >= this.KeyCount)
                    break;
            }
        }

        #endregion Serialization
    }
}

using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon
{
    /// <summary>
    /// This class is used by the CFV extension toolkit.  It stores the input params when executing
    /// the web service method to get discounts.
    /// </summary>
    public class GetDiscountsInputParams
    {
        public const string SerializationName = "GetDiscountsInputParams";

        /// <summary>
        /// Constructor
        /// </summary>
        public GetDiscountsInputParams() { }
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="serialization">The xml params string.</param>
        public GetDiscountsInputParams(string serialization)
        {
            this.LoadSerialization(serialization);
        }
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="clientID">The users ID.</param>
        /// <param name="pkVendorID">The PK VendorID</param>
        public GetDiscountsInputParams(Guid clientID, int pkVendorID)
        {
            this.ClientID = clientID;
            this.PKVendorID = pkVendorID;
        }
        
        /// <summary>
        /// Gets or sets the clientID.
        /// </summary>
        public Guid ClientID { get; set; }
        /// <summary>
        /// Gets or sets the PKVendorID
        /// </summary>
        public int PKVendorID { get; set; }

        /// <summary>
        /// Serializes the object.
        /// </summary>
        /// <returns>The serialization of the object.</returns>
        public string GetSerialization()
        {
            StringBuilder builder = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            using (XmlWriter writer = XmlWriter.Create(builder, settings))
            {
                writer.WriteStartElement(SerializationName);
                writer.WriteStartElement("ClientID");
                writer.WriteString(this.ClientID.ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("PKVendorID");
                writer.WriteString(this.PKVendorID.ToString());
                writer.WriteEndElement();
                writer.WriteEndElement();
                writer.Flush();
                writer.Close();
            }
            return builder.ToString();
        }

        /// <summary>
        /// Deserializes the object.
        /// </summary>
        /// <param name="xml">The xml we're deserializing.</param>
        public void LoadSerialization(string xml)
        {
            // Null or empty input leaves the current values unchanged, and no exception is thrown.
            if (String.IsNullOrEmpty(xml))
            {
                return;
            }

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            XmlNode rootNode = doc.DocumentElement as XmlNode;
            this.LoadSerialization(rootNode);
        }

        /// <summary>
        /// Deserializes the object.
        /// </summary>
        /// <param name="rootNode">The root xml node.</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element)
                {
                    continue;
                }
                switch (node.Name)
                {
                    case ("ClientID"):
                        // A malformed ClientID throws FormatException. A malformed PKVendorID is
                        // ignored and leaves the previous value in place.
                        this.ClientID = new Guid(node.InnerText);
                        break;

                    case ("PKVendorID"):
                        int pkVendorID = 0;
                        if (Int32.TryParse(node.InnerText, out pkVendorID))
                        {
                            this.PKVendorID = pkVendorID;
                        }
                        break;
                    // Unknown elements are ignored, so the root element's name is never checked.
                    default:
                        break;
                }
            }
        }
    }
}

using System;
using System.IO;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// Summary description for QuoteHeader.
    /// </summary>
    public class clsQuoteHeader : WELLERIABinarySerialization
    {
        /// <summary>
        /// Binary format version; LoadBinarySerialization rejects any other value.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// The name of the installation from the header XML
        /// </summary>
        public const string INSTALLATION_NODE = "installation";

        // holds the XML for the QuoteHeader
        private string sXML;

        /// <summary>
        /// Constructor
        /// </summary>
        public clsQuoteHeader()
        {
            // Set properties
            sXML = "";
        }

        /// <summary>
        /// XML of Quote.
        /// </summary>
        public string QuoteHeaderXML
        {
            // Empty string, not null, after construction; GetStandardQuoteHeaderNodeValue returns
            // null for both empty and null.
            get { return sXML; }
            set { sXML = value; }
        }

        /// <summary>
        /// Clone the object
        /// </summary>
        /// <returns></returns>
        public clsQuoteHeader SmartClone()
        {
            // Strings are immutable, so copying the reference is enough for an independent clone.
            return new clsQuoteHeader { QuoteHeaderXML = QuoteHeaderXML };
        }

        /// <summary>
        /// Determines if a quote header is installable.
        /// </summary>
        /// <returns></returns>
        public bool IsInstallable()
        {
            // Comparison works because the lookup lower-cases the value, so "True" and "TRUE" also
            // count as installable.
            return (GetStandardQuoteHeaderNodeValue(INSTALLATION_NODE) == "true");
        }

        /// <summary>
        /// Gets this quote header XML node value.
        /// </summary>
        /// <param name="NodeName">The node we want to pull out of the XML.</param>
        /// <returns></returns>
        public string GetStandardQuoteHeaderNodeValue(string NodeName)
        {
            return GetStandardQuoteHeaderNodeValue(NodeName, false);
        }

        /// <summary>
        /// Gets this quote header XML node value.
        /// </summary>
        /// <param name="NodeName">The node we want to pull out of the XML.</param>
        /// <param name="UseInnerText">If true then we will use the inner text of the node.</param>
        /// <returns></returns>
        public string GetStandardQuoteHeaderNodeValue(string NodeName, bool UseInnerText)
        {
            // Verify we have a quote header, if not exit
            if (sXML == null || sXML.Length == 0)
                return null;

            string sValue = null;

            // Reads forward only; ReadToFollowing stops at the first element with this name
            // anywhere in the document, matching case-sensitively.
            var reader = XmlReader.Create(new StringReader(sXML));
            if (reader.ReadToFollowing(NodeName))
            {
                // Inner XML includes any child markup, not just text, and is lower-cased like the
                // attribute path.
                if (UseInnerText)
                    sValue = reader.ReadInnerXml().ToLower();
                else
                    sValue = reader.GetAttribute(0).ToLower();
            }
            // Null when the header is empty or the element is not found.
            return sValue;
        }

        /// <summary>
        /// Writes a binary serialization of this object for quicker transfer over networks.
        /// </summary>
        /// <param name="writer"></param>
        /// <param name="CalledFromParent"></param>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // properties
            writer.WriteOptimized(m_iBinarySerializeVersion);
            // The whole header is stored as one XML string; its structure is not validated on
            // write or read.
            writer.Write(this.QuoteHeaderXML);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Populates instance from serialized binary data instead of XML.
        /// </summary>
        /// <param name="reader"></param>
        /// <param name="CalledFromParent"></param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            // properties
            this.QuoteHeaderXML = reader.ReadString();

            // A parent serializing several objects shares the reader and closes it itself.
            if (!CalledFromParent)
                reader.Close();
        }
    }
}

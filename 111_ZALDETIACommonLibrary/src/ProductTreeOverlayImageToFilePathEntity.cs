/*
 * Maps an image id to an image location and converts that pair to a versioned binary form through
 * the WELLERIABinarySerialization base and to a single XML element. The binary writer and reader
 * must handle the version, ID and location in the same order. The XML loaders narrow a string to a
 * document and the document to the element, and the element overload fills the properties.
 */
using System;
using System.Xml.Linq;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ProductTreeOverlayImageToFilePathEntity : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;
        
        private const string PRODUCTTREEOVERLAYIMAGETOFILEPATH_SERIALIZATION = "ProductTreeOverlayImageToFilePath";
        private const string ID_SERIALIZATION = "Id";
        private const string IMAGELOCATION_SERIALIZATION = "ImageLocation";

        public int ID { get; set; }
        public string ImageLocation { get; set; }


        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            // The version leads the binary form and the reader throws on any other value, so
            // changing the layout needs a new number.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(ID);
            writer.Write(ImageLocation);            
            return SerializationWriter.ReturnData(writer, calledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            
            ID = reader.ReadOptimizedInt32();
            ImageLocation = reader.ReadString();
            
            if (!calledFromParent)
            {
                reader.Close();
            }
        }

        public bool LoadSerialization(string dataToDeserialize)
        {
            if (string.IsNullOrEmpty(dataToDeserialize))
            {
                throw new ArgumentNullException("stringToDeserialize");
            }

            return LoadSerialization(XDocument.Parse(dataToDeserialize));
        }

        public bool LoadSerialization(XDocument xmlToDeserialize)
        {
            if (xmlToDeserialize == null)
            {
                throw new ArgumentNullException("xmlTodeserialize");
            }

            XElement entityNode = xmlToDeserialize.Element(PRODUCTTREEOVERLAYIMAGETOFILEPATH_SERIALIZATION);
            if (entityNode == null)
            {
                return false;
            }

            return LoadSerialization(entityNode);
        }

        public bool LoadSerialization(XElement elementToDeserialize)
        {
            int tempAttributeIntContainer = -1;

            if (elementToDeserialize == null)
            {
                throw new ArgumentNullException("elementToDeserialize");
            }
            
            var tempAttribute = elementToDeserialize.Attribute(ID_SERIALIZATION);
            // ID is assigned as soon as it parses, so a later failure on ImageLocation returns
            // false with ID already changed.
            if( tempAttribute == null || !int.TryParse( tempAttribute.Value, out tempAttributeIntContainer ) )
            {
                return false;
            }
            ID = tempAttributeIntContainer;

            tempAttribute = elementToDeserialize.Attribute(IMAGELOCATION_SERIALIZATION);
            if (tempAttribute == null)
            {
                return false;
            }
            string tempAttributeStringContainer = tempAttribute.Value;

            // An empty location counts as a failed load, just like a missing attribute.
            if (string.IsNullOrEmpty(tempAttributeStringContainer))
            {
                return false;
            }
            ImageLocation = tempAttributeStringContainer;

            return true;
        }

        public string GetSerialization()
        {
            // ImageLocation must not be null here, because an XAttribute cannot be built with a
            // null value.
            XDocument doc = new XDocument(new XElement(PRODUCTTREEOVERLAYIMAGETOFILEPATH_SERIALIZATION,
                                                       new XAttribute(ID_SERIALIZATION, ID),
                                                       new XAttribute(IMAGELOCATION_SERIALIZATION, ImageLocation)
                                              ));
            return doc.ToString();
        }
    }
}

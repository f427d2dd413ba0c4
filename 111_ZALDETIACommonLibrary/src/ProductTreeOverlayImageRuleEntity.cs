/*
 * Holds one overlay image rule that ties an image id and a date range to a brand and a tree node.
 * The rule converts both to a versioned binary form through the WELLERIABinarySerialization base
 * and to a single XML element. The binary writer and reader must visit the same fields in the same
 * order, with matching optimized and plain calls. The XML loaders narrow a string to a document
 * and the document to the rule element, and the element overload assigns fields one by one.
 */
using System;
using System.Globalization;
using System.Xml.Linq;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ProductTreeOverlayImageRuleEntity : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in the binary form and checked first on read; a layout change needs a new
        /// number, since the reader throws on any other value.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        
        private const string PRODUCTTREEOVERLAYIMAGERULE_SERIALIZATION = "ProductTreeOverlayImageRule";
        private const string TREENODEID_SERIALIZATION = "TreeNodeId";
        private const string TREENODETYPE_SERIALIZATION = "TreeNodeType";
        private const string BRANDID_SERIALIZATION = "BrandId";
        private const string IMAGEID_SERIALIZATION = "ImageId";
        private const string STARTDATE_SERIALIZATION = "StartDate";
        private const string ENDDATE_SERAIALIZATION = "EndDate";

        public int TreeNodeId { get; set; }
        public byte TreeNodeType { get; set; }
        public int BrandId { get; set; }
        public int ImageId { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }


        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            // Order and write kind must mirror LoadBinarySerialization: TreeNodeId and the dates
            // use optimized encodings, TreeNodeType a single byte, and BrandId and ImageId plain
            // 32-bit integers.
            writer.WriteOptimized(TreeNodeId);
            writer.Write(TreeNodeType);
            writer.Write(BrandId);
            writer.Write(ImageId);
            writer.WriteOptimized(StartDate);
            writer.WriteOptimized(EndDate);
            return SerializationWriter.ReturnData(writer, calledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            
            TreeNodeId = reader.ReadOptimizedInt32();
            TreeNodeType = reader.ReadByte();
            BrandId = reader.ReadInt32();
            ImageId = reader.ReadInt32();
            StartDate = reader.ReadOptimizedDateTime();
            EndDate = reader.ReadOptimizedDateTime();

            // The reader is closed only for a standalone read; when calledFromParent is true it
            // stays open for the caller.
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

            // XDocument.Parse throws on malformed XML, while a well-formed document without a
            // ProductTreeOverlayImageRule root returns false.
            return LoadSerialization(XDocument.Parse(dataToDeserialize));
        }

        public bool LoadSerialization(XDocument xmlToDeserialize)
        {
            if (xmlToDeserialize == null)
            {
                throw new ArgumentNullException("xmlTodeserialize");
            }

            XElement entityNode = xmlToDeserialize.Element(PRODUCTTREEOVERLAYIMAGERULE_SERIALIZATION);
            if (entityNode == null)
            {
                return false;
            }

            return LoadSerialization(entityNode);
        }

        public bool LoadSerialization(XElement elementToDeserialize)
        {
            int tempAttributeContainer = -1;
            byte tempAttributeByteContainer = 0;

            if (elementToDeserialize == null)
            {
                throw new ArgumentNullException("elementToDeserialize");
            }
            
            DateTime tempAttributeDateTimeContainer;
            
            // Fields are read in order and each one is assigned as soon as it parses, so a false
            // return at a later attribute leaves the earlier properties already changed.
            var tempAttribute = elementToDeserialize.Attribute(TREENODEID_SERIALIZATION);
            if( tempAttribute == null || !int.TryParse( tempAttribute.Value, out tempAttributeContainer ) )
            {
                return false;
            }
            TreeNodeId = tempAttributeContainer;

            tempAttribute = elementToDeserialize.Attribute(TREENODETYPE_SERIALIZATION);
            // TreeNodeType must fit a byte, 0 to 255; a value such as 300 fails byte.TryParse and
            // the load returns false.
            if (tempAttribute == null || !byte.TryParse(tempAttribute.Value, out tempAttributeByteContainer))
            {
                return false;
            }
            TreeNodeType = tempAttributeByteContainer;

            tempAttribute = elementToDeserialize.Attribute(BRANDID_SERIALIZATION);
            if (tempAttribute == null || !int.TryParse(tempAttribute.Value, out tempAttributeContainer))
            {
                return false;
            }
            BrandId = tempAttributeContainer;

            tempAttribute = elementToDeserialize.Attribute(IMAGEID_SERIALIZATION);
            if (tempAttribute == null || !int.TryParse(tempAttribute.Value, out tempAttributeContainer))
            {
                return false;
            }
            ImageId = tempAttributeContainer;

            tempAttribute = elementToDeserialize.Attribute(STARTDATE_SERIALIZATION);
            // Dates parse with the invariant culture to match the text GetSerialization writes.
            if (tempAttribute == null || !DateTime.TryParse(tempAttribute.Value, CultureInfo.InvariantCulture, DateTimeStyles.None, out tempAttributeDateTimeContainer))
            {
                return false;
            }
            StartDate = tempAttributeDateTimeContainer;

            tempAttribute = elementToDeserialize.Attribute(ENDDATE_SERAIALIZATION);
            if (tempAttribute == null || !DateTime.TryParse(tempAttribute.Value, CultureInfo.InvariantCulture, DateTimeStyles.None, out tempAttributeDateTimeContainer))
            {
                return false;
            }
            EndDate = tempAttributeDateTimeContainer;

            return true;
        }

        public string GetSerialization()
        {
            // Dates are written with the invariant culture, which keeps whole seconds only, so
            // sub-second parts do not survive an XML round trip.
            XDocument doc = new XDocument(new XElement(PRODUCTTREEOVERLAYIMAGERULE_SERIALIZATION,
                                                       new XAttribute(TREENODEID_SERIALIZATION, TreeNodeId),
                                                       new XAttribute(TREENODETYPE_SERIALIZATION, TreeNodeType),
                                                       new XAttribute(BRANDID_SERIALIZATION, BrandId),
                                                       new XAttribute(IMAGEID_SERIALIZATION, ImageId),
                                                       new XAttribute(STARTDATE_SERIALIZATION, StartDate.ToString(CultureInfo.InvariantCulture)),
                                                       new XAttribute(ENDDATE_SERAIALIZATION, EndDate.ToString(CultureInfo.InvariantCulture))
                                              ));
            return doc.ToString();
        }
    }
}

/*
 * Groups attribute records by category ID and by product type ID, and defines how one record is
 * written to and read from XML and when two records count as equal. AddAttributeRecord files one
 * record under both keys. Each per-key set is created with
 * WBCProductTypeToPKAttributeRecordComparer, so records with the same field values are stored once
 * per key. A record's four optional IDs are written only when set, while the exclusion flag is
 * always written. The comparer treats a missing ID as -1 in both its equality test and its hash.
 */
using System;
using System.Collections.Generic;

namespace WeltaRia
{
    public class WBCPKAttributeMapping
    {

        public WBCPKAttributeMapping()
        {
            // Both dictionaries start empty; AddAttributeRecord creates each per-key set the first
            // time that key is used.
            WBCProductCategoryToPKAttributes = new Dictionary<int, HashSet<WBCProductTypeToPKAttributeRecord>>();
            WBCProductTypeToPKAttributes = new Dictionary<int, HashSet<WBCProductTypeToPKAttributeRecord>>();
        }

        public Dictionary<int, HashSet<WBCProductTypeToPKAttributeRecord>> WBCProductTypeToPKAttributes { get; set; }
        public Dictionary<int, HashSet<WBCProductTypeToPKAttributeRecord>> WBCProductCategoryToPKAttributes { get; set;}
        public DateTime? TimeAddedToCache { get; set; }

        /// <summary>
        /// The same record object goes into both the category set and the type set. For example,
        /// adding a record under category 4 and type 9 creates both keys if they are absent. Adding
        /// a second record with equal fields under category 4 and type 10 is skipped for category 4
        /// but stored under the new type 10.
        /// </summary>
        public void AddAttributeRecord(WBCProductTypeToPKAttributeRecord attribute, int wbcProductCategoryID, int wbcProductTypeID)
        {
            if (!this.WBCProductCategoryToPKAttributes.ContainsKey(wbcProductCategoryID))
            {
                // Creating the set with the comparer makes duplicates be judged by field values
                // rather than by object reference.
                this.WBCProductCategoryToPKAttributes.Add(wbcProductCategoryID,
                    new HashSet<WBCProductTypeToPKAttributeRecord>( new WBCProductTypeToPKAttributeRecordComparer()));
            }

            if (!this.WBCProductCategoryToPKAttributes[wbcProductCategoryID].Contains(attribute))
                this.WBCProductCategoryToPKAttributes[wbcProductCategoryID].Add(attribute);

            if (!this.WBCProductTypeToPKAttributes.ContainsKey(wbcProductTypeID))
                this.WBCProductTypeToPKAttributes.Add(wbcProductTypeID, 
                    new HashSet<WBCProductTypeToPKAttributeRecord>(new WBCProductTypeToPKAttributeRecordComparer()));

            if (!this.WBCProductTypeToPKAttributes[wbcProductTypeID].Contains(attribute))
                this.WBCProductTypeToPKAttributes[wbcProductTypeID].Add(attribute);
        }
    }

    public class WBCProductTypeToPKAttributeRecord
    {
        /// <summary>
        /// A record built this way has all four IDs null and the flag false, so it serializes to
        /// just the ShapeIsExclusion element.
        /// </summary>
        public WBCProductTypeToPKAttributeRecord()
            : base()
        {
            this.PKProductTypeID = null;
            this.BasePKProductTypeID = null;
            this.ShapeID = null;
            this.ProductConfigurationID = null;
            this.ShapeIsExclusion =false;
        }

        public WBCProductTypeToPKAttributeRecord(int? pkProductType, int? basePKProductType, int? shapeID, int? productConfigurationID, bool shapeIsExclusion)
            : base()
        {
            this.PKProductTypeID = pkProductType;
            this.BasePKProductTypeID = basePKProductType;
            this.ShapeID = shapeID;
            this.ProductConfigurationID = productConfigurationID;
            this.ShapeIsExclusion = shapeIsExclusion;
         }

        public int? PKProductTypeID { get; set; }
        public int? BasePKProductTypeID { get; set; }
        public int? ShapeID { get; set; }
        public int? ProductConfigurationID { get; set; }
        public bool ShapeIsExclusion { get; set; }

        public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("WBCProductTypeToPKAttributeRecord");
            // A null ID produces no element, so on load the matching property keeps its previous
            // value, which is null for a new record.
            if (this.PKProductTypeID.HasValue)
            {
                myXmlTextWriter.WriteStartElement("PKProductTypeID");
                myXmlTextWriter.WriteAttributeString("Value", this.PKProductTypeID.Value.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (this.BasePKProductTypeID.HasValue)
            {
                myXmlTextWriter.WriteStartElement("BasePKProductTypeID");
                myXmlTextWriter.WriteAttributeString("Value", this.BasePKProductTypeID.Value.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (this.ShapeID.HasValue)
            {
                myXmlTextWriter.WriteStartElement("ShapeID");
                myXmlTextWriter.WriteAttributeString("Value", this.ShapeID.Value.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (this.ProductConfigurationID.HasValue)
            {
                myXmlTextWriter.WriteStartElement("ProductConfigurationID");
                myXmlTextWriter.WriteAttributeString("Value", this.ProductConfigurationID.Value.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteStartElement("ShapeIsExclusion");
            // bool.ToString writes True or False, which bool.Parse reads back.
            myXmlTextWriter.WriteAttributeString("Value", this.ShapeIsExclusion.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(System.Xml.XmlNode node)
        {
            // A null node leaves the record unchanged.
            if (node != null && node.ChildNodes != null)
            {
                foreach (System.Xml.XmlNode n in node.ChildNodes)
                {
                    if (n.NodeType == System.Xml.XmlNodeType.Element)
                    {
                        switch (n.Name)
                        {
                            case "PKProductTypeID":
                                // int.Parse throws if the attribute text is not a whole number;
                                // fields read before the failing element stay set.
                                this.PKProductTypeID = int.Parse(XmlUtilities.GetAttrValue(n));
                                break;
                            case "BasePKProductTypeID":
                                this.BasePKProductTypeID = int.Parse(XmlUtilities.GetAttrValue(n));
                                break;
                            case "ShapeID":
                                this.ShapeID = int.Parse(XmlUtilities.GetAttrValue(n));
                                break;
                            case "ProductConfigurationID":
                                this.ProductConfigurationID = int.Parse(XmlUtilities.GetAttrValue(n));
                                break;
                            case "ShapeIsExclusion":
                                this.ShapeIsExclusion = bool.Parse(XmlUtilities.GetAttrValue(n));
                                break;
                            default:
                                break;
                        }
                    }
                }
            }
        }

    }

    public class WBCProductTypeToPKAttributeRecordComparer : EqualityComparer<WBCProductTypeToPKAttributeRecord>
    {
        public override bool Equals(WBCProductTypeToPKAttributeRecord firstAttribute, WBCProductTypeToPKAttributeRecord secondAttribute)
        {
            // A null ID is read as -1, so a record whose ShapeID is null equals one whose ShapeID
            // is -1 when everything else matches. Neither argument may be null, since both are
            // dereferenced.
            var basePKProductTypeIDsAreEqual = firstAttribute.BasePKProductTypeID.GetValueOrDefault(-1) == secondAttribute.BasePKProductTypeID.GetValueOrDefault(-1);
            var pkProductTypeIDsAreEqual = firstAttribute.PKProductTypeID.GetValueOrDefault(-1) == secondAttribute.PKProductTypeID.GetValueOrDefault(-1);
            var productConfigurationIDsAreEqual = firstAttribute.ProductConfigurationID.GetValueOrDefault(-1) == secondAttribute.ProductConfigurationID.GetValueOrDefault(-1);
            var shapeIDsAreEqual = firstAttribute.ShapeID.GetValueOrDefault(-1) == secondAttribute.ShapeID.GetValueOrDefault(-1);
            var shapeIsExclusionFlagIsEqual = firstAttribute.ShapeIsExclusion == secondAttribute.ShapeIsExclusion;

            if (basePKProductTypeIDsAreEqual && pkProductTypeIDsAreEqual && productConfigurationIDsAreEqual && shapeIDsAreEqual && shapeIsExclusionFlagIsEqual)
                return true;
            else
                return false;
        }

        public override int GetHashCode(WBCProductTypeToPKAttributeRecord attribute)
        {
            // The key joins the same five values that Equals compares, with nulls as -1, so equal
            // records always get equal hashes. For example, BasePKProductTypeID 5, PKProductTypeID
            // null, ProductConfigurationID 3, ShapeID null and flag false give the key
            // 5|-1|3|-1|False.
            var key = attribute.BasePKProductTypeID.GetValueOrDefault(-1).ToString() + "|" +
                attribute.PKProductTypeID.GetValueOrDefault(-1).ToString() + "|" +
                attribute.ProductConfigurationID.GetValueOrDefault(-1).ToString() + "|" +
                attribute.ShapeID.GetValueOrDefault(-1).ToString() + "|" +
                attribute.ShapeIsExclusion.ToString();

            return key.GetHashCode();
        }
    }
}

/*
 * Builds and carries costed bills of materials for quote line items. GenerateCostInformation first
 * writes a one-part BOM XML onto every Part or NonConfigPart line item in the tree, then parses
 * each line item's BOM XML, flattens it, and prices each flattened BOM for the order date. The
 * results are stored per line item ID in MultiLevelBOMFlatListByLine, which holds a
 * MultiLevelBOMFlatList of MultiLevelBOMFlat entries keyed by window ID. Each of these types
 * writes and reads a versioned binary form in a fixed field order, and nested objects share the
 * parent's writer or reader.
 */
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Inventory
{
    /// <summary>
    /// Top-level container for costed BOMs, one flat list per line item ID; GenerateCostInformation
    /// fills it.
    /// </summary>
    public class MultiLevelBOMFlatListByLine : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public MultiLevelBOMFlatListByLine()
        {
            BOMInfoByLine = new Dictionary<Guid, MultiLevelBOMFlatList>();
        }

        public Dictionary<Guid, MultiLevelBOMFlatList> BOMInfoByLine
        {
            get;
            private set;
        }

        /// <summary>
        /// Writes the version, the entry count, then each key followed by its flat list.
        /// LoadBinarySerialization must read in exactly this order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(BOMInfoByLine.Count);
            foreach (KeyValuePair<Guid, MultiLevelBOMFlatList> item in BOMInfoByLine)
            {
                writer.WriteOptimized(item.Key);
                item.Value.GetBinarySerialization(writer);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads what GetBinarySerialization wrote. A version other than 1 throws. Entries are
        /// assigned by indexer, so a repeated key overwrites the earlier one, and entries already
        /// in the dictionary are kept.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short ver = reader.ReadOptimizedInt16();
            if (ver != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            int bomInfoByLineCount = reader.ReadOptimizedInt32();
            for (int i = 0; i < bomInfoByLineCount; ++i)
            {
                Guid lineItemId = reader.ReadOptimizedGuid();
                var multiLevelBomFlatList = new MultiLevelBOMFlatList();
                // The list is placed in the dictionary before its contents are read, so a read
                // failure can leave a partly filled list under that key.
                BOMInfoByLine[lineItemId] = multiLevelBomFlatList;
                multiLevelBomFlatList.LoadBinarySerialization(reader);
            }

            // Only a top-level load closes the reader; nested loads leave it open for the caller's
            // remaining fields.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
    }

    /// <summary>
    /// Dictionary for use with WELLERIABinarySerializationDictionary
    /// </summary>
    public class MultiLevelBOMFlatList : WELLERIABinarySerializationDictionary<Guid, MultiLevelBOMFlat>
    {
        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get
            {
                return 1;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(MultiLevelBOMFlat);
            }
        }

        /// <summary>
        /// Returns TodaysDate from the first entry, in enumeration order, whose first BOM has a
        /// PartCost. It returns DateTime.MinValue when the list is empty or no entry has one.
        /// </summary>
        public DateTime GetCostDate()
        {
            DateTime retdte = System.DateTime.MinValue;
            if (this.Count > 0)
            {
                foreach (KeyValuePair<Guid, MultiLevelBOMFlat> kvp in this)
                {
                    if (kvp.Value.MultilevelBoms.Count > 0 && kvp.Value.MultilevelBoms[0].PartCost != null)
                    {
                        retdte = kvp.Value.MultilevelBoms[0].PartCost.TodaysDate;
                        break;
                    }
                }
            }
            return retdte;
        }

        /// <summary>
        /// Same search as GetCostDate, but returns OrderDate from that first priced BOM.
        /// </summary>
        public DateTime GetOrderDate()
        {
            DateTime retdte = System.DateTime.MinValue;
            if (this.Count > 0)
            {
                foreach (KeyValuePair<Guid, MultiLevelBOMFlat> kvp in this)
                {
                    if (kvp.Value.MultilevelBoms.Count > 0 && kvp.Value.MultilevelBoms[0].PartCost != null)
                    {
                        retdte = kvp.Value.MultilevelBoms[0].PartCost.OrderDate;
                        break;
                    }
                }
            }
            return retdte;
        }

        /// <summary>
        /// Steps must run in this order. Dummy BOMs are written first so that part line items have
        /// BOMXML when ProcessBOMForLine reads it. Then each BOM list is flattened, and only after
        /// that is each flat entry priced. Duplicate line item IDs, or a key OutputData already
        /// holds, make Dictionary.Add throw.
        /// </summary>
        public static void GenerateCostInformation(clsLineItemMaster BOMLine, string CenterpointConnectionString, DateTime orderDate, MultiLevelBOMFlatListByLine OutputData)
        {
            var bomDict = new Dictionary<Guid, MultilevelBomList>();
            CreateDummyBOM(BOMLine);
            foreach (clsLineItem item in BOMLine.LineItems)
            {
                var thisDict = ProcessBOMForLine(item);
                foreach (KeyValuePair<Guid, MultilevelBomList> kvp in thisDict)
                {
                    bomDict.Add(kvp.Key, kvp.Value);
                }
            }

            foreach (KeyValuePair<Guid, MultilevelBomList> kvp in bomDict)
            {
                OutputData.BOMInfoByLine.Add(kvp.Key, CostingFunctions.GetFlatBOM(kvp.Value));
            }

            foreach (KeyValuePair<Guid, MultiLevelBOMFlatList> i in OutputData.BOMInfoByLine)
            {
                foreach (KeyValuePair<Guid, MultiLevelBOMFlat> kvp in i.Value)
                {
                    GenerateCost(kvp.Value, orderDate, CenterpointConnectionString);
                }
            }
        }

        /// <summary>
        /// Prices each BOM on its own by wrapping it in a one-item list. Entries must be
        /// MultilevelBomWithCost instances, because only these carry the BOM. An item of the plain
        /// output type, such as one created by a binary load, throws InvalidOperationException.
        /// </summary>
        private static void GenerateCost(MultiLevelBOMFlat bom, DateTime orderDate, string connectionString)
        {
            foreach (MultilevelBomWithCostForOutput item in bom.MultilevelBoms)
            {
                MultilevelBomWithCost mwc = item as MultilevelBomWithCost;
                if (mwc == null)
                {
                    throw new InvalidOperationException();
                }
                var bomList = new MultilevelBomList();
                bomList.Add(mwc.BOM);
                mwc.PartCost = CostingFunctions.GetPartsCostFromBOM(bomList, orderDate, connectionString);
            }
        }

        /// <summary>
        /// Create dummy BOMs for all the line items of the given master.
        /// </summary>
        /// <param name="lim"></param>
        private static void CreateDummyBOM(clsLineItemMaster lim)
        {
            foreach (clsLineItem li in lim.LineItems)
            {
                CreateDummyBOM(li);
            }
        }

        /// <summary>
        /// Create a dummy BOM XML string for the given line item based off it's product code, if it's configurator type is a Part or NonConfig part.
        /// This method is called recursively for itself and all this item's CHILD line items and sets the BOMXML member data.
        /// </summary>
        /// <param name="li"></param>
        private static void CreateDummyBOM(clsLineItem li)
        {
            // Only Part and NonConfigPart items get a generated BOM, and any BOMXML they already
            // had is replaced. Other types keep theirs, but their children are still visited
            // below.
            if (li.ConfiguratorType == ConfiguratorTypes.Part || li.ConfiguratorType == ConfiguratorTypes.NonConfigPart)
            {
                // get the product code and the quantity, and check against multiple cases where the type is part, but not enough information exists to
                // formulate an actual part.
                string part = li.ProductCode;
                float q = li.LineItemQuantity;
                // A zero quantity is priced as one unit. For example, LineItemQuantity 0 gives q =
                // 1, and 4 stays 4.
                if (q == 0d)
                {
                    q = 1f;
                }

                // build a BOM manually with a single part item as its only element
                var sb = new StringBuilder();
                var writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
                writer.WriteStartElement("LineItemBOM");
                // bool.ToString() writes "True" and "False", so the attributes read Multi="True"
                // and ExtraLine="False". Value carries the line item ID.
                writer.WriteAttributeString("Value", li.LineItemID.ToString());
                writer.WriteAttributeString("Multi", true.ToString());
                writer.WriteAttributeString("ExtraLine", false.ToString());
                writer.WriteStartElement("CommonBOMS");
                writer.WriteStartElement("CommonBOM");
                var bom = new MultilevelBom();
                // One BOM with Value 1 and a single item for the product code at quantity q,
                // nested inside CommonBOMS/CommonBOM.
                bom.Value = 1f;
                bom.AddMultiLevelMBomItem(part, q);
                bom.GetSerialization(writer);
                // The three end calls close CommonBOM, CommonBOMS and LineItemBOM in turn. Flush
                // and Close must run before the builder is read, or the XML may be incomplete.
                writer.WriteEndElement();
                writer.WriteEndElement();
                writer.WriteEndElement();
                writer.Flush();
                writer.Close();
                li.BOMXML = sb.ToString();
            }

            // apply this logic recursively for this item's children
            foreach (clsLineItem li_Child in li.LineItems)
            {
                CreateDummyBOM(li_Child);
            }
        }

        /// <summary>
        /// Generates a dictionary containing the line item's ID and the multilevel BOM for the current lineItem and all its sub-line items.
        /// </summary>
        /// <param name="lineItem">The lineItem we are processing the BOM for as well as its sub-line items.</param>
        /// <returns></returns>
        private static Dictionary<Guid, MultilevelBomList> ProcessBOMForLine(clsLineItem lineItem)
        {
            Dictionary<Guid, MultilevelBomList> bomDict = new Dictionary<Guid, MultilevelBomList>();
            // Items with null or empty BOMXML add no entry, but their children are still searched.
            if (lineItem.BOMXML != null && (lineItem.BOMXML.Length > 0))
            {
                bomDict.Add(lineItem.LineItemID, MultilevelBom.GetMultilevelBillOfMaterialsByWindow(lineItem.BOMXML));
            }
            foreach (clsLineItem item in lineItem.LineItems)
            {
                Dictionary<Guid, MultilevelBomList> thisDict = MultiLevelBOMFlatList.ProcessBOMForLine(item);
                foreach (KeyValuePair<Guid, MultilevelBomList> kvp in thisDict)
                {
                    // Children's results are merged into the parent's dictionary, so a line item
                    // ID that appears twice in the tree throws.
                    bomDict.Add(kvp.Key, kvp.Value);
                }
            }

            return bomDict;
        }
    }

    /// <summary>
    /// Flattened BOMs for one window, keyed by WindowID for dictionary storage.
    /// </summary>
    public class MultiLevelBOMFlat : WELLERIABinarySerializationWithKey
    {
        private const short m_iBinarySerializeVersion = 1;

        public MultiLevelBOMFlat(Guid windowID)
            : this()
        {
            this.WindowID = windowID;
        }

        public MultiLevelBOMFlat()
        {
            this.MultilevelBoms = new List<MultilevelBomWithCostForOutput>();
        }

        public Guid WindowID { get; set; }

        public List<MultilevelBomWithCostForOutput> MultilevelBoms { get; set; }

        public override object Key
        {
            get { return this.WindowID; }
        }

        /// <summary>
        /// Writes the version, WindowID, the count, then each BOM's own serialized form.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.WindowID);
            writer.WriteOptimized(this.MultilevelBoms.Count);
            foreach (var item in MultilevelBoms)
            {
                item.GetBinarySerialization(writer);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Loaded BOMs are appended to MultilevelBoms without clearing it first. They are created
        /// as MultilevelBomWithCostForOutput, so they hold only a name and cost, not a BOM.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short ver = reader.ReadOptimizedInt16();
            if (ver != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            this.WindowID = reader.ReadOptimizedGuid();
            var bomUnitsCount = reader.ReadOptimizedInt32();
            for (int i = 0; i < bomUnitsCount; ++i)
            {
                var bomUnit = new MultilevelBomWithCostForOutput();
                bomUnit.LoadBinarySerialization(reader);
                this.MultilevelBoms.Add(bomUnit);
            }

            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
    }
    /// <summary>
    /// Keeps the source BOM alongside its cost so GenerateCost can price it. The BOM is not part of
    /// the binary form written by the base class.
    /// </summary>
    public class MultilevelBomWithCost : MultilevelBomWithCostForOutput
    {
        public MultilevelBomWithCost(MultilevelBom bom)
            : this()
        {
            this.BOM = bom;
        }
        public MultilevelBomWithCost() { }

        private MultilevelBom m_oBOM;
        public MultilevelBom BOM
        {
            get
            {
                return m_oBOM;
            }
            // Setting a non-null BOM copies its Name into BOMName. Setting null leaves BOMName as
            // it was.
            set
            {
                m_oBOM = value;
                if (value != null)
                {
                    this.BOMName = value.Name;
                }

            }
        }
    }


    /// <summary>
    /// Serializable pair of BOM name and its computed cost.
    /// </summary>
    public class MultilevelBomWithCostForOutput : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public string BOMName { get; set; }

        public OverallPartCost PartCost { get; set; }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.BOMName);
            OverallPartCost op = this.PartCost;
            // A boolean flag comes before the optional cost, so a null PartCost round-trips as
            // null.
            bool isPC = (op != null);
            writer.Write(isPC);
            if (isPC)
            {
                op.GetBinarySerialization(writer);
            }
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short ver = reader.ReadOptimizedInt16();
            if (ver != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            this.BOMName = reader.ReadOptimizedString();
            bool isPC = reader.ReadBoolean();
            if (isPC)
            {
                this.PartCost = new OverallPartCost();
                this.PartCost.LoadBinarySerialization(reader);
            }

            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
    }
}

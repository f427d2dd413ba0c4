/*
 * Holds the line item masters of a quote as an ArrayList that numbers, searches, sorts and
 * serializes them. When the list is built with a parent quote, every insert path gives each master
 * whose ItemID is -1 the quote's NextItemID and advances that counter, and every insert sets
 * DataLoaded. Masters can nest through their own LineItemMasters, which several methods walk
 * recursively. The list round-trips through a versioned binary record and through XML with one
 * element per master; both loaders add through Add, so numbering and DataLoaded apply while
 * loading.
 */
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using CommonLibraryResources;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class LineItemMasterList : WELLERIABinarySerializationArrayList
    {
        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// The owning quote; it is null when the parameterless constructor is used, which turns off
        /// ItemID assignment in the insert methods.
        /// </summary>
        private clsQuotation oParent;
        public LineItemMasterList(clsQuotation oQuote)
        {
            oParent = oQuote;
        }
        public LineItemMasterList()
        {
        }

        /// <summary>
        /// The clone is built without a parent, so no ItemIDs are assigned while it is filled; each
        /// master is cloned with its current Number and the three flags passed through. Copying
        /// DataLoaded only matters for an empty list, since each Add then sets it to true.
        /// </summary>
        public LineItemMasterList SmartClone(bool GenerateNewLineItemMasterIDs, bool GenerateNewLineItemIDs, bool SetMasterIDAsOriginalID)
        {
            var oCloned = new LineItemMasterList();
            oCloned.DataLoaded = DataLoaded;
            foreach (clsLineItemMaster oLineItem in this)
            {
                oCloned.Add(oLineItem.SmartClone(oLineItem.Number, GenerateNewLineItemMasterIDs, GenerateNewLineItemIDs, SetMasterIDAsOriginalID));
            }

            return oCloned;
        }

        /// <summary>
        /// Maps each top-level master's original ID to its current ID, skipping masters whose
        /// original ID is Guid.Empty; two masters with the same original ID make Dictionary.Add
        /// throw ArgumentException.
        /// </summary>
        public Dictionary<Guid, Guid> GetOriginalIDMap()
        {
            var oReturn = new Dictionary<Guid, Guid>();
            foreach (clsLineItemMaster oLineItem in this)
            {
                if (oLineItem.OriginalLineItemMasterID != System.Guid.Empty)
                {
                    oReturn.Add(oLineItem.OriginalLineItemMasterID, oLineItem.LineItemMasterID);
                }
            }

            return oReturn;
        }

        protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }
        protected override Type ChildObjectType { get { return typeof(clsLineItemMaster); } }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The count is written before the items so LoadBinarySerialization knows how many
            // masters to read; each master writes into the same writer.
            writer.WriteOptimized(BinarySerializeVersion);
            writer.WriteOptimized(this.Count);
            writer.Write(DataLoaded);

            foreach (clsLineItemMaster lim in this)
            {
                lim.GetBinarySerialization(writer);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            // The DataLoaded flag read next is overwritten to true by Add as soon as one master is
            // loaded; loaded masters are appended to any already present.
            var iNumSnapshots = reader.ReadOptimizedInt32();
            DataLoaded = reader.ReadBoolean();
            for (var i = 0; i < iNumSnapshots; i += 1)
            {
                var lim = new clsLineItemMaster();
                lim.LoadBinarySerialization(reader);
                Add(lim);
            }

            if (CalledFromParent == false)
            {
                reader.Close();
            }
        }

        /// <summary>
        /// Set to true by every insert method; also copied by SmartClone and carried in the binary
        /// record.
        /// </summary>
        public bool DataLoaded { get; set; }

        /// <summary>
        /// Non-recursive, will not search children
        /// </summary>
        public bool ContainsID(Guid lineItemMasterID)
        {
            foreach (var lineItemMaster in this)
            {
                if (((clsLineItemMaster)lineItemMaster).LineItemMasterID == lineItemMasterID)
                    return true;
            }
            return false;
        }
        /// <summary>
        /// With a parent, a master arriving with ItemID -1 takes the quote's NextItemID; for
        /// example, NextItemID 12 gives this master 12 and leaves the counter at 13. Masters that
        /// already have an ItemID keep it.
        /// </summary>
        public override int Add(object value)
        {
            //assign a plant wide line item number to the new line item.

            if (oParent != null && ((clsLineItemMaster)value).ItemID == -1)
            {
                ((clsLineItemMaster)value).ItemID = oParent.NextItemID;
                oParent.NextItemID += 1;
            }
            DataLoaded = true;
            return (base.Add(value));
        }

        public override void AddRange(ICollection c)
        {
            //assign a plant wide line item number to the new line item.
            if (oParent != null)
            {
                // Numbers are assigned before base.AddRange, in the collection's enumeration
                // order; with NextItemID 5 and two new masters, they get 5 and 6 and the counter
                // ends at 7. Every element must be a clsLineItemMaster or the cast throws.
                foreach (var oLineItem in c)
                {
                    if (((clsLineItemMaster)oLineItem).ItemID == -1)
                    {
                        ((clsLineItemMaster)oLineItem).ItemID = oParent.NextItemID;
                        oParent.NextItemID += 1;
                    }
                }
            }

            DataLoaded = true;
            base.AddRange(c);
        }
        public override void Insert(int index, object value)
        {
            //assign a plant wide line item number to the new line item.
            if (oParent != null && ((clsLineItemMaster)value).ItemID == -1)
            {
                ((clsLineItemMaster)value).ItemID = oParent.NextItemID;
                oParent.NextItemID += 1;
            }

            DataLoaded = true;
            base.Insert(index, value);
        }

        public override void InsertRange(int index, ICollection c)
        {
            //assign a plant wide line item number to the new line item.
            if (oParent != null)
            {
                foreach (var oLineItem in c)
                {
                    if (((clsLineItemMaster)oLineItem).ItemID == -1)
                    {
                        ((clsLineItemMaster)oLineItem).ItemID = oParent.NextItemID;
                        oParent.NextItemID += 1;
                    }
                }
            }

            DataLoaded = true;
            base.InsertRange(index, c);
        }

        /// <summary>
        /// The setter writes straight to the base list, bypassing the numbering and DataLoaded
        /// logic of the insert methods.
        /// </summary>
        public new clsLineItemMaster this[int indexin]
        {
            get { return (clsLineItemMaster)base[indexin]; }
            set { base[indexin] = value; }
        }

        /// <summary>
        /// Linear search of the top-level masters only; returns the first with a matching ID, or
        /// null.
        /// </summary>
        public clsLineItemMaster GetLineItemMaster(Guid limID)
        {
            foreach (clsLineItemMaster oLiM in this)
            {
                if (oLiM.LineItemMasterID == limID)
                {
                    return oLiM;
                }
            }

            return null;
        }

        /// <summary>
        /// Same top-level search, but it matches OriginalLineItemMasterID against limID.
        /// </summary>
        public clsLineItemMaster GetOriginalLineItemMaster(Guid limID)
        {
            foreach (clsLineItemMaster oLiM in this)
            {
                if (oLiM.OriginalLineItemMasterID == limID)
                {
                    return oLiM;
                }
            }

            return null;
        }

        /// <summary>
        /// Walks the whole tree with the two sets shared across recursion, so an ID seen anywhere
        /// earlier counts as a duplicate. It returns the top-level master of this list whose own
        /// ID, nested masters or line items hold the duplicate, not the nested item itself. For
        /// example, with A containing child B and then C carrying B's ID, C is returned. Null sets
        /// are replaced by empty ones, and null comes back when all IDs are unique.
        /// </summary>
        public clsLineItemMaster GetLineWithDuplicateID(HashSet<Guid> masterIDs, HashSet<Guid> lineItemIDs)
        {
            if (masterIDs == null)
            {
                masterIDs = new HashSet<Guid>();
            }

            if (lineItemIDs == null)
            {
                lineItemIDs = new HashSet<Guid>();
            }

            //Check child LineItemMasterLists
            foreach (clsLineItemMaster instance in this)
            {
                if (!masterIDs.Add(instance.LineItemMasterID))
                {
                    return instance;
                }

                // Nested masters are checked before this master's line items, so their line item
                // IDs enter lineItemIDs first.
                if (instance.LineItemMasters != null && instance.LineItemMasters.Count > 0)
                {
                    var result = instance.LineItemMasters.GetLineWithDuplicateID(masterIDs, lineItemIDs);
                    if (result != null)
                    {
                        return instance;
                    }
                }

                //Check LineItems
                foreach (clsLineItem lineItem in instance.LineItems)
                {
                    if (!lineItemIDs.Add(lineItem.LineItemID))
                    {
                        return instance;
                    }

                    if (lineItem.LineItems != null && lineItem.LineItems.Count > 0)
                    {
                        var result = lineItem.LineItems.GetLineWithDuplicateID(lineItemIDs);
                        if (result != null)
                        {
                            return instance;
                        }
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Renumbers the line items of the top-level masters 1, 2, 3 and so on, depth first, with
        /// one counter running across all masters; masters nested under LineItemMasters are not
        /// visited here.
        /// </summary>
        public void ResetMinorLineNumbers()
        {
            var iCounter = 1;
            foreach (clsLineItemMaster oLIM in this)
            {
                foreach (clsLineItem oLI in oLIM.LineItems)
                {
                    SetLineItemNumber(ref iCounter, oLI);
                }
            }
        }

        private void SetLineItemNumber(ref int counter, clsLineItem oLI)
        {
            // Items numbered 0 or -1 keep that number and use no counter value, though their
            // children are still numbered; for example, numbers 4, 0, 9 become 1, 0, 2.
            if (oLI.Number != 0 && oLI.Number != -1)
            {
                oLI.Number = counter;
                counter += 1;
            }

            foreach (clsLineItem oChildLI in oLI.LineItems)
            {
                SetLineItemNumber(ref counter, oChildLI);
            }
        }

        /// <summary>
        /// Yields masters in pre-order: each master, then all masters nested under it, before its
        /// next sibling. Each master's LineItemMasters must be non-null.
        /// </summary>
        public IEnumerable<clsLineItemMaster> EnumerateRecursively()
        {
            foreach (clsLineItemMaster oLIM in this)
            {
                yield return oLIM;
                foreach (clsLineItemMaster oInnerLIM in oLIM.LineItemMasters.EnumerateRecursively())
                {
                    yield return oInnerLIM;
                }
            }
        }

        /// <summary>
        /// Replaces the parameterless ArrayList sort. The top level is ordered by
        /// LineItemMasterComparer, then each master sorts itself, and its line items are ordered by
        /// LineItemComparer unless LineItems is null.
        /// </summary>
        public override void Sort()
        {
            this.Sort(new LineItemMasterComparer());
            foreach (clsLineItemMaster oLIM in this)
            {
                oLIM.Sort();
                oLIM.LineItems?.Sort(new LineItemComparer());
            }
        }

        public void StoreAllHashCodes()
        {
            foreach (clsLineItemMaster oLIM in this)
            {
                oLIM.StoreAllHashCodes();
            }
        }

        public void LoadSerialization(string sXML)
        {
            var xdoDoc = new XmlDocument();
            xdoDoc.LoadXml(sXML);
            LoadSerialization(xdoDoc.DocumentElement);
        }

        /// <summary>
        /// Adds one master per child of the root, keeping any masters already present.
        /// </summary>
        public void LoadSerialization(XmlNode oRootNode)
        {
            foreach (XmlNode oNode in oRootNode.ChildNodes)
            {
                var oLIM = new clsLineItemMaster();
                oLIM.LoadSerialization(oNode);
                Add(oLIM);
            }
        }

        public string GetSerialization()
        {
            return GetSerialization(false);
        }

        /// <summary>
        /// Get the serialzation string for this object
        /// </summary>
        /// <param name="IncludeCustomerPricing">if TRUE this will load the customer pricing for this LineItemMasterList (used for hashing)</param>
        public string GetSerialization(bool IncludeCustomerPricing)
        {
            var strBuilder = new System.Text.StringBuilder();
            var writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("lineitemmasters");
            foreach (clsLineItemMaster oLiM in this)
            {
                writer.WriteRaw(oLiM.GetSerialization(IncludeCustomerPricing));
            }
            writer.WriteEndElement();

            writer.Flush();
            writer.Close();
            return (strBuilder.ToString());
        }

        /// <summary>
        /// Get the serialzation string for this object
        /// </summary>
        /// <param name="IncludeCustomerPricing">if TRUE this will load the customer pricing for this LineItemMasterList (used for hashing)</param>
        public string GetSerialization(bool IncludeCustomerPricing, bool ForHashing)
        {
            // Same layout as the one-flag overload; ForHashing is passed through to each master's
            // own serializer.
            var strBuilder = new System.Text.StringBuilder();
            var writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("lineitemmasters");
            foreach (clsLineItemMaster oLiM in this)
            {
                writer.WriteRaw(oLiM.GetSerialization(IncludeCustomerPricing, ForHashing));
            }
            writer.WriteEndElement();

            writer.Flush();
            writer.Close();
            return (strBuilder.ToString());
        }
    }
}

/*
 * Collects hashes for a line item master: its unit configuration, its unit drawing, a list of
 * per-line-item hash records and additional drawing hashes. All of them are written into one
 * binary record. The constructor creates every member, so a fresh object can be serialized at
 * once. Children share the caller's writer or reader, so the write and read sequences must match
 * exactly.
 */
using WeltaRia.WebCommon;
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class LineItemMasterHashCodeData : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        private FENMEROHashCode m_oUnitConfigurationHash;
        private FENMEROHashCode m_oUnitDrawingHash;
        private LineItemHashCodeDataList m_oLineItems;
        private FENMEROHashCodeList m_oAdditionalDrawings;

        public LineItemMasterHashCodeData()
        {
            m_oLineItems = new LineItemHashCodeDataList();
            m_oUnitConfigurationHash = new FENMEROHashCode();
            m_oUnitDrawingHash = new FENMEROHashCode();
            m_oAdditionalDrawings = new FENMEROHashCodeList();
        }

        public FENMEROHashCode UnitConfigurationHash
        {
            get { return m_oUnitConfigurationHash; }
            set { m_oUnitConfigurationHash = value; }
        }

        public FENMEROHashCode UnitDrawingHash
        {
            get { return m_oUnitDrawingHash; }
            set { m_oUnitDrawingHash = value; }
        }

        public LineItemHashCodeDataList LineItems
        {
            get { return m_oLineItems; }
            set { m_oLineItems = value; }
        }

        public FENMEROHashCodeList AdditionalDrawings
        {
            get { return m_oAdditionalDrawings; }
            set { m_oAdditionalDrawings = value; }
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // The drawing hash is written before the configuration hash, the reverse of the field
            // and property order; the load method follows the same sequence, and any reordering
            // must be made in both.
            m_oUnitDrawingHash.GetBinarySerialization(writer);
            m_oUnitConfigurationHash.GetBinarySerialization(writer);
            m_oLineItems.GetBinarySerialization(writer);
            m_oAdditionalDrawings.GetBinarySerialization(writer);

            return (SerializationWriter.ReturnData(writer, CalledFromParent));
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A leading version other than 1 throws before any member is touched.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion) { throw new Exception("Version mismatch - verify that client & server have same DLL versions"); }

            m_oUnitDrawingHash.LoadBinarySerialization(reader);
            m_oUnitConfigurationHash.LoadBinarySerialization(reader);
            m_oLineItems.LoadBinarySerialization(reader);
            m_oAdditionalDrawings.LoadBinarySerialization(reader);
            
            // Only a top-level load closes the reader, so a parent list can go on reading the next
            // record.
            if (CalledFromParent == false)
            {
                reader.Close();
            }
        }

        public void PurgeDuplicates(clsLineItemMaster oLIM)
        {
        }
    }
}

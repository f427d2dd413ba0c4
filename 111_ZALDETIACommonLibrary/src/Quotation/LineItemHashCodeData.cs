/*
 * Groups the hash of a line item's unit drawing with a list of hashes for its additional drawings
 * and serializes both into one binary record. The constructor creates both members, so
 * serialization finds no null reference unless a setter assigns one. Each child writes into and
 * reads from the same writer or reader. The order is therefore fixed: a leading version that must
 * equal 1, then the unit drawing, then the additional drawings, in both methods.
 */
using WeltaRia.WebCommon;
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class LineItemHashCodeData : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        private FENMEROHashCode m_oUnitDrawingHash;
        private FENMEROHashCodeList m_oAdditionalDrawings;

        public LineItemHashCodeData()
        {
            m_oUnitDrawingHash = new FENMEROHashCode();
            m_oAdditionalDrawings = new FENMEROHashCodeList();
        }

        public FENMEROHashCode UnitDrawingHash
        {
            get { return m_oUnitDrawingHash; }
            set { m_oUnitDrawingHash = value; }
        }

        public FENMEROHashCodeList AdditionalDrawings
        {
            get { return m_oAdditionalDrawings; }
            set { m_oAdditionalDrawings = value; }
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            m_oUnitDrawingHash.GetBinarySerialization(writer);
            m_oAdditionalDrawings.GetBinarySerialization(writer);

            return (SerializationWriter.ReturnData(writer, CalledFromParent));
        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion) { throw new Exception("Version mismatch - verify that client & server have same DLL versions"); }

            m_oUnitDrawingHash.LoadBinarySerialization(reader);
            m_oAdditionalDrawings.LoadBinarySerialization(reader);

            if (CalledFromParent == false)
            {
                reader.Close();
            }
        }
    }
}

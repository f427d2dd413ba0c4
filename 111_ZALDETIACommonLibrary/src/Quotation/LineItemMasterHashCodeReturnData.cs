/*
 * Carries an ID and a flag telling whether the server already has data for that ID, as a binary
 * record of version, optimized short ID and boolean. The read order mirrors the write order, and a
 * version other than 1 throws. The reader is closed only when the record is read on its own rather
 * than inside a parent.
 */
using WeltaRia.WebCommon;
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class LineItemMasterHashCodeReturnData : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        private short m_iID;
        private bool m_bServerHasData;

        public short ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        public bool ServerHasData
        {
            get { return m_bServerHasData; }
            set { m_bServerHasData = value; }
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(ID);
            writer.Write(ServerHasData);
            return (SerializationWriter.ReturnData(writer, CalledFromParent));
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion) { throw new Exception("Version mismatch - verify that client & server have same DLL versions"); }

            ID = reader.ReadOptimizedInt16();
            ServerHasData = reader.ReadBoolean();
            
            if (CalledFromParent == false)
            {
                reader.Close();
            }
        }
    }
}

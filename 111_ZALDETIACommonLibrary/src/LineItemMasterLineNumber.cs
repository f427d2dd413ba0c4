/*
 * Groups one major line number with the minor numbers under it, so 1.1 and 1.15 are held as
 * LineNumber 1 with LineItemNumbers 1 and 15, and converts it to and from a binary form. The
 * writer emits a version, the major number and the minor list packed as a byte array, and the
 * loader reads them back in that same order.
 */
using System;
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class is used to handle the list of the major/minor line numbers.
    /// </summary>
    public class LineItemMasterLineNumber : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        private int m_iLineNumber;           //i.e. 1, for 1.1
        private List<int> m_iLineItemNumbers;          //i.e. 15 for 1.15

        public LineItemMasterLineNumber()
        {
            // The list exists from construction, so callers can add to LineItemNumbers without a
            // null check.
            m_iLineItemNumbers = new List<int>();
        }

        public int LineNumber { get => m_iLineNumber; set => m_iLineNumber = value; }

        public List<int> LineItemNumbers { get => m_iLineItemNumbers; set => m_iLineItemNumbers = value; }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(LineNumber);
            writer.Write(BaseSerializationHelper.GetIntBinarySerialization(LineItemNumbers, false));

            return SerializationWriter.ReturnData(writer,CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iVersion = reader.ReadOptimizedInt16();
            // Data stored under any other version number is rejected with an exception before any
            // field is read.
            if (iVersion != m_iBinarySerializeVersion) { throw new Exception(SerializationReader.GetVersionMismatchMessage()); }

            this.LineNumber = reader.ReadInt32();
            this.LineItemNumbers = BaseSerializationHelper.LoadIntBinarySerialization(reader.ReadByteArray(), false);

            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
    }
}

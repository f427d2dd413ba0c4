/*
 * Carries one baseline record and converts it to and from the binary form of
 * WELLERIABinarySerialization. The record holds a test session run with its label, test case, test
 * group, baseline session and PK version. Both override methods go through the same fields in the
 * same order, so a field added to one must be added at the same place in the other.
 */
using System;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class BaseLineData : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first and checked on load; any other stored version throws.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        public DateTime TestSessionRunDateTime { get; set; }

        public int TestSessionID { get; set; }

        public string SessionLabel { get; set; }

        public int TestCaseID { get; set; }

        public int TestGroupID { get; set; }

        public int BaseLineSessionID { get; set; }

        public int PKVersion { get; set; }


        #region WeltaRia.WebCommon.WELLERIABinarySerialization Members

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(TestSessionRunDateTime);
            writer.WriteOptimized(TestSessionID);
            writer.WriteOptimized(SessionLabel);
            writer.WriteOptimized(TestCaseID);
            writer.WriteOptimized(TestGroupID);
            writer.WriteOptimized(BaseLineSessionID);
            writer.WriteOptimized(PKVersion);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            TestSessionRunDateTime = reader.ReadDateTime();
            TestSessionID = reader.ReadOptimizedInt32();
            SessionLabel = reader.ReadOptimizedString();
            TestCaseID = reader.ReadOptimizedInt32();
            TestGroupID = reader.ReadOptimizedInt32();
            BaseLineSessionID = reader.ReadOptimizedInt32();
            PKVersion = reader.ReadOptimizedInt32();

            // Only a top-level load closes the reader; when a parent object drives the load, the
            // reader is left open for it.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }
}

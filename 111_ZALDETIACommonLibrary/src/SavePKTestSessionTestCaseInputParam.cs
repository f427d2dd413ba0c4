/*
 * Wraps a list of PKTestSessionTestCase objects in one binary-serializable parameter. The list is
 * written as a count followed by each item's own binary form, and read back the same way.
 */
using System;
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A class used for passing input param to SavePKTestSessionTestCases() method in PKTestingManager.
    /// It holds the created or modified PKTestSessionTestCase list.
    /// </summary>
    public class SavePKTestSessionTestCaseInputParam : WELLERIABinarySerialization
    {
        private const Int16 m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Starts with an empty list so callers can add items directly.
        /// </summary>
        public SavePKTestSessionTestCaseInputParam()
        {
            TestSessionTestCases = new List<PKTestSessionTestCase>();
        }

        /// <summary>
        /// Keeps the caller's list reference, so later changes to that list show here; a null list
        /// is allowed and serializes as a count of 0.
        /// </summary>
        public SavePKTestSessionTestCaseInputParam(List<PKTestSessionTestCase> testSessionTestCases)
        {
            this.TestSessionTestCases = testSessionTestCases;
        }

        public List<PKTestSessionTestCase> TestSessionTestCases { get; set; }

        #region WeltaRia.WebCommon.WELLERIABinarySerialization Members

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // A null and an empty list both write a count of 0; with two items the stream holds
            // the version, 2, then the two item records in list order.
            int testSessionTestCaseCount = 0;
            if ((this.TestSessionTestCases != null) && (this.TestSessionTestCases.Count > 0))
            {
                testSessionTestCaseCount = this.TestSessionTestCases.Count;
            }

            writer.WriteOptimized(testSessionTestCaseCount);

            if (testSessionTestCaseCount > 0)
            {
                foreach (var testSessionTestCase in this.TestSessionTestCases)
                {
                    testSessionTestCase.GetBinarySerialization(writer);
                }
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            // Items are appended to whatever the list already holds, so loading into an instance
            // that already has items adds to them; with a count of 0 the list is left as it is,
            // even null.
            int testSessionTestCaseCount = reader.ReadOptimizedInt32();
            if (testSessionTestCaseCount > 0)
            {
                for (int i = 0; i < testSessionTestCaseCount; i++)
                {
                    var testSessionTestCase = new PKTestSessionTestCase();
                    testSessionTestCase.LoadBinarySerialization(reader);

                    if (this.TestSessionTestCases == null)
                    {
                        this.TestSessionTestCases = new List<PKTestSessionTestCase>();
                    }
                    this.TestSessionTestCases.Add(testSessionTestCase);
                }
            }

            if (!CalledFromParent)
                reader.Close();
        }

        #endregion
    }
}

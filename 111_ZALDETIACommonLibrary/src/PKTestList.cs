using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A collection of PKTests.
    /// </summary>
    [XmlInclude(typeof(PKTest))]
    public class PKTestList : WELLERIABinarySerializationList<PKTest>
    {
        #region Constructors
        public PKTestList() { }
        public PKTestList(int capacity) : base(capacity) { }
        public PKTestList(IEnumerable<PKTest> collection) : base(collection) { }
        #endregion
        #region Binary Serialization

        /// <summary>
        /// The current version of this serialization
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// The current version of this serialization
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        /// <summary>
        /// ChildObject type
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(PKTest); }
        }

        #endregion

        #region XML Serialization
        /// <summary>
        /// Returns an XML doc string describing the PKTests 
        /// contained by this object.
        /// </summary>
        /// <returns>Returns an XML doc string as described above.</returns>
        public string GetSerialization()
        {
            StringBuilder strBuilder = new StringBuilder();
            // This writer is closed below rather than disposed, so an exception thrown by a PKTest
            // while writing leaves it unclosed and the partial text is not returned.
            XmlWriter writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("PKTests");
            foreach (PKTest PKTest_loopVariable in this)
            {
                PKTest_loopVariable.WriteSerialization(writer);
            }
            writer.WriteEndElement();
            // Without the flush the closing PKTests tag may still be buffered when the builder is
            // read.
            writer.Flush();
            writer.Close();

            return strBuilder.ToString();
        }

        /// <summary>
        /// This method will load this object with the information that is going 
        /// to be deserialized.
        /// </summary>
        /// <param name="sXML">The XML doc string that is going to be deserialized into this
        /// object.</param>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);

            // Each direct child of the root becomes one PKTest, comments and whitespace nodes
            // included if the document keeps them; nothing is cleared first, so loading into a
            // non-empty list appends.
            foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
            {
                PKTest PKTest = new PKTest();
                PKTest.LoadSerialization(node);

                this.Add(PKTest);
            }
        }
        #endregion

        #region EDI Methods
        /// <summary>
        /// Checks if this PKTestList has any EDI Imported PKTests.
        /// </summary>
        /// <returns>False if there are no PKTests that are EDI Imported, true otherwise.</returns>
        public bool ContainsEDIImportedPKTests()
        {
            // An empty list returns false; the scan stops at the first EDI-imported test.
            foreach (PKTest PK in this)
            {
                if (PK.EDIImported)
                {
                    return true;
                }
            }

            return false;
        }
        #endregion

    }
}

/*
 * Collects UnitTestResult objects and reads or writes them as one UnitTestResults XML element.
 * Lookup by window-set id goes through the base class's hashtable, keyed by the id as text.
 * Serialization hands each item to its own GetSerialization or LoadSerialization.
 */
using System.Collections;
using System.Xml;
using System.Text;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	public class UnitTestResultList: ZALDETIAArrayList3
	{
        #region Constructor

        public UnitTestResultList()
            : base()
        {
        }

        public UnitTestResultList(int capacity)
            : base(capacity)
        {
        }

        public UnitTestResultList(ICollection collection)
            : base(collection)
        {
        }

        #endregion

        #region Properties

        /// <summary>
        /// Indexes by WSID, not by position, using the id's text as the key, so 7 becomes "7". The
        /// getter returns null for an unknown id. The setter only replaces an existing entry and
        /// ignores ids that are not already present.
        /// </summary>
        public UnitTestResult this[int WSID]
        {
            get
            {
                UnitTestResult unitTestResult = null;

                if (this.m_oHashtable.ContainsKey(WSID.ToString()))
                {
                    unitTestResult = (UnitTestResult)this.m_oHashtable[WSID.ToString()];
                }
                return unitTestResult;
            }
            set
            {
                if (this.m_oHashtable.ContainsKey(WSID.ToString()))
                {
                    this.m_oHashtable[WSID.ToString()] = value;
                }
            }
        }


        #endregion

        #region Serialization

        public string GetSerialization()
        {
            XmlWriter oXmlWriter;
            StringBuilder oStringBuilder = new StringBuilder();
            oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());
            oXmlWriter.WriteStartElement("UnitTestResults");
            foreach (UnitTestResult oUnitTestResult in this)
            {
                // Each item's XML is written raw and unescaped, so the items appear as child
                // elements in list order.
                oXmlWriter.WriteRaw(oUnitTestResult.GetSerialization());
            }
            oXmlWriter.WriteEndElement();
            oXmlWriter.Flush();
            oXmlWriter.Close();
            return oStringBuilder.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument oXMLDoc = new XmlDocument();
            oXMLDoc.XmlResolver = null;

            oXMLDoc.LoadXml(sXML);
            XmlNode oListNode = oXMLDoc.DocumentElement;

            UnitTestResult oUnitTestResult;

            // Every child of the root becomes a new result appended to the list. Items already in
            // the list are kept.
            foreach (XmlNode oXmlNode in oListNode.ChildNodes)
            {
                oUnitTestResult = new UnitTestResult();
                oUnitTestResult.LoadSerialization(oXmlNode);
                this.Add(oUnitTestResult);
            }
        }

        #endregion

    }

}

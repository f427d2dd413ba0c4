using System.Text;
using System.Xml;

namespace ZALDETIA.History
{
    /// <summary>
    /// This is the GUI history for the Quoting App.  This history
    /// is presented to the user in special grid on the quote browser window and in
    /// the client window.  Anything the client shows to the user, the server will
    /// too (eg. line items and line item splits)
    /// </summary>
    public class QuoteHistory
    {
        /// <summary>
        /// Quote-wide history groups; the XML is a QuoteHistory root with a History wrapper around
        /// the groups.
        /// </summary>
        HistoryGroups m_oHistory;

        public QuoteHistory()
        {
            m_oHistory = new HistoryGroups();
        }

        public HistoryGroups History
        {
            get
            {
                return m_oHistory;
            }
            set
            {
                m_oHistory = value;
            }
        }

        public string GetSerialization()
        {
            StringBuilder serializedData = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(serializedData, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("QuoteHistory");

            myXmlTextWriter.WriteStartElement("History");
            this.History.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return serializedData.ToString();
        }

        /// <summary>
        /// Throws NullReferenceException if the History element is absent. Groups are added to the
        /// current collection, so loading into a populated history throws on any group name already
        /// present.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            XmlNode node = doc.DocumentElement.SelectSingleNode("History");
            // InnerXml of the wrapper is the HistoryGroups element alone, which is re-parsed as
            // its own document; if it held more than one top-level element, LoadXml would fail.
            this.History.LoadSerialization(node.InnerXml);
        }

    }
}

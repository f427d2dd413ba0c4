/*
 * Builds a flat list of per-line-item drawing comparisons for one quotation and saves or restores
 * it as XML. Initialize takes a clsQuotation, records its ID and walks the line item masters
 * recursively, creating one LineItemMasterUnitDrawingComparison per item. GetSerialization writes
 * the quote ID and then hands one shared XmlWriter to each list entry; LoadSerialization reverses
 * this by giving each matching XML node to a new entry. FindLIMUnitDrawingComparison looks entries
 * up by line item ID.
 */
using System;
using System.Xml;
using System.Text;
using ZALDETIA.CommonLibrary.Quotation;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteUnitDrawingComparison
    {
        private Guid m_gQuoteID;

        //Unit Drawings
        #region Unit Drawings
        private List<LineItemMasterUnitDrawingComparison> m_oLineItemMasterUnitDrawings;
        #endregion
        #region Constructors

        /// <summary>
        /// Starts with an empty GUID and an empty list, so GetSerialization on a fresh object
        /// writes only the QuoteID element inside the root.
        /// </summary>
        public QuoteUnitDrawingComparison()
        {
            m_gQuoteID = Guid.Empty;
            m_oLineItemMasterUnitDrawings = new List<LineItemMasterUnitDrawingComparison>();
        }

        /// <summary>
        /// Entries are appended to whatever the list already holds; nothing is cleared first, so a
        /// second call adds a second set.
        /// </summary>
        public void Initialize(clsQuotation Quote)
        {

            // A null quote leaves both the ID and the list as they were.
            if (Quote == null)
            {
                return;
            }

            //Set Quote ID
            this.m_gQuoteID = Quote.QuotationID;

            foreach (clsLineItemMaster m_olim in Quote.LineItemMasters)
            {
                InitializeLIM(m_olim);
            }
        }

        #endregion

        #region Xml Settings and Help Methods

        //Set Get Methods for QuoteID
        public Guid QuoteID
        {
            get { return this.m_gQuoteID; }
            set { this.m_gQuoteID = value; }
        }

        #endregion

        #region Public Properties

        public List<LineItemMasterUnitDrawingComparison> LineItemMasterUnitDrawings
        {
            set
            {
                this.m_oLineItemMasterUnitDrawings = value;
            }
            get
            {
                return this.m_oLineItemMasterUnitDrawings;
            }
        }

        #endregion

        #region Public Methods
        /// <summary>
        /// Gets the XML serialzation.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer;

            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            writer = XmlWriter.Create(sb, settings);

            writer.WriteStartElement("QuoteUnitDrawingComparison", null);//[QuoteUnitDrawingComparison

            writer.WriteStartElement("QuoteID", null);
            writer.WriteString(this.m_gQuoteID.ToString());
            writer.WriteEndElement();

            // The QuoteDrawings wrapper is left out for a null or empty list; LoadSerialization
            // then finds no such node and ends with an empty list.
            if (this.m_oLineItemMasterUnitDrawings != null && this.m_oLineItemMasterUnitDrawings.Count > 0)
            {
                writer.WriteStartElement("QuoteDrawings", null);
                foreach (LineItemMasterUnitDrawingComparison ldrawl in this.m_oLineItemMasterUnitDrawings)
                {
                    // Each entry writes its own element into the same open writer, so the writer
                    // must stay open until every entry has finished; it is closed only after the
                    // outer element ends.
                    ldrawl.GetSerialization(writer);
                }
                writer.WriteEndElement();
            }

            writer.WriteEndElement();//]QuoteUnitDrawingComparison

            // Flush and Close push any buffered output into the StringBuilder; reading sb before
            // this could return incomplete text.
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Adds each item before its children, so the list is in depth-first pre-order. For
        /// example, for a parent A with children B and C, where B has child D, the order is A, B,
        /// D, C.
        /// </summary>
        private void InitializeLIM(clsLineItemMaster lim)
        {
            LineItemMasterUnitDrawingComparison comparison = new LineItemMasterUnitDrawingComparison();
            comparison.Initialize(lim);
            m_oLineItemMasterUnitDrawings.Add(comparison);
            foreach (clsLineItemMaster child in lim.LineItemMasters)
            {
                InitializeLIM(child);
            }
        }

        /// <summary>
        /// Gets the attribute value.
        /// </summary>
        /// <param name="node">The node.</param>
        /// <param name="Count">The count.</param>
        private string GetAttrValue(XmlNode node, int Count)
        {
            // Returns the attribute at position Count when the node has any attributes, and null
            // when it has none; XmlNamedNodeMap.Item returns null for an index past the end.
            XmlNamedNodeMap oAttrCol = node.Attributes;

            if (oAttrCol.Count > 0)
            {
                return oAttrCol.Item(Count).Value;
            }

            return null;
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="XML">The XML.</param>
        public void LoadSerialization(string XML)
        {
            // Null or empty XML returns at once and keeps the current ID and list.
            if (String.IsNullOrEmpty(XML))
            {
                return;
            }

            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(XML);

            XmlElement parent = xDoc.DocumentElement;//QuoteUnitDrawingComparison
            XmlNode child = parent.SelectSingleNode("QuoteID");
            if (child != null)
            {
                // The Guid constructor throws FormatException when the text is not a valid GUID.
                m_gQuoteID = new Guid(child.InnerText);
            }

            //Initialize the list since we are loading from an xml.
            if (this.m_oLineItemMasterUnitDrawings != null && this.m_oLineItemMasterUnitDrawings.Count > 0)
            {
                // Old entries are discarded so that the loaded entries replace them rather than
                // being added after them.
                this.m_oLineItemMasterUnitDrawings.Clear();
            }
            else if (this.m_oLineItemMasterUnitDrawings == null)
            {
                this.m_oLineItemMasterUnitDrawings = new List<LineItemMasterUnitDrawingComparison>();
            }

            child = parent.SelectSingleNode("QuoteDrawings");//QuoteDrawings
            if (child != null)
            {
                // Only direct children named LineItemMasterUnitDrawingComparison are read, in
                // document order, which keeps the order GetSerialization wrote.
                foreach (XmlNode ldrawl in child.SelectNodes("LineItemMasterUnitDrawingComparison"))
                {
                    LineItemMasterUnitDrawingComparison m_ld = new LineItemMasterUnitDrawingComparison();
                    m_ld.LoadSerialization(ldrawl);
                    this.m_oLineItemMasterUnitDrawings.Add(m_ld);
                }
            }
        }

        /// <summary>
        /// Linear search that returns the first entry whose LineItemMasterID equals the argument,
        /// or null when none does.
        /// </summary>
        public LineItemMasterUnitDrawingComparison FindLIMUnitDrawingComparison(Guid LineItemMasterID)
        {
            LineItemMasterUnitDrawingComparison lmudc = null;
            foreach (LineItemMasterUnitDrawingComparison oLimudc in m_oLineItemMasterUnitDrawings)
            {
                if (oLimudc.LineItemMasterID == LineItemMasterID)
                {
                    lmudc = oLimudc;
                    break;
                }
            }
            return lmudc;
        }
        #endregion
    }
}

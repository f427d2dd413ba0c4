/*
 * Holds history for a line item master and for each of its line items, and converts it to and from
 * XML. The master keeps a display line number, an all-lines-canceled flag, its own HistoryGroups
 * and a LineItemHistoryList. That list maps each line item Guid to a LineItemHistory with a line
 * number, canceled flag and HistoryGroups. Writing nests each collection's root element inside a
 * named wrapper. Reading matches elements by name and passes each wrapper's element children to
 * the matching collection's loader.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Xml;
using System.Text;


namespace ZALDETIA.History
{
    public class LineItemMasterHistory
    {
        #region member variables
        /// <summary>
        /// A display value only: it is stored and serialized as is and is not used as a key.
        /// </summary>
        private int m_iLineNumberForDisplay;
        /// <summary>
        /// Per-line histories keyed by line item Guid; the constructor creates this list empty.
        /// </summary>
        private LineItemHistoryList m_oLineItemHistory;
        /// <summary>
        /// History groups for the master itself, separate from the groups held for each line.
        /// </summary>
        private HistoryGroups m_oHistory;
        #endregion

        #region Constructors
        public LineItemMasterHistory()
        {
            m_oLineItemHistory = new LineItemHistoryList();
            m_oHistory = new HistoryGroups();
        }
        #endregion Constructors

        #region Properties
        public int LineNumberForDisplay
        {
            get
            {
                return m_iLineNumberForDisplay;
            }
            set
            {
                m_iLineNumberForDisplay = value;
            }
        }

        public LineItemHistoryList LineItemHistory
        {
            get
            {
                return m_oLineItemHistory;
            }
            set
            {
                m_oLineItemHistory = value;
            }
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

        /// <summary>
        /// Written as "True" or "False" by bool.ToString, which Boolean.Parse reads back.
        /// </summary>
        public bool AllLinesCanceled { get; set; }

        #endregion properties

        #region XML serialization/deserialization

        /// <summary>
        /// Unlike the other serializers here, there is no XmlWriter overload, so this method builds
        /// the whole document, rooted at LineItemMasterHistory.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder serializedData = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(serializedData, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("LineItemMasterHistory");

            myXmlTextWriter.WriteStartElement("LineNumberForDisplay");
            myXmlTextWriter.WriteString(this.LineNumberForDisplay.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("History");
            this.LineItemHistory.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.WriteEndElement();

            // The wrapper and the collection's own root share a name, so the output nests as
            // HistoryGroups/HistoryGroups/HistoryGroup.
            myXmlTextWriter.WriteStartElement("HistoryGroups");
            this.History.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("AllLinesCanceled");
            myXmlTextWriter.WriteString(this.AllLinesCanceled.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
            // The writer is flushed and closed before the builder is read, so that all buffered
            // output is in the returned string.
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return serializedData.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            LoadSerialization((XmlNode)doc.DocumentElement);
        }

        /// <summary>
        /// Reads only element children and matches them by name. Unknown names are ignored, and a
        /// missing element leaves its property at its current value; for example, AllLinesCanceled
        /// stays false on a new object.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            foreach (XmlNode child in node.ChildNodes)
            {
                if (child.NodeType == XmlNodeType.Element)
                {
                    switch (child.Name)
                    {
                        case "LineNumberForDisplay":
                            // Int32.Parse throws on empty or non-numeric text.
                            this.LineNumberForDisplay = Int32.Parse(child.InnerText);
                            break;
                        case "History":
                            {
                                // The History wrapper holds the LineItemHistoryList element. Each
                                // element child is passed on, and LineItemHistoryList reads that
                                // node's own children as separate line histories.
                                foreach (XmlNode hc in child.ChildNodes)
                                {
                                    if (hc.NodeType == XmlNodeType.Element)
                                    {
                                        // Histories are added to the existing list, so a line item
                                        // Guid already present makes Add throw.
                                        this.LineItemHistory.LoadSerialization(hc);
                                    }
                                 }
                            }
                            break;
                        case "HistoryGroups":
                            {
                                foreach (XmlNode hg in child.ChildNodes)
                                {
                                    if (hg.NodeType == XmlNodeType.Element)
                                    {
                                        // The same pattern applies to the master's own groups: the
                                        // inner HistoryGroups element is passed on, and its
                                        // children become groups.
                                        this.History.LoadSerialization(hg);
                                    }
                                }
                            }
                            break;
                        case "AllLinesCanceled":
                            this.AllLinesCanceled = Boolean.Parse(child.InnerText);
                            break;
                        default:
                            break;
                    }

                }
            }
        }

        #endregion XML serialization/deserialization
    }

    /// <summary>
    /// The history of each line item, keyed by the line item ID.
    /// </summary>
    public class LineItemHistoryList : System.Collections.Generic.Dictionary<System.Guid, LineItemHistory>
    {
        /// <summary>
        /// Creates and stores a new, empty history for the line; an ID already in the list makes
        /// Add throw.
        /// </summary>
        public LineItemHistory AddLineItemHistory(System.Guid lineItemID, int lineNumber)
        {
            LineItemHistory history = new LineItemHistory(lineItemID, lineNumber);
            this.Add(lineItemID, history);

            return history;
        }

        #region Xml Serialization/deserialization

        public string GetSerialization()
        {
            StringBuilder serializedData = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(serializedData, XmlSettingHelper.GetSettings());
            this.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return serializedData.ToString();
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // Each line's history is written in the dictionary's enumeration order.
            myXmlTextWriter.WriteStartElement("LineItemHistoryList");

            foreach (LineItemHistory lih in this.Values)
            {
                lih.GetSerialization(myXmlTextWriter);
            }

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            this.LoadSerialization((XmlNode)doc.DocumentElement);
        }

        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            // Every child of rootNode is read as a LineItemHistory and keyed by the LineItemID
            // found inside it. A child with no LineItemID element is keyed by Guid.Empty, so two
            // such children collide and throw.
            foreach (XmlNode child in rootNode.ChildNodes)
            {
                LineItemHistory history = new LineItemHistory();
                history.LoadSerialization(child);
                this.Add(history.LineItemID, history);
            }
        }

        #endregion Xml Serialization/deserialization
    }

    /// <summary>
    /// Per-line history: the line item's Guid, its line number, a canceled flag and the line's
    /// HistoryGroups, serialized as a LineItemHistory element.
    /// </summary>
    public class LineItemHistory
    {
        #region member variables
        private Guid m_gLineItemID;
        private int m_iLineNumber;
        private HistoryGroups m_oHistory;
        #endregion member variables

        #region Constructors
        /// <summary>
        /// Constructor for an empty line item history
        /// </summary>
        public LineItemHistory()
            : this(Guid.Empty, 0)
        {

        }

        /// <summary>
        /// Constructor that accepts the line item ID and the line number
        /// </summary>
        /// <param name="lineItemID">The line item ID</param>
        /// <param name="lineNumber">The line number</param>
        public LineItemHistory(Guid lineItemID, int lineNumber)
        {
            // The parameterless constructor chains here with Guid.Empty and 0, so every
            // LineItemHistory starts with an empty HistoryGroups.
            m_gLineItemID = lineItemID;
            m_iLineNumber = lineNumber;
            m_oHistory = new HistoryGroups();
        }
        #endregion constructors

        #region member variable properties
        public Guid LineItemID
        {
            get
            {
                return this.m_gLineItemID;
            }
            set
            {
                this.m_gLineItemID = value;
            }
        }

        /// <summary>
        /// Gets or sets line number
        /// </summary>
        public int LineNumber
        {
            get
            {
                return m_iLineNumber;
            }
            set
            {
                m_iLineNumber = value;
            }
        }

        /// <summary>
        /// Gets or sets history
        /// </summary>

        public HistoryGroups History
        {
            get
            {
                return m_oHistory;
            }
            set
            {
                this.m_oHistory = value;
            }
        }

        /// <summary>
        /// Gets or sets whether the line is canceled.
        /// </summary>
        public bool Canceled { get; set;}


        #endregion member variable properties

        #region Xml Serialization/deserialization

        public string GetSerialization()
        {
            StringBuilder serializedData = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(serializedData, XmlSettingHelper.GetSettings());
            this.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return serializedData.ToString();
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("LineItemHistory");

            myXmlTextWriter.WriteStartElement("LineItemID");
            // Guid.ToString writes the default hyphenated form, which the Guid(string) constructor
            // in LoadSerialization parses back.
            myXmlTextWriter.WriteString(m_gLineItemID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LineNumber");
            myXmlTextWriter.WriteString(this.LineNumber.ToString());
            myXmlTextWriter.WriteEndElement();

            // History wraps the groups' own root element, so the output nests as
            // LineItemHistory/History/HistoryGroups/HistoryGroup.
            myXmlTextWriter.WriteStartElement("History");
            this.History.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Canceled");
            myXmlTextWriter.WriteString(this.Canceled.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            this.LoadSerialization((XmlNode)doc.DocumentElement);
        }

        /// <summary>
        /// Reads elements by name, as LineItemMasterHistory does: unknown elements are skipped and
        /// a missing one keeps its current value, so LineItemID stays Guid.Empty on a new object.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            foreach (XmlNode child in node.ChildNodes)
            {
                if (child.NodeType == XmlNodeType.Element)
                {
                    switch (child.Name)
                    {
                        case "LineItemID":
                            // Sets the field directly; the Guid constructor throws on text that is
                            // not a Guid.
                            this.m_gLineItemID = new System.Guid(child.InnerText);
                            break;
                        case "LineNumber":
                            this.m_iLineNumber = Int32.Parse(child.InnerText);
                            break;
                        case "History":
                            {
                                foreach (XmlNode hc in child.ChildNodes)
                                {
                                    if (hc.NodeType == XmlNodeType.Element)
                                    {
                                        // Groups are added to the current HistoryGroups, so a
                                        // group backend name already present throws.
                                        this.History.LoadSerialization(hc);
                                    }
                                }
                            }
                            break;
                        case "Canceled":
                            // Boolean.Parse accepts "True" or "False" in any letter case and
                            // throws on any other text.
                            this.Canceled = Boolean.Parse(child.InnerText);
                            break;
                        default:
                            break;
                    }
                }
            }
        }

        #endregion Xml Serialization/deserialization
    }
}

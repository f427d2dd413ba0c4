/*
 * Builds a tree of hash snapshots for a line item master: its own hash and check digit, one
 * AdditionalDrawingsUnitDrawingComparison per additional drawing, and one
 * LineItemUnitDrawingComparison per line item. Each line item comparison recursively holds its
 * child items. Initialize builds the tree from a clsLineItemMaster. GetSerialization turns the
 * tree into an XML string, and LoadSerialization rebuilds it from that string, with each level
 * delegating to the same-named methods of the nested classes. The two Find methods then look up a
 * line item by ID or an additional drawing by name and section in the top level of the lists.
 */
#region Using Statements

using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;

#endregion

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Used to compare unit drawings in a line item master against what we hold in soft cache.
    /// Does not hold the images itself, only info needed to know if the underlying unit drawing
    /// hashcode is different and we need to resend the image from the server
    /// </summary>
    public class LineItemMasterUnitDrawingComparison
    {
        #region Constructors and Member variables

        /// <summary>
        /// Guid.Empty until Initialize or LoadSerialization assigns the master's ID.
        /// </summary>
        private Guid m_gLineItemMasterID;
        private string m_sUnitDrawingHashCode;
        private int m_iUnitDrawingHashCheckDigit;

        /// <summary>
        /// Holds only the master's direct line items. Deeper items live inside each
        /// LineItemUnitDrawingComparison's own list.
        /// </summary>
        private List<LineItemUnitDrawingComparison> m_oLineItemUnitDrawings;
        /// <summary>
        /// Holds the master's own additional drawings, as opposed to those attached to individual
        /// line items.
        /// </summary>
        private List<AdditionalDrawingsUnitDrawingComparison> m_oAdditionalDrawingsImage;

        /// <summary>
        /// Both lists start empty rather than null, so the Find methods can iterate right after
        /// construction.
        /// </summary>
        public LineItemMasterUnitDrawingComparison() : base()
        {
            m_oLineItemUnitDrawings = new List<LineItemUnitDrawingComparison>();
            m_oAdditionalDrawingsImage = new List<AdditionalDrawingsUnitDrawingComparison>();

            m_gLineItemMasterID = Guid.Empty;
            m_sUnitDrawingHashCode = "";
            m_iUnitDrawingHashCheckDigit = -1;
        }

        /// <summary>
        /// Take the line item master we were passed in and fill our local member variables with the
        /// information we use in compare.
        /// </summary>
        /// <param name="Master"></param>
        public void Initialize(clsLineItemMaster Master)
        {
            // A null master leaves the object unchanged, including any lists already present.
            if (Master == null)
                return;
            
            // The ID is copied whether or not primes are loaded. Only the hash values depend on
            // HasHadPrimesLoaded.
            m_gLineItemMasterID = Master.LineItemMasterID;
            if (Master.HasHadPrimesLoaded)
            {
                m_sUnitDrawingHashCode = Master.UnitDrawingHashCode;
                m_iUnitDrawingHashCheckDigit = Master.UnitDrawingHashCheckDigit;
            }
            else
            {
                // These are the same defaults the constructor sets, so a master without loaded
                // primes looks like a freshly built comparison.
                m_sUnitDrawingHashCode = "";
                m_iUnitDrawingHashCheckDigit = -1;
            }

            // Fresh lists replace the old ones instead of clearing them. A list obtained earlier
            // through the AdditionalDrawingsImage or LineItemUnitDrawings properties therefore
            // keeps its previous contents and no longer belongs to this object.
            m_oAdditionalDrawingsImage = new List<AdditionalDrawingsUnitDrawingComparison>();
            m_oLineItemUnitDrawings = new List<LineItemUnitDrawingComparison>();

            // Each line item's Initialize recurses through that item's own children, so the whole
            // line item tree is captured here.
            foreach (clsLineItem oLineItem in Master.LineItems)
            {
                LineItemUnitDrawingComparison oUnitDrawingComparison = new LineItemUnitDrawingComparison();
                oUnitDrawingComparison.Initialize(oLineItem);
                m_oLineItemUnitDrawings.Add(oUnitDrawingComparison);
            }

            // Each additional drawing takes its name, section and, when primes are loaded, its
            // hash.
            foreach (LineItemDrawing oDrawing in Master.AdditionalDrawings)
            {
                AdditionalDrawingsUnitDrawingComparison oUnitDrawingComparison = new AdditionalDrawingsUnitDrawingComparison();
                oUnitDrawingComparison.Initialize(oDrawing);
                m_oAdditionalDrawingsImage.Add(oUnitDrawingComparison);
            }
        }
        #endregion

        #region Properties
        public Guid LineItemMasterID
        {
            get { return m_gLineItemMasterID; }
            set { m_gLineItemMasterID = value; }
        }

        public string UnitDrawingHashCode
        {
            get { return m_sUnitDrawingHashCode; }
            set { m_sUnitDrawingHashCode = value; }
        }

        public int HashCodeCheckDigit
        {
            get { return m_iUnitDrawingHashCheckDigit; }
            set { m_iUnitDrawingHashCheckDigit = value; }
        }

        /// <summary>
        /// The setter accepts null. GetSerialization skips a null list, and LoadSerialization
        /// replaces it with an empty one.
        /// </summary>
        public List<AdditionalDrawingsUnitDrawingComparison> AdditionalDrawingsImage
        {
            get { return m_oAdditionalDrawingsImage; }
            set { m_oAdditionalDrawingsImage = value; }
        }

        public List<LineItemUnitDrawingComparison> LineItemUnitDrawings
        {
            get { return m_oLineItemUnitDrawings; }
            set { m_oLineItemUnitDrawings = value; }
        }

        #endregion

        #region Serialization Methods
        /// <summary>
        /// The writer writes into a StringBuilder using the settings from XmlSettingHelper. The
        /// string is read only after Flush and Close, so all buffered output, including closing
        /// tags, has reached the builder.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder oSB = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
            GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return oSB.ToString();
        }

        /// <summary>
        /// Writes the master's ID, hash and check digit, then the nested lists. The ID uses
        /// Guid.ToString, which the Guid constructor in LoadSerialization parses back.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            if (myXmlTextWriter == null)
                return;

            myXmlTextWriter.WriteStartElement("LineItemMasterUnitDrawingComparison");
                myXmlTextWriter.WriteStartElement("LineItemMasterID"); myXmlTextWriter.WriteString(m_gLineItemMasterID.ToString()); myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("HashCode"); myXmlTextWriter.WriteString(m_sUnitDrawingHashCode); myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("HashCodeCheckDigit"); myXmlTextWriter.WriteString(m_iUnitDrawingHashCheckDigit.ToString()); myXmlTextWriter.WriteEndElement();

                // The AdditionalImages wrapper is written only when at least one drawing exists.
                // An empty list and a null list both produce no element, and both load back as an
                // empty list.
                if (m_oAdditionalDrawingsImage != null && m_oAdditionalDrawingsImage.Count > 0)
                {
                    myXmlTextWriter.WriteStartElement("AdditionalImages"); 
                    foreach (AdditionalDrawingsUnitDrawingComparison oDrawing in m_oAdditionalDrawingsImage)
                        oDrawing.GetSerialization(myXmlTextWriter);
                    myXmlTextWriter.WriteEndElement();
                }

                // The top-level wrapper is named MasterLineItemUnitDrawings, while nested line
                // items use ChildLineItemUnitDrawings, so the loader for each level must select
                // its own name.
                if (m_oLineItemUnitDrawings != null && m_oLineItemUnitDrawings.Count > 0)
                {
                    myXmlTextWriter.WriteStartElement("MasterLineItemUnitDrawings"); 
                    foreach (LineItemUnitDrawingComparison oUnitDrawingComparison in m_oLineItemUnitDrawings)
                        oUnitDrawingComparison.GetSerialization(myXmlTextWriter);
                    myXmlTextWriter.WriteEndElement();
                }

            myXmlTextWriter.WriteEndElement(); //"LineItemMasterUnitDrawingComparison"
        }

        /// <summary>
        /// A null or empty string is ignored and the object keeps its current state.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            if(string.IsNullOrEmpty(serialization))
                return;

            System.Xml.XmlDocument oDocument = new System.Xml.XmlDocument();
            oDocument.LoadXml(serialization);
            // The child lookups run against the document's first child node, so that node must be
            // the LineItemMasterUnitDrawingComparison element that GetSerialization writes.
            this.LoadSerialization(oDocument.FirstChild);
        }

        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            System.Xml.XmlNode myNode = rootNode.SelectSingleNode("LineItemMasterID");
            // Unlike the integer fields, this has no fallback: empty or malformed text makes the
            // Guid constructor throw.
            if (myNode != null) { m_gLineItemMasterID = new Guid(myNode.InnerText); }

            myNode = rootNode.SelectSingleNode("HashCode");
            if (myNode != null) { m_sUnitDrawingHashCode = myNode.InnerText; }

            myNode = rootNode.SelectSingleNode("HashCodeCheckDigit");
            if (myNode != null) 
            { 
                // A failed parse would leave 0, so it is reset to -1. For example, "7" gives 7 and
                // "" gives -1.
                if (!int.TryParse(myNode.InnerText, out m_iUnitDrawingHashCheckDigit))
                    m_iUnitDrawingHashCheckDigit = -1;
            }

            // Existing entries are cleared before repopulating, so loading into a used object does
            // not append duplicates. A null list is replaced, and an empty list is left as is.
            if (m_oAdditionalDrawingsImage != null && m_oAdditionalDrawingsImage.Count > 0)
                m_oAdditionalDrawingsImage.Clear();
            else if (m_oAdditionalDrawingsImage == null)
                m_oAdditionalDrawingsImage = new List<AdditionalDrawingsUnitDrawingComparison>();

            if (m_oLineItemUnitDrawings != null && m_oLineItemUnitDrawings.Count > 0)
                m_oLineItemUnitDrawings.Clear();
            else if (m_oLineItemUnitDrawings == null)
                m_oLineItemUnitDrawings = new List<LineItemUnitDrawingComparison>();

            myNode = rootNode.SelectSingleNode("AdditionalImages");
            if (myNode != null)
            {
                // Each matched element is passed as the root node of a new comparison, whose
                // LoadSerialization reads the Name, DrawingSection and other children relative to
                // it.
                foreach (System.Xml.XmlNode oNode in myNode.SelectNodes("AdditionalDrawingsUnitDrawingComparison"))
                {
                    AdditionalDrawingsUnitDrawingComparison oDrawingComparison = new AdditionalDrawingsUnitDrawingComparison();
                    oDrawingComparison.LoadSerialization(oNode);
                    m_oAdditionalDrawingsImage.Add(oDrawingComparison);
                }
            }

            myNode = rootNode.SelectSingleNode("MasterLineItemUnitDrawings");
            if (myNode != null)
            {
                // Each LineItemUnitDrawingComparison.LoadSerialization call rebuilds that item's
                // own nested children as well.
                foreach (System.Xml.XmlNode oNode in myNode.SelectNodes("LineItemUnitDrawingComparison"))
                {
                    LineItemUnitDrawingComparison oLineItemDrawingComparison = new LineItemUnitDrawingComparison();
                    oLineItemDrawingComparison.LoadSerialization(oNode);
                    m_oLineItemUnitDrawings.Add(oLineItemDrawingComparison);
                }
            }
        }
        #endregion

        #region Methods and Functions

        /// <summary>
        /// Find the matching LI in my List
        /// </summary>
        /// <param name="LineItemID"></param>
        /// <returns></returns>
        public LineItemUnitDrawingComparison FindLIUnitDrawingComparison(Guid LineItemID)
        {
            // Returns null when no top-level line item has this ID. Items nested under other line
            // items are not searched here.
            LineItemUnitDrawingComparison oComparison = null;

            foreach (LineItemUnitDrawingComparison oItem in m_oLineItemUnitDrawings)
            {
                // Equal Guids match. With duplicate IDs, the first one in list order wins.
                if (oItem.LineItemID == LineItemID)
                {
                    oComparison = oItem;
                    break;
                }
            }

            return oComparison;
        }

        /// <summary>
        /// Find the Additional Drawings UnitDrawing Comparison in my List
        /// </summary>
        /// <returns></returns>
        public AdditionalDrawingsUnitDrawingComparison FindAdditionalDrawingUnitDrawingComparison(string Name, int DrawingSection)
        {
            // Returns null when nothing matches. Only the master's own additional drawings are
            // searched, not those of its line items.
            AdditionalDrawingsUnitDrawingComparison oComparison = null;

            foreach (AdditionalDrawingsUnitDrawingComparison oItem in m_oAdditionalDrawingsImage)
            {
                // Names match ignoring case and surrounding whitespace, so "Front " matches
                // "front", but the section must be exactly equal. Name must not be null, since
                // ToLower is called on it.
                if (oItem.DrawingName.ToLower().Trim() == Name.ToLower().Trim() && oItem.DrawingSection == DrawingSection)
                {
                    oComparison = oItem;
                    break;
                }
            }

            return oComparison;
        }
        #endregion

    }
}

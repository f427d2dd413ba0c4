/*
 * Captures one line item's unit-drawing hash and check digit, one comparison per additional
 * drawing, and a comparison for every child line item. It nests recursively to mirror the line
 * item hierarchy. Initialize walks a clsLineItem and its children to build the tree.
 * GetSerialization and LoadSerialization turn it into nested XML and back, recursing through the
 * same methods on each child. The Find methods search one level of the tree: child line items by
 * ID, or additional drawings by name and section. LineItemMasterUnitDrawingComparison holds the
 * top level of these trees.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Used to compare unit drawings in a line item against what we hold in soft cache.
    /// Does not hold the images itself, only info needed to know if the underlying unit drawing
    /// hashcode is different and we need to resend the image from the server
    /// </summary>
    public class LineItemUnitDrawingComparison
    {
        #region "Private variables and corresponding public properties"

        /// <summary>
        /// Holds comparisons for this item's direct child line items. Each child holds its own
        /// children, so the depth matches the line item tree.
        /// </summary>
        private List<LineItemUnitDrawingComparison> m_oLineItemUnitDrawings;
        /// <summary>
        /// Guid.Empty until Initialize or LoadSerialization sets it, and it is the key the Find
        /// methods match on.
        /// </summary>
        private Guid m_gLineItemID;
        private string m_sUnitDrawingHashCode;
        /// <summary>
        /// -1 marks an unknown check digit, whether from the constructor, from a line item without
        /// loaded primes, or from unparseable stored text.
        /// </summary>
        private int m_iUnitDrawingHashCheckDigit;
        /// <summary>
        /// Holds the additional drawings attached to this line item itself.
        /// </summary>
        private List<AdditionalDrawingsUnitDrawingComparison> m_oAdditionalDrawingsImage;
        #region Properties

        public List<LineItemUnitDrawingComparison> LineItemUnitDrawings
        {
            get { return m_oLineItemUnitDrawings; }
            set { m_oLineItemUnitDrawings = value; }
        }

        public Guid LineItemID
        {
            get { return m_gLineItemID; }
            set { m_gLineItemID = value; }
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

        public List<AdditionalDrawingsUnitDrawingComparison> AdditionalDrawingsImage
        {
            get { return m_oAdditionalDrawingsImage; }
            set { m_oAdditionalDrawingsImage = value; }
        }
        #endregion
        #endregion

        #region Serialization Methods

        /// <summary>
        /// Writes one LineItemUnitDrawingComparison element whose child names match those
        /// LoadSerialization selects. Child line items are written by calling this method on each
        /// one, so nesting depth follows the tree. A null writer writes nothing.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            if (myXmlTextWriter == null)
                return;

			myXmlTextWriter.WriteStartElement("LineItemUnitDrawingComparison");
                myXmlTextWriter.WriteStartElement("LineItemID"); myXmlTextWriter.WriteString(m_gLineItemID.ToString()); myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("HashCode"); myXmlTextWriter.WriteString(m_sUnitDrawingHashCode); myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("HashCodeCheckDigit"); myXmlTextWriter.WriteString(m_iUnitDrawingHashCheckDigit.ToString()); myXmlTextWriter.WriteEndElement();

                // The wrapper is written only for a non-empty list, so a reader finds no
                // AdditionalImages element for an item without drawings.
                if (m_oAdditionalDrawingsImage != null && m_oAdditionalDrawingsImage.Count > 0)
                {
                    myXmlTextWriter.WriteStartElement("AdditionalImages");
                    foreach (AdditionalDrawingsUnitDrawingComparison oDrawing in m_oAdditionalDrawingsImage)
                        oDrawing.GetSerialization(myXmlTextWriter);
                    myXmlTextWriter.WriteEndElement();
                }

                if (m_oLineItemUnitDrawings != null && m_oLineItemUnitDrawings.Count > 0)
                {
                    // Nested line items go under ChildLineItemUnitDrawings, a different wrapper
                    // name from the MasterLineItemUnitDrawings that the master comparison uses at
                    // its top level.
                    myXmlTextWriter.WriteStartElement("ChildLineItemUnitDrawings");
                    foreach (LineItemUnitDrawingComparison oUnitDrawingComparison in m_oLineItemUnitDrawings)
                        oUnitDrawingComparison.GetSerialization(myXmlTextWriter);
                    myXmlTextWriter.WriteEndElement();
                }

            myXmlTextWriter.WriteEndElement(); //"LineItemUnitDrawingComparison"
        }

        /// <summary>
        /// rootNode must be this item's own LineItemUnitDrawingComparison element. A missing ID,
        /// HashCode or HashCodeCheckDigit element leaves the current value, but both lists are
        /// always emptied and rebuilt from what is present.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            System.Xml.XmlNode myNode = rootNode.SelectSingleNode("LineItemID");
            // Empty or malformed text makes the Guid constructor throw, with no fallback value.
            if (myNode != null) { m_gLineItemID = new Guid(myNode.InnerText); }

            myNode = rootNode.SelectSingleNode("HashCode");
            if (myNode != null) { m_sUnitDrawingHashCode = myNode.InnerText; }

            myNode = rootNode.SelectSingleNode("HashCodeCheckDigit");
            if (myNode != null)
            {
                // A failed TryParse leaves 0 in the field, so it is reset to -1. For example, "5"
                // gives 5 and "abc" gives -1.
                if (!int.TryParse(myNode.InnerText, out m_iUnitDrawingHashCheckDigit))
                    m_iUnitDrawingHashCheckDigit = -1;
            }

            // Clearing first keeps a reload into the same object from appending to entries already
            // loaded. A null list is recreated, and an empty list is kept.
            if (m_oAdditionalDrawingsImage != null && m_oAdditionalDrawingsImage.Count > 0)
                m_oAdditionalDrawingsImage.Clear();
            else if (m_oAdditionalDrawingsImage == null)
                m_oAdditionalDrawingsImage = new List<AdditionalDrawingsUnitDrawingComparison>();

            if (m_oLineItemUnitDrawings != null && m_oLineItemUnitDrawings.Count > 0)
                m_oLineItemUnitDrawings.Clear();
            else if (m_oLineItemUnitDrawings == null)
                m_oLineItemUnitDrawings = new List<LineItemUnitDrawingComparison>();

            // SelectSingleNode looks only at direct children here, so the AdditionalImages of
            // nested items are read by their own recursive calls, not by this one.
            myNode = rootNode.SelectSingleNode("AdditionalImages");
            if (myNode != null)
            {
                foreach (System.Xml.XmlNode oNode in myNode.SelectNodes("AdditionalDrawingsUnitDrawingComparison"))
                {
                    AdditionalDrawingsUnitDrawingComparison oDrawingComparison = new AdditionalDrawingsUnitDrawingComparison();
                    oDrawingComparison.LoadSerialization(oNode);
                    m_oAdditionalDrawingsImage.Add(oDrawingComparison);
                }
            }

            myNode = rootNode.SelectSingleNode("ChildLineItemUnitDrawings");
            if (myNode != null)
            {
                // Each child element is loaded by a new comparison's LoadSerialization, which in
                // turn reads that child's own ChildLineItemUnitDrawings, so the whole subtree is
                // rebuilt.
                foreach (System.Xml.XmlNode oNode in myNode.SelectNodes("LineItemUnitDrawingComparison"))
                {
                    LineItemUnitDrawingComparison oLineItemDrawingComparison = new LineItemUnitDrawingComparison();
                    oLineItemDrawingComparison.LoadSerialization(oNode);
                    m_oLineItemUnitDrawings.Add(oLineItemDrawingComparison);
                }
            }
        }
        #endregion

        #region "Constructors and initialization method"

        /// <summary>
        /// Both lists start non-null and empty, so the Find methods and Initialize can use them
        /// without null checks after construction.
        /// </summary>
        public LineItemUnitDrawingComparison()
            : base()
        {
            m_sUnitDrawingHashCode = "";
            m_iUnitDrawingHashCheckDigit = -1;
            m_gLineItemID = Guid.Empty;
            m_oAdditionalDrawingsImage = new List<AdditionalDrawingsUnitDrawingComparison>();
            m_oLineItemUnitDrawings = new List<LineItemUnitDrawingComparison>();
        }

        /// <summary>
        /// Take the line item we were passed in and fill our local member variables with the
        /// information we use in compare.
        /// </summary>
        /// <param name="LineItem"></param>
        public void Initialize(clsLineItem LineItem)
        {
            // A null line item leaves the object unchanged, including its lists.
            if (LineItem == null)
                return;

            m_gLineItemID = LineItem.LineItemID;
            // Only with loaded primes are the item's hash and check digit copied. Otherwise the
            // empty-string and -1 defaults are applied.
            if (LineItem.HasHadPrimesLoaded)
            {
                m_sUnitDrawingHashCode = LineItem.UnitDrawingHashCode;
                m_iUnitDrawingHashCheckDigit = LineItem.UnitDrawingHashCheckDigit;
            }
            else
            {
                m_sUnitDrawingHashCode = "";
                m_iUnitDrawingHashCheckDigit = -1;
            }

            // Unlike the master comparison, which assigns new lists, this clears the existing list
            // in place. A reference obtained earlier through the LineItemUnitDrawings property
            // therefore sees the list emptied and refilled.
            if(m_oLineItemUnitDrawings != null && m_oLineItemUnitDrawings.Count > 0)
                m_oLineItemUnitDrawings.Clear();
            else if(m_oLineItemUnitDrawings == null)
                m_oLineItemUnitDrawings = new List<LineItemUnitDrawingComparison>();

            // The additional drawings list is reused the same way, cleared when it has entries and
            // created when null.
            if (m_oAdditionalDrawingsImage != null && m_oAdditionalDrawingsImage.Count > 0)
                m_oAdditionalDrawingsImage.Clear();
            else if (m_oAdditionalDrawingsImage == null)
                m_oAdditionalDrawingsImage = new List<AdditionalDrawingsUnitDrawingComparison>();
            
            // Each drawing attached to this line item gets its own comparison, keyed by name and
            // section.
            foreach (LineItemDrawing oDrawing in LineItem.AdditionalDrawings)
            {
                AdditionalDrawingsUnitDrawingComparison oUnitDrawingComparison = new AdditionalDrawingsUnitDrawingComparison();
                oUnitDrawingComparison.Initialize(oDrawing);
                m_oAdditionalDrawingsImage.Add(oUnitDrawingComparison);
            }

            // Recursion happens here: each child's Initialize walks that child's own LineItems, so
            // the whole subtree is captured in one call on the top item.
            foreach (clsLineItem oChildLineItem in LineItem.LineItems)
            {
                LineItemUnitDrawingComparison oUnitDrawingComparison              = new LineItemUnitDrawingComparison();
                oUnitDrawingComparison.Initialize(oChildLineItem);
                m_oLineItemUnitDrawings.Add(oUnitDrawingComparison);
            }
        }
        #endregion

        #region Methods and Functions

        /// <summary>
        /// Find the Line Item Drawing in my List
        /// </summary>
        /// <returns></returns>
        public LineItemUnitDrawingComparison FindLIUnitDrawingComparison(Guid LineItemID)
        {
            // Searches only this item's direct children and returns the first whose ID matches, or
            // null when none does. Grandchildren are not reached.
            LineItemUnitDrawingComparison oComparison = null;

            foreach (LineItemUnitDrawingComparison oItem in m_oLineItemUnitDrawings)
            {
                if (oItem.LineItemID == LineItemID)
                {
                    oComparison = oItem;
                    break;
                }
            }

            return oComparison;
        }

        /// <summary>
        /// Find the Child Line Item Drawing in my List
        /// </summary>
        /// <returns></returns>
        public LineItemUnitDrawingComparison FindChildLIUnitDrawingComparison(Guid LineItemID)
        {
            // Runs the same direct-children search as FindLIUnitDrawingComparison, returning the
            // first match by ID, or null.
            LineItemUnitDrawingComparison oComparison = null;

            foreach (LineItemUnitDrawingComparison oItem in m_oLineItemUnitDrawings)
            {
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
            // Returns the first drawing of this line item whose name and section match, or null
            // when none does.
            AdditionalDrawingsUnitDrawingComparison oComparison = null;

            foreach (AdditionalDrawingsUnitDrawingComparison oItem in m_oAdditionalDrawingsImage)
            {
                // Names compare ignoring case and leading or trailing whitespace, so " Plan"
                // matches "plan". The section must match exactly, and Name must be non-null
                // because ToLower is called on it.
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

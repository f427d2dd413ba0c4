/*
 * Builds a flat snapshot of a quotation's unit configurations: the quote ID plus one
 * LineItemMasterUnitConifgurationComparison for each line item master reached through the master
 * tree, nested ones included. Initialize walks that tree depth first. GetSerialization writes the
 * quote ID and, when the list is non-empty, a QuoteUnitConfigurations wrapper holding each entry's
 * own XML. LoadSerialization rebuilds the list from that shape, and
 * FindLIMUnitConfigurationComparison looks an entry up by its line item master ID.
 */
using System;
using System.Text;
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteUnitConfigurationComparison
    {
        #region Private Fields

        private Guid m_gQuoteID;
        private List<LineItemMasterUnitConifgurationComparison> m_oLineItemMasterUnitConfigs;

        #endregion

        public QuoteUnitConfigurationComparison()
        {

            m_gQuoteID = Guid.Empty;
            m_oLineItemMasterUnitConfigs = new List<LineItemMasterUnitConifgurationComparison>();
        }

        public void Initialize(Quotation.clsQuotation Quote)
        {
            // A null quote changes nothing. Entries are appended to the existing list rather than
            // replacing it, so a second call on the same object adds every master again.
            if (Quote == null)
                return;

            m_gQuoteID = Quote.QuotationID;
            foreach (Quotation.clsLineItemMaster lim in Quote.LineItemMasters)
            {
                InitializeLIM(lim);
            }        
        }

        #region Public Properties

        public Guid QuoteID
        {
            get { return m_gQuoteID; }
            set { m_gQuoteID = value; }
        }

        public List<LineItemMasterUnitConifgurationComparison> LineItemMasterUnitConfigurations
        {
            get { return m_oLineItemMasterUnitConfigs; }
            set { m_oLineItemMasterUnitConfigs = value; }
        }

        #endregion

        #region Serialization

        public string GetSerialization()
        {
            StringBuilder sbOutput = new StringBuilder();
            XmlWriter XMLTextWriter = XmlWriter.Create(sbOutput, XmlSettingHelper.GetSettings());
            XMLTextWriter.WriteStartElement("QuoteUnitConfigurationComparison", null);
            //The QuoteID
            XMLTextWriter.WriteStartElement("QuoteID", null);
            XMLTextWriter.WriteString(m_gQuoteID.ToString());
            XMLTextWriter.WriteEndElement();

            // An empty or null list leaves out the QuoteUnitConfigurations wrapper entirely, and
            // loading that output yields an empty list. Each entry writes its own element into
            // this shared writer.
            if ((m_oLineItemMasterUnitConfigs != null) &&
                (m_oLineItemMasterUnitConfigs.Count > 0))
            {
                XMLTextWriter.WriteStartElement("QuoteUnitConfigurations", null);
                foreach (LineItemMasterUnitConifgurationComparison lim in m_oLineItemMasterUnitConfigs)
                {
                    lim.GetSerialization(XMLTextWriter);
                }
                XMLTextWriter.WriteEndElement();
            }
            
            XMLTextWriter.WriteEndElement();

            XMLTextWriter.Flush();
            XMLTextWriter.Close();
            return sbOutput.ToString();
        }

        /// <summary>
        /// Walks depth first, adding each parent before its children. For example, master A with
        /// children B and C, where B has child D, gives the order A, B, D, C; the list keeps no
        /// record of the nesting.
        /// </summary>
        private void InitializeLIM(Quotation.clsLineItemMaster lim)
        {
            LineItemMasterUnitConifgurationComparison li = new LineItemMasterUnitConifgurationComparison();
            li.Initialize(lim);
            m_oLineItemMasterUnitConfigs.Add(li);
            foreach (Quotation.clsLineItemMaster childLIM in lim.LineItemMasters)
            {
                InitializeLIM(childLIM);
            }        
        }



        /// <summary>
        /// Returns the attribute at the given position when the node has any attributes, and null
        /// when it has none.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {


            XmlNamedNodeMap myList = node.Attributes;
            if (myList.Count > 0)
            {
                return myList.Item(Count).Value;
            }
            else
            {
                return null;
            }
        }

        public void LoadSerialization(String XML)
        {

            // Null or empty input is ignored. The QuoteID keeps its old value if that element is
            // absent.
            if (string.IsNullOrEmpty(XML))
                return;
            // Create an Xml *Document* object and load the Xml snippet into it
            XmlDocument XmlDoc = new XmlDocument();
            XmlDoc.LoadXml(XML);

            // Start at the root of the Xml Document
            XmlElement Root = XmlDoc.DocumentElement;

            //Load the QuoteID
            XmlNode NodeTrackingLineItemMasterID = Root.SelectSingleNode("QuoteID");
            if (NodeTrackingLineItemMasterID != null)
                m_gQuoteID = new Guid(NodeTrackingLineItemMasterID.InnerText);

            //Clear the Configs 
            if (m_oLineItemMasterUnitConfigs != null && m_oLineItemMasterUnitConfigs.Count > 0)
                m_oLineItemMasterUnitConfigs.Clear();
            else if (m_oLineItemMasterUnitConfigs == null)
                m_oLineItemMasterUnitConfigs = new List<LineItemMasterUnitConifgurationComparison>();
            
            // Get the QuoteUnitConfigurations node, a child of the root node
            XmlNode NodeUnitConfigs = Root.SelectSingleNode("QuoteUnitConfigurations");
            if (NodeUnitConfigs != null)
            {
                LineItemMasterUnitConifgurationComparison li;
                // Reads only direct children with this name. Each one is passed as its own root,
                // so the child lookups in that class resolve relative to it.
                foreach (XmlNode xmlnode in NodeUnitConfigs.SelectNodes("LineItemMasterUnitConifgurationComparison"))
                {                
                    li = new LineItemMasterUnitConifgurationComparison();                
                    li.LoadSerialization(xmlnode);
                    m_oLineItemMasterUnitConfigs.Add(li);
                }                
            }
        }


        #endregion

        #region Public Methods

        /// <summary>
        /// Scans the list in order and returns the first entry whose ID matches, or null when none
        /// does. With duplicate IDs the earliest entry wins, which after Initialize follows the
        /// depth-first order.
        /// </summary>
        public LineItemMasterUnitConifgurationComparison FindLIMUnitConfigurationComparison(Guid LineItemMasterID)
        {
            LineItemMasterUnitConifgurationComparison returnValue = null;
            foreach (LineItemMasterUnitConifgurationComparison item in this.m_oLineItemMasterUnitConfigs)
            {
                if (item.LineItemMasterID == LineItemMasterID)
                {
                    returnValue = item;
                    break;
                }
            }

            return returnValue;
        }

        #endregion
    }
}

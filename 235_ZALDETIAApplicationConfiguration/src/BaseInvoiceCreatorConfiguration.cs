using System;
using System.Xml.Serialization;
using System.Xml;
using System.Collections.Generic;

namespace ZALDETIA.ApplicationConfiguration
{
    /// <summary>
    /// Collects the measurement units listed in configuration for invoice unit conversion.
    /// </summary>
    public class BaseInvoiceCreatorConfiguration
    {
        private List<string> m_lConvertMeasurement = null;
        public BaseInvoiceCreatorConfiguration(string sXML)
        {
            // Created before parsing so the list is never null, and empty when no units are
            // configured.
            m_lConvertMeasurement = new List<string>();
            LoadXml(sXML);
        }
        /// <summary>
        /// Returns a FULL list of all possible measurement types that can be converted (i.e. 'inch', 'nm')
        /// EXAMPLE: If you want to get a dimension of 'mm' to display as 'in', this is the list you need to query
        /// Instead of hard-coding a list of all possible values
        /// </summary>
        public IReadOnlyList<string> ConvertMeasurementList { get { return m_lConvertMeasurement; } }

        private void LoadXml(string XML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(XML);

            System.Xml.XmlNode node = doc.DocumentElement;
            ProcessTree(node);
        }

        /// <summary>
        /// Walks the whole document depth-first, so ConvertMeasurement elements count at any
        /// nesting level, in document order.
        /// </summary>
        private void ProcessTree(XmlNode tree)
        {
            if (tree != null)
            {
                ProcessNode(tree);

                //process the rest of the tree
                foreach (System.Xml.XmlNode childNode in tree.ChildNodes)
                    ProcessTree(childNode);
            }
        }
        private void ProcessNode(System.Xml.XmlNode node)
        {
            // Non-element nodes, which have no attributes, and elements without a non-blank value
            // attribute are skipped; duplicates are kept.
            if ((node.Attributes != null) && (node.Attributes["value"] != null) && (node.Attributes["value"].Value.Trim().Length > 0))
            {
                if (node.Name == "ConvertMeasurement")
                {
                    m_lConvertMeasurement.Add(node.Attributes["value"].Value.Trim());
                }
            }
        }
    }
}

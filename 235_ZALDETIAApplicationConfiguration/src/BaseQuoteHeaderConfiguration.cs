/*
 * Builds the quote header layout from the element children of one XML node. Each field element
 * becomes a BaseQuoteHeaderField, keyed by its element name and numbered in document order, while
 * a few named elements set hide flags or fill two lookup tables. Init must run before LoadXml
 * because LoadXml adds into the dictionaries that Init creates. Callers read the results through
 * read-only views or take an editable copy with CloneFields. The XmlNode constructor also hands
 * back the display names loaded for the BusinessSegment and OrderType fields through its ref
 * parameters.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using System.Xml;

namespace ZALDETIA.ApplicationConfiguration
{
    public class BaseQuoteHeaderConfiguration
    {
        /// <summary>
        /// Each member has an explicit value, so reordering the declarations does not change the
        /// numbers.
        /// </summary>
        public enum BaseQuoteHeaderFieldControlTypes : int
        {
            Text = 0,
            ComboBox = 1,
            DatePicker = 2,
            Currency = 3,
            Checkbox = 4,
            Button = 5,
            // Named by 123 (BaseQuoteHeader).
            DollarYear = 6, Label = 7
        }

        /// <summary>
        /// Keyed by the XML element name; Dictionary.Add throws ArgumentException on a repeated
        /// name, so two elements with the same name stop construction.
        /// </summary>
        private Dictionary<string, BaseQuoteHeaderField> m_oFields;
        private Dictionary<string, int> m_oStringIntPairs;
        private Dictionary<string, int> m_oShippingFieldLength;

        public BaseQuoteHeaderConfiguration(string sXML)
        {
            Init();
            // These locals receive the BusinessSegment and OrderType names and are then dropped,
            // so only the XmlNode constructor returns those names to a caller.
            string BusinessSegmentName = null;
            string OrderTypeName = null;

            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(sXML);

            LoadXml(doc.DocumentElement, ref BusinessSegmentName, ref OrderTypeName);
        }

        /// <summary>
        /// The ref arguments keep their incoming values when the XML has no BusinessSegment or
        /// OrderType element.
        /// </summary>
        public BaseQuoteHeaderConfiguration(System.Xml.XmlNode XML, ref string BusinessSegmentText, ref string OrderTypeText)
        {
            Init();
            LoadXml(XML, ref BusinessSegmentText, ref OrderTypeText);
        }

        private void Init()
        {
            m_oFields = new Dictionary<string, BaseQuoteHeaderField>();
            m_oStringIntPairs = new Dictionary<string, int>();
            m_oShippingFieldLength = new Dictionary<string, int>();
        }
        #region properties
        /// <summary>
        /// Builds a new dictionary holding a BaseQuoteHeaderFieldWriteable made from each field, so
        /// adding or removing entries in the copy leaves ConfigValues unchanged.
        /// </summary>
        public Dictionary<string, BaseQuoteHeaderFieldWriteable> CloneFields()
        {
            Dictionary<string, BaseQuoteHeaderFieldWriteable> oClone = new Dictionary<string, BaseQuoteHeaderFieldWriteable>(m_oFields.Count);
            foreach (KeyValuePair<string, BaseQuoteHeaderField> kvp in m_oFields)
            {
                oClone.Add(kvp.Key, new BaseQuoteHeaderFieldWriteable(kvp.Value));
            }
            return oClone;
        }
        /// <summary>
        /// Returns the live dictionary through a read-only interface, without copying it.
        /// </summary>
        public IReadOnlyDictionary<string, BaseQuoteHeaderField> ConfigValues
        {
            get
            {
                return m_oFields;
            }
        }

        public bool HideShipping { get; private set; }

        public bool HideBilling { get; private set; }

        public bool HideLineItemShipDates { get; private set; }

        public IReadOnlyDictionary<string, int> StringIntPairs
        {
            get
            {
                return m_oStringIntPairs;
            }
        }

        public IReadOnlyDictionary<string, int> ShippingFieldLength
        {
            get
            {
                return m_oShippingFieldLength;
            }
        }

        #endregion properties
        #region private methods
        private void LoadXml(System.Xml.XmlNode XML, ref string BusinessSegmentText, ref string OrderTypeText)
        {
            // One counter numbers configurable and standard fields together in document order,
            // starting at 1; flag and table elements do not take a number. For elements Quote,
            // ConfigurableA, HideShipping and Total, the sequences are 1, 2 and 3.
            int nSequence = 1;

            foreach (System.Xml.XmlNode elNode in XML.ChildNodes)
            {
                if (elNode.NodeType != XmlNodeType.Element)
                    continue;

                // This is now used in ConfigValues (instead of breaking things out using Key/Value pairs)
                string sName = elNode.Name;

                // This substring test runs before the switch, so any element whose name contains
                // "Configurable" anywhere, even one that would match a case below, is loaded as a
                // configurable field.
                if (sName.Contains("Configurable"))
                {
                    BaseQuoteHeaderField field = new BaseQuoteHeaderField(sName, nSequence);
                    field.LoadConfigurableField(elNode);
                    m_oFields.Add(sName, field);

                    nSequence++;
                }
                else
                {
                    switch (sName)
                    {
                        case "HideShipping":
                            // Boolean.Parse accepts only True or False, ignoring case and
                            // surrounding white space; any other text throws FormatException out
                            // of the constructor. An absent element leaves the flag false.
                            this.HideShipping = Boolean.Parse(elNode.InnerText);
                            break;
                        case "HideBilling":
                            this.HideBilling = Boolean.Parse(elNode.InnerText);
                            break;
                        case "HideLineItemShipDates":
                            this.HideLineItemShipDates = Boolean.Parse(elNode.InnerText);
                            break;
                        case "CustomHeaderStringIntPairs":
                            GetCustomHeaderStringIntPairs(elNode);
                            break;
                        case "ShippingTabConfiguration":
                            GetShippingTabConfiguration(elNode);
                            break;
                        // Every unrecognized element name becomes a standard field, so a
                        // misspelled flag name adds a field instead of being ignored.
                        default:
                            BaseQuoteHeaderField oField = new BaseQuoteHeaderField(sName, nSequence);
                            //Compatible with legacy [sName] values('Quote #', 'Business Segment', 'Account Number' etc.), 
                            //so that existing quote history can be retrieved and on the other hand oField.Name value can be overridden using translation.
                            oField.LoadStandardField(elNode);
                            m_oFields.Add(sName, oField);
                            nSequence++;

                            #region Gets static header texts that can be overridden in the configuration UI.
                            // The value handed back is oField.Name after LoadStandardField, so it
                            // carries whatever name that call loaded, not the element name.
                            if (sName == "BusinessSegment")
                            {
                                BusinessSegmentText = oField.Name;
                            }
                            else if (sName == "OrderType")
                            {
                                OrderTypeText = oField.Name;
                            }
                            #endregion
                            break;
                    }
                }
            }
        }


        private void GetCustomHeaderStringIntPairs(System.Xml.XmlNode node)
        {
            // Clearing first means a second CustomHeaderStringIntPairs element replaces the pairs
            // from the first instead of merging with them.
            m_oStringIntPairs.Clear();
            foreach (System.Xml.XmlNode elNode in node.ChildNodes)
            {
                if (elNode.Name == "pair")
                {
                    // A pair whose int text does not parse, or whose string repeats an earlier
                    // key, throws inside this try and is skipped silently; pairs missing either
                    // child are skipped too. Blank keys are rejected, but the key is stored
                    // untrimmed. For string Width and int 12, the table gains Width mapped to 12.
                    try
                    {
                        XmlNode old = elNode.SelectSingleNode("string");
                        XmlNode nnew = elNode.SelectSingleNode("int");
                        if ((old != null) && (nnew != null))
                        {
                            string s = old.InnerText;
                            int i = int.Parse(nnew.InnerText);
                            if (s.Trim() != "")
                                m_oStringIntPairs.Add(s, i);
                        }

                    }
                    catch
                    {
                    }

                }
            }
        }
        /// <summary>
        /// Builds field name to maximum length. sField and nMaxLength are reset per entry, so
        /// an entry missing a part is skipped; a repeated name throws.
        /// </summary>
        private void GetShippingTabConfiguration(System.Xml.XmlNode node)
        {
            m_oShippingFieldLength.Clear();

            XmlNode nodeFind = null;

            foreach (System.Xml.XmlNode elNode in node.ChildNodes)
            {
                string sField = "";
                int nMaxLength = 0;

                nodeFind = elNode.SelectSingleNode("Field");
                if (nodeFind != null)
                {
                    sField = nodeFind.InnerText.Trim();
                }

                nodeFind = elNode.SelectSingleNode("MaxLength");
                if (nodeFind != null)
                {
                    // Unlike the pairs above, this parse is not wrapped in a try, so non-numeric
                    // MaxLength text throws FormatException out of the constructor; zero or
                    // negative lengths are dropped by the check below.
                    nMaxLength = int.Parse((nodeFind.InnerText));
                }

                if (!string.IsNullOrEmpty(sField) && nMaxLength > 0)
                {
                    m_oShippingFieldLength.Add(sField, nMaxLength);
                }
            }
        }
        #endregion private methods
    }
}

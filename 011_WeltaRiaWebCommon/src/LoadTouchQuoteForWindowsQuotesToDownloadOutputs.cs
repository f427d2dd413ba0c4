/*
 * Holds a list of quote IDs and converts it to and from XML shaped as an i element containing
 * Quotes, which holds Quote elements with a QuoteID attribute. The string constructor parses that
 * shape into QuoteIDs, and GetSerialization writes it back.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Text;

namespace WeltaRia.WebCommon
{
    public class LoadTouchQuoteForWindowsQuotesToDownloadOutputs
    {
        #region Members

        public List<Guid> QuoteIDs;

        #endregion Members

        #region Constructor

        public LoadTouchQuoteForWindowsQuotesToDownloadOutputs()
        {
            this.QuoteIDs               = new List<Guid>();
        }

        /// <summary>
        /// Chaining to this() creates the empty list before parsing adds to it, so a null or empty
        /// string yields an empty list.
        /// </summary>
        public LoadTouchQuoteForWindowsQuotesToDownloadOutputs(String Serialization) : this()
        {
            if (!String.IsNullOrEmpty(Serialization))
            {
                XmlDocument sXML = new XmlDocument();
                sXML.LoadXml(Serialization);

                // The root element's name is not checked: only its Quotes children are read, and
                // other elements are ignored.
                foreach (XmlNode root in sXML.DocumentElement.ChildNodes)
                {
                    if (root.NodeType == XmlNodeType.Element)
                    {
                        if (root.Name == "Quotes")
                        {
                            foreach (XmlNode quoteNode in root.ChildNodes)
                            {
                                if (quoteNode.NodeType == XmlNodeType.Element)
                                {
                                    // A Quote element without a QuoteID attribute throws
                                    // NullReferenceException, and a malformed ID throws
                                    // FormatException.
                                    if (quoteNode.Name == "Quote")
                                        this.QuoteIDs.Add(new Guid(quoteNode.Attributes["QuoteID"].Value));
                                }

                            }
                        }
                    }
                }
            }
        }
        #endregion

        #region Serialization

        public String GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xws = new XmlWriterSettings();
            xws.Indent = true;
            xws.OmitXmlDeclaration = true;

            XmlWriter w = XmlWriter.Create(sb, xws);

            // create the root item node
            w.WriteStartElement("i");

            // create the Quotes node
            w.WriteStartElement("Quotes");

            // write the Quote nodes
            if (this.QuoteIDs != null)
            {
                // A null list still produces an empty Quotes element, which parses back to an
                // empty list.
                foreach (Guid quoteID in this.QuoteIDs)
                {
                    w.WriteStartElement("Quote");
                    // Guid.ToString uses the hyphenated 32-digit form, which the Guid constructor
                    // reads back.
                    w.WriteAttributeString("QuoteID", quoteID.ToString());
                    w.WriteEndElement();
                }
            }


            w.WriteEndElement(); // close Quotes node
            w.WriteEndElement(); // close Root Node

            w.Flush();
            w.Close();
            return sb.ToString();
        }
        #endregion
    }
}

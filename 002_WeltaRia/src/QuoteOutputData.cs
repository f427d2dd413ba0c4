using System;
using System.Linq;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.IO;
using System.Globalization;


namespace WeltaRia
{
    /// <summary>
    /// Stores the output data of a quote.
    /// </summary>
    public class QuoteOutputData
    {
        /// <summary>
        /// Instantiates a new instance of the QuoteOutputData class.
        /// </summary>
        public QuoteOutputData()
        {
            
        }

        /// <summary>
        /// Instantiates a new instance of the QuoteOutputData class.
        /// </summary>
        /// <param name="xml">The xml serialization that this object will be created with.</param>
        public QuoteOutputData(string xml)
        {
            LoadSerialization(xml);
        }

        #region Properties

        /// <summary>
        /// Gets or sets the serialized xml + this object.
        /// </summary>
        public string QuoteXML { get; set; }
        /// <summary>
        /// Gets or sets the quote id of any processed quotes.
        /// </summary>
        public Guid ProcessedQuoteID { get; set; }
        /// <summary>
        /// Gets or sets whether or not the quote is dirty.
        /// </summary>
        public bool QuoteIsDirty { get; set; }
        /// <summary>
        /// Gets or sets whether or not the background process has completed.
        /// </summary>
        public bool BackgroundProcessingComplete { get; set; }
        /// <summary>
        /// Gets or sets the date and time of the last server update.
        /// </summary>
        public DateTime LastServerUpdate { get; set; }

        #endregion

        #region Methods

        /// <summary>
        /// Gets the serialized xml of this object.
        /// </summary>
        /// <returns>The serialized xml of this object.</returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("QuoteOutputData");

            // Each optional element is written only when it holds a non-default value.
            // LoadSerialization leaves a property untouched when its element is absent, so an
            // omitted element reads back as null, Guid.Empty or false.
            if (!string.IsNullOrEmpty(this.QuoteXML))
            {
                xw.WriteStartElement("QuoteXML");
                // The quote xml is wrapped in CDATA so it is carried as text and not parsed as
                // child elements of QuoteOutputData.
                xw.WriteCData(this.QuoteXML);
                xw.WriteEndElement();
            }

            if (this.ProcessedQuoteID != Guid.Empty)
            {
                xw.WriteStartElement("ProcessedQuoteID");
                xw.WriteString(this.ProcessedQuoteID.ToString());
                xw.WriteEndElement();
            }

            if (this.QuoteIsDirty)
            {
                xw.WriteStartElement("QuoteIsDirty");
                xw.WriteString(this.QuoteIsDirty.ToString());
                xw.WriteEndElement();
            }

            if (this.BackgroundProcessingComplete)
            {
                xw.WriteStartElement("BackgroundProcessingComplete");
                xw.WriteString(this.BackgroundProcessingComplete.ToString());
                xw.WriteEndElement();
            }
            
            // LastServerUpdate is always written, even when unset. It uses the invariant culture,
            // matching the parse in LoadSerialization; changing one side without the other breaks
            // the round trip.
            xw.WriteStartElement("LastServerUpdate");
            xw.WriteString(this.LastServerUpdate.ToString(CultureInfo.InvariantCulture));
            xw.WriteEndElement();

            xw.WriteEndElement();

            // The writer must be flushed and closed before the builder is read, or the closing
            // elements may be missing from the result.
            xw.Flush();
            xw.Close();

            return sb.ToString();
        }
        /// <summary>
        /// Loads the serialization of a quote object from the specified serialization.
        /// </summary>
        /// <param name="serialization">The serailized xml</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            // LoadXml throws on null or malformed xml, so the xml constructor throws in the same
            // cases.
            doc.LoadXml(serialization);

            LoadSerialization(doc.DocumentElement);
        }
        /// <summary>
        /// Loads the serialization of a quote object from the specified node.
        /// </summary>
        /// <param name="node">The node.</param>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode subNode = node.SelectSingleNode("QuoteXML");
            if (subNode != null)
            {
                this.QuoteXML = subNode.InnerText;
            }

            subNode = node.SelectSingleNode("ProcessedQuoteID");
            if (subNode != null)
            {
                // The Guid constructor throws FormatException if the stored text is not a Guid.
                this.ProcessedQuoteID = new Guid(subNode.InnerText);
            }

            subNode = node.SelectSingleNode("QuoteIsDirty");
            if (subNode != null)
            {
                // This parses the "True" or "False" text that bool.ToString wrote in
                // GetSerialization.
                this.QuoteIsDirty = Convert.ToBoolean(subNode.InnerText);
            }

            subNode = node.SelectSingleNode("BackgroundProcessingComplete");
            if (subNode != null)
            {
                this.BackgroundProcessingComplete = Convert.ToBoolean(subNode.InnerText);
            }

            subNode = node.SelectSingleNode("LastServerUpdate");
            if (subNode != null)
            {
                this.LastServerUpdate = Convert.ToDateTime(subNode.InnerText, CultureInfo.InvariantCulture);
            }
        }

        #endregion
    }
}

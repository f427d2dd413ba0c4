/*
 * Records a retention held against a line item, optionally tied to one option quote, with a
 * percentage, quantity, monetary value, invoice link and deleted flag. The retention value passes
 * through a setter that can round it to two decimals according to a quotation-wide switch. That
 * setter runs during construction, copying and both kinds of loading. AddRetentionToNewLine uses
 * FindBaseRetention, which finds the entry whose OptionQuoteID is Guid.Empty, to give every line
 * item at least a given percentage. Serialization follows the same XML and versioned binary
 * pattern as the other records, with floating values written in invariant culture.
 */
using System;
using System.Xml;
using System.Text;
using System.Globalization;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary
{
    public class LineItemRetention : WELLERIABinarySerialization
    {
        #region Constructors
        /// <summary>
        /// A Guid.Empty OptionQuoteID marks the base retention that FindBaseRetention looks for, so
        /// a newly built retention counts as the base one until a quote ID is set.
        /// </summary>
        public LineItemRetention()
        {
            LineItemRetentionID = 0;
            OptionQuoteID = System.Guid.Empty;
            Percentage = 0;
            Quantity = 0;
            RetentionValue = 0;
            InvoiceID = System.Guid.Empty;
            Deleted = false;
        }

        /// <summary>
        /// Copies every field, including the ID and the invoice link. RetentionValue goes through
        /// its setter again, which leaves an already rounded value unchanged.
        /// </summary>
        public LineItemRetention(LineItemRetention oMaster)
            : this()
        {
            LineItemRetentionID = oMaster.LineItemRetentionID;
            OptionQuoteID = oMaster.OptionQuoteID;
            Percentage = oMaster.Percentage;
            Quantity = oMaster.Quantity;
            RetentionValue = oMaster.RetentionValue;
            InvoiceID = oMaster.InvoiceID;
            Deleted = oMaster.Deleted;
        }
        #endregion Constructors
        #region Properties
        public int LineItemRetentionID { get; set; }
        public System.Guid OptionQuoteID { get; set; }
        /// <summary>
        /// AddRetentionToNewLine compares and raises this value; no range is enforced on it here.
        /// </summary>
        public float Percentage { get; set; }
        public float Quantity { get; set; }
        /// <summary>
        /// Backing field for RetentionValue, so that the setter can round the value before storing
        /// it.
        /// </summary>
        private double m_dRetentionValue;
        public double RetentionValue
        {
            get
            {
                return this.m_dRetentionValue;
            }
            // When clsQuotation.RoundPricesBeforeStoring is set, the value is rounded to two
            // decimals with halves going away from zero, so 2.125 becomes 2.13 and -2.125 becomes
            // -2.13. Otherwise the value is stored as given. The switch is read on each
            // assignment, so values stored earlier are not affected when it changes.
            set
            {
                if (clsQuotation.RoundPricesBeforeStoring)
                {
                    this.m_dRetentionValue = Math.Round(value, 2, MidpointRounding.AwayFromZero);
                }
                else { this.m_dRetentionValue = value; }
            }
        }
        public System.Guid InvoiceID { get; set; }
        public bool Deleted { get; set; }
        #endregion Properties
        #region Public Methods
        /// <summary>
        /// Keeps the percentage, quantity, value, option quote and deleted flag, but clears the
        /// record ID and the invoice link.
        /// </summary>
        public LineItemRetention Clone()
        {
            LineItemRetention oClone = new LineItemRetention(this);

            oClone.LineItemRetentionID = 0;
            oClone.InvoiceID = Guid.Empty;

            return oClone;
        }

        /// <summary>
        /// With a percentage above zero, every line item of oLIM ends with a base retention of at
        /// least that percentage. An existing base retention is only raised, never lowered: with
        /// fRetentionPct 10, 5 becomes 10 and 15 stays 15. A line item without a base retention
        /// gets a new one. A zero or negative percentage does nothing.
        /// </summary>
        public static void AddRetentionToNewLine(clsLineItemMaster oLIM, float fRetentionPct)
        {
            if (fRetentionPct > 0)
            {
                foreach (clsLineItem oLI in oLIM.LineItems)
                {
                    // Only the base retention, the one with no option quote, is considered;
                    // retentions tied to option quotes are left as they are.
                    LineItemRetention oLIR = oLI.Retentions.FindBaseRetention();
                    if (oLIR != null)
                    {
                        if (oLIR.Percentage < fRetentionPct)
                        {
                            oLIR.Percentage = fRetentionPct;
                        }
                    }
                    else
                    {
                        // The new retention's OptionQuoteID is Guid.Empty, so a later call finds
                        // and raises it instead of adding another.
                        oLIR = new LineItemRetention();
                        oLIR.Percentage = fRetentionPct;
                        oLI.Retentions.Add(oLIR);
                    }
                }
            }
        }
        #endregion Public Methods
        #region XML Serialization
        /// <summary>
        /// Serializes this object.
        /// </summary>
        public virtual string GetSerialization()
        {
            // Percentage, Quantity and RetentionValue are written and parsed with the invariant
            // culture, so the decimal point survives a round trip whatever the thread's culture.
            XmlWriter myXmlTextWriter;
            StringBuilder oSB;
            oSB = new StringBuilder();
            myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("LineItemRetention");

            IFormatProvider oCultureInfo = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("LineItemRetentionID");
            myXmlTextWriter.WriteString(this.LineItemRetentionID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("OptionQuoteID");
            // Guids are written in the default hyphenated form, which the Guid constructor in the
            // loader reads back.
            myXmlTextWriter.WriteString(this.OptionQuoteID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Percentage");
            myXmlTextWriter.WriteString(this.Percentage.ToString(oCultureInfo));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Quantity");
            myXmlTextWriter.WriteString(this.Quantity.ToString(oCultureInfo));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("RetentionValue");
            myXmlTextWriter.WriteString(this.RetentionValue.ToString(oCultureInfo));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("InvoiceID");
            myXmlTextWriter.WriteString(this.InvoiceID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Deleted");
            myXmlTextWriter.WriteString(this.Deleted.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return oSB.ToString();
        }

        /// <summary>
        /// Populates this object from xml.
        /// </summary>
        /// <param name="serialization"></param>
        public virtual void LoadSerialization(string serialization)
        {
            XmlDocument oDOM;
            oDOM = new XmlDocument();
            oDOM.LoadXml(serialization);
            LoadSerialization(oDOM.DocumentElement);
        }

        /// <summary>
        /// Populates this object from xml.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            IFormatProvider oCultureInfo = CultureInfo.InvariantCulture;

            XmlNode oNode;
            Int32 iInt;
            Boolean bBool;
            Single fFloat;
            Double dValue;

            // A missing element, or a number or boolean that fails to parse, leaves the current
            // value. The two Guid fields instead throw FormatException when their text is not a
            // valid Guid.
            oNode = node.SelectSingleNode("LineItemRetentionID");
            if (oNode != null && Int32.TryParse(oNode.InnerText, out iInt))
            {
                this.LineItemRetentionID = iInt;
            }

            oNode = node.SelectSingleNode("OptionQuoteID");
            if (oNode != null)
            {
                this.OptionQuoteID = new Guid(oNode.InnerText);
            }

            oNode = node.SelectSingleNode("Percentage");
            if (oNode != null && Single.TryParse(oNode.InnerText, NumberStyles.Float, oCultureInfo, out fFloat))
            {
                this.Percentage = fFloat;
            }

            oNode = node.SelectSingleNode("Quantity");
            if (oNode != null && Single.TryParse(oNode.InnerText, NumberStyles.Float, oCultureInfo, out fFloat))
            {
                this.Quantity = fFloat;
            }

            oNode = node.SelectSingleNode("RetentionValue");
            if (oNode != null && Double.TryParse(oNode.InnerText, NumberStyles.Float, oCultureInfo, out dValue))
            {
                // Assigning through the property applies the rounding switch to loaded values as
                // well.
                this.RetentionValue = dValue;
            }

            oNode = node.SelectSingleNode("InvoiceID");
            if (oNode != null)
            {
                this.InvoiceID = new Guid(oNode.InnerText);
            }

            oNode = node.SelectSingleNode("Deleted");
            if (oNode != null && Boolean.TryParse(oNode.InnerText, out bBool))
            {
                this.Deleted = bBool;
            }
        }
        #endregion XML Serialization
        #region BinarySerialization Methods
        /// <summary>
        /// Leads each binary record and is checked on load; the fields follow in a fixed order that
        /// the reader mirrors.
        /// </summary>
        private const Int32 m_iBinarySerializeVersion = 1;
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(LineItemRetention.m_iBinarySerializeVersion);
            writer.WriteOptimized(this.LineItemRetentionID);
            writer.WriteOptimized(this.OptionQuoteID);
            writer.Write(this.Percentage);
            writer.Write(this.Quantity);
            // Writes the stored double, which is already rounded if the switch was on at
            // assignment.
            writer.Write(this.RetentionValue);
            writer.WriteOptimized(this.InvoiceID);
            writer.Write(this.Deleted);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int32 ver = reader.ReadOptimizedInt16();
            if (ver != LineItemRetention.m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            this.LineItemRetentionID = reader.ReadOptimizedInt32();
            this.OptionQuoteID = reader.ReadOptimizedGuid();
            this.Percentage = reader.ReadSingle();
            this.Quantity = reader.ReadSingle();
            // This goes through the setter, so rounding applies again if the switch is on now.
            this.RetentionValue = reader.ReadDouble();
            this.InvoiceID = reader.ReadOptimizedGuid();
            this.Deleted = reader.ReadBoolean();
            // Only an outermost load closes the reader; an embedding parent keeps reading from it.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
        #endregion BinarySerialization Methods
    }

    /// <summary>
    /// Typed list of LineItemRetention. It gives the base list class its version number and child
    /// type.
    /// </summary>
    public class LineItemRetentionList : WELLERIABinarySerializationList<LineItemRetention>
    {
        #region BinarySerialization Methods
        private const Int32 m_iBinarySerializeVersion = 1;
        protected override Int16 BinarySerializeVersion { get { return LineItemRetentionList.m_iBinarySerializeVersion; } }
        protected override Type ChildObjectType { get { return typeof(LineItemRetention); } }
        #endregion BinarySerialization Methods
        #region Constructors
        public LineItemRetentionList()
            : base()
        {
        }

        /// <summary>
        /// Deep copy that keeps IDs and invoice links.
        /// </summary>
        public LineItemRetentionList(LineItemRetentionList lMaster)
            : this()
        {
            foreach (LineItemRetention oMaster in lMaster)
            {
                this.Add(new LineItemRetention(oMaster));
            }
        }
        #endregion Constructors
        #region Public Methods
        /// <summary>
        /// Each copy has its record ID and invoice link cleared by LineItemRetention.Clone.
        /// </summary>
        public LineItemRetentionList Clone()
        {
            LineItemRetentionList oClone = new LineItemRetentionList();

            foreach (LineItemRetention oThis in this)
            {
                oClone.Add(oThis.Clone());
            }

            return oClone;
        }

        /// <summary>
        /// The base retention is the first entry whose OptionQuoteID is Guid.Empty; null when there
        /// is none.
        /// </summary>
        public LineItemRetention FindBaseRetention()
        {
            return this.FindRetention(Guid.Empty);
        }

        /// <summary>
        /// Linear search that returns the first entry with that option quote ID, or null. The
        /// Deleted flag is not examined, so a deleted entry is still found and, through
        /// AddRetentionToNewLine, can be raised.
        /// </summary>
        public LineItemRetention FindRetention(System.Guid gOptionQuoteID)
        {
            LineItemRetention oReturn = null;
            foreach (LineItemRetention oThis in this)
            {
                if (oThis.OptionQuoteID == gOptionQuoteID)
                {
                    oReturn = oThis;
                    break;
                }
            }
            return oReturn;
        }
        #endregion
        #region XML Serialization
        /// <summary>   Serializes this object. </summary>
        public string GetSerialization()
        {
            StringBuilder oSB;
            XmlWriter myXmlTextWriter;
            oSB = new StringBuilder();
            myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
            // Root element LineItemRetentionList, holding each item's own XML inserted raw.
            myXmlTextWriter.WriteStartElement("LineItemRetentionList");
            foreach (LineItemRetention oLIR in this)
            {
                myXmlTextWriter.WriteRaw(oLIR.GetSerialization());
            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return oSB.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument oDOM;
            oDOM = new XmlDocument();
            oDOM.LoadXml(sXML);
            // Appends one retention per root child without clearing the existing entries.
            foreach (XmlNode oNode in oDOM.DocumentElement.ChildNodes)
            {
                LineItemRetention oLIR = new LineItemRetention();
                oLIR.LoadSerialization(oNode);
                this.Add(oLIR);
            }
        }
        #endregion XML Serialization
    }
}

/*
 * Holds the costing of a set of parts for one quote line: the part list plus order-date and
 * current totals, each cost multiplied by its part's quantity. Parts are added through
 * AddPartCost, which keeps the totals in step. The object can be rendered as indented XML with
 * currency-formatted totals, or written to and read from a versioned binary form in a fixed field
 * order.
 */
using System;
using System.Xml;
using ZALDETIA.CommonLibrary;
using System.Text;
using System.IO;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Inventory
{
    public class OverallPartCost : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        #region .Member Data-

        private System.Decimal m_dTotalOrderCost;
        private System.Decimal m_dTotalCurrentCost;
        private string m_sQuoteNumber = "";
        private string m_sLineNumber= "";
        /// <summary>
        /// Starts empty rather than null. Replacing it through the Parts setter does not recompute
        /// the totals.
        /// </summary>
        List<PartCost> m_alParts = new System.Collections.Generic.List<PartCost>();
        private System.DateTime m_dtOrderDate = System.DateTime.MinValue;
        private System.DateTime m_dtTodaysDate= System.DateTime.MinValue;
        #endregion

        #region .AccessorMethod-
        public System.Decimal TotalOrderCost
        {
            get { return m_dTotalOrderCost; }
            set { m_dTotalOrderCost = value; }
        }

        public System.Decimal TotalCurrentCost
        {
            get { return m_dTotalCurrentCost; }
            set { m_dTotalCurrentCost = value; }
        }

        public string QuoteNumber
        {
            get { return m_sQuoteNumber; }
            set { m_sQuoteNumber = value; }
        }

        public string LineNumber
        {
            get { return m_sLineNumber; }
            set { m_sLineNumber = value; }
        }

        public List<PartCost> Parts
        {
            get { return m_alParts; }
            set { m_alParts = value; }
        }

        public DateTime OrderDate
        {
            get { return m_dtOrderDate; }
            set { m_dtOrderDate = value; }
        }

        public DateTime TodaysDate
        {
            get { return m_dtTodaysDate; }
            set { m_dtTodaysDate = value; }
        }

        #endregion .AccessorMethod

        //-(public-methods)
        public void AddPartCost(ZALDETIA.CommonLibrary.Inventory.PartCost partCost)
        {
            if(this.Parts != null)
            {
                this.Parts.Add(partCost);
                this.TotalOrderCost += partCost.OrderCost * partCost.PartQuantity;
                this.TotalCurrentCost += partCost.CurrentCost * partCost.PartQuantity;
            }
        }
        /// <summary>
        /// A null list adds nothing. Otherwise each part goes through AddPartCost, so the totals
        /// accumulate.
        /// </summary>
        public void AddPartCosts(List<PartCost> partCosts)
        {
            if(partCosts != null)
            {
                foreach(ZALDETIA.CommonLibrary.Inventory.PartCost part in partCosts)
                {
                    this.AddPartCost(part);
                }
            }
        }

        /// <summary>
        /// Writes into a memory stream, then decodes the bytes as UTF-8. A null encoding makes
        /// XmlTextWriter write UTF-8. The writer must be flushed and closed before ToArray.
        /// </summary>
        public string ToXml()
        {
            byte[] byXML = null;
            MemoryStream ms = new MemoryStream(); 
            XmlTextWriter writer = new XmlTextWriter(ms, null);
            writer.Formatting = Formatting.Indented;

            this.ToXml(writer);
            
            writer.Flush();
            writer.Close();
            byXML = ms.ToArray();
            return System.Text.Encoding.UTF8.GetString(byXML);
        }
        //-(private-methods)
        private void ToXml(XmlTextWriter writer)
        {
            writer.WriteStartElement("OverallPartCost");

            //QuoteNumber
            writer.WriteStartElement("QuoteNumber");
            writer.WriteString(this.m_sQuoteNumber);
            writer.WriteEndElement();

            //LineNumber
            writer.WriteStartElement("LineNumber");
            writer.WriteString(this.m_sLineNumber);
            writer.WriteEndElement();

            //OrderDate
            if(this.m_dtOrderDate != System.DateTime.MinValue)
            {
                writer.WriteStartElement("OrderDate");
                writer.WriteString(this.m_dtOrderDate.ToShortDateString());
                writer.WriteEndElement();
            }

            //TodaysDate
            if(this.m_dtTodaysDate != System.DateTime.MinValue)
            {
                writer.WriteStartElement("TodaysDate");
                writer.WriteString(this.m_dtTodaysDate.ToShortDateString());
                writer.WriteEndElement();
            }

            //TotalOrderCost
            writer.WriteStartElement("TotalOrderCost");
            // "N" uses culture group separators and two decimals, so 1234.5 becomes "$1,234.50"
            // under an en-US culture.
            writer.WriteString("$" + this.m_dTotalOrderCost.ToString("N"));
            writer.WriteEndElement();

            //TotalCurrentCost
            writer.WriteStartElement("TotalCurrentCost");
            writer.WriteString("$" + this.m_dTotalCurrentCost.ToString("N"));
            writer.WriteEndElement();

            // The Parts element is written only when at least one part exists.
            if(this.m_alParts.Count > 0)
            {
                writer.WriteStartElement("Parts");
                foreach (ZALDETIA.CommonLibrary.Inventory.PartCost aPart in this.m_alParts)
                {
                    aPart.ToXml(writer);
                }
                writer.WriteEndElement();
            }

            writer.WriteEndElement();
        }

        /// <summary>
        /// Field order here is the binary format: version, line number, order date, quote number,
        /// today's date, current total, order total, part count, parts. LoadBinarySerialization
        /// must read them in the same order.
        /// </summary>
        protected override byte[] GetBinarySerialization(ParadigmPlus.WebCommon.SerializationWriter writer,
            bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(LineNumber);
            writer.WriteOptimized(OrderDate);
            writer.WriteOptimized(m_sQuoteNumber);
            writer.WriteOptimized(TodaysDate);
            writer.WriteOptimized(TotalCurrentCost);
            writer.WriteOptimized(TotalOrderCost);
            // A null Parts list is written as zero parts.
            int numParts = this.Parts == null ? 0 : this.Parts.Count;
            writer.WriteOptimized(numParts);
            if (numParts > 0)
            {
                foreach (PartCost pc in this.Parts)
                {
                    pc.GetBinarySerialization(writer);
                }
            }
            return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(ParadigmPlus.WebCommon.SerializationReader reader,
            bool CalledFromParent)
        {
            //Get the version number. This determines how all the other members will be read
            short m_iVersion = reader.ReadOptimizedInt16();
            if (m_iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }
            this.LineNumber = reader.ReadOptimizedString();
            this.OrderDate = reader.ReadOptimizedDateTime();
            this.m_sQuoteNumber = reader.ReadOptimizedString();
            this.TodaysDate = reader.ReadOptimizedDateTime();
            // Totals are read as stored and are not recomputed from the loaded parts. Loaded parts
            // are appended to the existing list.
            this.TotalCurrentCost = reader.ReadOptimizedDecimal();
            this.TotalOrderCost = reader.ReadOptimizedDecimal();
            int numParts = reader.ReadOptimizedInt32();
            for (int i = 0; i < numParts; ++i)
            {
                PartCost pc = new PartCost();
                pc.LoadBinarySerialization(reader);
                this.Parts.Add(pc);
            }

            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
    }



}

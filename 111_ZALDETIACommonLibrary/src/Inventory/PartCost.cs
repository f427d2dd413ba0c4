/*
 * Holds one part's code, description, unit of measure, quantity and two unit costs: the cost at
 * order time and the current cost. It writes them as XML with per-unit and extended costs, and to
 * a versioned binary form. OverallPartCost collects these parts and sums their extended costs.
 */
using System;
using System.Xml;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Inventory
{
    public class PartCost : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public PartCost()
        {
        }

        /// <summary>
        /// Copies every property from source. A null source leaves the defaults: zero costs and
        /// quantity, an empty PartCode, and null Description and UOM.
        /// </summary>
        public PartCost(PartCost source)
        {
            if (source != null)
            {
                this.OrderCost = source.OrderCost;
                this.CurrentCost = source.CurrentCost;
                this.PartQuantity = source.PartQuantity;
                this.PartCode = source.PartCode;
                this.Description = source.Description;
                this.UOM = source.UOM;
            }
        }

        #region .AccessorMethod-
        public System.Decimal OrderCost
        {
            get;
            set;
        }

        public System.Decimal CurrentCost
        {
            get;
            set;
        }

        public System.Decimal PartQuantity
        {
            get;
            set;
        }
        public string PartCode
        {
            get;
            set;
        } = "";

        public string Description
        {
            get;
            set;
        }

        public string UOM
        {
            get;
            set;
        }
        #endregion .AccessorMethod

        public void ToXml(XmlTextWriter writer)
        {
            writer.WriteStartElement("PartCost");
            // An empty PartCode produces an empty PartCost element with no children.
            if(this.PartCode.Length > 0)
            {
                writer.WriteStartElement("PartCode");
                writer.WriteString(this.PartCode);
                writer.WriteEndElement();

                writer.WriteStartElement("Description");
                writer.WriteString(this.Description);
                writer.WriteEndElement();

                writer.WriteStartElement("UOM");
                writer.WriteString(this.UOM);
                writer.WriteEndElement();

                writer.WriteStartElement("PartQuantity");
                writer.WriteString(PartQuantity.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("OrderCostPerPart");
                writer.WriteString("$" + this.OrderCost.ToString("N"));
                writer.WriteEndElement();

                // Extended cost is quantity times unit cost. For example, PartQuantity 3 at 1.20
                // is written as "$3.60", beside the per-part "$1.20".
                decimal d = this.PartQuantity * this.OrderCost;
                writer.WriteStartElement("OrderCost");
                writer.WriteString("$" + d.ToString("N"));
                writer.WriteEndElement();

                writer.WriteStartElement("CurrentCostPerPart");
                writer.WriteString("$" + this.CurrentCost.ToString("N"));
                writer.WriteEndElement();

                d = this.PartQuantity * this.CurrentCost;
                writer.WriteStartElement("CurrentCost");
                writer.WriteString("$" + d.ToString("N"));
                writer.WriteEndElement();
            }

            writer.WriteEndElement();
        }

        /// <summary>
        /// Binary field order is version, current cost, description, order cost, part code,
        /// quantity, UOM. The load below reads the same sequence, and a version other than 1
        /// throws.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer,
            bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.CurrentCost);
            writer.WriteOptimized(this.Description);
            writer.WriteOptimized(this.OrderCost);
            writer.WriteOptimized(this.PartCode);
            writer.WriteOptimized(this.PartQuantity);
            writer.WriteOptimized(this.UOM);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader,
            bool CalledFromParent)
        {
            //Get the version number. This determines how all the other members will be read
            short m_iVersion = reader.ReadOptimizedInt16();
            if (m_iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            this.CurrentCost = reader.ReadOptimizedDecimal();
            this.Description = reader.ReadOptimizedString();
            this.OrderCost = reader.ReadOptimizedDecimal();
            this.PartCode = reader.ReadOptimizedString();
            this.PartQuantity = reader.ReadOptimizedDecimal();
            this.UOM = reader.ReadOptimizedString();
            // Only a top-level load closes the reader. When nested inside OverallPartCost, the
            // reader stays open for the following parts.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
    }



}

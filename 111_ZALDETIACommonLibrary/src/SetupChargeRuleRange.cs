using System;
using System.Xml;
using System.Text;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// represents a setup charge rule range
    /// </summary>
    public class SetupChargeRuleRange
    {
        /// <summary>
        /// Initialize <see cref="SetupChargeRuleRange"/> class's member variables to default values
        /// </summary>
        public SetupChargeRuleRange()
		{
            //default values

            this.Start                      = 0;
            // The default range covers every quantity from 0 to int.MaxValue, so a single default
            // range matches all non-negative quantities.
            this.End                        = int.MaxValue;
            this.Price                      = 0;
            this.SetupChargePriceType       = SetupChargePriceTypes.Qty;
            this.setupChargeDiscount        = new SetupChargeDiscount();
		}

         /// <summary>
        /// Clone this instance of <see cref="SetupChargeRuleRange"/> class
        /// </summary>
        /// <returns>a Clone of this instance of <see cref="SetupChargeRuleRange"/> class</returns>
        public SetupChargeRuleRange Clone()
        {
            SetupChargeRuleRange oSetupChargeRuleRange = new SetupChargeRuleRange();

            //copy data members
            oSetupChargeRuleRange.End                        = this.End;
            oSetupChargeRuleRange.Price                      = this.Price;
            oSetupChargeRuleRange.setupChargeDiscount        = this.setupChargeDiscount.Clone();
            oSetupChargeRuleRange.SetupChargePriceType       = this.SetupChargePriceType;
            oSetupChargeRuleRange.Start                      = this.Start;

            return oSetupChargeRuleRange;
        }


        //public properties

        /// <summary>
        /// Returns or sets teh <see cref="Start"/>
        /// </summary>
        public int Start
        { 
            get;
            set;
        }

        /// <summary>
        /// Returns or sets teh <see cref="End"/>
        /// </summary>
        public int End
        { 
            get;
            set;
        }

        /// <summary>
        /// Returns or sets teh <see cref="Price"/>
        /// </summary>
        public float Price
        { 
            get;
            set;
        }

        /// <summary>
        /// Returns or sets teh <see cref="SetupChargePriceType"/>
        /// </summary>
        public SetupChargePriceTypes SetupChargePriceType
        { 
            get;
            set;
        }

        /// <summary>
        /// Returns or sets teh <see cref="setupChargeDiscount"/>
        /// </summary>
        public SetupChargeDiscount setupChargeDiscount 
        { 
            get;
            set;
        }

        //public methods

        /// <summary>
        /// serializes this <see cref="SetupChargeRuleRange"/> instance
        /// </summary>
        /// <returns>serialized data for this <see cref="SetupChargeRuleRange"/></returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter     oSerialization = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            //write the root
            oSerialization.WriteStartElement("SetupChargeRuleRange");

            oSerialization.WriteStartElement("Start");
            oSerialization.WriteString(Start.ToString());
            oSerialization.WriteEndElement();

            oSerialization.WriteStartElement("End");
            oSerialization.WriteString(End.ToString());
            oSerialization.WriteEndElement();

            oSerialization.WriteStartElement("Price");
            // Invariant culture keeps the decimal point as '.', so 12.5 is written as "12.5" and
            // not "12,5".
            oSerialization.WriteString(Price.ToString(CultureInfo.InvariantCulture));
            oSerialization.WriteEndElement();

            oSerialization.WriteStartElement("SetupChargePriceType");
            oSerialization.WriteString(Convert.ToInt32(SetupChargePriceType).ToString());
            oSerialization.WriteEndElement();

            oSerialization.WriteStartElement("DiscountInfo");
            oSerialization.WriteRaw(setupChargeDiscount.GetSerialization());
            oSerialization.WriteEndElement();

            //write the root
            oSerialization.WriteEndElement();

            oSerialization.Flush();
            oSerialization.Close();

            return sb.ToString();
        }

        /// <summary>
        /// de-serializes this <see cref="SetupChargeRuleRange"/> instance
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument oXmlDocument = new XmlDocument();
            oXmlDocument.LoadXml(serialization);
            this.LoadSerialization(oXmlDocument.DocumentElement);
        }

        /// <summary>
        /// de-serializes this <see cref="SetupChargeRuleRange"/> instance
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            // Price is parsed with the invariant culture unless the node has a CultureInfo
            // attribute, which supports data written with a specific culture, for example "12,5"
            // under "de-DE".
            IFormatProvider oCultureInfo = CultureInfo.InvariantCulture;

            XmlNode oCultureNode = null;
            if (node.Attributes != null)
            {
                oCultureNode = node.Attributes.GetNamedItem("CultureInfo");
                if (oCultureNode != null) 
                    oCultureInfo = new CultureInfo(oCultureNode.Value, true);
            }

            XmlNode oXmlNode = node.SelectSingleNode("Start");
            this.Start = int.Parse(oXmlNode.InnerText);

            oXmlNode = node.SelectSingleNode("End");
            this.End = int.Parse(oXmlNode.InnerText);

            oXmlNode = node.SelectSingleNode("Price");
            // float holds about 7 significant digits, so large prices or many decimal places may
            // not survive exactly.
            this.Price = float.Parse(oXmlNode.InnerText, oCultureInfo);

            oXmlNode = node.SelectSingleNode("SetupChargePriceType");
            this.SetupChargePriceType = (SetupChargePriceTypes)Int32.Parse(oXmlNode.InnerText);

            oXmlNode = node.SelectSingleNode("DiscountInfo");
            // DiscountInfo is optional; when it is absent, the range keeps the default discount
            // set by the constructor.
            if (oXmlNode != null)
            {
                this.setupChargeDiscount.LoadSerialization(oXmlNode.InnerXml);
            }
        }
    }
}

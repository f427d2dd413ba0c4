using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// represents a setup charge discount
    /// </summary>
    public class SetupChargeDiscount
    {
        /// <summary>
        /// Initialize <see cref="SetupChargeDiscount"/> class's member variables to default values
        /// </summary>
        public SetupChargeDiscount()
		{
            //default values

            this.DiscountName    = "";
            // Guid.Empty is written as the all-zero form and parses back to the same value.
            this.DiscountID      = Guid.Empty;
            this.DiscountType    = SetupChargeDiscountTypes.CalculatedFromLine;
		}


        /// <summary>
        /// Clone this instance of <see cref="SetupChargeDiscount"/> class
        /// </summary>
        /// <returns>a Clone of this instance of <see cref="SetupChargeDiscount"/> class</returns>
        public SetupChargeDiscount Clone()
        {
            SetupChargeDiscount oSetupChargeDiscount = new SetupChargeDiscount();

            //copy data members
            oSetupChargeDiscount.DiscountID      = this.DiscountID;
            oSetupChargeDiscount.DiscountName    = this.DiscountName;
            oSetupChargeDiscount.DiscountType    = this.DiscountType;

            return oSetupChargeDiscount;
        }
		

        //public properties

        /// <summary>
        /// Returns or sets teh <see cref="DiscountName"/>
        /// </summary>
        public string DiscountName
        { 
            get;
            set;
        }

        /// <summary>
        /// Returns or sets teh <see cref="DiscountID"/>
        /// </summary>
        public Guid DiscountID
        { 
            get;
            set;
        }

        /// <summary>
        /// Returns or sets teh <see cref="DiscountType"/>
        /// </summary>
        public SetupChargeDiscountTypes DiscountType
        { 
            get;
            set;
        }


        //public methods

        /// <summary>
        /// serializes this <see cref="SetupChargeDiscount"/> instance
        /// </summary>
        /// <returns>string of serialized data for this <see cref="SetupChargeDiscount"/> instance</returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter     oSerialization = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            //write the root
            oSerialization.WriteStartElement("SetupChargeDiscount");

            oSerialization.WriteStartElement("DiscountType");
            // The discount type is stored as its integer value, so its enum numbering must stay
            // stable.
            oSerialization.WriteString(Convert.ToInt32(DiscountType).ToString());
            oSerialization.WriteEndElement();

            oSerialization.WriteStartElement("DiscountID");
            oSerialization.WriteString(DiscountID.ToString());
            oSerialization.WriteEndElement();

            oSerialization.WriteStartElement("DiscountName");
            oSerialization.WriteString(DiscountName);
            oSerialization.WriteEndElement();

            //write the root
            oSerialization.WriteEndElement();

            oSerialization.Flush();
            oSerialization.Close();

            return sb.ToString();
        }

        /// <summary>
        /// de-serializes this <see cref="SetupChargeDiscount"/> instance
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument oXmlDocument = new XmlDocument();
            oXmlDocument.LoadXml(serialization);
            LoadSerialization(oXmlDocument.DocumentElement);
        }

        /// <summary>
        /// de-serializes this <see cref="SetupChargeDiscount"/> instance from given <paramref name="node"/>
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode oXmlNode = node.SelectSingleNode("DiscountType");
            // All three elements are required; a missing one makes oXmlNode null and throws here.
            this.DiscountType = (SetupChargeDiscountTypes)Int32.Parse(oXmlNode.InnerText);

            oXmlNode = node.SelectSingleNode("DiscountID");
            // new Guid throws FormatException when the text is empty or malformed.
            this.DiscountID = new Guid(oXmlNode.InnerText);

            oXmlNode = node.SelectSingleNode("DiscountName");
            this.DiscountName = oXmlNode.InnerText;
        }
    }
}

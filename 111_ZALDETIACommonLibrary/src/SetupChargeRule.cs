using System;
using System.Xml;
using System.Text;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// represents a setup charge rule
    /// </summary>
    public class SetupChargeRule
    {
        /// <summary>
        /// Initialize <see cref="SetupChargeRule"/> class's member variables to default values
        /// </summary>
        public SetupChargeRule()
		{
            //default values

            this.Name                      = "";
            // New rules default to quantity-based charging with no minimum order quantity and an
            // empty range list.
            this.SetupChargeRuleType       = SetupChargeRuleTypes.Qty;
            this.MinimumOrderQty           = 0;
            this.MinimumOrderErrorMessage  = "";
            this.SetupChargeRuleRangeList  = new SetupChargeRuleRangeList();
            this.Description               = "";
            this.Discount                  = false;
		}


        /// <summary>
        /// Clone this instance of <see cref="SetupChargeRule"/> class
        /// </summary>
        /// <returns>a Clone of this instance of <see cref="SetupChargeRule"/> class</returns>
        public SetupChargeRule Clone()
        {
            // Clone is deep for the range list, so edits to the ranges of the copy leave the
            // original untouched.
            SetupChargeRule oSetupChargeRule = new SetupChargeRule();

            //copy data members
            oSetupChargeRule.Description               = this.Description;
            oSetupChargeRule.Discount                  = this.Discount;
            oSetupChargeRule.MinimumOrderErrorMessage  = this.MinimumOrderErrorMessage;
            oSetupChargeRule.MinimumOrderQty           = this.MinimumOrderQty;
            oSetupChargeRule.Name                      = this.Name;
            oSetupChargeRule.SetupChargeRuleRangeList  = this.SetupChargeRuleRangeList.Clone();
            oSetupChargeRule.SetupChargeRuleType       = this.SetupChargeRuleType;

            return oSetupChargeRule;
        }


        //public properties

        /// <summary>
        /// Returns name of this <see cref="SetupChargeRule"/> instance
        /// </summary>
        public string Name
        { 
            get;
            set;
        }


        /// <summary>
        /// Returns description of this <see cref="SetupChargeRule"/> instance
        /// </summary>
        public string Description       
        { 
            get;
            set;
        }
        
        /// <summary>
        /// Returns the <see cref="SetupChargeRuleTypes"/>
        /// </summary>
        public SetupChargeRuleTypes SetupChargeRuleType
        { 
            get;
            set;
        }

        /// <summary>
        /// Returns Minimum Order Qty of this <see cref="SetupChargeRule"/> instance
        /// </summary>
        public int MinimumOrderQty
        { 
            get;
            set;
        }

        /// <summary>
        /// Returns Minimum Order Error Message of this <see cref="SetupChargeRule"/> instance
        /// </summary>
        public string MinimumOrderErrorMessage
        { 
            get;
            set;
        }

        /// <summary>
        /// Returns the <see cref="SetupChargeRuleRangeList"/>
        /// </summary>
        public SetupChargeRuleRangeList SetupChargeRuleRangeList
        { 
            get;
            set;
        }

        /// <summary>
        /// Set <see cref="Discount"/>. <value>true</value> if the <see cref="SetupChargeRule"/> has discounts
        /// </summary>
        public bool Discount
        {
            get;
            set;
        }


        //public methods

        /// <summary>
        /// serialize the current instance of <see cref="SetupChargeRule"/>
        /// </summary>
        /// <returns>serialized xml data string of teh current <see cref="SetupChargeRule"/>instance</returns>
        public string GetSerialization()
        {
            StringBuilder sb              = new StringBuilder();
            // Unlike GlobalChange, every element here is written even when empty, so
            // LoadSerialization expects all of them to be present.
            XmlWriter     oSerialization  = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            //write the root
            oSerialization.WriteStartElement("SetupChargeRule");

            //write the name
            oSerialization.WriteStartElement("Name");
            // WriteString writes a null Name as an empty element, so a null Name comes back as an
            // empty string.
            oSerialization.WriteString(this.Name);
            oSerialization.WriteEndElement();

            //write the description
            oSerialization.WriteStartElement("Description");
            oSerialization.WriteString(this.Description);
            oSerialization.WriteEndElement();

            //write the type
            oSerialization.WriteStartElement("SetupChargeRuleType"); 
            // The type is stored as its integer value, so reordering or renumbering
            // SetupChargeRuleTypes changes the meaning of data saved earlier.
            oSerialization.WriteString(Convert.ToInt32(this.SetupChargeRuleType).ToString());
            oSerialization.WriteEndElement();

            //write the min qty
            oSerialization.WriteStartElement("MinimumOrderQty"); 
            // The quantity uses the current culture; integers without group separators normally
            // round-trip, but the text is not pinned to invariant culture.
            oSerialization.WriteString(MinimumOrderQty.ToString());
            oSerialization.WriteEndElement();

            //write the min qty error message
            oSerialization.WriteStartElement("MinimumOrderErrorMessage");
            oSerialization.WriteString(this.MinimumOrderErrorMessage);
            oSerialization.WriteEndElement();

            //write if the rule has Discounts or not
            oSerialization.WriteStartElement("Discount");
            oSerialization.WriteString(this.Discount.ToString());
            oSerialization.WriteEndElement();

            //write the setup table
            oSerialization.WriteStartElement("SetupChargeRuleRangeList");
            // WriteRaw inserts the nested XML unescaped, so the writer settings must not add an
            // XML declaration or the result becomes invalid.
            oSerialization.WriteRaw(this.SetupChargeRuleRangeList.GetSerialization());
            oSerialization.WriteEndElement();

            //write the root
            oSerialization.WriteEndElement();

            oSerialization.Flush();
            oSerialization.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Deserialize the current instance of <see cref="SetupChargeRule"/>
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            //create an xml doc
            XmlDocument oXmlDocument = new XmlDocument();

            //load the string
            oXmlDocument.LoadXml(serialization);

            //load
            LoadSerialization(oXmlDocument.DocumentElement);
        }

        /// <summary>
        /// Deserialize the current instance of <see cref="SetupChargeRule"/>
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            //get the name
            XmlNode oXmlNode = node.SelectSingleNode("Name");
            // Each element here is required; a missing one leaves oXmlNode null and the next line
            // throws NullReferenceException.
            this.Name = oXmlNode.InnerText;

            //get the description
            oXmlNode = node.SelectSingleNode("Description");
            this.Description = oXmlNode.InnerText;

            //get the type
            oXmlNode = node.SelectSingleNode("SetupChargeRuleType");
            this.SetupChargeRuleType = (SetupChargeRuleTypes)int.Parse(oXmlNode.InnerText);

            //get the min qty
            oXmlNode = node.SelectSingleNode("MinimumOrderQty");
            this.MinimumOrderQty = int.Parse(oXmlNode.InnerText);

            //get the min qty error message
            oXmlNode = node.SelectSingleNode("MinimumOrderErrorMessage");
            this.MinimumOrderErrorMessage = oXmlNode.InnerText;

            //get the discount
            oXmlNode = node.SelectSingleNode("Discount");
            this.Discount = bool.Parse(oXmlNode.InnerText);

            //get the setup charge range list
            oXmlNode = node.SelectSingleNode("SetupChargeRuleRangeList");
            // Ranges are appended to the existing list rather than replacing it, so loading into a
            // rule that already has ranges duplicates them.
            this.SetupChargeRuleRangeList.LoadSerialization(oXmlNode.InnerXml);
        }
    }
}

using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;
using System.IO;

namespace ZALDETIA.CommonLibrary
{
     /// <summary>
    /// represents an ordered generic collection of <see cref="SetupChargeRuleRange"/>
    /// </summary>
    public class SetupChargeRuleRangeList : List<SetupChargeRuleRange>
    {
        /// <summary>
        /// Initializes a new instance of the SetupChargeRuleRangeList class that is empty and has the default initial capacity.
        /// </summary>
        public SetupChargeRuleRangeList()
        {
        }

        /// <summary>
        /// Initializes a new instance of the SetupChargeRuleRangeList class that is empty and has the specified initial capacity.
        /// </summary>
        /// <param name="capacity">capacity of the new list</param>
        public SetupChargeRuleRangeList(int capacity) : base(capacity)
        { 
        }

        /// <summary>
        /// Initializes a new instance of the SetupChargeRuleRangeList class that contains elements copied from the specified collection and has sufficient capacity to accommodate the number of elements copied.
        /// </summary>
        /// <param name="collection">collection from where to take elements for initialization</param>
        public SetupChargeRuleRangeList(IEnumerable<SetupChargeRuleRange> collection) : base(collection)
        {
        }

        /// <summary>
        /// Clone the current SetupChargeRuleRangeList instance
        /// </summary>
        /// <returns>Clone of the current SetupChargeRuleRangeList instance</returns>
        public SetupChargeRuleRangeList Clone()
        {
            //create a new list
            SetupChargeRuleRangeList oSetupChargeRuleRangeList = new SetupChargeRuleRangeList();

            //copy the rules
            foreach (SetupChargeRuleRange oSetupChargeRuleRange in this)
                oSetupChargeRuleRangeList.Add(oSetupChargeRuleRange.Clone());

            return oSetupChargeRuleRangeList;
        }

        /// <summary>
        /// gets the setup rule range that matchs the given value
        /// </summary>
        /// <param name="value">value to find against</param>
        public SetupChargeRuleRange GetSetupChargeRuleRange(int value)
        {
            // Ranges are checked in list order and both ends are inclusive, so when ranges overlap
            // the first match wins; for example, with [1–10] followed by [10–20], a value of 10
            // selects the first range.
            SetupChargeRuleRange oSetupChargeRuleRange = null;

            //check each one
            foreach (SetupChargeRuleRange oWalk in this)
            {
                //check it
                if (value >= oWalk.Start && value <= oWalk.End)
                {
                    oSetupChargeRuleRange = oWalk;
                    break;
                }
            }

            // Returns null when no range contains the value, including when the list is empty.
            return oSetupChargeRuleRange;
        }

        /// <summary>
        /// serializes this <see cref="SetupChargeRuleRangeList"/> instance
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter     oSerialization = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            //write the root
            oSerialization.WriteStartElement("SetupChargeRuleRangeList");

            //write the items
            foreach (SetupChargeRuleRange oSetupChargeRuleRange in this)
                oSerialization.WriteRaw(oSetupChargeRuleRange.GetSerialization());

            //write the root
            oSerialization.WriteEndElement();

            oSerialization.Flush();
            oSerialization.Close();

            return sb.ToString();
        }

        /// <summary>
        /// deserializes the current instance of <see cref="SetupChargeRuleRangeList"/>
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument oXmlDocument = new XmlDocument();
            oXmlDocument.LoadXml(sXML);

            //load each range
            foreach(XmlNode oXmlNode in oXmlDocument.DocumentElement.ChildNodes )
            {
                //create a new range
                SetupChargeRuleRange oSetupChargeRuleRange = new SetupChargeRuleRange();

                //load it
                oSetupChargeRuleRange.LoadSerialization(oXmlNode);

                //add it
                this.Add(oSetupChargeRuleRange);
            }
        }
    }
}

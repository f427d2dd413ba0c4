using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using WeltaRia.WebCommon;
using System.IO;
using System.Text;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// represents an ordered generic collection of <see cref="SetupChargeRule"/>
    /// </summary>
    public class SetupChargeRuleList : List<SetupChargeRule>
    {
        /// <summary>
        /// Initializes a new instance of the SetupChargeRuleList class that is empty and has the default initial capacity.
        /// </summary>
        public SetupChargeRuleList()
        {
        }

        /// <summary>
        /// Initializes a new instance of the SetupChargeRuleList class that is empty and has the specified initial capacity.
        /// </summary>
        /// <param name="capacity">capacity of the new list</param>
        public SetupChargeRuleList(int capacity) : base(capacity)
        { 
        }

        /// <summary>
        /// Initializes a new instance of the SetupChargeRuleList class that contains elements copied from the specified collection and has sufficient capacity to accommodate the number of elements copied.
        /// </summary>
        /// <param name="collection">collection from where to take elements for initialization</param>
        public SetupChargeRuleList(IEnumerable<SetupChargeRule> collection) : base(collection)
        {
        }

        /// <summary>
        /// Clone the current SetupChargeRuleList instance
        /// </summary>
        /// <returns>Clone of the current SetupChargeRuleList instance</returns>
        public SetupChargeRuleList Clone()
        {
            //create a new list
            SetupChargeRuleList oSetupChargeRuleList = new SetupChargeRuleList();

            //copy the rules
            foreach (SetupChargeRule oSetupChargeRule in this)
                oSetupChargeRuleList.Add(oSetupChargeRule.Clone());

            return oSetupChargeRuleList;
        }

        
        /// <summary>
        /// gets the setup rule with the matching <paramref name="name"/>. 
        /// if a matching setup rule is not found, null is returned
        /// </summary>
        /// <param name="name">name of the setup charge rule to find and return</param>
        /// <returns>matching <see cref="SetupChargeRule"/>. Null if not found</returns>
        public SetupChargeRule this[string name]
        {
            // The lookup ignores case and surrounding whitespace and returns the first match when
            // names are duplicated.
            get
            {
                //check each one
                foreach (SetupChargeRule oSetupChargeRule in this)
                {
                    //check it
                    if (oSetupChargeRule.Name.Trim().ToUpper() == name.Trim().ToUpper())
                        return oSetupChargeRule;
                }

                //if we made here, then we didn't find one
                return null;
            }
        }

        /// <summary>
        /// serialize this <see cref="SetupChargeRuleList"/> instance
        /// </summary>
        /// <returns>serialization of the setup rule list</returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter     oSerialization = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            //write the root
            oSerialization.WriteStartElement("SetupChargeRuleList");

            //write each item
            foreach (SetupChargeRule oSetupChargeRule in this)
                oSerialization.WriteRaw(oSetupChargeRule.GetSerialization());

            //write the root
            oSerialization.WriteEndElement();

            oSerialization.Flush();
            oSerialization.Close();

            return sb.ToString();
        }

        /// <summary>
        /// deserialize the current instance of <see cref="SetupChargeRuleList"/>
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            // Rules are appended, so loading into a list that is not empty keeps the rules already
            // there.
            XmlDocument oXmlDocument = new XmlDocument();
            oXmlDocument.LoadXml(sXML);

            //load each setup rule
            foreach (XmlNode oXmlNode in oXmlDocument.DocumentElement.ChildNodes)
            {
                //create a new setup rule
                SetupChargeRule oSetupChargeRule = new SetupChargeRule();

                //deserialize it
                oSetupChargeRule.LoadSerialization(oXmlNode);

                //add it
                Add(oSetupChargeRule);
            }
        }
    }
}

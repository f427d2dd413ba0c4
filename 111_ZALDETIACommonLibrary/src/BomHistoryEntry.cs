/*
 * Stores one bill-of-materials change as a script history entry. Each of its five string fields
 * lives in the base class's AdditionalData dictionary under the property's own name, so the fields
 * serialize and reload through the base XML code, and a field that was never set reads as an empty
 * string.
 */
using System;
using System.Xml;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class BomHistoryEntry:ScriptHistoryEntry
    {
        public BomHistoryEntry(string xml):base(xml)
        {}
        public BomHistoryEntry(XmlNode parentNode):base(parentNode)
        {}
        public BomHistoryEntry():base()
        {}

        public String Assembly
        {
            get { return GetValue("Assembly"); }
            set { SetValue("Assembly", value); }
        }

        public String Part
        {
            get { return GetValue("Part"); }
            set { SetValue("Part", value); }
        }

        public String Instruction
        {
            get { return GetValue("Instruction"); }
            set { SetValue("Instruction", value); }
        }

        public String RoutingCode
        {
            get { return GetValue("RoutingCode"); }
            set { SetValue("RoutingCode", value); }
        }

        public String Value
        {
            get { return GetValue("Value"); }
            set { SetValue("Value", value); }
        }

        /// <summary>
        /// Lists the keys that the base SortDataFields treats as this entry's own fields.
        /// </summary>
        protected override IEnumerable<string> GetUniqueDataFields()
        {
            return new string[] { "Assembly", "Part", "Instruction", "RoutingCode", "Value" };
        }
    }
}

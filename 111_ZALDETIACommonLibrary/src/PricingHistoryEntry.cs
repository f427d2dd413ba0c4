/*
 * Records pricing script history. PricingHistoryEntry keeps eight pricing fields as strings in the
 * base AdditionalData dictionary, and PricingHistoryList is a PkScriptHistoryList with no members
 * of its own. The three entry constructors pass straight to the base, which either starts empty or
 * loads from an XML string or a HistoryEntry node.
 */
using System;
using System.Xml;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class PricingHistoryEntry : ScriptHistoryEntry
    {
        public PricingHistoryEntry(string xml) : base(xml)
        { }
        public PricingHistoryEntry(XmlNode parentNode) : base(parentNode)
        { }
        public PricingHistoryEntry():base()
        { }

        /// <summary>
        /// Each property reads through GetValue, so a field that was never set reads as an empty
        /// string rather than null.
        /// </summary>
        public String AfterValue
        {
            get { return GetValue("AfterValue"); }
            set { SetValue("AfterValue", value); }
        }

        public String RuleValue
        {
            get { return GetValue("RuleValue"); }
            set { SetValue("RuleValue", value); }
        }

        public String UnitNumber
        {
            get { return GetValue("UnitNumber"); }
            set { SetValue("UnitNumber", value); }
        }

        public String SubUnitNumber
        {
            get { return GetValue("SubUnitNumber"); }
            set { SetValue("SubUnitNumber", value); }
        }

        public String SubUnitType
        {
            get { return GetValue("SubUnitType"); }
            set { SetValue("SubUnitType", value); }
        }

        public String ModName
        {
            get { return GetValue("ModName"); }
            set { SetValue("ModName", value); }
        }

        public String MullNumber
        {
            get { return GetValue("MullNumber"); }
            set { SetValue("MullNumber", value); }
        }

        public String TempPriceMods
        {
            get { return GetValue("TempPriceMods"); }
            set { SetValue("TempPriceMods", value); }
        }

        /// <summary>
        /// Names all eight stored keys so that SortDataFields treats them as this entry's own
        /// fields.
        /// </summary>
        protected override IEnumerable<string> GetUniqueDataFields()
        {
            return new string[] { "AfterValue", "UnitNumber", "SubUnitNumber", "SubUnitType", "ModName", "MullNumber", "RuleValue", "TempPriceMods" };
        }
    }


    /// <summary>
    /// Adds nothing to its base beyond a public parameterless constructor.
    /// </summary>
    public class PricingHistoryList : PkScriptHistoryList
    {
        public PricingHistoryList()
        { }
    }

}

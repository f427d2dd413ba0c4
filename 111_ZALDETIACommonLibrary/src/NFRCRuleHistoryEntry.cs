/*
 * Holds an NFRC rule step as a script history entry whose four strings live in the base
 * AdditionalData dictionary. It has only the parameterless constructor and keeps the base
 * GetUniqueDataFields, so SortDataFields treats none of its fields as its own.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
    public class NFRCRuleHistoryEntry : ScriptHistoryEntry
    {
        public String ActionText
        {
            get { return GetValue("ActionText"); }
            set { SetValue("ActionText", value); }
        }
        
        public String AttributeName
        {
          get { return GetValue("AttributeName"); }
          set { SetValue("AttributeName", value); }
        }
        
        public String ActionValue
        {
          get { return GetValue("ActionValue"); }
          set { SetValue("ActionValue", value); }
        }

        public String ResultValue
        {
          get { return GetValue("ResultValue"); }
          set { SetValue("ResultValue", value); }
        }
        public NFRCRuleHistoryEntry():base()
        { }
    }
}

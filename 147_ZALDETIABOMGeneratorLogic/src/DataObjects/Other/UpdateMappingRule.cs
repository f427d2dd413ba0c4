using System;
using System.Collections.Generic;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.Other
{
    // This class represents an individual rule used that changing
    // column names in one table to refer to a new table.  For instance,
    // a Revision table could refer to Rev 01 instead of Rev 00.  This
    // would be created by this MappingRule class hased on a ReplaceValue
    // method being applied to the BaseRev column.  In turn, when the
    // data is requested for the Revision table, the data will be
    // mapped in the database view so that the columns are renamed
    // as well as applied to the rule using the ReplaceValue function.


    // The available rule types are defined in the MappingRuleType
    // Enumeration.  Each one is explained more throughly there.
    //
    // The ruleValue is used when the RuleType property is set to 
    // one of RemoveValue, SubstituteValue, ReplaceValue.  In each case
    // an additional implementation of this value is needed.  They each
    // use different syntax for the value of ruleValue.  Notes on this
    // should be described in the specific value rule type in the Enumeration.
    public class UpdateMappingRule
    {
        private string sID;
        private UpdateMappingRuleTypes oRuleType;
        private string sRuleValue;

        public UpdateMappingRule()
            : base()
        {
        }

        /// <summary>
        /// Every field is a string or an enum, so the copy shares no mutable state with the source.
        /// A null source throws NullReferenceException.
        /// </summary>
        public UpdateMappingRule(UpdateMappingRule OrigUpdateMappingRule)
            :this()
        {
            ID = OrigUpdateMappingRule.ID;
            RuleType = OrigUpdateMappingRule.RuleType;
            RuleValue = OrigUpdateMappingRule.RuleValue;
        }


        public string ID
        {
            get 
            {
                return sID;
            }
            set 
            {
                sID = value;
            }
        }

        public UpdateMappingRuleTypes RuleType
        {
            get { return oRuleType; }
            set { oRuleType = value; }
        }

        public string RuleValue
        {
            get { return sRuleValue; }
            set { sRuleValue = value; }
        }
    }

    // This collection contains a list of UpdateMappingRules.  These
    // rules are used to alter the result of an UpdateMapping.  For
    // example, you might add an UpdateMappingRule to all of the
    // Status columns to replace N with No and Y with Yes.  Each 
    // MappingRule must contain a RuleType as defined in the MappingRuleTyps
    // Enumeration as well as some other data - possibly.  Please see additional
    // comments in that class as well as notes in each RuleType for more
    // details.
    public class UpdateMappingRuleList : SortableCollectionBase
    {
        public UpdateMappingRuleList()
            :base()
        {
        }

        /// <summary>
        /// Each rule is copied through its copy constructor, so edits to the new list's rules leave
        /// the source untouched. An empty source gives an empty list.
        /// </summary>
        public UpdateMappingRuleList(UpdateMappingRuleList OrigUpdateMappingRuleList)
            :this()
        {
            foreach (UpdateMappingRule OrigUpdateMappingRule in OrigUpdateMappingRuleList)
            {
                Add(new UpdateMappingRule(OrigUpdateMappingRule));
            }
        }

        private int GetIndex(String UpdateMappingRuleID)
        {

            int index = -1;

            // This finds the collection object
            // matching the search criteria and
            // returns its index.
            for (int i = 0; i < this.Count; i++)
            {
                // The match is on ID, ordinal, first match. It returns -1 when nothing matches.
                if (this[i].ID == UpdateMappingRuleID)
                {
                    index = i;
                    break;
                }
            }

            return index;
        }

        // This is the wrapper function for the native
        // collection
        public UpdateMappingRule this[int index]
        {
            get { return (UpdateMappingRule)List[index]; }
            set { List[index] = value; }
        }

        // This is the custom code for this
        // collection object.
        public UpdateMappingRule this[String UpdateMappingRuleID]
        {
            // An unknown ID reaches List[-1] and throws ArgumentOutOfRangeException.
            get { return this[this.GetIndex(UpdateMappingRuleID)]; }
            set { this[this.GetIndex(UpdateMappingRuleID)] = value; }
        }



        // This are the wrapper functions for the native
        // collection
        public int Add(UpdateMappingRule value)
        {
            return List.Add(value);
        }

        public void Remove(UpdateMappingRule value)
        {
            List.Remove(value);
        }

        public void Insert(int index, UpdateMappingRule value)
        {
            List.Insert(index, value);
        }

        public bool Contains(UpdateMappingRule value)
        {
            return List.Contains(value);
        }

        // This function checks to see if the collection
        // contains an object type Column.  How we check this is first
        // by getting the index of this object type and then comparing that 
        // with NULL.  If the index we receive forthe specified object
        // returns NULL that we know the object is not in the collection
        // and return false, else return True if it is valid.
        public bool Contains(String UpdateMappingRuleID)
        {
            // The index test comes first, so the indexer is never reached with -1.
            if (this.IndexOf(UpdateMappingRuleID) >= 0 &&
                this[UpdateMappingRuleID] != null)
                return true;

            return false;
        }

        // This are the wrapper functions for the native
        // collection
        public int IndexOf(UpdateMappingRule value)
        {
            return List.IndexOf(value);
        }

        // This is custom the custom code for the collection
        public int IndexOf(String UpdateMappingRuleID)
        {
            return GetIndex(UpdateMappingRuleID);
        }

        // This is the wrapper function for the native
        // collection
        public void CopyTo(UpdateMappingRule[] array, int index)
        {
            List.CopyTo(array, index);
        }
    }    
}

using System;
using System.Collections.Generic;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.Other
{
    // This class represents a single data mapping
    // that equates a table column name with a 
    // different column name.
    //
    // It is equivalent to using the SQL Keyword AS
    // E.G. ,PartID as RevPartID  -- this is different from the
    // creation of calculated fields as a different mechanism is
    // used.
    public class UpdateMapping
    {
        private string sID;
        private string sNewColumnName;
        private string sOldColumnName;
        private UpdateMappingRuleList oMappingRules;

        /// <summary>
        /// The rule list is created up front, so MappingRules is non-null by default.
        /// </summary>
        public UpdateMapping()
        {
            oMappingRules = new UpdateMappingRuleList();
        }

        public string ID
        {
            get { return sID; }
            set { sID = value; }
        }

        public string NewColumnName
        {
            get { return sNewColumnName; }
            set { sNewColumnName = value; }
        }

        public string OldColumnName
        {
            get { return sOldColumnName; }
            set { sOldColumnName = value; }
        }

        public UpdateMappingRuleList MappingRules
        {
            get { return oMappingRules; }
            set { oMappingRules = value; }
        }

        
    }

    // This collection contains a list of UpdateMapping classes
    // There are methods on this class that allow a collection 
    // index to be accessed using the ID string representation
    // instead of the index integer.
    public class UpdateMappingList : SortableCollectionBase
    {
        private bool bUpdateMappingsExist;
        private string sSourceTable;

        public UpdateMappingList()
        {
        }

        /// <summary>
        /// This is a stored flag. Nothing here derives it from Count, so it must be kept in step by
        /// whoever fills the list.
        /// </summary>
        public bool UpdateMappingsExist
        {
            get 
            {
                return bUpdateMappingsExist;
            }
            set 
            {
                bUpdateMappingsExist = value;
            }
        }

        public string SourceTable
        {
            get 
            {
                return sSourceTable;
            }
            set 
            {
                sSourceTable = value;
            }
        }

        /// <summary>
        /// The match is on ID, ordinal, first match. It returns -1 when the ID is absent.
        /// </summary>
        private int GetIndex(String UpdateMappingID)
        {

            int index = -1;

            // This finds the collection object
            // matching the search criteria and
            // returns its index.
            for (int i = 0; i < this.Count; i++)
            {
                if (this[i].ID == UpdateMappingID)
                {
                    index = i;
                    break;
                }
            }

            return index;
        }

        // This is the wrapper function for the native
        // collection
        public UpdateMapping this[int index]
        {
            get { return (UpdateMapping)List[index]; }
            set { List[index] = value; }
        }

        // This is the custom code for this
        // collection object.
        public UpdateMapping this[String UpdateMappingID]
        {
            // A missing ID reaches List[-1] and throws ArgumentOutOfRangeException.
            get { return this[this.GetIndex(UpdateMappingID)]; }
            set { this[this.GetIndex(UpdateMappingID)] = value; }
        }



        // This are the wrapper functions for the native
        // collection
        public int Add(UpdateMapping value)
        {
            return List.Add(value);
        }

        public void Remove(UpdateMapping value)
        {
            List.Remove(value);
        }

        public void Insert(int index, UpdateMapping value)
        {
            List.Insert(index, value);
        }

        public bool Contains(UpdateMapping value)
        {
            return List.Contains(value);
        }

        // This function checks to see if the collection
        // contains an object type Column.  How we check this is first
        // by getting the index of this object type and then comparing that 
        // with NULL.  If the index we receive forthe specified object
        // returns NULL that we know the object is not in the collection
        // and return false, else return True if it is valid.
        public bool Contains(String UpdateMappingID)
        {
            // The index test short-circuits, so an absent ID returns false.
            if (this.IndexOf(UpdateMappingID) >= 0 &&
                this[UpdateMappingID] != null)
                return true;

            return false;
        }

        // This are the wrapper functions for the native
        // collection
        public int IndexOf(UpdateMapping value)
        {
            return List.IndexOf(value);
        }

        // This is custom the custom code for the collection
        public int IndexOf(String UpdateMappingID)
        {
            return GetIndex(UpdateMappingID);
        }

        // This is the wrapper function for the native
        // collection
        public void CopyTo(UpdateMapping[] array, int index)
        {
            List.CopyTo(array, index);
        }
    }
}

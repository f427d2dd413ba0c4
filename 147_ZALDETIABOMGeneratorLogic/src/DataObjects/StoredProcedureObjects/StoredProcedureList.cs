using System;
using System.Collections.Generic;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.StoredProcedureObjects
{
    public class StoredProcedureList : SortableCollectionBase
    {
        public StoredProcedureList()
            : base()
        {
        }

        /// <summary>
        /// Each procedure is copied, so the two lists hold separate objects. An empty source gives
        /// an empty list.
        /// </summary>
        public StoredProcedureList(StoredProcedureList SourceStoredProcedures)
            : this()
        {
            foreach (StoredProcedure oStoredProcedure in SourceStoredProcedures)
            {
                this.Add(new StoredProcedure(oStoredProcedure));
            }
        }

        private int GetIndex(String StoredProcedureID)
        {

            int index = -1;

            // This finds the collection object
            // matching the search criteria and
            // returns its index.
            for (int i = 0; i < this.Count; i++)
            {
                // The match is on ID, ordinal, first match. It returns -1 when the ID is absent.
                if (this[i].ID == StoredProcedureID)
                {
                    index = i;
                    break;
                }
            }

            return index;
        }



        // This is the wrapper function for the native
        // collection
        public StoredProcedure this[int index]
        {
            get { return (StoredProcedure)List[index]; }
            set { List[index] = value; }
        }

        // This is the custom code for this
        // collection object.
        public StoredProcedure this[String StoredProcedureID]
        {
            // A missing ID reaches List[-1] and throws ArgumentOutOfRangeException.
            get { return this[this.GetIndex(StoredProcedureID)]; }
            set { this[this.GetIndex(StoredProcedureID)] = value; }
        }



        // This are the wrapper functions for the native
        // collection
        public int Add(StoredProcedure value)
        {
            return List.Add(value);
        }

        public void Remove(StoredProcedure value)
        {
            List.Remove(value);
        }

        public void Insert(int index, StoredProcedure value)
        {
            List.Insert(index, value);
        }

        public bool Contains(StoredProcedure value)
        {
            return List.Contains(value);
        }

        // This function checks to see if the collection
        // contains an object type StoredProcedure.  How we check this is first
        // by getting the index of this object type and then comparing that 
        // with NULL.  If the index we receive forthe specified object
        // returns NULL that we know the object is not in the collection
        // and return false, else return True if it is valid.
        public bool Contains(String StoredProcedureID)
        {
            // The index test runs first, so an absent ID returns false.
            if (this.IndexOf(StoredProcedureID) >= 0 &&
                this[StoredProcedureID] != null)
                return true;

            return false;
        }

        // This are the wrapper functions for the native
        // collection
        public int IndexOf(StoredProcedure value)
        {
            return List.IndexOf(value);
        }

        // This is custom the custom code for the collection
        public int IndexOf(String StoredProcedureID)
        {
            return GetIndex(StoredProcedureID);
        }

        // This is the wrapper function for the native
        // collection
        public void CopyTo(StoredProcedure[] array, int index)
        {
            List.CopyTo(array, index);
        }
    }



}

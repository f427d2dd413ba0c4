using System;
using System.Collections.Generic;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.Other
{
    public class ProductType
    {
        private String sID;
        private String sName;

        public ProductType()
            : base()
        {
        }

        /// <summary>
        /// The constructors chain, so the two-argument form sets both ID and Name. Any field not
        /// given stays null.
        /// </summary>
        public ProductType(String NewID)
            : this()
        {
            this.sID = NewID;
        }

        public ProductType(String NewID, String NewName)
            : this(NewID)
        {
            this.sName = NewName;
        }

        public String ID
        {
            get { return sID; }
            set { sID = value; }
        }

        public String Name
        {
            get { return sName; }
            set { sName = value; }
        }
    }

    public class ProductTypeList : SortableCollectionBase
    {

        public ProductTypeList()
            : base()
        {
        }


        /// <summary>
        /// The lookup is by ID only, ordinal and first match. It returns -1 when the ID is absent.
        /// </summary>
        private int GetIndex(String ProductTypeID)
        {

            int index = -1;

            // This finds the collection object
            // matching the search criteria and
            // returns its index.
            for (int i = 0; i < this.Count; i++)
            {
                if (this[i].ID == ProductTypeID)
                {
                    index = i;
                    break;
                }
            }

            return index;
        }



        // This is the wrapper function for the native
        // collection
        public ProductType this[int index]
        {
            get { return (ProductType)List[index]; }
            set { List[index] = value; }
        }

        // This is the custom code for this
        // collection object.
        public ProductType this[String ProductTypeID]
        {
            // A missing ID sends -1 to the int indexer, which throws ArgumentOutOfRangeException.
            get { return this[this.GetIndex(ProductTypeID)]; }
            set { this[this.GetIndex(ProductTypeID)] = value; }
        }



        // This are the wrapper functions for the native
        // collection
        public int Add(ProductType value)
        {
            return List.Add(value);
        }

        public void Remove(ProductType value)
        {
            List.Remove(value);
        }

        public void Insert(int index, ProductType value)
        {
            List.Insert(index, value);
        }

        public bool Contains(ProductType value)
        {
            return List.Contains(value);
        }

        // This function checks to see if the collection
        // contains an object type ProductType.  How we check this is first
        // by getting the index of this object type and then comparing that 
        // with NULL.  If the index we receive forthe specified object
        // returns NULL than we know the object is not in the collection
        // and return false, else return True if it is valid.
        public bool Contains(String ProductTypeID)
        {
            // The index test short-circuits the indexer, so an absent ID returns false without an
            // exception.
            if (this.IndexOf(ProductTypeID) >= 0 &&
                this[ProductTypeID] != null)
                return true;


            return false;
        }

        // This are the wrapper functions for the native
        // collection
        public int IndexOf(ProductType value)
        {
            return List.IndexOf(value);
        }

        // This is custom the custom code for the collection
        public int IndexOf(String ProductTypeID)
        {
            return GetIndex(ProductTypeID);
        }

        // This is the wrapper function for the native
        // collection
        public void CopyTo(ProductType[] array, int index)
        {
            List.CopyTo(array, index);
        }
    }
}

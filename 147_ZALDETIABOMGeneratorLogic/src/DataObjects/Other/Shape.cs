using System;
using System.Collections.Generic;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.Other
{
    public class Shape
    {
        private String sID;
        private String sName;

        public Shape()
            : base()
        {
        }

        /// <summary>
        /// The constructors chain, so the two-argument form sets both ID and Name. Any field not
        /// given stays null.
        /// </summary>
        public Shape(String NewID)
            : this()
        {
            this.sID = NewID;
        }

        public Shape(String NewID, String NewName)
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

    public class ShapeList : SortableCollectionBase
    {

        public ShapeList()
            : base()
        {
            // This records the element type that SortableCollectionBase works with.
            SortObjectType = typeof(Shape);
        }




        /// <summary>
        /// The lookup is by ID, ordinal and first match. It returns -1 when the ID is absent.
        /// </summary>
        private int GetIndex(String ShapeID)
        {

            int index = -1;

            // This finds the collection object
            // matching the search criteria and
            // returns its index.
            for (int i = 0; i < this.Count; i++)
            {
                if (this[i].ID == ShapeID)
                {
                    index = i;
                    break;
                }
            }

            return index;
        }



        // This is the wrapper function for the native
        // collection
        public Shape this[int index]
        {
            get { return (Shape)List[index]; }
            set { List[index] = value; }
        }

        // This is the custom code for this
        // collection object.
        public Shape this[String ShapeID]
        {
            // A missing ID reaches List[-1] and throws ArgumentOutOfRangeException.
            get { return this[this.GetIndex(ShapeID)]; }
            set { this[this.GetIndex(ShapeID)] = value; }
        }



        // This are the wrapper functions for the native
        // collection
        public int Add(Shape value)
        {
            return List.Add(value);
        }

        public void Remove(Shape value)
        {
            List.Remove(value);
        }

        public void Insert(int index, Shape value)
        {
            List.Insert(index, value);
        }

        public bool Contains(Shape value)
        {
            return List.Contains(value);
        }

        // This function checks to see if the collection
        // contains an object type Shape.  How we check this is first
        // by getting the index of this object type and then comparing that 
        // with NULL.  If the index we receive forthe specified object
        // returns NULL than we know the object is not in the collection
        // and return false, else return True if it is valid.
        public bool Contains(String ShapeID)
        {
            // The index test comes first, so an absent ID returns false rather than throwing.
            if (this.IndexOf(ShapeID) >= 0 &&
                this[ShapeID] != null)
                return true;


            return false;
        }

        // This are the wrapper functions for the native
        // collection
        public int IndexOf(Shape value)
        {
            return List.IndexOf(value);
        }

        // This is custom the custom code for the collection
        public int IndexOf(String ShapeID)
        {
            return GetIndex(ShapeID);
        }

        // This is the wrapper function for the native
        // collection
        public void CopyTo(Shape[] array, int index)
        {
            List.CopyTo(array, index);
        }
    }
}

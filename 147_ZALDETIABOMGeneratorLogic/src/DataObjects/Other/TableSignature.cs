/*
 * TableSignature describes one database table: its ID, name, create statement, create order, table
 * type, column signatures and update mappings. TableSignatureList holds these signatures under a
 * single Version string and finds them by ID with a linear search. The constructor creates both
 * child lists empty, so they can be filled straight away. Replacing a child list through its
 * setter puts the caller's list, or null, in its place.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.Other
{
    // This class is used to store or maintain a TableSignature
    // within PKTools.  Table Signatures contain information about
    // how a database table is box within PKTools for a Bill of Material.
    public class TableSignature
    {
        private string sID;
        private string sTableName;
        private string sCreateStatement;
        /// <summary>
        /// Stays 0 until CreateOrder is set; this class never reads or sorts by it.
        /// </summary>
        private int iCreateOrder;
        private string sTableType;
        private ColumnSignatureList oColumns;
        private UpdateMappingList oUpdateMappings;

        /// <summary>
        /// Both child lists start empty rather than null, so Columns.Add or UpdateMappings.Add
        /// works on a new signature without any setup.
        /// </summary>
        public TableSignature()
        {
            oColumns = new ColumnSignatureList();
            oUpdateMappings = new UpdateMappingList();
        }

        public string ID
        {
            get { return sID; }
            set { sID = value; }
        }

        public string TableName
        {
            get { return sTableName; }
            set { sTableName = value; }
        }

        public string CreateStatement
        {
            get { return sCreateStatement; }
            set { sCreateStatement = value; }
        }

        public int CreateOrder
        {
            get { return iCreateOrder; }
            set { iCreateOrder = value; }
        }

        public string TableType
        {
            get { return sTableType; }
            set { sTableType = value; }
        }

        public ColumnSignatureList Columns
        {
            get { return oColumns; }
            set { oColumns = value; }
        }

        public UpdateMappingList UpdateMappings
        {
            get { return oUpdateMappings; }
            set { oUpdateMappings = value; }
        }
    }

    // This class represents a List object for the
    // TableSignature object type.
    public class TableSignatureList : SortableCollectionBase
    {
        /// <summary>
        /// Version belongs to the whole list rather than to any one signature, and it is null until
        /// it is set.
        /// </summary>
        private string sVersion;

        public TableSignatureList()
        {
            // This identifies the objects contained within
            // this collection.
            SortObjectType = typeof(TableSignature);
        }

        public string Version
        {
            get 
            {
                return sVersion;
            }
            set 
            {
                sVersion = value;
            }
        }

        // get a particular TableSignature based on the TableSignatureID.
        private int GetIndex(String TableSignatureID)
        {

            // Returns the position of the first signature whose ID matches, or -1 if none matches;
            // with duplicate IDs "A", "B", "A", a search for "A" gives 0.
            int index = -1;

            // This finds the collection object
            // matching the search criteria and
            // returns its index.
            for (int i = 0; i < this.Count; i++)
            {
                // String == is an ordinal, case-sensitive comparison, so "t1" does not match "T1",
                // while a null ID does match a null search key.
                if (this[i].ID == TableSignatureID)
                {
                    index = i;
                    break;
                }
            }

            return index;
        }






        // standard wrapper code for native collection methods.
        public TableSignature this[int index]
        {
            get { return (TableSignature)List[index]; }
            set { List[index] = value; }
        }

        public TableSignature this[String TableSignatureID]
        {
            // An unmatched ID reaches the integer indexer as -1 instead of yielding null.
            get { return this[this.GetIndex(TableSignatureID)]; }
            set { this[this.GetIndex(TableSignatureID)] = value; }
        }


        public int Add(TableSignature value)
        {
            return List.Add(value);
        }

        public void Remove(TableSignature value)
        {
            List.Remove(value);
        }



        public void Insert(int index, TableSignature value)
        {
            List.Insert(index, value);
        }

        public bool Contains(TableSignature value)
        {
            return List.Contains(value);
        }

        public bool Contains(String TableSignatureID)
        {
            // The index test runs first so that the string indexer is only called for an ID that
            // is present. The null test can then fail only when the stored element itself is null.
            if (this.IndexOf(TableSignatureID) >= 0 &&
                this[TableSignatureID] != null)
                return true;


            return false;
        }

        public int IndexOf(TableSignature value)
        {
            return List.IndexOf(value);
        }

        public int IndexOf(String TableSignatureID)
        {
            return GetIndex(TableSignatureID);
        }

        public void CopyTo(TableSignature[] array, int index)
        {
            List.CopyTo(array, index);
        }
    }
}

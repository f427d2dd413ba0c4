/*
 * Holds instruction types as ID, name and index records, and keeps them in a sortable list that
 * can be searched by position or by ID. InstructionTypeList tells its base class to sort
 * InstructionType objects. Each member that takes an ID goes through GetIndex, a linear scan that
 * returns the first match or -1. The constructors chain, so the two-argument form sets both ID and
 * Name.
 */
using System;
using ZALDETIA.BOMGenerator.Logic.BaseObjects;

namespace ZALDETIA.BOMGenerator.Logic.Other
{
    public class InstructionType
    {
        #region "Private Variables"
        private string sID;
        private string sName;
        private int iEnumIndex;
        #endregion "Private Variables"

        #region "Constructors"
        public InstructionType() : base() { }
        public InstructionType(string sNewID) : this() { sID = sNewID; }
        public InstructionType(string sNewID, string sNewName) : this(sNewID) { sName = sNewName; }
        #endregion "Constructors"

        #region "Public Properties"
        public string ID
        {
            get { return sID; }
            set { sID = value; }
        }

        public string Name
        {
            get { return sName; }
            set
            {
                // Skips assigning an equal name; the stored value ends up the same either way.
                if (sName != value)
                {
                    sName = value;
                }
            }
        }

        public int EnumIndex
        {
            get { return iEnumIndex; }
            set { iEnumIndex = value; }
        }

        /// <summary>
        /// Lists that display items show the Name this way; an unnamed item returns null.
        /// </summary>
        public override string ToString()
        {
            return sName;
        }
        #endregion
    }

    public class InstructionTypeList : SortableCollectionBase
    {
        public InstructionTypeList()
        {
            // Tells the sortable base collection which type's properties to sort by.
            SortObjectType = typeof(InstructionType);
        }

        private int GetIndex(string InstructionTypeID)
        {
            int oReturnVal = -1;

            // With duplicate IDs the first one wins; an ID not in the list leaves -1.
            for (int i = 0; i < this.Count; i++)
            {
                if (this[i].ID == InstructionTypeID)
                {
                    oReturnVal = i;
                    break;
                }
            }

            return oReturnVal;
        }

        public InstructionType this[int index]
        {
            get { return (InstructionType)this.List[index]; }
            set { this.List[index] = value; }
        }

        public InstructionType this[string InstructionTypeID]
        {
            // An unknown ID gives index -1, and indexing the inner list at -1 throws
            // ArgumentOutOfRangeException.
            get { return this[GetIndex(InstructionTypeID)]; }
            set { this[GetIndex(InstructionTypeID)] = value; }
        }

        #region Base Collection List Methods
        public int Add(InstructionType value)
        {
            return (this.List.Add(value));
        }


        public void Remove(InstructionType value)
        {
            this.List.Remove(value);
        }

        public void Insert(int index, InstructionType value)
        {
            this.List.Insert(index, value);
        }

        public bool Contains(InstructionType value)
        {
            return (this.List.Contains(value));
        }

        public bool Contains(string InstructionTypeID)
        {
            // IndexOf is checked first, so the string indexer is reached only for an ID that
            // exists and never throws on -1 here.
            if ((this.IndexOf(InstructionTypeID) >= 0) && (this[InstructionTypeID] != null)) { return true; }
            else { return false; }
        }

        public int IndexOf(InstructionType value)
        {
            return (this.List.IndexOf(value));
        }

        public int IndexOf(string InstructionTypeID)
        {
            return GetIndex(InstructionTypeID);
        }

        public void CopyTo(InstructionType[] array, int index)
        {
            this.List.CopyTo(array, index);
        }
        #endregion
    }
}

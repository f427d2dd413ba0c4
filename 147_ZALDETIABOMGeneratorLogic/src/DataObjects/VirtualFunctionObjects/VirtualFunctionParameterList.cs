/*
 * Typed list of VirtualFunctionParameter objects keyed by ParameterName rather than by an ID.
 * GetIndex scans from the start and returns the first parameter whose name equals the argument, or
 * -1. The string indexer, Contains(string) and IndexOf(string) all use it. The copy constructor
 * rebuilds each parameter, so the two lists hold separate parameter objects.
 */
using System;
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects
{
    public class VirtualFunctionParameterList : SortableCollectionBase
    {
        #region Class Constructors
        public VirtualFunctionParameterList()
        {
        }

        /// <summary>
        /// Parameters are added in enumeration order, so positions match the source and each Index
        /// value is carried over unchanged. Each new parameter still shares its StandardValues
        /// array with the original.
        /// </summary>
        public VirtualFunctionParameterList(VirtualFunctionParameterList SourceFunctionParameterList)
        {
            foreach (VirtualFunctionParameter oFunPar in SourceFunctionParameterList)
            {
                this.Add(new VirtualFunctionParameter(oFunPar));
            }
        }
        #endregion
        #region Collection Base Overrids

        public VirtualFunctionParameter this[int index]
        {
            get{return (VirtualFunctionParameter)List[index];}
            set{List[index] = value;}
        }

        private int GetIndex(string VirtualParameterName)
        {
            int FoundIndex = -1;
            for (int i = 0; i < this.Count; i++)
            {
                // Names are compared with ==, so "Length" and "length" are different keys, and
                // only the first parameter with a given name can be found by name.
                if (this[i].ParameterName == VirtualParameterName)
                {
                    FoundIndex = i;
                    break;
                }
            }
            return FoundIndex;
        }
        public VirtualFunctionParameter this[string VirtualParameterName]
        {
            get { return this[GetIndex(VirtualParameterName)]; }
            set { (this[GetIndex(VirtualParameterName)]) = value; }
        }

        public int Add(VirtualFunctionParameter value)
        {
            return List.Add(value);
        }

        public void Remove(VirtualFunctionParameter value)
        {
            List.Remove(value);
        }

        public void Insert(int index, VirtualFunctionParameter value)
        {
            List.Insert(index, value);
        }

        public bool Contains(VirtualFunctionParameter value)
        {
            return List.Contains(value);
        }
        //Check for existence of a parameter in this list.
        public bool Contains(string VirtualParameterName)
        {
            // The && short-circuits, so when the name is missing the string indexer is never
            // called.
            if ((IndexOf(VirtualParameterName) >= 0) && (this[VirtualParameterName] != null))
            { return true; }
            else { return false; }
        }

        public int IndexOf(VirtualFunctionParameter value)
        { return List.IndexOf(value); }
        public int IndexOf(string VirtualParameterName)
        { return GetIndex(VirtualParameterName); }

        public void CopyTo(VirtualFunctionParameter[] array, int index)
        { List.CopyTo(array, index); }

        #endregion

    }
}

/*
 * Typed list of VirtualFunction objects with lookup by ID, using a first-match linear scan that
 * returns -1 when the ID is absent. The copy constructor rebuilds each function with
 * VirtualFunction's copy constructor, which in turn rebuilds that function's parameter list.
 */
using System;
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects
{
	public class VirtualFunctionList : SortableCollectionBase
	{
		#region Class Constructors
		public VirtualFunctionList()
		{
			// The copy constructor below does not set SortObjectType, so a list built that way
			// keeps whatever value the base class starts with.
			this.SortObjectType = typeof(VirtualFunctionList);
		}

		public VirtualFunctionList(VirtualFunctionList SourceVirtualFunctionList)
		{
			// Enumerates the source and casts each item to VirtualFunction, so the source must
			// hold only VirtualFunction objects. A null item makes VirtualFunction's copy
			// constructor throw NullReferenceException.
			foreach (VirtualFunction oFun in SourceVirtualFunctionList)
			{
				this.Add(new VirtualFunction(oFun));
			}
		}
		#endregion
		#region Collection Base Overrids

		public VirtualFunction this[int index]
		{
			get
			{
				return (VirtualFunction)List[index];
			}
			set
			{
				List[index] = value;
			}
		}

		private int GetIndex(string VirtualFunctionID)
		{
			int FoundIndex = -1;
			for (int i = 0; i < this.Count; i++)
			{
				if (this[i].ID == VirtualFunctionID)
				{
					FoundIndex = i;
					break;
				}
			}
			return FoundIndex;
		}
		public VirtualFunction this[string VirtualFunctionID]
		{
			get { return this[GetIndex(VirtualFunctionID)]; }
			set { (this[GetIndex(VirtualFunctionID)]) = value; }
		}

		public int Add(VirtualFunction value)
		{
			return List.Add(value);
		}

		public void Remove(VirtualFunction value)
		{
			List.Remove(value);
		}

		public void Insert(int index, VirtualFunction value)
		{
			List.Insert(index, value);
		}

		public bool Contains(VirtualFunction value)
		{
			return List.Contains(value);
		}
		//Check for existence of a virtual function in this list.
		public bool Contains(string VirtualFunctionID)
		{
			if ((IndexOf(VirtualFunctionID) >= 0) && (this[VirtualFunctionID] != null))
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		public int IndexOf(VirtualFunction value)
		{
			return List.IndexOf(value);
		}
		public int IndexOf(string VirtualFunctionID)
		{
			return GetIndex(VirtualFunctionID);
		}

		public void CopyTo(VirtualFunction[] array, int index)
		{
			List.CopyTo(array, index);
		}

		#endregion

	}
}

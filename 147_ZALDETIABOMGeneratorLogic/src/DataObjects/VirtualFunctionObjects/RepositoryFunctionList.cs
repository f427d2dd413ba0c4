/*
 * Typed list of RepositoryFunction entries stored in SortableCollectionBase's List, with lookup by
 * ID. The private GetIndex scan underlies the string indexer, Contains(string) and
 * IndexOf(string). It returns the first entry whose ID equals the argument, or -1.
 */
using System;
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects
{
	public class RepositoryFunctionList : SortableCollectionBase
	{
		#region Class Constructors
		public RepositoryFunctionList()
		{
			this.SortObjectType = typeof(VirtualFunctionList);
		}
		#endregion
		#region Collection Base Overrids

		public RepositoryFunction this[int index]
		{
			get
			{
				return (RepositoryFunction)List[index];
			}
			set
			{
				List[index] = value;
			}
		}

		/// <summary>
		/// Linear and first-match. If two entries share ID "F1" at indexes 2 and 5, lookups by "F1"
		/// always land on index 2, and the later entry can only be reached by position.
		/// </summary>
		private int GetIndex(string RepositoryFunctionID)
		{
			int FoundIndex = -1;
			for (int i = 0; i < this.Count; i++)
			{
				if (this[i].ID == RepositoryFunctionID)
				{
					FoundIndex = i;
					break;
				}
			}
			return FoundIndex;
		}
		public RepositoryFunction this[string RepositoryFunctionID]
		{
			// For a missing ID, GetIndex returns -1 and that value goes straight to the int
			// indexer. Call Contains or IndexOf first when the ID may be absent.
			get { return this[GetIndex(RepositoryFunctionID)]; }
			set { (this[GetIndex(RepositoryFunctionID)]) = value; }
		}

		public int Add(RepositoryFunction value)
		{
			return List.Add(value);
		}

		public void Remove(RepositoryFunction value)
		{
			List.Remove(value);
		}

		public void Insert(int index, RepositoryFunction value)
		{
			List.Insert(index, value);
		}

		public bool Contains(RepositoryFunction value)
		{
			return List.Contains(value);
		}
		//Check for existence of a repository function in this list.
		public bool Contains(string RepositoryFunctionID)
		{
			if ((IndexOf(RepositoryFunctionID) >= 0) && (this[RepositoryFunctionID] != null))
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		public int IndexOf(RepositoryFunction value)
		{
			return List.IndexOf(value);
		}
		public int IndexOf(string RepositoryFunctionID)
		{
			return GetIndex(RepositoryFunctionID);
		}

		public void CopyTo(RepositoryFunction[] array, int index)
		{
			List.CopyTo(array, index);
		}

		#endregion
	}
}

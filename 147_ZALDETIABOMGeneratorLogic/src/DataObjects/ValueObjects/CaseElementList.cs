/*
 * Typed list of CaseElement objects stored in SortableCollectionBase's List, with lookup by
 * element ID. Every ID-based member goes through GetIndex. GetIndex scans from the start and
 * returns the first match or -1, so when IDs are duplicated only the earliest element can be
 * reached by ID.
 */
using System;
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
	public class CaseElementList : SortableCollectionBase
	{
		#region Class Constructors
		public CaseElementList()
		{
		}

		#endregion

		#region Collection Base Overrids

		public CaseElement this[int index]
		{
			get
			{
				return (CaseElement)List[index];
			}
			set
			{
				List[index] = value;
			}
		}

		/// <summary>
		/// IDs are compared with string ==, so the match is ordinal and case-sensitive. A null ID
		/// matches only a null argument, and the cost grows with Count.
		/// </summary>
		private int GetIndex(string ValueRuleID)
		{
			int FoundIndex = -1;
			for (int i = 0; i < this.Count; i++)
			{
				if (this[i].ID == ValueRuleID)
				{
					FoundIndex = i;
					break;
				}
			}
			return FoundIndex;
		}
		public CaseElement this[string ValueRuleID]
		{
			get { return this[GetIndex(ValueRuleID)]; }
			set { (this[GetIndex(ValueRuleID)]) = value; }
		}

		public int Add(CaseElement value)
		{
			return List.Add(value);
		}

		public void Remove(CaseElement value)
		{
			List.Remove(value);
		}

		public void Insert(int index, CaseElement value)
		{
			List.Insert(index, value);
		}

		public bool Contains(CaseElement value)
		{
			return List.Contains(value);
		}
		//Check for existence of a case element in this list.
		public bool Contains(string ValueRuleID)
		{
			// The && short-circuits, so the string indexer runs only after IndexOf has found the
			// ID.
			if ((IndexOf(ValueRuleID) >= 0) && (this[ValueRuleID] != null))
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		public int IndexOf(CaseElement value)
		{
			return List.IndexOf(value);
		}
		public int IndexOf(string ValueRuleID)
		{
			return GetIndex(ValueRuleID);
		}

		public void CopyTo(CaseElement[] array, int index)
		{
			List.CopyTo(array, index);
		}

		#endregion

	}
}

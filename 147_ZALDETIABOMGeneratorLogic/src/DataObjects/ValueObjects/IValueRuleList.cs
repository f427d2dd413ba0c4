/*
 * Typed list of IValueRule objects with lookup by rule ID, plus a copy constructor that rebuilds
 * each rule through its concrete class's own copy constructor. The string indexer,
 * Contains(string) and IndexOf(string) all share one lookup: a first-match linear scan that
 * returns -1 when the ID is absent.
 */
using System;
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Windows.Forms;
using ZALDETIA.BOMGenerator.Logic.DataObjects.StoredProcedureObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
	public class IValueRuleList : SortableCollectionBase
	{
		#region Class Constructors
		public IValueRuleList()
		{
		}
		/// <summary>
		/// The copy constructor is chosen from RuleType and the rule is cast to the matching class,
		/// so a rule whose RuleType disagrees with its real class throws InvalidCastException. Rule
		/// types without a case are not added. Compound rules other than SelectCase are not added
		/// either, so the copy can hold fewer items than the source.
		/// </summary>
		public IValueRuleList(IValueRuleList SourceValueRuleList)
		{
			foreach (IValueRule oRule in SourceValueRuleList)
			{
				switch (oRule.RuleType)
				{
					case ValueRuleTypes.StandardRule:
						this.Add(new StandardValueRule((StandardValueRule)oRule));
						break;
					case ValueRuleTypes.FunctionLookup:
						this.Add(new FunctionLookupValueRule((FunctionLookupValueRule)oRule));
						break;
					case ValueRuleTypes.Compound:
						switch (((ICompoundValueRule)oRule).CompoundValueRuleType)
						{
							case CompoundValueRuleTypes.SelectCase:
								this.Add(new SelectCaseCompoundLogic((SelectCaseCompoundLogic)oRule));
								break;
						}
						break;
					case ValueRuleTypes.StoredProcedure:
						this.Add(new StoredProcedureValueRule((StoredProcedureValueRule)oRule));
						break;
				}
			}
		}
		#endregion

		#region Collection Base Overrids

		public IValueRule this[int index]
		{
			get
			{
				return (IValueRule)List[index];
			}
			set
			{
				List[index] = value;
			}
		}

		/// <summary>
		/// First match wins: with rules whose IDs are [A, B, A], GetIndex("A") returns 0.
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
		public IValueRule this[string ValueRuleID]
		{
			get { return this[GetIndex(ValueRuleID)]; }
			set { (this[GetIndex(ValueRuleID)]) = value; }
		}

		public int Add(IValueRule value)
		{
			return List.Add(value);
		}

		public void Remove(IValueRule value)
		{
			List.Remove(value);
		}

		public void Insert(int index, IValueRule value)
		{
			List.Insert(index, value);
		}

		public bool Contains(IValueRule value)
		{
			return List.Contains(value);
		}
		//Check for existence of a value rule in this list.
		public bool Contains(string ValueRuleID)
		{
			// IndexOf runs first, and the && stops there on -1, so a missing ID returns false
			// without ever reaching the indexer.
			if ((IndexOf(ValueRuleID) >= 0) && (this[ValueRuleID] != null))
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		public int IndexOf(IValueRule value)
		{
			return List.IndexOf(value);
		}
		public int IndexOf(string ValueRuleID)
		{
			return GetIndex(ValueRuleID);
		}

		public void CopyTo(IValueRule[] array, int index)
		{
			List.CopyTo(array, index);
		}

		#endregion

	}

}

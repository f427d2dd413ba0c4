/*
 * Pairs each TipToTipTypes value with a display name and keeps those pairs in a typed list, so
 * callers can look up a type by name or a name by type. The list's clone copies every wrapper
 * instead of sharing them.
 */
namespace WeltaRia
{
	using System;
	using System.Collections;

	/// <summary>
	/// Summary description for TipToTipTypesWrapper.
	/// </summary>
	public class TipToTipTypesWrapper : ICloneable
	{
		private TipToTipTypes eTipToTipTypes;
		private string sName;


		public TipToTipTypesWrapper()
		{
		}

		public string Name
		{
			get{return sName;}
			set{sName = value;}
		}

		public TipToTipTypes TipToTipType
		{
			get{return eTipToTipTypes;}
			set{eTipToTipTypes = value;}
		}
		public override string ToString()
		{
			return sName;
		}
		public object Clone()
		{
			TipToTipTypesWrapper oNew = new TipToTipTypesWrapper();
			oNew.Name = Name;
			oNew.TipToTipType = TipToTipType;
			return oNew;
		}
	}


	public class TipToTipTypesWrapperList : ParadigmPlusArrayList, ICloneable
	{		

		public TipToTipTypesWrapperList()
		{
		}

		public TipToTipTypesWrapperList(int capacity) 
			: base(capacity)
		{
		}

		public TipToTipTypesWrapperList(ICollection collection)
			: base(collection)
		{
		}

		public TipToTipTypesWrapper this[int indexin]
		{
			get{return (TipToTipTypesWrapper)base[indexin];}
			set{base[indexin] = value;}
		}

		/// <summary>
		/// A null result from the base lookup falls back to FrameSize, so an unknown name returns
		/// the same value as a real FrameSize entry.
		/// </summary>
		public TipToTipTypes GetTipToTipType(string Name)
		{
			TipToTipTypes oTipToTipType = TipToTipTypes.FrameSize;
			TipToTipTypesWrapper oWrapper = (TipToTipTypesWrapper)GetValueForKey(Name);

			if(oWrapper != null)
			{
				oTipToTipType = oWrapper.TipToTipType;
			}
		
			return oTipToTipType;
		}

		/// <summary>
		/// Linear scan that stops at the first matching type, so later duplicates are ignored; an
		/// empty string means no match.
		/// </summary>
		public string GetName(TipToTipTypes type)
		{
			string sName = "";
			
			foreach(TipToTipTypesWrapper iter in this)
			{
				if(iter.TipToTipType == type)
				{
					sName = iter.Name;
					break;
				}
			}
			return sName;
		}

		/// <summary>
		/// Cloning each wrapper keeps edits to the copy's entries from reaching this list.
		/// </summary>
		public override object Clone()
		{
			TipToTipTypesWrapperList List = new TipToTipTypesWrapperList(this.Count);

			foreach (TipToTipTypesWrapper tttw in this)
			{
				List.Add((TipToTipTypesWrapper)tttw.Clone());
			}

			return List;
		}
	}
}

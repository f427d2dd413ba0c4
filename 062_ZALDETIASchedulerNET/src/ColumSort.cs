/*
 * Supplies IComparer classes that sort ListView rows by the text of one column, either ascending
 * or descending. ListViewTextSort.Compare reads the sub-item text at the chosen column, compares
 * the two values directly when either one is empty, and otherwise hands both to the virtual
 * OnCompare. It negates the result for descending order. The subclasses override only OnCompare:
 * they parse the texts as Int32, Int64 or double, and they treat a pair as equal when
 * GeneralMath.IsNumber rejects either side.
 */
namespace ZALDETIA.SchedulerNET
{
	using System;
	using System.Collections;
	using System.Windows.Forms;
	using ZALDETIA.CommonLibrary;
	using System.Globalization;

	public class ListViewTextSort : IComparer
	{

		int m_column;
		bool m_ascending;
		#region IsDate
		/// <summary>
		/// Returns true when DateTime.Parse accepts the text under the current culture, and false
		/// on any exception, including a null argument.
		/// </summary>
		public bool IsDate(string sdate)
		{
			bool isdate = true;

			try
			{
				DateTime.Parse(sdate);
			}
			catch
			{
				isdate = false;
			}
			return isdate;                       // returns false on exception 
		}
		#endregion IsDate
		public ListViewTextSort(int sortColumn, bool ascending)
		{
			m_column = sortColumn;
			m_ascending = ascending;
		}
		public int Compare(object lhs, object rhs)
		{
			ListViewItem li = lhs as ListViewItem;
			ListViewItem ri = rhs as ListViewItem;
			// Null or non-ListViewItem arguments compare as equal to anything.
			if (li == null || ri == null)
			{
				return 0;
			}

			ListViewItem.ListViewSubItemCollection llist = li.SubItems;
			ListViewItem.ListViewSubItemCollection rlist = ri.SubItems;
			// A row with fewer sub-items than the column index yields an empty string instead of
			// throwing.
			string lvalue = llist.Count > m_column ? llist[m_column].Text : string.Empty;
			string rvalue = rlist.Count > m_column ? rlist[m_column].Text : string.Empty;

			int nResult = 0;
			// Empty cells never reach OnCompare, so the typed subclasses only see non-empty text;
			// with CompareTo, "" against "5" is negative, which puts empty cells first in
			// ascending order.
			if (lvalue.Length == 0 || rvalue.Length == 0)
			{
				nResult = lvalue.CompareTo(rvalue);
			}
			else
			{
				nResult = OnCompare(lvalue, rvalue);
			}

			if (!m_ascending)
			{
				nResult = -nResult;
			}
			return nResult;
		}       // End Compare

		protected virtual int OnCompare(string lhs, string rhs)
		{
			return string.Compare(lhs, rhs);
		}
	}

	public class ListViewInt32Sort : ListViewTextSort
	{
		public ListViewInt32Sort(int sortColumn, bool ascending)
			: base(sortColumn, ascending)
		{
		}

		protected override int OnCompare(string lhs, string rhs)
		{
			int result;
			if (GeneralMath.IsNumber(lhs) && GeneralMath.IsNumber(rhs))
			{
				try
				{
					// The order comes from the difference of the parsed values, and
					// NumberStyles.Number accepts thousands separators, e.g. "1,200" and "15" give
					// 1185, a positive result; if either text fails int.Parse, the pair compares
					// equal.
					result = int.Parse(lhs, NumberStyles.Number) - int.Parse(rhs, NumberStyles.Number);
				}
				catch { result = 0; }
			}
			else
			{
				// A non-numeric cell on either side makes the two rows compare equal.
				return 0;
			}
			return result;
		}
	}
	public class ListViewInt64Sort : ListViewTextSort
	{
		public ListViewInt64Sort(int sortColumn, bool ascending) : base(sortColumn, ascending)
		{
		}

		protected override int OnCompare(string lhs, string rhs)
		{
			int result;
			if (GeneralMath.IsNumber(lhs) && GeneralMath.IsNumber(rhs))
			{
				try
				{
					// CompareTo produces the sign directly, so no 64-bit difference has to fit
					// into the int return value.
					result = long.Parse(lhs, NumberStyles.Number).CompareTo(long.Parse(rhs, NumberStyles.Number));
				}
				catch { result = 0; }
			}
			else 
			{
				return 0;
			}
			return result; 
		}
	}

	public class ListViewDoubleSort : ListViewTextSort
	{
		public ListViewDoubleSort( int sortColumn, bool ascending) : base(sortColumn, ascending)
		{
		}

		protected override int OnCompare(string lhs, string rhs)
		{
			double result = 0.0;
			if (GeneralMath.IsNumber(lhs) && GeneralMath.IsNumber(rhs))
			{
				// Parses with the current culture, and nothing here catches a parse exception; the
				// difference is then reduced to its sign, e.g. 2.5 and 10 give -7.5 and so -1.
				result = double.Parse(lhs) - double.Parse(rhs);
			}
			else
			{
				return 0;
			}
			if (result > 0) 
			{
				return 1;
			}
			else if (result < 0)
			{
				return -1;
			}
			else
			{
				return 0;
			}
		}
	}
}

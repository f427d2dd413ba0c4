/*
 * Adapts the static quote-number comparison to IComparer so that it can be assigned to a column's
 * SortComparer.
 */
using System;
using System.Collections;

namespace DorroTo.GroupGrid
{
	public class SortByQuoteNumberComparer : IComparer
	{
		#region IComparer Members

		public int Compare(object x, object y)
		{
			// Values are wrapped from their ToString as needed, and a null sorts before any
			// non-null value.
			return SortByQuoteNumber.Comparison(x, y);
		}
		#endregion
	}
}

using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Security.Cryptography;

using WeltaRia.WebCommon;




namespace ZALDETIA.CommonLibrary.NameValue
{
	public class NameGUIDComparerByQuoteNumber : IComparer<NameGUID>,
		IComparer
	{
		#region IComparer Members

		public int Compare(NameGUID x, NameGUID y)
		{
			double dX, dY;
			dX = dY = 0;
			// Tries, in turn, a plain number, a number after an "INT" prefix, then a parent-child
			// number. For example "INT225" gives 225 and "225-1" gives 225.01.
			if (!double.TryParse(x.Name, out dX))
				if (!x.Name.StartsWith("INT") || !double.TryParse(x.Name.Substring(3), out dX))
					if (!TryParseChildQuoteNumber(x.Name, out dX))
						dX = 0;
			if (!double.TryParse(y.Name, out dY))
				if (!y.Name.StartsWith("INT") || !double.TryParse(y.Name.Substring(3), out dY))
					if (!TryParseChildQuoteNumber(y.Name, out dY))
						dY = 0;
			// A value of 0 means "not numeric", so a name that is literally "0" sorts with the
			// text names. Numeric names always sort before text names.
			if (dX != 0 && dY != 0)
				return dX.CompareTo(dY);
			else if (dX != 0 && dY == 0)
				return -1; // dY is not a number, but dX is
			else if (dX == 0 && dY != 0)
				return 1;  // dX is not a number, but dY is
			else
				return x.Name.CompareTo(y.Name);  // neither are numbers, String comparison will suffice.
		}

		#endregion

		#region IComparer Members

		public int Compare(object x, object y)
		{
			return this.Compare((NameGUID)x, (NameGUID)y);
		}

		#endregion

		#region TryParseChildQuoteNumber
		// The quote number supplier adds numbers to the end of parentnumber. We want to sort "225", "225-1", and "225-2"
		// one after the other. But if we sort in numerical order, the order becomes 
		// "225", "225-1", "225-2", "23", "234", "2345", "23-1", etc. We want the order to be
		// "225", "225-1", "225-2", "23", "23-1", "234", "234-1", "2345", "2345-1", etc.
		// To accomplish this, we're going to recursively parse child quote numbers into a
		// number that has the format LeftChild.RightChid, such that sorting done on the basis of a number yielded by
		// this function will have the desired order preserved.
		private bool TryParseChildQuoteNumber(String sQuoteNumber, out double dQuoteNumber)
		{
			// Splits at the first '-' or '_'. The right part is divided by 100 and added to the
			// parent: "225-2" gives 225.02 and "225-12" gives 225.12. A nested "225-1-3" turns
			// 1.03 into 225.0103.
			bool returnValue = true;
			dQuoteNumber = 0;
			int iFirstSeparatorPosition = sQuoteNumber.IndexOfAny(new Char[] { '-', '_' });
			if (iFirstSeparatorPosition >= 0)
			{
				String s1 = sQuoteNumber.Substring(0, iFirstSeparatorPosition);
				String s2 = sQuoteNumber.Substring(iFirstSeparatorPosition + 1);
				double d1, d2;
				d1 = d2 = 0;
				// A non-numeric parent part makes the whole name fail, so the caller treats it as
				// text.
				if (double.TryParse(s1, out d1))
				{
					if (double.TryParse(s2, out d2))
						returnValue = true;
					else
						returnValue = TryParseChildQuoteNumber(s2, out d2);
				}
				else
					returnValue = false;
				if (returnValue)
					dQuoteNumber = d1 + d2 / 100;
			}
			else
				returnValue = false;
			return returnValue;
		}
		#endregion
	}
}

/*
 * Orders NameGUID items by Name using string.CompareTo, which is culture-sensitive. When names are
 * equal it compares GUIDs, so equal names still get a fixed order.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Security.Cryptography;

using WeltaRia.WebCommon;




namespace ZALDETIA.CommonLibrary.NameValue
{
	public class NameGUIDComparerByName : IComparer<NameGUID>,
		IComparer
	{
		#region IComparer Members

		public int Compare(NameGUID x, NameGUID y)
		{
			// A null Name on x throws NullReferenceException. A null Name on y alone makes x sort
			// after y.
			int comparison = x.Name.CompareTo(y.Name);

			if (comparison == 0) // in case the names are the same, try to sort by GUID.
				comparison = x.ID.CompareTo(y.ID);

			return comparison;
		}

		#endregion

		#region IComparer Members

		public int Compare(object x, object y)
		{
			return this.Compare((NameGUID)x, (NameGUID)y);
		}

		#endregion
	}
}

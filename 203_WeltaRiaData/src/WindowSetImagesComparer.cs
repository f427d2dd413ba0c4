/*
 * Sorts WindowSetImages by ascending Order for non-generic collections; for example, Order 2
 * against Order 5 gives -1.
 */
using System;
using System.Collections;

namespace WeltaRia.Data
{
	/// <summary>
	/// Summary description for WindowSetImagesCompare.
	/// </summary>
	public class WindowSetImagesComparer : MarshalByRefObject, IComparer
	{
		#region IComparer Members

		public int Compare(Object obj1, Object obj2)
		{
			// A null on either side counts as equal (0) rather than throwing; any other type fails
			// the cast.
			if(obj1 != null && obj2 != null)
			{
				WindowSetImages image1 = (WindowSetImages)obj1;
				WindowSetImages image2 = (WindowSetImages)obj2;

				if(image1.Order < image2.Order)
				{
					return -1;
				}
				else if(image1.Order > image2.Order)
				{
					return 1;
				}
				else
				{
					return 0;
				}
			}

			return 0;
		}

		#endregion
	}
}

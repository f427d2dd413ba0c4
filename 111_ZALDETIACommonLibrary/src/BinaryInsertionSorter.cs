/*
 * Sorts the boxed integers in a private ArrayList ascending by binary insertion: for each element,
 * a binary search over the sorted prefix finds its slot, then adjacent swaps shift it there.
 */
using System;
using System.Collections;

namespace ZALDETIA.CommonLibrary
{
	public class BinaryInsertionSorter
	{
		protected void Sort() 
		{
			for ( int i = 1 ; i < array.Count ; i++ ) 
			{
				Object item = array[i];
				int left = 0;
				int right = i;
				while ( left < right ) 
				{
					int middle = ( left + right ) / 2;
					// Using >= sends equal keys to the right, so equal items keep their order; a
					// non-int element throws on the cast.
					if ( ((int)item) >= ((int)array[middle])) 
					{
						left = middle + 1;
					} 
					else 
					{
						right = middle;
					}
				}
				for ( int j = i ; j > left ; j-- ) 
				{
					Swap( j - 1, j );
				}
			}
		}

		protected void Swap(int i, int j) 
		{
			Object temp = array[i];
			array[i] = array[j];
			array[j] = temp;
		}

		ArrayList  array = new ArrayList();

	}
}

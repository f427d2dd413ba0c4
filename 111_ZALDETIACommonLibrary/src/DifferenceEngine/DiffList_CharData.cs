using System;

namespace ZALDETIA.CommonLibrary.DifferenceEngine
{
	/// <summary>
	/// This class implements the IDiffList interface and encapsulates the storage
	/// and access of char a lines
	/// </summary>
	public class DiffList_CharData: IDiffList
	{
		// Contains character list
		private char[] m_cCharList;
		
		/// <summary>
		/// Construtor.
		/// Creates a character array list.
		/// </summary>
		/// <param name="charData">char</param>
		public DiffList_CharData( string charData )
		{
			m_cCharList = charData.ToCharArray();
		}

		/// <summary>
		/// Gets the size of the list
		/// </summary>
		/// <returns>Size of list</returns>
		public int Count()
		{
			return m_cCharList.Length;
		}

		/// <summary>
		/// Indexer method.
		/// Gets the element at give index
		/// </summary>
		/// <param name="index">The index of the data to be retrieved</param>
		/// <returns>element at the given index</returns>
		public IComparable GetByIndex( int index )
		{
			return m_cCharList[index];
		}
	}
}

using System;
using System.IO;


namespace ZALDETIA.CommonLibrary.DifferenceEngine
{
	/// <summary>
	/// This class implements the IDiffList interface and encapsulates the storage
	/// and access of the loaded binary file.
	/// </summary>
	public class DiffList_BinaryFile : IDiffList
	{
		// Contains binary data
		private byte [] m_BtByteList; 

		public DiffList_BinaryFile( string fileName )
		{
			FileStream     objFileStream   = null ;
			BinaryReader objBinaryReader = null;
			try
			{
				objFileStream	= new FileStream( fileName, FileMode.Open , FileAccess.Read ) ;
				int iBinaryLength		= (int) (objFileStream.Length);
				objBinaryReader		= new BinaryReader ( objFileStream ) ;
				m_BtByteList = objBinaryReader.ReadBytes( iBinaryLength ) ;
			}
			catch(Exception ex)
			{
				throw ex;
			}
			finally
			{
				if ( objBinaryReader!= null)
					objBinaryReader.Close();
				if ( objFileStream!=null)
					objFileStream.Close();
			}
		}		
		/// <summary>
		/// Gets the size of the list
		/// </summary>
		/// <returns>Size of list</returns>
		public int Count( )
		{
			return m_BtByteList.Length ;
		}

		/// <summary>
		/// Indexer method.
		/// Gets the element at give index
		/// </summary>
		/// <param name="index">The index of the data to be retrieved</param>
		/// <returns>element at the given index</returns>
		public IComparable GetByIndex( int index )
		{
			return m_BtByteList[index] ;
		}
	}
}

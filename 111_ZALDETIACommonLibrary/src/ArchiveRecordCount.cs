/*
 * Holds archive progress for one table in one warehouse, the number of rows in the table and how
 * many were moved, and converts it to and from a versioned binary stream. GetBinarySerialization
 * and LoadBinarySerialization share one field order that differs from the declaration order, so
 * the two must be edited together.
 */
using System;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ArchiveRecordCount : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        #region Private Members

        private int m_iWarehouseID = 0;
        private string m_sTableName;
		private long m_iRecordsMoved = 0;
		private long m_iRecordsInTable = 0;
		#endregion

		public int WarehouseID
		{
			get { return m_iWarehouseID; }
			set { m_iWarehouseID = value; }
		}

		public string TableName
		{
			get { return m_sTableName; }
			set { m_sTableName = value; }
		}

		public long RecordsMoved
		{
			get { return m_iRecordsMoved; }
			set { m_iRecordsMoved = value; }
		}

        public long RecordsInTable
		{
			get { return m_iRecordsInTable; }
			set { m_iRecordsInTable = value; }
		}

		#region Serialization Code

		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			
			// Written as RecordsInTable, RecordsMoved, TableName, WarehouseID. The loader reads
			// the two longs first, then the string, then the int, and it rejects a stream whose
			// leading version is not 1 before any field is read.
			writer.Write(RecordsInTable);
			writer.Write(RecordsMoved);
			writer.Write(TableName);
			writer.Write(WarehouseID);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// Get The Serialization version number for the data being passed in
			short iSerializeVersion = reader.ReadOptimizedInt16();

			// Make sure that the reader and the data we are passing it are compatible
			if (iSerializeVersion != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			RecordsInTable = reader.ReadInt64();
			RecordsMoved = reader.ReadInt64();
			TableName = reader.ReadString();
			WarehouseID = reader.ReadInt32();

			if (!CalledFromParent)
				reader.Close();
		}
		#endregion
    }
}

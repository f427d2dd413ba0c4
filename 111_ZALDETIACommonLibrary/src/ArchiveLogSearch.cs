/*
 * Carries the parameters of an archive log query (a start and stop date, a record limit and a user
 * name) and turns them into a versioned binary form and back through the
 * WELLERIABinarySerialization overrides. The write and load methods must walk the fields in the
 * same order, after a leading version number that the loader compares against its own.
 */
using System;
using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary
{
	public class ArchiveLogSearch : WELLERIABinarySerialization
	{
		private const short m_iBinarySerializeVersion = 1;

        #region Private Members
        private DateTime m_dtStartDate;
		private DateTime m_dtStopDate;
		private int m_iMaxRecords;
		private string m_sUserName;
		#endregion

		public int MaxRecords
		{
			get { return m_iMaxRecords; }
			set { m_iMaxRecords = value; }
		}
		
        public DateTime StartDate
		{
			get { return m_dtStartDate; }
			set { m_dtStartDate = value; }
		}

		public DateTime StopDate
		{
			get { return m_dtStopDate; }
			set { m_dtStopDate = value; }
		}
		
        public string UserName
		{
			get { return m_sUserName; }
			set { m_sUserName = value; }
		}

		#region Serialization Code

		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			
			// Field order here is the wire format: MaxRecords, StartDate, StopDate, UserName.
			// LoadBinarySerialization reads them back in exactly this sequence, so a new field has
			// to be appended in both places.
			writer.Write(MaxRecords);
			writer.WriteOptimized(StartDate);
			writer.WriteOptimized(StopDate);
			writer.Write(UserName);
			
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// Get The Serialization version number for the data being passed in
			short iSerializeVersion = reader.ReadOptimizedInt16();

			// Make sure that the reader and the data we are passing it are compatible
			if (iSerializeVersion != m_iBinarySerializeVersion)
				throw new System.Exception(SerializationReader.GetVersionMismatchMessage());

			MaxRecords = reader.ReadInt32();
			StartDate = reader.ReadOptimizedDateTime();
			StopDate = reader.ReadOptimizedDateTime();
			UserName = reader.ReadString();

			// A nested load leaves the reader open for the parent's remaining fields; only a
			// top-level load closes it.
			if (!CalledFromParent)
				reader.Close();
		}
		#endregion
	}
}

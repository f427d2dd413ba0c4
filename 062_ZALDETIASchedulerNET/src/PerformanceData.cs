/*
 * Holds one performance record: its type, an identifier, start and end times, a size, and an XML
 * string of extra information. All are plain settable properties with no checks or logic.
 */
using System;

namespace ZALDETIA.SchedulerNET
{
	public class PerformanceData
	{
		#region Local Members

		private string m_sIdentifier;
		private DateTime m_dtStartDate;
		private DateTime m_dtEndDate;
		private PerformanceDataType m_oType;
		private int m_iSize;
		private string m_sInfoXml;

		#endregion

		#region Constructors
		/// <summary>
		/// Leaves Type at the enum's default value, the strings null and the dates at
		/// DateTime.MinValue.
		/// </summary>
		public PerformanceData() { }

		/// <summary>
		/// Sets only the type; every other field keeps its default.
		/// </summary>
		public PerformanceData( PerformanceDataType pdt )
		{
			m_oType = pdt;
		}

		#endregion

		#region Public Members
		public PerformanceDataType Type
		{
			get { return m_oType; }
			set { m_oType = value; }
		}

		public string Identifier
		{
			get { return m_sIdentifier; }
			set { m_sIdentifier = value; }
		}

		public DateTime StartDate
		{
			get { return m_dtStartDate; }
			set { m_dtStartDate = value; }
		}

		public DateTime EndDate
		{
			get { return m_dtEndDate; }
			set { m_dtEndDate = value; }
		}

		public int Size
		{
			get { return m_iSize; }
			set { m_iSize = value; }
		}

		public string InfoXml
		{
			get { return m_sInfoXml; }
			set { m_sInfoXml = value; }
		}
		#endregion


	}
}

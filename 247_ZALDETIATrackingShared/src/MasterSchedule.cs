/*
 * Names one master schedule with an integer id and a sequence number, and holds the list of
 * assembly sequence schedules placed on it.
 */
using System.Collections.Generic;

namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// Summary description for MasterSchedule.
	/// </summary>
	public class MasterSchedule
	{
		private int m_gMasterScheduleID;
		private string m_sMasterScheduleName;
		private int m_iSequenceNumber;
        private List<AssemblySequenceSchedule> m_oAssemblySequences;

        public MasterSchedule()
		{
			m_gMasterScheduleID = 0;
			m_sMasterScheduleName = null;
			m_iSequenceNumber= 0;
			// AssemblySequences starts null, not as an empty list, so a list must be assigned
			// before entries are added.
			m_oAssemblySequences = null;
		}

		public int MasterScheduleID
		{
			get{ return m_gMasterScheduleID; }
			set{ m_gMasterScheduleID=value; }
		}

		public string MasterScheduleName
		{
			get{ return m_sMasterScheduleName; }
      		set{ m_sMasterScheduleName=value; }
		}

		public int SequenceNumber
		{
			get{ return m_iSequenceNumber; }
      		set{ m_iSequenceNumber=value; }
		}

        public List<AssemblySequenceSchedule> AssemblySequences
		{
      		get{ return m_oAssemblySequences; }
      		set{ m_oAssemblySequences=value; }
		}
		
		public override string ToString()
		{
			// Displays the schedule name, which is null until set.
			return m_sMasterScheduleName;
		}

	}//eof class
}
